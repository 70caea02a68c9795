Imports System.IO
Imports System.Reflection
Imports GaltaRio.DI_UserInterface
Imports GaltaRio.Lib.DI_LibBAL.UI.Presentations.Gallery.Search.DBBuild
Imports GaltaRio.Lib.DI_LibBAL.UI.Presentations.Gallery.Search.Search
Imports GaltaRio.UC.DI_UCMessageBoxControl
Imports GaltaRio.UC.DI_UCThumbnailViewerControl
Imports GaltaRio.UC.DI_UCToolbarControl
Imports Xunit

Namespace Gallery

    ''' <summary>
    ''' The gallery window (frmGallery) after the program's start, on a gallery folder of its own
    ''' holding two saved tables, made the gallery used last. The window's private handlers are
    ''' run as its event wiring runs them; a message box it shows is answered as the user would.
    ''' </summary>
    Public Class GalleryFormTests
        Implements IDisposable

        ''' <summary>
        ''' The database path comes from the program's system folder, which is known only after
        ''' Program.Start. That is why it is assigned in the constructor and not inline.
        ''' </summary>
        Private ReadOnly msDatabase As String
        ''' <summary>
        ''' xUnit builds a new instance of the class for each test, so every test gets its own empty
        ''' gallery folder.
        ''' </summary>
        Private ReadOnly msFolder As String = SamplePresentation.NewFolder()
        Private ReadOnly msEnrolment As String
        Private ReadOnly msPopulation As String
        Private ReadOnly moGallery As frmGallery

        ''' <summary>
        ''' The order of setup matters. Program.Start runs first, because the paths and the open
        ''' connection come from the globals it sets. Then both tables are written and registered,
        ''' and the folder is marked as last used. Only after that is frmGallery created, so it
        ''' opens on this folder.
        ''' </summary>
        Public Sub New()
            Program.Start()
            msDatabase = Path.Combine([Global].gsFldrSystem, "GalleryPresentation.mdb")
            ' The enrolment table covers three areas and the population table two. The search
            ' tests depend on which areas each table holds.
            msEnrolment = WriteTable(msFolder, "Net primary enrolment", 7, "2,3,4", 2)
            msPopulation = WriteTable(msFolder, "Population", 1, "1,2", 3)
            Dim oBuild As New GalleryDBBuild(msDatabase)
            oBuild.AddPresentationToGalleryDatabase(msEnrolment, msDatabase)
            oBuild.AddPresentationToGalleryDatabase(msPopulation, msDatabase)
            oBuild.UpdateLastUsedGallery(GalleryId(msFolder))
            moGallery = New frmGallery()
        End Sub

        ''' <summary>
        ''' The form is closed only if it is still alive, because some tests close it themselves.
        ''' The global flags that single tests switch on are then reset, so the next test starts
        ''' with wizard mode and Excel display off.
        ''' </summary>
        Public Sub Dispose() Implements IDisposable.Dispose
            If Not moGallery.IsDisposed Then moGallery.Close()
            moGallery.Dispose()
            [Global].gbDIWizardMode = False
            [Global].goUserPreference.General.ShowExcel = False
        End Sub

        ''' <summary>A table saved from the database the program has open.</summary>
        Private Shared Function WriteTable(ByVal folder As String, ByVal indicator As String, ByVal iusNId As Integer, ByVal areaNIds As String, ByVal timePeriodNId As Integer) As String
            ' Tables are built on the connection the program has open, not on the sample database.
            ' This lets frmGallery's connection check match them.
            Return SamplePresentation.WriteTable([Global].goDIConnection.ConnectionStringParameters, folder, indicator, iusNId, areaNIds, timePeriodNId)
        End Function

        Private Function GalleryId(ByVal folder As String) As Integer
            ' The folder must already be registered as a gallery. Indexing the first match of an
            ' empty result throws. The id is read from the first column of the matching row.
            Return CInt(New GallerySearch(msDatabase).GetAllGalleryFromDB().Select("GalleryFolder = '" & folder & "'")(0)(0))
        End Function

        Private Function Run(ByVal name As String, ParamArray args() As Object) As Object
            ' Methods are matched by name and by argument count, so overloads with a different
            ' arity are told apart, and the first match wins. Exceptions thrown inside the method
            ' come back wrapped in a TargetInvocationException.
            Dim oMethod As MethodInfo = GetType(frmGallery).GetMethods(BindingFlags.Instance Or BindingFlags.NonPublic).First(Function(m) m.Name = name AndAlso m.GetParameters().Length = args.Length)
            Return oMethod.Invoke(moGallery, args)
        End Function

        Private Function Field(ByVal name As String) As Object
            ' The field is read by reflection; an unknown name makes GetField return Nothing, and
            ' the GetValue call then throws.
            Return GetType(frmGallery).GetField(name, BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(moGallery)
        End Function

        Private Function Open() As frmGallery
            ' DoEvents lets the form's Load and its queued messages run, so the tiles exist before
            ' anything is asserted.
            moGallery.Show()
            Application.DoEvents()
            Return moGallery
        End Function

        Private Function Tiles() As ThumbnailViewerControl()
            ' Tiles come in the panel's control order. The tests rely on index 0 being enrolment
            ' and index 1 being population, matching the text order asserted in the first test.
            Return moGallery.rtlPnlTiles.Controls.OfType(Of ThumbnailViewerControl)().ToArray()
        End Function

        ''' <summary>Answers each window of type T the action shows (as the user would) and gives how many it showed.</summary>
        Friend Shared Function Answer(Of T As Form)(ByVal reply As Action(Of T), ByVal action As Action) As Integer
            ' This counter is captured by the idle handler and is increased once for each visible
            ' window it answers.
            Dim iShown As Integer = 0
            ' Application.Idle also fires while a modal dialog's message loop waits for input. A
            ' window the action shows with ShowDialog is therefore found and answered from inside
            ' that loop, instead of blocking the test.
            Dim oIdle As EventHandler = Sub(s, e)
                                            ' ToArray takes a snapshot because reply may close a
                                            ' form, which would change OpenForms during the loop.
                                            ' A form that reply leaves open is counted again on
                                            ' every later idle.
                                            For Each oForm As T In Application.OpenForms.OfType(Of T)().Where(Function(f) f.Visible).ToArray()
                                                iShown += 1
                                                reply(oForm)
                                            Next
                                        End Sub
            AddHandler Application.Idle, oIdle
            Try
                action()
            Finally
                ' The handler is removed even when the action throws, so it cannot answer windows
                ' in later tests.
                RemoveHandler Application.Idle, oIdle
            End Try
            Return iShown
        End Function

        ''' <summary>Closes the message boxes the action shows (their OK) and gives how many it showed.</summary>
        Friend Shared Function AnswerMessages(ByVal action As Action) As Integer
            ' Closing the box stands in for pressing its OK button.
            Return Answer(Of MessageBoxForm)(Sub(f) f.Close(), action)
        End Function

        <Fact>
        Public Sub OpensTheLastUsedGalleryWithoutPresentationsGoneFromDisk()
            ' A third table is registered and then deleted from disk. Opening should show only the
            ' two remaining tiles and drop the record of the missing one, leaving a count of 2.
            Dim sGone As String = WriteTable(msFolder, "Infant mortality rate", 4, "2", 3)
            Call New GalleryDBBuild(msDatabase).AddPresentationToGalleryDatabase(sGone, msDatabase)
            File.Delete(sGone)
            Open()
            Assert.Equal({"Net primary enrolment - Table", "Population - Table"}, Tiles().Select(Function(t) t.ThumbnailText).ToArray())
            Assert.Equal(Path.GetFileName(msFolder), moGallery.lblGalleryText.Text)
            ' The label ends with shown/total; both tables are shown here, while the reload test
            ' expects " 0/2".
            Assert.EndsWith(" 2/2", moGallery.lblSearchResult.Text)
            Assert.Equal(2, New GallerySearch(msDatabase).GetPresentaionCount(GalleryId(msFolder)))
        End Sub

        <Fact>
        Public Sub SearchBoxAndAdvancedPanelNarrowTheTiles()
            Open()
            ' The plain search text keeps both tiles. The advanced all-words text then keeps only
            ' the population table, and the advanced panel hides once that search runs.
            moGallery.searchControl.SearchText = "south galtaria"
            Run("PerformSearch")
            Assert.Equal(2, Tiles().Length)
            Run("searchControl_AdvanceSearchClicked")
            Assert.True(moGallery.pnlAdvanced.Visible)
            moGallery.txtWithAllWords.Text = "north galtaria"
            moGallery.btnAdvSearch.PerformClick()
            Assert.Equal({"Population - Table"}, Tiles().Select(Function(t) t.ThumbnailText).ToArray())
            Assert.False(moGallery.pnlAdvanced.Visible)
        End Sub

        <Fact>
        Public Sub ChoosingAnotherGalleryShowsItsPresentationsAndIsRemembered()
            ' Registering a presentation from a second new folder adds that folder to the database
            ' as another gallery.
            Dim sOther As String = SamplePresentation.NewFolder()
            Call New GalleryDBBuild(msDatabase).AddPresentationToGalleryDatabase(WriteTable(sOther, "Infant mortality rate", 4, "2", 3), msDatabase)
            Open()
            ' Setting the combo's text is enough to switch galleries, with no button pressed. The
            ' database must then mark this gallery, and only this one, as last used.
            moGallery.cboGallery.Text = sOther
            Assert.Equal({"Infant mortality rate - Table"}, Tiles().Select(Function(t) t.ThumbnailText).ToArray())
            Assert.Equal(sOther, New GallerySearch(msDatabase).GetLastUsedGalleryLocation())
            Assert.Equal(1, New GallerySearch(msDatabase).GetAllGalleryFromDB().Select("LastUsed").Length)
        End Sub

        <Fact>
        Public Sub ReloadOfATypeTheGalleryLacksShowsNoPresentations()
            Open()
            ' The gallery holds only tables, so a Map reload empties the private dictionary and
            ' the panel, and the label shows 0 of 2.
            moGallery.ReloadPresentations(GallerySearch.SearchType.Map)
            Assert.Empty(CType(Field("GalleryPresentaions"), Dictionary(Of Integer, String)))
            Assert.Empty(Tiles())
            Assert.EndsWith(" 0/2", moGallery.lblSearchResult.Text)
        End Sub

        <Fact>
        Public Sub DetailsAndClassicViewsListTheResultsAndKeepTheChecks()
            Open()
            ' The check on tile 1 (population) must carry over to row 1 in details view and to
            ' node 1 in the classic tree. Classic view also loads that workbook into the
            ' spreadsheet control.
            Tiles()(1).ThumbnailSelected = True
            Run("DI5_ToolBar1_ButtonClicked", ButtonTypes.btnDetail)
            Assert.Equal({False, True}, moGallery.lsvDetails.Items.Cast(Of ListViewItem)().Select(Function(i) i.Checked).ToArray())
            Assert.Equal("Population - Table.xls", moGallery.lsvDetails.Items(1).Text)
            Run("DI5_ToolBar1_ButtonClicked", ButtonTypes.btnClassic)
            Assert.Equal(2, moGallery.trvFolders.Nodes.Count)
            Assert.True(moGallery.trvFolders.Nodes(1).Checked)
            Assert.Equal(msPopulation, moGallery.moSpreadSheet.ActiveWorkbook.FullName)
        End Sub

        <Fact>
        Public Sub DetailsViewGivesAnAfternoonSaveOnA24HourClock()
            ' An afternoon save time is set so the expected text tells a 24-hour clock apart from
            ' a 12-hour one: 14:05 must not become 02:05. The date is given day first.
            File.SetLastWriteTime(msPopulation, New DateTime(2020, 5, 4, 14, 5, 0))
            Open()
            Run("DI5_ToolBar1_ButtonClicked", ButtonTypes.btnDetail)
            Assert.Equal("04-05-2020 14:05", moGallery.lsvDetails.Items(1).SubItems(1).Text)
        End Sub

        <Fact>
        Public Sub GraphThumbnailHasTheConfiguredWidthAndHeight()
            ' A graph template is copied and a graph is generated on it. Its selection sheet is
            ' then embedded, so CreateThumbnail can read the file as a saved graph presentation.
            Dim sGraph As String = Path.Combine(msFolder, "Population - Graph.xls")
            File.Copy(Path.Combine(SamplePresentation.Adaptation, "Bin", "Stock", "Graph", "GraphNonExcelTemplate.xls"), sGraph)
            Dim oPreference As New GaltaRio.Lib.DI_LibBAL.UI.UserPreference.UserPreference(Path.Combine(SamplePresentation.Adaptation, "Language"))
            oPreference.UserSelection.ShowIUS = True
            oPreference.UserSelection.IndicatorNIds = "1"
            oPreference.UserSelection.AreaNIds = "2,3,4"
            oPreference.UserSelection.TimePeriodNIds = "1"
            Dim oGraph As New GaltaRio.Lib.DI_LibBAL.UI.Presentations.Graph.GraphPresentation(New GaltaRio.Lib.DI_LibBAL.UI.DataViewPage.DIDataView(oPreference, [Global].goDIConnection, [Global].goDIQueries, "", ""), [Global].goDIConnection, [Global].goDIQueries, oPreference, msFolder, GaltaRio.Lib.DI_LibBAL.UI.Presentations.Table.PresentationOutputType.ExcelSpreadsheet)
            oGraph.TablePresentation.XLSSheetIndex = 1
            oGraph.GenerateGraph(msFolder, Path.GetFileName(sGraph))
            GaltaRio.Lib.DI_LibBAL.UI.Presentations.Presentation.InsertSelectionSheet(oGraph, sGraph, GaltaRio.Lib.DI_LibBAL.UI.Presentations.Presentation.PresentationType.Graph)
            Open()
            ' CreateThumbnail returns True and writes a .jpg beside the workbook. The expected 160
            ' by 120 is the same size SamplePresentation uses for table thumbnails.
            Assert.True(CBool(Run("CreateThumbnail", sGraph, GaltaRio.Lib.DI_LibBAL.UI.Presentations.Presentation.PresentationType.Graph)))
            Using oThumbnail As Image = Image.FromFile(Path.ChangeExtension(sGraph, ".jpg"))
                Assert.Equal(New Size(160, 120), oThumbnail.Size)
            End Using
        End Sub

        <Fact>
        Public Sub TileOpensItsPreviewWhosePresentOpensTheViewer()
            Open()
            ' Clicking a tile opens a window titled "Preview". Its Present button opens
            ' frmGalleryOpenPresentation on that workbook, and closing the gallery must also close
            ' the preview.
            Run("ucThumbnailViewer_Click", Tiles()(0))
            Dim oPreview As Form = Application.OpenForms.Cast(Of Form)().First(Function(f) f.Text = "Preview")
            Assert.True(oPreview.Visible)
            Run("GalleryObjPreviewCtrl_ToolbarBtnClicked", msEnrolment, ButtonTypes.Present)
            Dim oViewer As frmGalleryOpenPresentation = Application.OpenForms.OfType(Of frmGalleryOpenPresentation)().Single()
            Assert.Equal(2, oViewer.trvFolders.Nodes.Count)
            Assert.Equal(msEnrolment, oViewer.moSpreadSheet.ActiveWorkbook.FullName)
            oViewer.Close()
            moGallery.Close()
            Assert.DoesNotContain(Application.OpenForms.Cast(Of Form)(), Function(f) f.Text = "Preview")
        End Sub

        <Fact>
        Public Sub PresentationOfTheOpenDatabaseGoesToItsEditorsAndDataView()
            Open()
            ' The enrolment table was written on the program's open connection, so the check
            ' passes. GenerateDataview then records the path, leaves the database-change flag off
            ' and hides the gallery.
            Assert.True(CBool(Run("CheckForPresentationConnection", msEnrolment)))
            Run("GenerateDataview", msEnrolment)
            Assert.True(moGallery.IsGenerateDataview)
            Assert.Equal(msEnrolment, moGallery.PresentationPath)
            Assert.False(moGallery.IsDatabaseChange)
            Assert.False(moGallery.Visible)
        End Sub

        <Fact>
        Public Sub EditOpensTheTableWizardOnTheSavedPresentation()
            ' The save-dialog preference is global and shared across tests. It is turned off for
            ' the edit and restored in Finally, even when an assert fails.
            Dim bAsk As Boolean = [Global].goUserPreference.General.ShowPresentationSaveDialog
            [Global].goUserPreference.General.ShowPresentationSaveDialog = False
            Open()
            Dim sReportName As String = Nothing
            ' The table wizard opens modally. This reply reads its private _ReportName field and
            ' then closes it, so that the edit call can return.
            Dim oClose As Action(Of frmTable1) = Sub(f)
                                                     sReportName = CStr(GetType(frmTable1).GetField("_ReportName", BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(f))
                                                     f.Close()
                                                 End Sub
            Try
                Assert.Equal(1, Answer(oClose, Sub() Run("OpenPresentaionForEdit", msEnrolment)))
            Finally
                [Global].goUserPreference.General.ShowPresentationSaveDialog = bAsk
            End Try
            ' The report should be an .xml file named after the workbook under Stock\Temp and
            ' holding a serialized TablePresentation. The gallery becomes visible again once the
            ' wizard closes.
            Assert.Equal(Path.Combine([Global].gsFldrStock, "Temp\Net primary enrolment - Table.xml"), sReportName)
            Assert.Contains("<TablePresentation", File.ReadAllText(sReportName))
            Assert.True(moGallery.Visible)
        End Sub

        <Fact>
        Public Sub ReplicateRewritesThePresentationForTheChosenPeriod()
            Open()
            Dim iMessages As Integer = -1
            ' The value -1 is only replaced when the reply runs, so a final 0 shows that the save
            ' ran and raised no message.
            Dim oChoose As Action(Of frmPresentationRefresh) = Sub(f)
                                                                   f.cmbYearFrom.SelectedIndex = f.cmbYearFrom.FindStringExact("2000")
                                                                   f.cmbYearTo.SelectedIndex = f.cmbYearTo.FindStringExact("2000")
                                                                   iMessages = AnswerMessages(Sub() f.btnSave.PerformClick())
                                                               End Sub
            Assert.Equal(1, Answer(oChoose, Sub() Run("ReplicatePresentation", msPopulation)))
            Assert.Equal(0, iMessages)
            ' The rewritten workbook's serialized presentation must now hold time period NId "1".
            ' The gallery must still list a single population record under the same file name, not
            ' a second one.
            Dim oSaved As GaltaRio.Lib.DI_LibBAL.UI.Presentations.Table.TablePresentation = GaltaRio.Lib.DI_LibBAL.UI.Presentations.Table.TablePresentation.LoadFromSerializeText(GaltaRio.Lib.DI_LibBAL.UI.Presentations.Presentation.GetSerializedPresentationText(msPopulation, GaltaRio.Lib.DI_LibBAL.UI.Presentations.Presentation.PresentationType.Table))
            Assert.Equal("1", oSaved.UserPreference.UserSelection.TimePeriodNIds)
            Assert.Equal({"Population - Table"}, New GallerySearch(msDatabase).GetAllPresentaions().Select("gallery = '" & msFolder & "' AND file LIKE 'Pop*'").Select(Function(r) CStr(r("file"))).ToArray())
        End Sub

        <Fact>
        Public Sub IndicatorPickerGivesTheChosenIndicatorUnitSubgroups()
            Using oPicker As New frmGalleryIndicatorRefresh()
                ' The connection, the queries and the workbook path are all set before Show,
                ' because the picker fills its tree when it is shown.
                oPicker.DbConnection = [Global].goDIConnection
                oPicker.DbQuery = [Global].goDIQueries
                oPicker.FileNameWithPath = msPopulation
                oPicker.Show()
                ' Clearing first leaves NId 4 as the only selection. The result is keyed by 4, and
                ' its text starts with the indicator name followed by "_{#}_".
                oPicker.trvIndicatorSelectionControl.SelectedNIds.Clear()
                oPicker.trvIndicatorSelectionControl.SelectedNIds.Add("4")
                oPicker.btnOk.PerformClick()
                Assert.Equal({4}, oPicker.SelectedIndicator.Keys.ToArray())
                Assert.StartsWith("Infant mortality rate_{#}_", oPicker.SelectedIndicator(4))
            End Using
        End Sub

        <Fact>
        Public Sub DeleteRemovesWorkbookThumbnailAndRecord()
            Open()
            ' Deleting must remove the workbook, its .jpg thumbnail and its database record, so
            ' the gallery count drops from 2 to 1.
            Run("DeleteIndividualPres", msPopulation)
            Assert.False(File.Exists(msPopulation))
            Assert.False(File.Exists(Path.ChangeExtension(msPopulation, ".jpg")))
            Assert.Equal(1, New GallerySearch(msDatabase).GetPresentaionCount(GalleryId(msFolder)))
        End Sub

        <Fact>
        Public Sub SaveAsCopiesWorkbookPictureAndKeywordsUnderTheTypedName()
            Dim oBuild As New GalleryDBBuild(msDatabase)
            ' Population gets a keyword so the test can check that the copy inherits it.
            oBuild.UpdateUserKeywordInDatabase(oBuild.GetPresNIdByPresPath(msPopulation, GaltaRio.Lib.DI_LibBAL.UI.Presentations.Presentation.PresentationType.Table), "census")
            Open()
            Dim oSave As Action(Of Form) = Sub(f)
                                               ' Answer passes every visible form to this reply, so
                                               ' forms other than "Save As" are skipped. The
                                               ' editable (DropDown) combo is the file-name box,
                                               ' and AcceptButton stands in for Save.
                                               If f.Text <> "Save As" Then Return
                                               Controls(f).OfType(Of ComboBox)().First(Function(c) c.DropDownStyle = ComboBoxStyle.DropDown).Text = Path.Combine(msFolder, "Headcount.xls")
                                               f.AcceptButton.PerformClick()
                                           End Sub
            Answer(oSave, Sub() Run("SavePresWithDiffName", msPopulation))
            ' "Headcount.xls" was typed, but the copy is expected as "Headcount Table.xls", with
            ' the presentation type appended to the name.
            Dim sCopy As String = Path.Combine(msFolder, "Headcount Table.xls")
            Assert.True(File.Exists(Path.ChangeExtension(sCopy, ".jpg")))
            Assert.Equal("census", oBuild.GetUserKeywordsFromDatabase(oBuild.GetPresNIdByPresPath(sCopy, GaltaRio.Lib.DI_LibBAL.UI.Presentations.Presentation.PresentationType.Table)))
        End Sub

        Private Shared Function Controls(ByVal parent As Control) As IEnumerable(Of Control)
            ' All descendants are flattened recursively, depth first, with each parent listed
            ' before its children.
            Return parent.Controls.Cast(Of Control)().SelectMany(Function(c) {c}.Concat(Controls(c)))
        End Function

        <Fact>
        Public Sub ImportCopiesAValidWorkbookWithItsTypeAndRegistersIt()
            Dim sSource As String = Path.Combine(SamplePresentation.NewFolder(), "Enrolment 2005.xls")
            File.Copy(msEnrolment, sSource)
            Dim sInvalid As String = Path.Combine(SamplePresentation.NewFolder(), "Notes.xls")
            ' An empty workbook, saved in the Excel 97-2003 format, has no presentation content,
            ' so the import check should reject it.
            Dim oBook As SpreadsheetGear.IWorkbook = SpreadsheetGear.Factory.GetWorkbook()
            oBook.SaveAs(sInvalid, SpreadsheetGear.FileFormat.Excel8)
            Open()
            Assert.False(CBool(Run("ValidPresentaionForImport", sInvalid)))
            Assert.True(CBool(Run("ValidPresentaionForImport", sSource)))
            ' The copy gets the type appended: "Enrolment 2005.xls" becomes "Enrolment 2005
            ' Table.xls", with its thumbnail. Registering it raises the folder's count from 2 to
            ' 3.
            Dim sImported As String = CStr(Run("GetPresIntoGalleryFolder", sSource, GaltaRio.Lib.DI_LibBAL.UI.Presentations.Presentation.PresentationType.Table, msFolder, True))
            Assert.Equal(Path.Combine(msFolder, "Enrolment 2005 Table.xls"), sImported)
            Assert.True(File.Exists(Path.ChangeExtension(sImported, ".jpg")))
            Run("AddPresentaionToGalleryDB", 0, sImported, msDatabase)
            Assert.Equal(3, New GallerySearch(msDatabase).GetPresentaionCount(GalleryId(msFolder)))
        End Sub

        <Fact>
        Public Sub SidebarGetsACopyOfTheTable()
            Open()
            Dim sCopy As String = Path.Combine([Global].gsFldrSidebar, "Table", Path.GetFileName(msEnrolment))
            ' The sidebar folder is a shared program folder, not a temp one, so a copy left by an
            ' earlier run is removed first.
            If File.Exists(sCopy) Then File.Delete(sCopy)
            ' Exactly one message box is expected while the table is moved to the sidebar.
            Assert.Equal(1, AnswerMessages(Sub() Run("MoveSelectedPresToSideBar", New ArrayList({msEnrolment}))))
            Assert.True(File.Exists(sCopy))
        End Sub

        <Fact>
        Public Sub PublishCopiesWorkbookRecordPictureAndLibraries()
            Dim sSite As String = SamplePresentation.NewFolder()
            Open()
            ' The site gets Bin, Presentations and Data\GallerySearch.mdb. The test expects
            ' GaltaRio.dll, the workbook, one record and a 1.gif thumbnail.
            Run("GetRequiredDLLintoPublishFldr", Application.StartupPath, Path.Combine(sSite, "Bin"))
            Run("PublishPresentaionsToGallery", msEnrolment, Path.Combine(sSite, "Presentations"), Path.Combine(sSite, "Data", "GallerySearch.mdb"))
            Assert.True(File.Exists(Path.Combine(sSite, "Bin", "GaltaRio.dll")))
            Assert.True(File.Exists(Path.Combine(sSite, "Presentations", Path.GetFileName(msEnrolment))))
            Assert.Equal(1, New GallerySearch(Path.Combine(sSite, "Data", "GallerySearch.mdb")).GetPresentaionCount(-1))
            Assert.True(File.Exists(Path.Combine(sSite, "Presentations", "Thumbnails", "1.gif")))
        End Sub

        <Fact>
        Public Sub WizardModeListsEveryGalleryForItsKeyword()
            ' The gallery database sits in the shared system folder. A random keyword therefore
            ' makes sure only this test's presentation matches.
            Dim sKeyword As String = "w" & Guid.NewGuid().ToString("N")
            Dim oBuild As New GalleryDBBuild(msDatabase)
            oBuild.UpdateUserKeywordInDatabase(oBuild.GetPresNIdByPresPath(msPopulation, GaltaRio.Lib.DI_LibBAL.UI.Presentations.Presentation.PresentationType.Table), sKeyword)
            ' Wizard mode is set before SetGalleryForDiWizard and before the form opens. Dispose
            ' turns it off again.
            [Global].gbDIWizardMode = True
            moGallery.SetGalleryForDiWizard(sKeyword)
            Open()
            ' In wizard mode the last-used gallery id is -1 and the search box is empty. The
            ' gallery's dictionary holds only the presentation with the keyword.
            Assert.Equal(-1, CInt(Field("LastUsedGalleryId")))
            Assert.Equal({msPopulation}, CType(Field("GalleryPresentaions"), Dictionary(Of Integer, String)).Values.ToArray())
            Assert.Equal("", moGallery.searchControl.SearchText)
        End Sub

        <Fact>
        Public Sub FolderIconIsScaledIntoTheGalleryFolder()
            Dim sPicture As String = Path.Combine(SamplePresentation.NewFolder(), "icon.jpg")
            ' The 400 by 200 picture should become a 100 by 50 icon, keeping its 2:1 ratio, saved
            ' as diglicon.jpg in the gallery folder.
            Using oPicture As New Bitmap(400, 200)
                oPicture.Save(sPicture, Imaging.ImageFormat.Jpeg)
            End Using
            Open()
            Run("SaveImageUsingAspectRatio", msFolder, sPicture)
            Using oIcon As Image = Image.FromFile(Path.Combine(msFolder, "diglicon.jpg"))
                Assert.Equal(New Size(100, 50), oIcon.Size)
            End Using
        End Sub

        <Fact>
        Public Sub CopyToPowerPointPastesASlidePerCheckedTable()
            ' ShowExcel is switched on only for this test; Dispose turns it off again.
            [Global].goUserPreference.General.ShowExcel = True
            Dim sShow As String = Path.Combine(SamplePresentation.NewFolder(), "Tables.ppt")
            Open()
            For Each oTile As ThumbnailViewerControl In Tiles()
                oTile.ThumbnailSelected = True
            Next
            ' The reply drives the PowerPoint target dialog to a new file by invoking its private
            ' OK handler, as the dialog tests do.
            Dim oChoose As Action(Of frmGalleryPPTOption) = Sub(f)
                                                                f.txtPPTName.Text = sShow
                                                                f.rbNew.Checked = True
                                                                GetType(frmGalleryPPTOption).GetMethod("btnOk_Click", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(f, {Nothing, Nothing})
                                                            End Sub
            Assert.Equal(1, Answer(oChoose, Sub() Run("GalleryCopyToPPt")))
            ' The result is opened through PowerPoint interop. It should hold two slides, one for
            ' each checked table.
            Dim oCheck As New Microsoft.Office.Interop.PowerPoint.Application()
            Assert.Equal(2, oCheck.Presentations.Open(sShow).Slides.Count)
        End Sub

    End Class

End Namespace
