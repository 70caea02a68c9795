Namespace GaltaRio.UC.DI_UCProgessControl

    ''' <summary>A small progress window: four text rows and a progress bar.</summary>
    Public Class ProgressFrom
        Inherits Form

        ''' <summary>
        ''' The rows are public, so callers set their Text directly.
        ''' </summary>
        Public ReadOnly Row1 As New Label
        Public ReadOnly Row2 As New Label
        Public ReadOnly Row3 As New Label
        Public ReadOnly Row4 As New Label
        Private ReadOnly pbProgress As New ProgressBar

        Public Sub New()
            Me.FormBorderStyle = FormBorderStyle.FixedSingle
            Me.ControlBox = False
            Me.ShowInTaskbar = False
            Me.ClientSize = New Size(360, 130)
            Me.Padding = New Padding(10)
            pbProgress.Dock = DockStyle.Top
            ' The bar stays hidden until RunProgressBar shows it.
            pbProgress.Visible = False
            ' Docked Top in reverse order: Row1 stands on top.
            Me.Controls.Add(pbProgress)
            For Each lblRow As Label In New Label() {Row4, Row3, Row2, Row1}
                lblRow.Dock = DockStyle.Top
                ' AutoEllipsis cuts text too long for the 20-pixel row with an ellipsis.
                lblRow.Height = 20
                lblRow.AutoEllipsis = True
                Me.Controls.Add(lblRow)
            Next
        End Sub

        Public Sub RunProgressBar(ByVal minimum As Integer, ByVal maximum As Integer)
            pbProgress.Minimum = minimum
            ' A maximum below the minimum is raised to it. For example, (10, 5) gives the range
            ' 10..10.
            pbProgress.Maximum = Math.Max(minimum, maximum)
            pbProgress.Value = pbProgress.Minimum
            pbProgress.Visible = True
            ' Refresh repaints now, so the window updates while the caller's work keeps the UI
            ' thread busy.
            Me.Refresh()
        End Sub

        Public Sub SetProgressBarValue(ByVal value As Integer)
            ' The value is clamped into the range. For example, 150 on 0..100 becomes 100.
            pbProgress.Value = Math.Min(pbProgress.Maximum, Math.Max(pbProgress.Minimum, value))
            Me.Refresh()
        End Sub

        Public Sub HideProgressbar()
            pbProgress.Visible = False
        End Sub

    End Class

End Namespace
