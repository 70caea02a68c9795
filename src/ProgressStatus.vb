''' <summary>
''' Status bar that hosts up to two progress bars inside owner-drawn panels. Setting setProgressBar
''' or setProgressBar2 to a panel index creates a hidden ProgressBar, adds it to the bar's controls
''' and makes that panel owner-drawn, so that index must already exist in Panels. On each DrawItem,
''' Reposition moves and sizes a bar to the panel's bounds: the panel matching the first index gets
''' progressBar, and any other owner-drawn panel gets progressBar1. Both indices start at -1, the
''' sizing grip is off, and callers show the bars themselves.
''' </summary>
Public Class ProgressStatus
    Inherits StatusBar
    Public progressBar As ProgressBar
    Public progressBar1 As ProgressBar
    Private _progressBar As Integer
    Private _progressBar1 As Integer
    Sub New()
        MyBase.New()
        _progressBar = -1
        _progressBar1 = -1
        MyBase.SizingGrip = False
    End Sub
    Property setProgressBar() As Integer
        Get
            Return _progressBar
        End Get
        Set(ByVal value As Integer)
            _progressBar = value
            progressBar = New ProgressBar
            progressBar.Hide()
            progressBar.Name = "PG1"
            MyBase.Controls.Add(progressBar)

            Me.Panels(_progressBar).Style = StatusBarPanelStyle.OwnerDraw
        End Set
    End Property
    Property setProgressBar2() As Integer
        Get
            Return _progressBar1
        End Get
        Set(ByVal ProgressBar2 As Integer)
            _progressBar1 = ProgressBar2
            progressBar1 = New ProgressBar
            progressBar1.Hide()
            progressBar1.Name = "PG2"
            MyBase.Controls.Add(progressBar1)
            Me.Panels(_progressBar1).Style = StatusBarPanelStyle.OwnerDraw
        End Set
    End Property
    Private Sub Reposition(ByVal sender As Object, _
       ByVal sbdevent As StatusBarDrawItemEventArgs) Handles MyBase.DrawItem

        Dim ctl As ProgressBar

        If sbdevent.Index = _progressBar Then
            ctl = Me.progressBar
        Else
            ctl = Me.progressBar1
        End If
        ctl.Location = New Point(sbdevent.Bounds.X, sbdevent.Bounds.Y)
        ctl.Size = New Size(sbdevent.Bounds.Width, sbdevent.Bounds.Height)
    End Sub
End Class
