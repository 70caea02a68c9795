Namespace GaltaRio.Lib.DI_LibBAL.UI.Presentations.Gallery.Search.Search

    ''' <summary>A DI video in a gallery.</summary>
    Public Class DIVideoSource

        Private Shared ReadOnly VideoExtensions() As String = {".avi", ".wmv", ".mpg", ".mpeg", ".mp4", ".mov", ".flv"}
        Private ReadOnly msVideoFile As String

        Public Sub New(ByVal videoFileNameWPath As String)
            msVideoFile = videoFileNameWPath
        End Sub

        ''' <summary>Whether the file is a video the gallery can show: an existing file of a video format.</summary>
        Public ReadOnly Property ValiddiVideo As Boolean
            Get
                Return IO.File.Exists(msVideoFile) AndAlso Array.IndexOf(VideoExtensions, IO.Path.GetExtension(msVideoFile).ToLowerInvariant()) >= 0
            End Get
        End Property

        ''' <summary>
        ''' Writes the video's first frame as a picture beside the video, named as the video with
        ''' ".jpg" as a workbook's thumbnail is, unless that picture is there already; returns its path.
        ''' </summary>
        Public Function GetFirstVideoFrame() As String
            Dim sFrame As String = IO.Path.ChangeExtension(msVideoFile, ".jpg")
            If Not IO.File.Exists(sFrame) Then VideoDecoder.FrameGrabber.SaveFirstFrame(msVideoFile, sFrame)
            Return sFrame
        End Function

    End Class

End Namespace
