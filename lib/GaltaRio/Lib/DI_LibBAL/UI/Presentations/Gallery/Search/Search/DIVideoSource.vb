Namespace GaltaRio.Lib.DI_LibBAL.UI.Presentations.Gallery.Search.Search

    ''' <summary>A DI video in a gallery.</summary>
    Public Class DIVideoSource

        Private ReadOnly msVideoFile As String

        Public Sub New(ByVal videoFileNameWPath As String)
            msVideoFile = videoFileNameWPath
        End Sub

        ''' <summary>Whether the file is a video the gallery can show.</summary>
        Public ReadOnly Property ValiddiVideo As Boolean
            Get
                Throw New NotImplementedException()
            End Get
        End Property

        ''' <summary>Writes the video's first frame as a picture and returns the picture's path.</summary>
        Public Function GetFirstVideoFrame() As String
            Throw New NotImplementedException()
        End Function

    End Class

End Namespace
