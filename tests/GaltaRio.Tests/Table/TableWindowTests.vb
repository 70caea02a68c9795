Imports System.IO
Imports System.Reflection
Imports GaltaRio.DI_UserInterface
Imports GaltaRio.Lib.DI_LibBAL.UI.Presentations
Imports GaltaRio.Lib.DI_LibBAL.UI.Presentations.Table
Imports GaltaRio.UC.DI_UCToolbarControl
Imports Xunit

Namespace Table

    ''' <summary>
    ''' The table window (frmTable1) as the data page's table preview opens it after the program's
    ''' start, on Population (IUS 1) of Galtaria and its three regions in 2000 and 2010; the
    ''' window's handlers are run as their event wiring runs them, then the window is closed.
    ''' The settings dialog and the appearance editor as the main window and the data view's
    ''' format dialog open them.
    ''' </summary>
    Public Class TableWindowTests
        Implements IDisposable

        Private ReadOnly mbAsk As Boolean
        ''' <summary>
        ''' Each test class instance gets its own folder under the temp path, named with a GUID in
        ''' "N" format (32 hex digits, no hyphens), so files saved by different tests never collide.
        ''' </summary>
        Private ReadOnly msFolder As String = Path.Combine(Path.GetTempPath(), "TableWindow" & Guid.NewGuid().ToString("N"))

        ''' <summary>
        ''' Runs once before each test: it starts the program, remembers the save-prompt preference
        ''' and turns it off, and creates the test's folder.
        ''' </summary>
        Public Sub New()
            ' The program is started before anything else, because every following line and test
            ' works through [Global] and its user preference.
            Program.Start()
            mbAsk = [Global].goUserPreference.General.ShowPresentationSaveDialog
            ' With the prompt off, closing the table window at the end of OpenTable does not stop
            ' on a save question. ClosingAsksToSaveAndKeepsTheTableForTheNextOpening turns the
            ' prompt back on for itself.
            [Global].goUserPreference.General.ShowPresentationSaveDialog = False
            Directory.CreateDirectory(msFolder)
        End Sub

        ''' <summary>
        ''' Puts back the save-prompt value captured in the constructor, so a test that changes it
        ''' does not leak into the next one.
        ''' </summary>
        Public Sub Dispose() Implements IDisposable.Dispose
            [Global].goUserPreference.General.ShowPresentationSaveDialog = mbAsk
        End Sub

        ''' <summary>Clicks the data page's table preview and runs check on the table window it shows, then closes the window.</summary>
        Private Shared Sub OpenTable(ByVal check As Action(Of frmTable1))
            ' Selects indicator 1 with IUS shown, areas 1 to 4 and periods 1 and 3 (2000 and
            ' 2010), and flags the selection as changed before the data page is shown.
            With [Global].goUserPreference.UserSelection
                .ShowIUS = True
                .IndicatorNIds = "1"
                .AreaNIds = "1,2,3,4"
                .TimePeriodNIds = "1,3"
                .UserSelectionChanged = True
            End With
            ' The data page is shown first and then fetched from the main window's MDI children,
            ' so the preview click goes to the page that is actually open.
            [Global].goFrmMain.ShowRequiredPage("frmData")
            Dim oPage As frmData = [Global].GetfrmDataFromMdiChildForm()
            ' Failures inside the callback are caught rather than thrown there, so the window is
            ' still closed. They are then rethrown on the test's own path after Answer returns.
            Dim oError As Exception = Nothing
            Dim bShown As Boolean = False
            ' Answer gets the frmTable1 that the preview click in its second argument brings up.
            ' bShown keeps check to the first window only, because a test's own nested frmTable1
            ' popup must not run check again.
            Gallery.GalleryFormTests.Answer(Of frmTable1)(Sub(f)
                                                               If bShown Then Return
                                                               bShown = True
                                                               Try
                                                                   check(f)
                                                               Catch ex As Exception
                                                                   oError = ex
                                                               End Try
                                                               ' A check that already closed the window, as the
                                                               ' wizard Finish does, is not closed a second time.
                                                               If f.Visible Then f.Close()
                                                           End Sub,
                                                       Sub() Run(oPage, "TablePreviewControl_Clicked", oPage.TablePreviewControl))
            ' Fails the test if the click never produced a table window.
            Assert.True(bShown)
            ' ExceptionDispatchInfo rethrows the captured exception with its original stack trace,
            ' so the failing assertion inside check is what gets reported.
            If oError IsNot Nothing Then Runtime.ExceptionServices.ExceptionDispatchInfo.Capture(oError).Throw()
        End Sub

        ''' <summary>
        ''' Calls an instance method, public or not, by name with the given arguments, so that
        ''' private handlers run as their event wiring would run them. An unknown name leaves
        ''' GetMethod returning Nothing and fails on Invoke. An exception inside the handler arrives
        ''' wrapped in a TargetInvocationException.
        ''' </summary>
        Private Shared Function Run(ByVal form As Form, ByVal name As String, ParamArray args() As Object) As Object
            Return form.GetType().GetMethod(name, BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public).Invoke(form, args)
        End Function

        ''' <summary>The text of a cell of the table shown in the window.</summary>
        Private Shared Function Cell(ByVal form As frmTable1, ByVal row As Integer, ByVal column As Integer) As String
            ' Rows and columns are zero-based cells of the first worksheet. The invariant culture
            ' keeps numbers as "3000000" whatever the thread culture is, and an empty cell gives
            ' "".
            Return Convert.ToString(form.moSpreadsheet.ActiveWorkbook.Worksheets(0).Cells(row, column).Value, Globalization.CultureInfo.InvariantCulture)
        End Function

        ''' <summary>
        ''' Finds the first of rows 0 to 19 whose area-name column (3) holds the area. First throws
        ''' if no such row exists, which fails the test.
        ''' </summary>
        Private Shared Function RowOf(ByVal form As frmTable1, ByVal area As String) As Integer
            Return Enumerable.Range(0, 20).First(Function(r) Cell(form, r, 3) = area)
        End Function

        <Fact>
        Public Sub TablePreviewOpensThePivotOfTheSelection()
            OpenTable(Sub(f)
                          ' Row 3 is the period header: 2000 in column 4 and 2010 in column 5,
                          ' matching periods 1 and 3.
                          Assert.Equal({"2000", "2010"}, {Cell(f, 3, 4), Cell(f, 3, 5)})
                          Dim iRow As Integer = RowOf(f, "Galtaria")
                          ' Galtaria's row carries the indicator in column 0, the subgroup in
                          ' column 2 and one value per period.
                          Assert.Equal({"Population", "Total", "3000000", "3479999"}, {Cell(f, iRow, 0), Cell(f, iRow, 2), Cell(f, iRow, 4), Cell(f, iRow, 5)})
                          ' The data table has one row more than the four selected areas, 1, 2, 3
                          ' and 4.
                          Assert.Equal(4, f.TablePresentation.TableXLS.Rows.Count - 1)
                      End Sub)
        End Sub

        <Fact>
        Public Sub WizardFinishSavesTheTableWithItsSelectionIntoTheGallery()
            OpenTable(Sub(f)
                          f.NvBar.diprop_SelectedItem = "7"
                          ' Gallery location and file name decide the saved names: "Table window"
                          ' becomes "Table window - Table.xls" plus a .jpg thumbnail, as checked
                          ' below.
                          f.txtGalleryLocation.Text = msFolder
                          f.txtFileName.Text = "Table window"
                          f.DI5_NavigationBar1_DINav_Finish_Clicked()
                          Assert.Equal(DialogResult.OK, f.DialogResult)
                      End Sub)
            Dim sFile As String = Path.Combine(msFolder, "Table window - Table.xls")
            ' The presentation is read back from the text stored inside the saved workbook. Its
            ' areas must be the selection set in OpenTable.
            Assert.Equal("1,2,3,4", TablePresentation.LoadFromSerializeText(Presentation.GetSerializedPresentationText(sFile, Presentation.PresentationType.Table)).UserPreference.UserSelection.AreaNIds)
            Assert.True(File.Exists(Path.Combine(msFolder, "Table window - Table.jpg")))
            Dim oBook As SpreadsheetGear.IWorkbook = SpreadsheetGear.Factory.GetWorkbook(sFile)
            ' The gallery's import takes a table only with its data sheet after the table.
            Assert.Equal({"Table", "Data", "Selections"}, Enumerable.Range(0, oBook.Worksheets.Count).Select(Function(i) oBook.Worksheets(i).Name).ToArray())
        End Sub

        <Fact>
        Public Sub SavedTableKeepsItsSelectionWhenAnImageIsExported()
            Dim sFile As String = Path.Combine(msFolder, "Table window - Table.xls")
            Dim sImage As String = Path.Combine(msFolder, "Table window.png")
            OpenTable(Sub(f)
                          ' Save As with the gallery type, then with the PNG type (frmTable1.PageSetupAndSave.vb OpenSaveDialogue).
                          Assert.True(CBool(Run(f, "SavePresentation", sFile, True)))
                          ' The PNG is drawn from the workbook's current file, 160 by 120, as the
                          ' Save As dialog's PNG choice does.
                          Run(f, "CreateThumbnail", f.moSpreadsheet.ActiveWorkbook.FullName, sImage, Drawing.Imaging.ImageFormat.Png, New Size(160, 120))
                      End Sub)
            Assert.True(File.Exists(sImage))
            ' The image export must not disturb the selection already stored in the saved table.
            Assert.Equal("1", TablePresentation.LoadFromSerializeText(Presentation.GetSerializedPresentationText(sFile, Presentation.PresentationType.Table)).UserPreference.UserSelection.IndicatorNIds)
        End Sub

        <Fact>
        Public Sub ThemeBoxColoursEachValueByItsLegend()
            OpenTable(Sub(f)
                          ' Checking the box colours the cells and gives one legend label per
                          ' theme legend in the panel.
                          f.chkThemeApplyColor.Checked = True
                          Dim oLegends = f.TablePresentation.Themes(0).Legends
                          Assert.Equal(oLegends.Count, f.pnlThemeLegends.Controls.OfType(Of Label)().Count())
                          ' Galtaria's 3000000 is the highest value of 2000 but lower than its 3479999 of 2010.
                          Dim iRow As Integer = RowOf(f, "Galtaria")
                          ' Colours are compared through ToArgb because Color equality also
                          ' compares names, and a named colour would not equal the same ARGB
                          ' value.
                          Assert.Equal(oLegends(oLegends.Count - 1).Color.ToArgb(), f.moSpreadsheet.ActiveWorkbook.Worksheets(0).Cells(iRow, 5).Interior.Color.ToArgb())
                          Assert.NotEqual(oLegends(0).Color.ToArgb(), f.moSpreadsheet.ActiveWorkbook.Worksheets(0).Cells(iRow, 4).Interior.Color.ToArgb())
                      End Sub)
        End Sub

        <Fact>
        Public Sub SortBoxOrderIconTurnsTheAreasToDescending()
            OpenTable(Sub(f)
                          ' Rows 4 to 7 of the area column hold the four areas under the header
                          ' rows.
                          Dim oAreas As Func(Of String()) = Function() Enumerable.Range(4, 4).Select(Function(r) Cell(f, r, 3)).ToArray()
                          Dim sAscending As String() = oAreas()
                          ' The sort list item for the area name must be checked, that is, already
                          ' a sort field, for its order icon to apply.
                          Dim oItem As ListViewItem = f.lvwSort.Items.Cast(Of ListViewItem)().First(Function(i) i.Checked AndAlso i.Tag.ToString() = "Area_Name")
                          oItem.Selected = True
                          ' A click on the item's order icon (x 24 to 35).
                          Run(f, "SetElementSortOrder", 0, 30)
                          ' Assert.Equal compares the two sequences item by item, so the areas
                          ' must appear in exactly the reverse order.
                          Assert.Equal(sAscending.Reverse(), oAreas())
                          ' The sort field at the item's list index must now be descending, so
                          ' list view items and Fields.Sort share their order.
                          Assert.Equal(Common.TableGraph.OrderType.Descending, f.TablePresentation.Fields.Sort(oItem.Index).SortType)
                      End Sub)
        End Sub

        <Fact>
        Public Sub SortBoxMoveDownKeepsTheLastSortFieldAboveTheUnsortedOnes()
            OpenTable(Sub(f)
                          ' The checked sort fields come first in the list view. The test needs at
                          ' least one unsorted item below the last sort field, so Move Down has
                          ' somewhere to go.
                          Dim iLast As Integer = f.TablePresentation.Fields.Sort.Count - 1
                          Dim sLast As String = f.TablePresentation.Fields.Sort(iLast).FieldID
                          Assert.True(f.lvwSort.Items.Count > iLast + 1)
                          f.lvwSort.Items(iLast).Selected = True
                          Run(f, "btnSortDown_Click", f, EventArgs.Empty)
                          ' After Move Down the first iLast + 1 items still follow Fields.Sort.
                          ' The last sort field stays checked in its place instead of dropping
                          ' below an unsorted field.
                          Assert.Equal(f.TablePresentation.Fields.Sort.Select(Function(s) s.FieldID).ToArray(), f.lvwSort.Items.Cast(Of ListViewItem)().Take(iLast + 1).Select(Function(i) i.Tag.ToString()).ToArray())
                          Assert.True(f.lvwSort.Items(iLast).Checked)
                          Assert.Equal(sLast, f.lvwSort.Items(iLast).Tag.ToString())
                      End Sub)
        End Sub

        <Fact>
        Public Sub RowsAndColumnsPopupAddsAColumnFieldToTheTable()
            OpenTable(Sub(f)
                          Dim bDone As Boolean = False
                          ' The rows-and-columns popup is itself a frmTable1, so the window under
                          ' test is skipped and bDone runs the popup's steps only once.
                          Gallery.GalleryFormTests.Answer(Of frmTable1)(Sub(p)
                                                                             If p Is f OrElse bDone Then Return
                                                                             bDone = True
                                                                             p.lstAvl.Items.Cast(Of ListViewItem)().First(Function(i) i.Tag.ToString() = "Area_ID").Selected = True
                                                                             ' The handler is given the column button as sender,
                                                                             ' so Area_ID goes to the columns. The header
                                                                             ' assertions below depend on this.
                                                                             Run(p, "btnStep1MoveToRows_Click", p.Controls.Find("btnStep1MoveToColumn", True)(0), EventArgs.Empty)
                                                                             Run(p, "btnOk_Click", p, EventArgs.Empty)
                                                                         End Sub, Sub() Run(f, "xptbsRowsColumns_Click", f, EventArgs.Empty))
                          Assert.True(bDone)
                          ' Two header rows now: the periods, and under each the area IDs.
                          Assert.Equal({"2000", "GAL", "2000", "GAL001"}, {Cell(f, 3, 4), Cell(f, 4, 4), Cell(f, 3, 5), Cell(f, 4, 5)})
                      End Sub)
        End Sub

        <Fact>
        Public Sub SuppressDuplicateRowsButtonBlanksTheRepeatedLabels()
            OpenTable(Sub(f)
                          ' Presses the toolbar's suppress-duplicates button, whose enum member is
                          ' spelled SuppresDuplicateRows.
                          Run(f, "DI5_ToolBar1_ButtonClicked", ButtonTypes.SuppresDuplicateRows)
                          ' Row 4 is the first data row and keeps its labels. Row 5 repeats
                          ' indicator, unit and subgroup, so those are blanked, while its area
                          ' name in column 3 stays.
                          Assert.Equal("Population", Cell(f, 4, 0))
                          Assert.Equal({"", "", ""}, {Cell(f, 5, 0), Cell(f, 5, 1), Cell(f, 5, 2)})
                          Assert.NotEqual("", Cell(f, 5, 3))
                      End Sub)
        End Sub

        <Fact>
        Public Sub SaveToSidebarCopiesTheShownTable()
            Dim sSidebar As String = Path.Combine([Global].gsFldrSidebar, "Table")
            ' Going back one second tolerates the file system's timestamp resolution. Single then
            ' demands exactly one Population*.xls written during this test, after one confirmation
            ' message.
            Dim dStart As Date = Date.Now.AddSeconds(-1)
            OpenTable(Sub(f) Assert.Equal(1, Gallery.GalleryFormTests.AnswerMessages(Sub() Run(f, "lnlSaveToSidebar_LinkClicked", f, New LinkLabelLinkClickedEventArgs(Nothing)))))
            Dim sCopy As String = Directory.GetFiles(sSidebar, "Population*.xls").Single(Function(s) File.GetLastWriteTime(s) >= dStart)
            Assert.Contains("<TablePresentation", Presentation.GetSerializedPresentationText(sCopy, Presentation.PresentationType.Table))
            ' Removes the copy so the sidebar folder is left as the test found it.
            File.Delete(sCopy)
        End Sub

        <Fact>
        Public Sub SaveToSidebarShowsACopyThatFailsAndGivesBackTheCulture()
            Dim sSidebar As String = Path.Combine([Global].gsFldrSidebar, "Table")
            Directory.CreateDirectory(sSidebar)
            Dim sHeld As String = Path.Combine(sSidebar, "Table.xls")
            ' An empty Table.xls is opened with FileShare.None, so the sidebar copy to that name
            ' cannot be written and the message shown is the failure one.
            File.WriteAllText(sHeld, "")
            Dim sCulture As String = Threading.Thread.CurrentThread.CurrentCulture.Name
            Try
                Using oHeld As New FileStream(sHeld, FileMode.Open, FileAccess.ReadWrite, FileShare.None)
                    OpenTable(Sub(f)
                                  ' A table with no title goes to the sidebar as "Table.xls".
                                  f.TablePresentation.Title = String.Empty
                                  Assert.Equal(1, Gallery.GalleryFormTests.AnswerMessages(Sub() Run(f, "lnlSaveToSidebar_LinkClicked", f, New LinkLabelLinkClickedEventArgs(Nothing))))
                                  ' Even after the failed copy, the thread's culture must be the
                                  ' one from before the save.
                                  Assert.Equal(sCulture, Threading.Thread.CurrentThread.CurrentCulture.Name)
                              End Sub)
                End Using
            Finally
                ' Runs after Using has released the file handle; while the file is held with
                ' FileShare.None it could not be deleted.
                File.Delete(sHeld)
            End Try
        End Sub

        <Fact>
        Public Sub ReportRunShowsTheTableOfTheReport()
            Dim sReport As String = Path.Combine(msFolder, "Mortality by area.xml")
            Reports.Report.WriteStandardReport(sReport, "1", "1,2")
            ' A workbook left in the cache by an earlier table, whose window is closed.
            [Global].gbPresentationOpen = False
            Directory.CreateDirectory(Path.Combine([Global].gsFldrStock, "Temp", "Cache"))
            ' Excel8 writes the .xls format the cache file name implies.
            SpreadsheetGear.Factory.GetWorkbook().SaveAs(Path.Combine([Global].gsFldrStock, "Temp", "Cache", "Table.xls"), SpreadsheetGear.FileFormat.Excel8)
            Dim oError As Exception = Nothing
            ' As the reports window runs a standard report after its settings (frmReports.StandardReports.vb).
            Using oViewer As New frmTable1()
                oViewer.WizardMode = Presentation.WizardMode.Presentation
                oViewer.DbConnection = [Global].goDIConnection
                oViewer.DbQuery = [Global].goDIQueries
                oViewer.DbUserPreference = TablePresentation.Load(sReport).UserPreference
                oViewer.ReportName = sReport
                oViewer.PresentationPath = msFolder
                ' The viewer is set up the way the reports window sets it up, and ShowDialog only
                ' returns once the callback closes it.
                oViewer.ReportSelectionType = frmTable1.SelectionReportType.DataView
                Gallery.GalleryFormTests.Answer(Of frmTable1)(Sub(f)
                                                                   Try
                                                                       ' The window title is the report's file name without
                                                                       ' its extension.
                                                                       Assert.Equal("Mortality by area", f.Text)
                                                                       Assert.Equal({"Infant mortality rate", "2010", "46.6"}, {Cell(f, 0, 0), Cell(f, 3, 4), Cell(f, RowOf(f, "Galtaria"), 4)})
                                                                   Catch ex As Exception
                                                                       oError = ex
                                                                   End Try
                                                                   f.Close()
                                                               End Sub, Sub() oViewer.ShowDialog())
            End Using
            ' The assertion failure caught inside the dialog is rethrown here, after the viewer is
            ' disposed.
            If oError IsNot Nothing Then Runtime.ExceptionServices.ExceptionDispatchInfo.Capture(oError).Throw()
        End Sub

        <Fact>
        Public Sub ClosingAsksToSaveAndKeepsTheTableForTheNextOpening()
            Dim sCache As String = Path.Combine([Global].gsFldrStock, "Temp", "Cache", "Table.xml")
            ' The cached Table.xml is removed first, so the Load below can only read what this
            ' close writes.
            File.Delete(sCache)
            ' The prompt is turned on for this test only; Dispose puts the earlier value back.
            [Global].goUserPreference.General.ShowPresentationSaveDialog = True
            OpenTable(Sub(f)
                          f.TablePresentation.Title = "Kept"
                          ' The save prompt answered No.
                          Assert.Equal(1, Gallery.GalleryFormTests.Answer(Of GaltaRio.UC.DI_UCMessageBoxControl.MessageBoxForm)(Sub(m) m.Controls(0).Controls.OfType(Of FlowLayoutPanel)().Single().Controls.OfType(Of Button)()(1).PerformClick(), Sub() f.Close()))
                      End Sub)
            ' Answering No still leaves the changed title in the cache for the next opening.
            Assert.Equal("Kept", TablePresentation.Load(sCache).Title)
        End Sub

        <Fact>
        Public Sub MetadataPickGivesTheCheckedFieldsOfTheMask()
            Using oPick As New frmPropertiesDataField("MD_IND_1", "1", frmPropertiesDataField.FieldType.MD_IND)
                ' Shown modeless, so the test keeps control and can read and change the field tree
                ' directly.
                oPick.Show()
                Dim oFields As TreeNodeCollection = oPick.tvFields.Nodes(0).Nodes
                Assert.Equal({"Definition", "Method of computation", "Source"}, oFields.Cast(Of TreeNode)().Select(Function(n) n.Text).ToArray())
                Assert.Equal({True, False, False}, oFields.Cast(Of TreeNode)().Select(Function(n) n.Checked).ToArray())
                ' With the first and third fields checked, OK gives their IDs in tree order,
                ' "1,3".
                oFields(2).Checked = True
                oPick.btnOk.PerformClick()
                Assert.Equal("1,3", oPick.SelectedFieldIds)
            End Using
        End Sub

        <Fact>
        Public Sub SettingsOkStoresAndSavesTheChangedPreference()
            ' The original value is restored in Finally and written back to Pref.xml, so the
            ' preference file does not stay changed.
            Dim bFiltering As Boolean = [Global].goUserPreference.DataView.AllowRowFiltering
            Try
                Using oSettings As New frmProperties()
                    oSettings.Show()
                    oSettings.chkAllowRowFiltering.Checked = Not bFiltering
                    ' Any change in the dialog enables Apply.
                    Assert.True(oSettings.btnApply.Enabled)
                    ' Messages raised by OK are answered, and their count is not checked.
                    Gallery.GalleryFormTests.AnswerMessages(Sub() oSettings.btnOk.PerformClick())
                End Using
                Assert.Equal(Not bFiltering, [Global].goUserPreference.DataView.AllowRowFiltering)
                ' Boolean.ToString gives "True" or "False"; lowering it matches the lowercase form
                ' stored in the XML.
                Assert.Contains("<AllowRowFiltering>" & (Not bFiltering).ToString().ToLower() & "</AllowRowFiltering>", File.ReadAllText(Path.Combine([Global].gsFldrSystem, "Pref.xml")))
            Finally
                [Global].goUserPreference.DataView.AllowRowFiltering = bFiltering
                [Global].goUserPreference.Save(Path.Combine([Global].gsFldrSystem, "Pref.xml"))
            End Try
        End Sub

        <Fact>
        Public Sub AppearanceEditorGivesTheDataViewItsAlternateRowColour()
            ' Only the in-memory colour is restored, because this test does not write the
            ' preference file.
            Dim sColour As String = [Global].goUserPreference.DataView.DataviewAlternateColor
            Dim oAppearance As New Infragistics.Win.Appearance()
            Try
                Using oPicker As New frmAppearancePicker()
                    Gallery.GalleryFormTests.Answer(Of frmAppearancePicker)(Sub(f)
                                                                                 ' The picker edits the Appearance object it was
                                                                                 ' given, so its back colour is set before OK. RGB 1,
                                                                                 ' 2, 3 is stored as the hex string "#010203".
                                                                                 oAppearance.BackColor = Color.FromArgb(1, 2, 3)
                                                                                 f.cmdOK.PerformClick()
                                                                             End Sub, Sub() oPicker.ShowMe(oAppearance, "Row Alternate Appearance"))
                End Using
                Assert.Equal("#010203", [Global].goUserPreference.DataView.DataviewAlternateColor)
            Finally
                [Global].goUserPreference.DataView.DataviewAlternateColor = sColour
            End Try
        End Sub

    End Class

End Namespace
