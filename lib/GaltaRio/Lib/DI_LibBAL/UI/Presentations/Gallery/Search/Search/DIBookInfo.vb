Namespace GaltaRio.Lib.DI_LibBAL.UI.Presentations.Gallery.Search.Search

    ''' <summary>A DI book in a gallery: a folder with a "pages" subfolder and Default.html.</summary>
    Public Class DIBookInfo

        Private ReadOnly msBookFolder As String

        Public Sub New(ByVal bookFolder As String)
            msBookFolder = bookFolder
        End Sub

        ''' <summary>Path of the book's cover picture, relative to the book folder.</summary>
        Public ReadOnly Property CoverPagePath As String
            Get
                Throw New NotImplementedException()
            End Get
        End Property

    End Class

End Namespace
