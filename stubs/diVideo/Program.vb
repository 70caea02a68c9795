' Stand-in for the maker's map animation player diVideo.exe (started by FrmMap.LunchMapdiVideo), which
' can't be had: it shows the frame pictures of the folder it is handed in turn, at the interval handed
' in, over and over until it is closed. The transition it is handed is not drawn.
Namespace diVideo
    Module Program

        ''' <summary>
        ''' Arguments: /f &lt;folder&gt;_{#}_&lt;width&gt;,&lt;height&gt;_{#}_&lt;interval in seconds&gt;_{#}_&lt;transition&gt;.
        ''' The folder is not quoted, so a folder with spaces comes in several arguments.
        ''' </summary>
        Sub Main(ByVal args As String())
            Dim sArguments As String = String.Join(" ", args).Trim()
            If sArguments.StartsWith("/f ", StringComparison.OrdinalIgnoreCase) Then sArguments = sArguments.Substring(3)
            Dim sFields() As String = sArguments.Split(New String() {"_{#}_"}, StringSplitOptions.None)
            If sFields.Length < 3 OrElse Not IO.Directory.Exists(sFields(0)) Then Return
            Dim sSize() As String = sFields(1).Split(","c)
            Dim oFrames As List(Of String) = IO.Directory.GetFiles(sFields(0), "*.jpg").OrderBy(Function(f) f, StringComparer.Ordinal).ToList()
            If oFrames.Count = 0 Then Return
            Application.EnableVisualStyles()
            Application.Run(New frmPlayer(oFrames, New Size(CInt(sSize(0)), CInt(sSize(1))), Math.Max(1, CInt(sFields(2)))))
        End Sub

    End Module

    ''' <summary>Shows the frames one after another, each for the interval, starting again after the last.</summary>
    Friend Class frmPlayer
        Inherits Form

        Private ReadOnly moFrames As List(Of String)
        Private ReadOnly moPicture As New PictureBox With {.Dock = DockStyle.Fill, .SizeMode = PictureBoxSizeMode.Zoom, .BackColor = Color.White}
        Private WithEvents moTimer As New Timer
        Private miFrame As Integer = -1

        Public Sub New(ByVal frames As List(Of String), ByVal frameSize As Size, ByVal intervalSeconds As Integer)
            moFrames = frames
            Me.ClientSize = frameSize
            Me.StartPosition = FormStartPosition.CenterScreen
            Me.Controls.Add(moPicture)
            moTimer.Interval = intervalSeconds * 1000
            ShowNextFrame()
            moTimer.Start()
        End Sub

        Private Sub ShowNextFrame()
            miFrame = (miFrame + 1) Mod moFrames.Count
            ' A copy is shown, so the file isn't held open and the map can write the frames again.
            Dim oOld As Image = moPicture.Image
            Using oFrame As Image = Image.FromFile(moFrames(miFrame))
                moPicture.Image = New Bitmap(oFrame)
            End Using
            If oOld IsNot Nothing Then oOld.Dispose()
            Me.Text = IO.Path.GetFileNameWithoutExtension(moFrames(miFrame)) & " (" & (miFrame + 1) & "/" & moFrames.Count & ")"
        End Sub

        Private Sub moTimer_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles moTimer.Tick
            ShowNextFrame()
        End Sub

        Protected Overrides Sub OnFormClosed(ByVal e As FormClosedEventArgs)
            moTimer.Stop()
            MyBase.OnFormClosed(e)
        End Sub

    End Class
End Namespace
