' Stand-in for a video decoder that takes a video's first frame (used by the gallery's
' DIVideoSource.GetFirstVideoFrame), which can't be had here: it decodes nothing and writes a
' blank (black) frame picture in its place.
Namespace VideoDecoder

    Public NotInheritable Class FrameGrabber

        Private Shared ReadOnly FrameSize As New Size(320, 240)

        Private Sub New()
        End Sub

        ''' <summary>Writes the first frame of videoFile as a JPEG picture to pictureFile: here a blank frame.</summary>
        Public Shared Sub SaveFirstFrame(ByVal videoFile As String, ByVal pictureFile As String)
            Using oFrame As New Bitmap(FrameSize.Width, FrameSize.Height)
                Using oGraphics As Graphics = Graphics.FromImage(oFrame)
                    oGraphics.Clear(Color.Black)
                End Using
                oFrame.Save(pictureFile, Imaging.ImageFormat.Jpeg)
            End Using
        End Sub

    End Class

End Namespace
