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

        ''' <summary>Writes the video's first frame as a picture and returns the picture's path.</summary>
        Public Function GetFirstVideoFrame() As String
            Throw New NotImplementedException()
        End Function

    End Class

End Namespace
