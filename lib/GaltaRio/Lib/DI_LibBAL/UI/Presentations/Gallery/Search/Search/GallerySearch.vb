Namespace GaltaRio.Lib.DI_LibBAL.UI.Presentations.Gallery.Search.Search

    ''' <summary>Queries of the gallery catalogue (GalleryPresentation.mdb): galleries, presentations and the word search.</summary>
    Public Class GallerySearch

        ''' <summary>Which presentations a search or listing covers.</summary>
        Public Enum SearchType
            FullSearch
            ViewAll
            All
            Table
            Graph
            Map
        End Enum

        Private ReadOnly msGalleryDatabase As String

        Public Sub New(ByVal galleryDatabase As String)
            msGalleryDatabase = galleryDatabase
        End Sub

        ''' <summary>Number of catalogued presentations of a gallery (-1 for all galleries).</summary>
        Public Function GetPresentaionCount(ByVal galleryId As Integer) As Integer
            Throw New NotImplementedException()
        End Function

        ''' <summary>Every catalogued workbook: columns "gallery" (folder) and "file" (name without extension).</summary>
        Public Function GetAllPresentaions() As DataTable
            Throw New NotImplementedException()
        End Function

        ''' <summary>The presentations of a gallery as the search result XML.</summary>
        Public Function GetAllPresentaions(ByVal searchType As SearchType, ByVal galleryId As Integer) As String
            Throw New NotImplementedException()
        End Function

        ''' <summary>
        ''' The presentations matching the words ("A": all words, "X": the exact phrase) as XML:
        ''' file rows (id, name, type, GalleryId), then gallery rows (GalleryId, Path).
        ''' </summary>
        Public Function StartGallerySearch(ByVal searchText As String, ByVal searchCondition As String, ByVal searchType As SearchType, ByVal galleryId As Integer) As String
            Throw New NotImplementedException()
        End Function

        ''' <summary>One row per gallery folder: GalleryFolderNId, GalleryFolder, LastUsed.</summary>
        Public Function GetAllGalleryFromDB() As DataTable
            Throw New NotImplementedException()
        End Function

        ''' <summary>Folder of the gallery used last; "" when none.</summary>
        Public Function GetLastUsedGalleryLocation() As String
            Throw New NotImplementedException()
        End Function

    End Class

End Namespace
