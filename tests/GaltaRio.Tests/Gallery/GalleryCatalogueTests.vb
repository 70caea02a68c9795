Imports System.IO
Imports GaltaRio.Lib.DI_LibBAL.UI.Presentations
Imports GaltaRio.Lib.DI_LibBAL.UI.Presentations.Gallery.Search.DBBuild
Imports GaltaRio.Lib.DI_LibBAL.UI.Presentations.Gallery.Search.Search
Imports Xunit

Namespace Gallery

    ''' <summary>
    ''' The gallery catalogue as the gallery and the wizards use it: GalleryDBBuild writes it,
    ''' GallerySearch lists and searches it (the XML frmGallery.PerformSearch reads).
    ''' </summary>
    Public Class GalleryCatalogueTests

        ''' <summary>
        ''' xUnit makes a new class instance for each test, so each test gets its own presentation
        ''' folder and catalogue file.
        ''' </summary>
        Private ReadOnly msFolder As String = SamplePresentation.NewFolder()
        Private ReadOnly msDatabase As String = Path.Combine(SamplePresentation.NewFolder(), "GalleryPresentation.mdb")

        ''' <summary>The names of the file rows of a search result; none when it has no tables.</summary>
        Private Function Found(ByVal text As String, ByVal condition As String, Optional ByVal type As GallerySearch.SearchType = GallerySearch.SearchType.FullSearch) As String()
            Dim dsResult As New DataSet()
            ' The search returns XML, which is read into a DataSet whose file table lists the
            ' hits; sorting the names makes the comparisons independent of result order.
            dsResult.ReadXml(New StringReader(New GallerySearch(msDatabase).StartGallerySearch(text, condition, type, -1)))
            If dsResult.Tables.Count = 0 Then Return New String() {}
            Return dsResult.Tables("file").Rows.Cast(Of DataRow)().Select(Function(r) CStr(r("name"))).OrderBy(Function(s) s).ToArray()
        End Function

        ''' <summary>
        ''' Catalogues two table presentations in the same catalogue; tests search their words and
        ''' keywords.
        ''' </summary>
        Private Function AddTwo() As GalleryDBBuild
            Dim oBuild As New GalleryDBBuild(msDatabase)
            oBuild.AddPresentationToGalleryDatabase(SamplePresentation.WriteTable(msFolder, "Net primary enrolment", 7, "2,3,4", 2), msDatabase)
            oBuild.AddPresentationToGalleryDatabase(SamplePresentation.WriteTable(msFolder, "Population", 1, "1,2", 3), msDatabase)
            Return oBuild
        End Function

        <Fact>
        Public Sub WordsMatchAnyAllOrAsPhraseAndTypeFilters()
            AddTwo()
            ' With an empty condition any one word is enough, so a word both tables contain lists
            ' both.
            Assert.Equal({"Net primary enrolment - Table", "Population - Table"}, Found("north", ""))
            Assert.Equal({"Net primary enrolment - Table", "Population - Table"}, Found("enrol galtaria", ""))
            ' With condition A every word must match, and only the enrolment table has both words.
            Assert.Equal({"Net primary enrolment - Table"}, Found("enrolment north", "A"))
            ' With condition X the quoted words must appear as a phrase in that order; the
            ' reversed phrase matches nothing.
            Assert.Equal({"Net primary enrolment - Table"}, Found("""ratio percent""", "X"))
            Assert.Empty(Found("""percent ratio""", "X"))
            ' Type filters: there is no graph, so the graph search is empty, while an empty text
            ' with the Table type lists both tables.
            Assert.Empty(Found("north", "", GallerySearch.SearchType.Graph))
            Assert.Equal(2, Found("", "", GallerySearch.SearchType.Table).Length)
        End Sub

        <Fact>
        Public Sub KeywordsAreSearchedAndReplaced()
            Dim oBuild As GalleryDBBuild = AddTwo()
            ' The catalogue ID is found from the file path and the presentation type.
            Dim iId As Integer = oBuild.GetPresNIdByPresPath(Path.Combine(msFolder, "Population - Table.xls"), Presentation.PresentationType.Table)
            oBuild.UpdateUserKeywordInDatabase(iId, "census, households")
            Assert.Equal({"Population - Table"}, Found("census", ""))
            ' Updating replaces the old keywords, so census no longer matches.
            oBuild.UpdateUserKeywordInDatabase(iId, "headcount")
            Assert.Empty(Found("census", ""))
            Assert.Equal("headcount", oBuild.GetUserKeywordsFromDatabase(iId))
        End Sub

        <Fact>
        Public Sub SavingAgainReindexesTheSameRecord()
            Dim oBuild As New GalleryDBBuild(msDatabase)
            Dim sFile As String = Path.Combine(msFolder, "Water - Table.xls")
            Dim dtData As New DataTable()
            dtData.Columns.Add("Indicator_Name")
            dtData.Columns.Add("Area_Name")
            dtData.Rows.Add("Safe water", "Lakeside")
            ' Cataloguing the same path again returns the same ID and rebuilds its words: the old
            ' area no longer matches, the new one does, and the count stays 1.
            Dim iId As Integer = oBuild.AddPresentationToGalleryDatabase(Presentation.PresentationType.Table, "", "", dtData, sFile)
            dtData.Rows(0)("Area_Name") = "Riverbend"
            Assert.Equal(iId, oBuild.AddPresentationToGalleryDatabase(Presentation.PresentationType.Table, "", "", dtData, sFile))
            Assert.Empty(Found("lakeside", ""))
            Assert.Equal({"Water - Table"}, Found("riverbend", ""))
            Assert.Equal(1, New GallerySearch(msDatabase).GetPresentaionCount(-1))
        End Sub

    End Class

End Namespace
