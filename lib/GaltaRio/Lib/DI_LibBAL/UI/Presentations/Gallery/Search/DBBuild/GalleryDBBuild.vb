Imports System.IO
Imports GaltaRio.Lib.DI_LibBAL.UI.Presentations
Imports GaltaRio.Lib.DI_LibBAL.UI.Presentations.Gallery.Search.Search
Imports SpreadsheetGear

Namespace GaltaRio.Lib.DI_LibBAL.UI.Presentations.Gallery.Search.DBBuild

    ''' <summary>Writes the gallery catalogue (GalleryPresentation.mdb): presentations, DI books, DI videos and their keywords.</summary>
    Public Class GalleryDBBuild
        Implements IDisposable

        ''' <summary>Kinds of catalogue items.</summary>
        Public Enum PresentationType
            ''' <summary>
            ''' These values are what GetGalleryPresentationType returns. They are separate from
            ''' Presentation.PresentationType, which TypeLetter maps to catalogue type letters.
            ''' </summary>
            Presentation
            DIBook
            DIVideo
        End Enum

        ''' <summary>Columns of a presentation's data whose values are indexed for the search.</summary>
        Private Shared ReadOnly IndexedColumns() As String = {"Indicator_Name", "Unit_Name", "Subgroup_Val", "Area_ID", "Area_Name", "TimePeriod", "IC_Name"}
        ''' <summary>
        ''' WorkbookText skips the sheet with this name, compared without regard to case.
        ''' </summary>
        Private Const SELECTION_SHEET As String = "Selections"

        ''' <summary>
        ''' GalleryDatabase stays empty here, so it must be set before any method that opens the
        ''' catalogue through GalleryDatabase.
        ''' </summary>
        Public Sub New()
        End Sub

        Public Sub New(ByVal galleryDatabase As String)
            Me.GalleryDatabase = galleryDatabase
        End Sub

        ''' <summary>Path of the catalogue database.</summary>
        Public Property GalleryDatabase As String = String.Empty

        ''' <summary>Catalogues a presentation just saved by a wizard; returns its id.</summary>
        Public Function AddPresentationToGalleryDatabase(ByVal presentationType As Presentation.PresentationType, ByVal title As String, ByVal keywords As String, ByVal presentationData As DataTable, ByVal presentationFileNameWPath As String) As Integer
            ' The search text is the file name without extension, the title, and then the distinct
            ' values of each indexed column present, in column order. For example, Area_Name rows
            ' "India", "India", "Nepal" add " India Nepal".
            Dim oText As New Text.StringBuilder(Path.GetFileNameWithoutExtension(presentationFileNameWPath))
            oText.Append(" ").Append(title)
            If presentationData IsNot Nothing Then
                For Each sColumn As String In IndexedColumns
                    If Not presentationData.Columns.Contains(sColumn) Then Continue For
                    ' Values are de-duplicated per column and case-sensitively. A value found in
                    ' two columns appears twice, and DBNull becomes an empty string that is added
                    ' once.
                    Dim oSeen As New List(Of String)
                    For Each oRow As DataRow In presentationData.Rows
                        Dim sValue As String = oRow(sColumn).ToString()
                        If oSeen.Contains(sValue) Then Continue For
                        oSeen.Add(sValue)
                        oText.Append(" ").Append(sValue)
                    Next
                Next
            End If
            ' Every method creates and disposes its own GalleryCatalogue, so this class holds no
            ' catalogue between calls. Empty keywords are passed as Nothing here.
            Using oCatalogue As New GalleryCatalogue(GalleryDatabase)
                Return oCatalogue.AddPresentation(presentationFileNameWPath, TypeLetter(presentationType), oText.ToString(), If(String.IsNullOrEmpty(keywords), Nothing, keywords))
            End Using
        End Function

        ''' <summary>Catalogues a saved workbook with the user's keywords into the given database; returns its id.</summary>
        Public Function AddPresentationToGalleryDatabase(ByVal presentationFileNameWPath As String, ByVal userKeywords As String, ByVal targetDatabase As String) As Integer
            ' A missing file returns 0 before any catalogue or workbook is opened. Otherwise the
            ' type comes from the file through TypeLetter, and the search text from the workbook's
            ' cells.
            If Not File.Exists(presentationFileNameWPath) Then Return 0
            Using oCatalogue As New GalleryCatalogue(targetDatabase)
                ' A Nothing userKeywords is sent as an empty string, not as Nothing as in the
                ' other overloads.
                Return oCatalogue.AddPresentation(presentationFileNameWPath, TypeLetter(Presentation.GetPresentationType(presentationFileNameWPath)), WorkbookText(presentationFileNameWPath), If(userKeywords, String.Empty))
            End Using
        End Function

        Public Function AddPresentationToGalleryDatabase(ByVal presentationFileNameWPath As String, ByVal targetDatabase As String) As Integer
            If Not File.Exists(presentationFileNameWPath) Then Return 0
            Using oCatalogue As New GalleryCatalogue(targetDatabase)
                ' This is the same as the overload above except that no keywords are passed.
                Return oCatalogue.AddPresentation(presentationFileNameWPath, TypeLetter(Presentation.GetPresentationType(presentationFileNameWPath)), WorkbookText(presentationFileNameWPath), Nothing)
            End Using
        End Function

        Public Sub DeletePresentationFromGalleryDatabase(ByVal presentationFileNameWPath As String)
            Using oCatalogue As New GalleryCatalogue(GalleryDatabase)
                ' The id is looked up under TYPE_WORKBOOK before it is deleted.
                oCatalogue.DeletePresentation(oCatalogue.PresentationId(presentationFileNameWPath, GalleryCatalogue.TYPE_WORKBOOK))
            End Using
        End Sub

        Public Function GetUserKeywordsFromDatabase(ByVal presentationId As Integer) As String
            Using oCatalogue As New GalleryCatalogue(GalleryDatabase)
                Return oCatalogue.GetKeywords(presentationId)
            End Using
        End Function

        Public Sub UpdateUserKeywordInDatabase(ByVal presentationId As Integer, ByVal userKeywords As String)
            Using oCatalogue As New GalleryCatalogue(GalleryDatabase)
                oCatalogue.SetKeywords(presentationId, userKeywords)
            End Using
        End Sub

        Public Function AddDIBookToGallery(ByVal bookFolder As String, ByVal galleryFolder As String) As Integer
            ' The path is trimmed of trailing slashes first, because Path.GetFileName of
            ' "C:\Books\Atlas\" is empty. For example, "C:\Books\Atlas\" with gallery "D:\Gallery"
            ' gives "D:\Gallery\Atlas".
            Return AddItem(Path.Combine(galleryFolder, Path.GetFileName(bookFolder.TrimEnd("\"c, "/"c))), GalleryCatalogue.TYPE_BOOK)
        End Function

        Public Function AddDIVideoToGallery(ByVal videoFileNameWPath As String, ByVal galleryFolder As String) As Integer
            ' For example, "C:\clips\intro.wmv" with gallery "D:\Gallery" gives
            ' "D:\Gallery\intro.wmv", which AddItem indexes as "intro".
            Return AddItem(Path.Combine(galleryFolder, Path.GetFileName(videoFileNameWPath)), GalleryCatalogue.TYPE_VIDEO)
        End Function

        ''' <summary>A book or video is indexed by its name.</summary>
        Private Function AddItem(ByVal itemPath As String, ByVal itemType As String) As Integer
            Using oCatalogue As New GalleryCatalogue(GalleryDatabase)
                ' The search text is only the item's name without extension, and no keywords are
                ' stored.
                Return oCatalogue.AddPresentation(itemPath, itemType, Path.GetFileNameWithoutExtension(itemPath), Nothing)
            End Using
        End Function

        Public Sub DeleteDiBookFromGalleryDatabase(ByVal bookFolder As String, ByVal galleryFolder As String)
            Using oCatalogue As New GalleryCatalogue(GalleryDatabase)
                ' The lookup uses bookFolder exactly as passed, with the book type letter.
                oCatalogue.DeletePresentation(oCatalogue.PresentationId(bookFolder, GalleryCatalogue.TYPE_BOOK))
            End Using
        End Sub

        Public Sub DeleteDiVideoFromGalleryDatabase(ByVal videoFileNameWPath As String, ByVal galleryFolder As String)
            Using oCatalogue As New GalleryCatalogue(GalleryDatabase)
                oCatalogue.DeletePresentation(oCatalogue.PresentationId(videoFileNameWPath, GalleryCatalogue.TYPE_VIDEO))
            End Using
        End Sub

        ''' <summary>Id of the catalogued presentation at that path; below 1 when it is not catalogued.</summary>
        Public Function GetPresNIdByPresPath(ByVal presentationFileNameWPath As String, ByVal presentationType As Presentation.PresentationType) As Integer
            Using oCatalogue As New GalleryCatalogue(GalleryDatabase)
                ' The type goes through TypeLetter, so any type other than Table, Graph or Map is
                ' looked up as a workbook.
                Return oCatalogue.PresentationId(presentationFileNameWPath, TypeLetter(presentationType))
            End Using
        End Function

        ''' <summary>A folder with "pages" and Default.html is a DI book, a video file a DI video, anything else a presentation.</summary>
        Public Function GetGalleryPresentationType(ByVal itemPath As String) As PresentationType
            ' The book test runs first, on a folder. The video test runs only for existing files,
            ' and anything else, including a path that does not exist, counts as a presentation.
            If Directory.Exists(Path.Combine(itemPath, "pages")) AndAlso File.Exists(Path.Combine(itemPath, "Default.html")) Then Return PresentationType.DIBook
            If File.Exists(itemPath) AndAlso New DIVideoSource(itemPath).ValiddiVideo Then Return PresentationType.DIVideo
            Return PresentationType.Presentation
        End Function

        ''' <summary>Marks the gallery as the one used last.</summary>
        Public Sub UpdateLastUsedGallery(ByVal galleryId As Integer)
            Using oCatalogue As New GalleryCatalogue(GalleryDatabase)
                ' One statement sets LastUsed to 1 on the matching gallery and 0 on every other,
                ' so at most one is marked. An id that matches no row clears them all.
                oCatalogue.Execute("UPDATE Gallery SET LastUsed = CASE WHEN GalleryFolderNId = @p0 THEN 1 ELSE 0 END", galleryId)
            End Using
        End Sub

        ''' <summary>
        ''' Dispose has nothing to release, since each method disposes the catalogue it opened.
        ''' </summary>
        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub

        Private Shared Function TypeLetter(ByVal presentationType As Presentation.PresentationType) As String
            Select Case presentationType
                Case Presentation.PresentationType.Table : Return GalleryCatalogue.TYPE_TABLE
                Case Presentation.PresentationType.Graph : Return GalleryCatalogue.TYPE_GRAPH
                Case Presentation.PresentationType.Map : Return GalleryCatalogue.TYPE_MAP
                ' Case Else takes every type not listed above.
                Case Else : Return GalleryCatalogue.TYPE_WORKBOOK
            End Select
        End Function

        ''' <summary>The text a workbook shows: its name and the text of its cells, the selection sheet left out.</summary>
        Private Shared Function WorkbookText(ByVal workbookFile As String) As String
            Dim oText As New Text.StringBuilder(Path.GetFileNameWithoutExtension(workbookFile))
            Dim oWorkbook As IWorkbook = Factory.GetWorkbook(workbookFile)
            ' The Finally block closes the workbook even when reading a sheet throws.
            Try
                For i As Integer = 0 To oWorkbook.Worksheets.Count - 1
                    Dim oSheet As IWorksheet = oWorkbook.Worksheets(i)
                    If String.Compare(oSheet.Name, SELECTION_SHEET, True) = 0 Then Continue For
                    ' The code handles the used range's value both as a 2-D array for many cells
                    ' and as a single value. Only strings are kept, so numbers, dates and booleans
                    ' never reach the search text.
                    Dim oValues As Object = oSheet.UsedRange.Value
                    If TypeOf oValues Is Object(,) Then
                        ' For Each walks the 2-D array row by row.
                        For Each oValue As Object In CType(oValues, Object(,))
                            If TypeOf oValue Is String Then oText.Append(" ").Append(oValue)
                        Next
                    ElseIf TypeOf oValues Is String Then
                        oText.Append(" ").Append(oValues)
                    End If
                Next
            Finally
                oWorkbook.Close()
            End Try
            ' Sheet texts are joined with single spaces after the file name; a workbook holding
            ' only the selection sheet yields just the name.
            Return oText.ToString()
        End Function

    End Class

End Namespace
