Imports System.IO
Imports System.Text.RegularExpressions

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
            Using oCatalogue As New GalleryCatalogue(msGalleryDatabase)
                Return Convert.ToInt32(oCatalogue.Scalar("SELECT COUNT(*) FROM Presentation WHERE @p0 = -1 OR GalleryFolderNId = @p0", galleryId))
            End Using
        End Function

        ''' <summary>Every catalogued workbook: columns "gallery" (folder) and "file" (name without extension).</summary>
        Public Function GetAllPresentaions() As DataTable
            Using oCatalogue As New GalleryCatalogue(msGalleryDatabase)
                Return oCatalogue.Table({"gallery", "file"}, {GetType(String), GetType(String)},
                    "SELECT g.GalleryFolder, p.Pres_Name FROM Presentation p INNER JOIN Gallery g ON g.GalleryFolderNId = p.GalleryFolderNId WHERE p.Pres_Type NOT IN ('b', 'v')")
            End Using
        End Function

        ''' <summary>The presentations of a gallery as the search result XML.</summary>
        Public Function GetAllPresentaions(ByVal searchType As SearchType, ByVal galleryId As Integer) As String
            Return StartGallerySearch(String.Empty, String.Empty, searchType, galleryId)
        End Function

        ''' <summary>
        ''' The presentations matching the words ("A": all words, "X": the exact phrase) as XML:
        ''' file rows (id, name, type, GalleryId), then gallery rows (GalleryId, Path).
        ''' </summary>
        ''' <remarks>
        ''' Text in double quotes is a phrase, found in the presentation's indexed text and
        ''' keywords; the other words are matched against the start of the indexed words. With "A"
        ''' every word must match, otherwise any one; every phrase must match. Empty text lists
        ''' the gallery. No match gives a root element with no rows.
        ''' </remarks>
        Public Function StartGallerySearch(ByVal searchText As String, ByVal searchCondition As String, ByVal searchType As SearchType, ByVal galleryId As Integer) As String
            Dim oValues As New List(Of Object)
            Dim sSql As String = "SELECT p.Pres_NId, p.Pres_Name, p.Pres_Type, p.GalleryFolderNId, g.GalleryFolder FROM Presentation p INNER JOIN Gallery g ON g.GalleryFolderNId = p.GalleryFolderNId WHERE (@p0 = -1 OR p.GalleryFolderNId = @p0)"
            oValues.Add(galleryId)

            Select Case searchType
                Case SearchType.Table : sSql &= " AND p.Pres_Type = 't'"
                Case SearchType.Graph : sSql &= " AND p.Pres_Type = 'g'"
                Case SearchType.Map : sSql &= " AND p.Pres_Type = 'm'"
            End Select

            Dim sText As String = If(searchText, String.Empty)
            Dim oWordTests As New List(Of String)
            For Each oPhrase As Match In Regex.Matches(sText, """([^""]*)""")
                If oPhrase.Groups(1).Value.Trim().Length = 0 Then Continue For
                oValues.Add("%" & oPhrase.Groups(1).Value.Trim() & "%")
                sSql &= " AND (p.Pres_Text || ' ' || p.UserKeywords) LIKE @p" & (oValues.Count - 1).ToString()
            Next
            For Each sWord As String In GalleryCatalogue.Words(Regex.Replace(sText, """[^""]*""", " "))
                oValues.Add(sWord & "%")
                oWordTests.Add("EXISTS (SELECT 1 FROM PresentationWord w WHERE w.Pres_NId = p.Pres_NId AND w.Word LIKE @p" & (oValues.Count - 1).ToString() & ")")
            Next
            If oWordTests.Count > 0 Then
                sSql &= " AND (" & String.Join(If(If(searchCondition, String.Empty).ToUpperInvariant().Contains("A"), " AND ", " OR "), oWordTests.ToArray()) & ")"
            End If
            sSql &= " ORDER BY p.GalleryFolderNId, p.Pres_Name"

            Dim dtFound As DataTable
            Using oCatalogue As New GalleryCatalogue(msGalleryDatabase)
                dtFound = oCatalogue.Table({"id", "name", "type", "GalleryId", "Path"}, {GetType(Integer), GetType(String), GetType(String), GetType(Integer), GetType(String)}, sSql, oValues.ToArray())
            End Using
            If dtFound.Rows.Count = 0 Then Return "<root />"

            Dim dsResult As New DataSet("root")
            Dim dtFile As DataTable = dsResult.Tables.Add("file")
            dtFile.Columns.Add("id", GetType(Integer))
            dtFile.Columns.Add("name", GetType(String))
            dtFile.Columns.Add("type", GetType(String))
            dtFile.Columns.Add("GalleryId", GetType(Integer))
            Dim dtGallery As DataTable = dsResult.Tables.Add("gallery")
            dtGallery.Columns.Add("GalleryId", GetType(Integer))
            dtGallery.Columns.Add("Path", GetType(String))
            For Each oRow As DataRow In dtFound.Rows
                dtFile.Rows.Add(oRow("id"), oRow("name"), oRow("type"), oRow("GalleryId"))
                If dtGallery.Select("GalleryId = " & CInt(oRow("GalleryId")).ToString()).Length = 0 Then dtGallery.Rows.Add(oRow("GalleryId"), oRow("Path"))
            Next
            Using oWriter As New StringWriter()
                dsResult.WriteXml(oWriter, XmlWriteMode.WriteSchema)
                Return oWriter.ToString()
            End Using
        End Function

        ''' <summary>One row per gallery folder: GalleryFolderNId, GalleryFolder, LastUsed.</summary>
        Public Function GetAllGalleryFromDB() As DataTable
            Using oCatalogue As New GalleryCatalogue(msGalleryDatabase)
                Return oCatalogue.Table({"GalleryFolderNId", "GalleryFolder", "LastUsed"}, {GetType(Integer), GetType(String), GetType(Boolean)},
                    "SELECT GalleryFolderNId, GalleryFolder, LastUsed FROM Gallery ORDER BY GalleryFolder")
            End Using
        End Function

        ''' <summary>Folder of the gallery used last; "" when none.</summary>
        Public Function GetLastUsedGalleryLocation() As String
            Using oCatalogue As New GalleryCatalogue(msGalleryDatabase)
                Return If(CStr(oCatalogue.Scalar("SELECT GalleryFolder FROM Gallery WHERE LastUsed = 1")), String.Empty)
            End Using
        End Function

    End Class

End Namespace
