Namespace GaltaRio.Lib.DI_LibBAL.UI.Presentations.Gallery.Search.Search

    ''' <summary>A DI book in a gallery: a folder with a "pages" subfolder and Default.html.</summary>
    Public Class DIBookInfo

        Private Shared ReadOnly PictureExtensions() As String = {".jpg", ".jpeg", ".png", ".gif", ".bmp"}
        Private ReadOnly msBookFolder As String

        Public Sub New(ByVal bookFolder As String)
            msBookFolder = bookFolder
        End Sub

        ''' <summary>
        ''' Path of the book's cover picture, relative to the book folder: the first page picture
        ''' of its "pages" folder by name; empty when that folder holds no picture.
        ''' </summary>
        Public ReadOnly Property CoverPagePath As String
            Get
                Dim sFirstPage As String = IO.Directory.GetFiles(IO.Path.Combine(msBookFolder, "pages")) _
                    .Where(Function(f) Array.IndexOf(PictureExtensions, IO.Path.GetExtension(f).ToLowerInvariant()) >= 0) _
                    .OrderBy(Function(f) f, StringComparer.OrdinalIgnoreCase).FirstOrDefault()
                If sFirstPage Is Nothing Then Return String.Empty
                Return IO.Path.Combine("pages", IO.Path.GetFileName(sFirstPage))
            End Get
        End Property

    End Class

End Namespace
