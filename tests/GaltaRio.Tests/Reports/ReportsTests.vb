Imports System.IO
Imports System.Reflection
Imports GaltaRio.DI_UserInterface
Imports GaltaRio.Lib.DI_LibBAL.UI.Presentations.Table
Imports Xunit

Namespace Reports

    ''' <summary>The reports window (top panel "Reports") and its dialogs, on the sample database.</summary>
    Public Class ReportsTests

        ''' <summary>
        ''' Both reports are written into the program's reports folder so the window lists them, and
        ''' Finally deletes them because that folder outlives the test.
        ''' </summary>
        <Fact>
        Public Sub WindowListsTheStandardAndTheAdvancedReports()
            Program.Start()
            Dim sStandard As String = Path.Combine([Global].gsFldrReports, "Mortality by area.xml")
            Dim sAdvanced As String = Path.Combine([Global].gsFldrReports, "Mortality book.xls")
            WriteStandardReport(sStandard, "1", "1,2")
            ' WritePresentation returns the .xls path, and the advanced report's one picture is
            ' named after it.
            WriteAdvancedReport(sAdvanced, WritePresentation(NewFolder(), "Mortality"))
            Try
                Using oForm As New frmReports()
                    oForm.Show()
                    ' Single fails when no item, or more than one, has this text. The second
                    ' column shows the description WriteStandardReport sets.
                    Dim oItem As ListViewItem = ListOf(oForm.dgvStandardReport).Items.Cast(Of ListViewItem)().Single(Function(i) i.Text = "Mortality by area")
                    Assert.Equal("Infant mortality by area", oItem.SubItems(1).Text)
                    Assert.Contains("Mortality book", ListOf(oForm.dgvAdvancedReport).Items.Cast(Of ListViewItem)().Select(Function(i) i.Text))
                End Using
            Finally
                File.Delete(sStandard)
                File.Delete(sAdvanced)
            End Try
        End Sub

        <Fact>
        Public Sub SettingsGiveTheReportTheAreasBelowAndThePeriodsChecked()
            Program.Start()
            ' A temp folder is used here, because the settings dialog is opened on the file
            ' directly.
            Dim sReport As String = Path.Combine(NewFolder(), "Mortality by area.xml")
            WriteStandardReport(sReport, "1", "1,2")
            Using oForm As New frmReportSettings()
                oForm.ReportFilenameWPath = sReport
                oForm.Show()
                ' The primary level (country) with the saved selection's area checked.
                Assert.Equal({"Galtaria"}, ListOf(oForm.lstArea).CheckedItems.Cast(Of ListViewItem)().Select(Function(i) i.Text).ToArray())
                oForm.btnNext.PerformClick()
                ' The periods with data for the report, newest first; the user keeps 2015 only.
                Dim oPeriods As ListView = ListOf(oForm.lvwTimePeriod)
                ' 2015 is listed before 2010.
                Assert.Equal({"2015", "2010"}, oPeriods.Items.Cast(Of ListViewItem)().Select(Function(i) i.Text).ToArray())
                oPeriods.Items(0).Checked = True
                oPeriods.Items(1).Checked = False
                oForm.btnFinish.PerformClick()
                Assert.Equal(DialogResult.OK, oForm.DialogResult)
                ' Galtaria and the regions below it (level 2), not the districts (level 3).
                Assert.Equal({"1", "2", "3", "4"}, oForm.DbUserPreference.UserSelection.AreaNIds.Split(","c).OrderBy(Function(n) n).ToArray())
                ' The one period left checked, 2015, is stored as its NId.
                Assert.Equal("4", oForm.DbUserPreference.UserSelection.TimePeriodNIds)
            End Using
            ' Finish also rewrites the report file, which is read back here.
            Assert.Equal("4", TablePresentation.Load(sReport).UserPreference.UserSelection.TimePeriodNIds)
        End Sub

        ''' <summary>The table window ends in its Load ("There is no data for the selection."), and the main window takes clicks again.</summary>
        <Fact>
        Public Sub ReportWithEverySourceUntickedEndsAtItsMessageAndLeavesTheMainWindowEnabled()
            Dim oMain As frmMain = Shell.MainWindow()
            ' The report goes into the reports folder, where the reports window looks for it.
            Dim sReport As String = Path.Combine([Global].gsFldrReports, "No sources.xml")
            WriteReportWithoutRecommendedSources(sReport, "4")
            ' A value of -1 means the handler has not run yet. The guard inside the handler relies
            ' on it, and the message count overwrites it.
            Dim iMessages As Integer = -1
            Try
                ' Reports (over the main window) → the report → OK; its settings: Source step, every source unticked, Finish.
                Gallery.GalleryFormTests.Answer(Of frmReports)(
                    Sub(f)
                        ' Once: the idle handler runs again inside the dialogs it opens.
                        If iMessages >= 0 Then Return
                        iMessages = 0
                        ' The report is selected in the standard list before OK, so OK opens its
                        ' settings.
                        Pick(f.dgvStandardReport, "No sources")
                        Gallery.GalleryFormTests.Answer(Of frmReportSettings)(
                            Sub(s)
                                ' The first Next goes to the periods.
                                s.btnNext.PerformClick()
                                ' The second Next goes to the Source step.
                                s.btnNext.PerformClick()
                                For Each oRow As DataRow In CType(s.dgvSource.DataSource, DataTable).Rows
                                    ' Each source is unticked through the grid's bound table.
                                    oRow("Selected") = False
                                Next
                                s.btnFinish.PerformClick()
                            End Sub, Sub() iMessages = Gallery.GalleryFormTests.AnswerMessages(Sub() f.btnOk.PerformClick()))
                        ' If OK left the reports window open, it is closed here so ShowReports
                        ' returns.
                        If f.Visible Then f.Close()
                    End Sub, Sub() [Global].ShowReports())
            Finally
                File.Delete(sReport)
            End Try
            ' Exactly one message is expected: the no-data message.
            Assert.Equal(1, iMessages)
            ' A window left disabled would mean a modal dialog ended without giving control back.
            Assert.True(oMain.Enabled)
        End Sub

        <Fact>
        Public Sub EditOpensTheReportsLayoutAndRewritesTheReport()
            Program.Start()
            Dim sReport As String = Path.Combine([Global].gsFldrReports, "Layout edit.xml")
            WriteStandardReport(sReport, "1", "1,2")
            Try
                Using oForm As New frmReports()
                    oForm.Show()
                    ' Edit acts on the selected report.
                    Pick(oForm.dgvStandardReport, "Layout edit")
                    ' The table window opens the layout wizard on the report; the table, closed after it, asks to save (No).
                    Dim bLaidOut As Boolean = False
                    ' The table handler only answers once the layout wizard has finished. bLaidOut
                    ' keeps it from closing the table earlier, and then the save prompt's second
                    ' button, No, is clicked and the table closed.
                    Gallery.GalleryFormTests.Answer(Of frmTable1)(
                        Sub(f) If bLaidOut Then Gallery.GalleryFormTests.Answer(Of GaltaRio.UC.DI_UCMessageBoxControl.MessageBoxForm)(Sub(m) m.Controls(0).Controls.OfType(Of FlowLayoutPanel)().Single().Controls.OfType(Of Button)()(1).PerformClick(), Sub() f.Close()),
                        Sub() Gallery.GalleryFormTests.Answer(Of frmReportLayout)(Sub(f)
                                                                                       ' Three Next clicks reach the page holding the
                                                                                       ' description.
                                                                                       For i As Integer = 1 To 3
                                                                                           f.btnNext.PerformClick()
                                                                                       Next
                                                                                       f.txtReportDescription.Text = "Edited"
                                                                                       f.btnFinish.PerformClick()
                                                                                       ' This is set after Finish, so the table's handler
                                                                                       ' above knows the wizard has ended.
                                                                                       bLaidOut = True
                                                                                   End Sub, Sub() Click(oForm, GaltaRio.UC.DI_UCToolbarControl.ButtonTypes.bbEdit)))
                End Using
                ' The report is read again from disk, so the new description must have been saved.
                Assert.Equal("Edited", TablePresentation.Load(sReport).TableReport.ReportDescription)
            Finally
                File.Delete(sReport)
            End Try
        End Sub

        <Fact>
        Public Sub LayoutWizardWritesTheLevelsAndSaveAsRefusesAnExistingName()
            Program.Start()
            Dim oInfo As TableReportInfo
            Using oForm As New frmReportLayout()
                oForm.Show()
                ' Ticking the second secondary level turns "1" into levels "1,2".
                CType(oForm.pnlAreaLevel.Controls("chkSecondary2"), CheckBox).Checked = True
                For i As Integer = 1 To 3
                    oForm.btnNext.PerformClick()
                Next
                ' The name is typed without an extension, and the wizard adds ".xml".
                oForm.txtReportFileName.Text = "Regions"
                oForm.btnFinish.PerformClick()
                Assert.Equal(DialogResult.OK, oForm.DialogResult)
                oInfo = oForm.ReportInfo
            End Using
            Assert.Equal("1", oInfo.AreaSelection.PrimaryAreaLevel)
            Assert.Equal("1,2", oInfo.AreaSelection.SecondryAreaLevels)
            Assert.Equal("Regions.xml", oInfo.ReportFileName)

            Dim sExisting As String = Path.Combine([Global].gsFldrReports, "Regions.xml")
            ' A report named Regions now exists in the reports folder, so the same name is taken.
            WriteStandardReport(sExisting, "1", "1,2")
            Try
                Using oForm As New frmReportLayout()
                    oForm.ReportInfo = oInfo
                    ' In SaveAs mode the wizard starts from the given ReportInfo.
                    oForm.ReportMode = frmReportLayout.Mode.SaveAsReport
                    oForm.Show()
                    ' Save As shows its one page, the name left to the user.
                    Assert.True(oForm.tpSave.Visible)
                    Assert.Equal("", oForm.txtReportFileName.Text)
                    oForm.txtReportFileName.Text = "Regions"
                    ' One message is shown and the dialog stays open with DialogResult None, since
                    ' the name is already in use.
                    Assert.Equal(1, Gallery.GalleryFormTests.AnswerMessages(Sub() oForm.btnFinish.PerformClick()))
                    Assert.Equal(DialogResult.None, oForm.DialogResult)
                End Using
            Finally
                File.Delete(sExisting)
            End Try
        End Sub

        <Fact>
        Public Sub NewAdvancedReportIsSavedUnderTheTypedName()
            Program.Start()
            Dim sSaved As String = Path.Combine([Global].gsFldrReports, "New book.xls")
            Try
                Using oForm As New frmAdvanceReport()
                    oForm.Show()
                    ' The report sheet starts as an empty workbook the user types into.
                    oForm.moPreviewSpreadsheet.ActiveWorksheet.Cells(0, 0).Value = "Mortality report"
                    ' The navigation bar is moved to item "3" before the name is typed, as in the
                    ' next test.
                    oForm.DI5_NavigationBar1.diprop_SelectedItem = "3"
                    oForm.txtReportName.Text = "New book"
                    ' The Finish handler is private and is called by reflection with no arguments.
                    ' If it is renamed, GetMethod returns Nothing and Invoke throws.
                    GetType(frmAdvanceReport).GetMethod("DI5_NavigationBar1_DINav_Finish_Clicked", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(oForm, Nothing)
                End Using
                ' The saved workbook is opened again to read the typed cell.
                Assert.Equal("Mortality report", SpreadsheetGear.Factory.GetWorkbook(sSaved).Worksheets(0).Cells(0, 0).Value)
            Finally
                File.Delete(sSaved)
            End Try
        End Sub

        <Fact>
        Public Sub AdvancedReportThatCannotBeSavedShowsTheErrorAndStaysOpen()
            Program.Start()
            Using oForm As New frmAdvanceReport()
                oForm.Show()
                oForm.DI5_NavigationBar1.diprop_SelectedItem = "3"
                ' The slash points into a folder the reports folder does not have.
                oForm.txtReportName.Text = "2010/2015 book"
                ' The failed save shows one message.
                Assert.Equal(1, Gallery.GalleryFormTests.AnswerMessages(Sub() GetType(frmAdvanceReport).GetMethod("DI5_NavigationBar1_DINav_Finish_Clicked", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(oForm, Nothing)))
                ' The wizard is not closed after the error.
                Assert.True(oForm.Visible)
            End Using
        End Sub

        <Fact>
        Public Sub AdvancedReportEditKeepsItsPresentationsAndPlacesAnotherPicture()
            Program.Start()
            Dim sGallery As String = NewFolder()
            Dim sPresentation As String = WritePresentation(sGallery, "Mortality")
            Dim sReport As String = WriteAdvancedReport(Path.Combine(NewFolder(), "Book.xls"), sPresentation)
            ' The edited report is saved into the reports folder under the same file name.
            Dim sSaved As String = Path.Combine([Global].gsFldrReports, "Book.xls")
            Dim sGalleryBefore As String = [Global].gsFldrGall
            ' The gallery folder is pointed at the temp gallery so the wizard finds the
            ' presentation, and Finally restores it for later tests.
            [Global].gsFldrGall = sGallery
            Try
                Using oForm As New frmAdvanceReport()
                    oForm.WizardType = frmAdvanceReport.ReportWizardType.EditReport
                    oForm.ReportName = sReport
                    oForm.Show()
                    ' The presentation whose picture the report holds is ticked (its name keeps its capitals).
                    Assert.True(oForm.lvwPresentations.Items.Cast(Of ListViewItem)().Single().Checked)
                    ' Item "2" shows the preview with the presentation's thumbnail.
                    oForm.DI5_NavigationBar1.diprop_SelectedItem = "2"
                    Dim oThumbnail As PictureBox = oForm.pnlPreview.Controls.OfType(Of PictureBox)().Single()
                    ' The private double-click handler is invoked with the thumbnail as sender, as
                    ' a real double-click would pass it.
                    Dim oDoubleClick As MethodInfo = GetType(frmAdvanceReport).GetMethod("picThumbnail_DoubleClick", BindingFlags.Instance Or BindingFlags.NonPublic)
                    Gallery.GalleryFormTests.Answer(Of frmPresentationImageSize)(Sub(f)
                                                                                    ' The size dialog's values are 200 by 100.
                                                                                    f.txtWidth.Text = "200"
                                                                                    f.txtHeight.Text = "100"
                                                                                    f.btnOk.PerformClick()
                                                                                End Sub, Sub() oDoubleClick.Invoke(oForm, {oThumbnail, EventArgs.Empty}))
                    GetType(frmAdvanceReport).GetMethod("DI5_NavigationBar1_DINav_Finish_Clicked", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(oForm, Nothing)
                End Using
                ' The first picture sits at top 50 with height 80 (from WriteAdvancedReport), so
                ' the new one should start at 50 + 80 + 50 = 180, compared to one decimal place.
                Dim oShapes As SpreadsheetGear.Shapes.IShapes = SpreadsheetGear.Factory.GetWorkbook(sSaved).Worksheets(0).Shapes
                ' Both pictures are named after the same presentation path.
                Assert.Equal({sPresentation, sPresentation}, oShapes.Cast(Of SpreadsheetGear.Shapes.IShape)().Select(Function(s) s.Name).ToArray())
                ' The new picture below the first, 50 points apart.
                Assert.Equal(oShapes(0).Top + oShapes(0).Height + 50, oShapes(1).Top, 1)
            Finally
                [Global].gsFldrGall = sGalleryBefore
                File.Delete(sSaved)
            End Try
        End Sub

        <Fact>
        Public Sub DeleteRemovesTheSelectedReportOnceTheUserSaysYes()
            Program.Start()
            Dim sReport As String = WriteAdvancedReport(Path.Combine([Global].gsFldrReports, "Old book.xls"), WritePresentation(NewFolder(), "Mortality"))
            Using oForm As New frmReports()
                oForm.Show()
                ' Tab index 1 holds the advanced reports.
                oForm.RtlTCReports.SelectedIndex = 1
                Pick(oForm.dgvAdvancedReport, "Old book")
                ' The confirmation's last button is Yes.
                Assert.Equal(1, Gallery.GalleryFormTests.Answer(Of GaltaRio.UC.DI_UCMessageBoxControl.MessageBoxForm)(Sub(f) f.Controls(0).Controls.OfType(Of FlowLayoutPanel)().Single().Controls.OfType(Of Button)().Last().PerformClick(), Sub() Click(oForm, GaltaRio.UC.DI_UCToolbarControl.ButtonTypes.bbDelete)))
                ' The workbook file is gone from disk.
                Assert.False(File.Exists(sReport))
                ' The list is refreshed without the deleted report.
                Assert.DoesNotContain("Old book", ListOf(oForm.dgvAdvancedReport).Items.Cast(Of ListViewItem)().Select(Function(i) i.Text))
            End Using
        End Sub

        <Fact>
        Public Sub RefreshRewritesTheReportWithTheRegeneratedPresentation()
            Program.Start()
            ' A gallery table of the program's database, as the table window saves it.
            Dim sPresentation As String = Gallery.SamplePresentation.WriteTable([Global].goDIConnection.ConnectionStringParameters, NewFolder(), "Mortality", 4, "1,2,3,4", 4)
            ' The advanced report's picture names the generated table's path.
            Dim sReport As String = WriteAdvancedReport(Path.Combine([Global].gsFldrReports, "Refreshed book.xls"), sPresentation)
            Try
                Using oForm As New frmReports()
                    oForm.Show()
                    oForm.RtlTCReports.SelectedIndex = 1
                    Pick(oForm.dgvAdvancedReport, "Refreshed book")
                    ' The refresh dialog is answered once, with Save.
                    Assert.Equal(1, Gallery.GalleryFormTests.Answer(Of frmPresentationRefresh)(Sub(f) f.btnSave.PerformClick(), Sub() Click(oForm, GaltaRio.UC.DI_UCToolbarControl.ButtonTypes.bbRefresh)))
                End Using
                ' The report's picture now stands for the presentation made again beside the first.
                Dim sNames As String() = SpreadsheetGear.Factory.GetWorkbook(sReport).Worksheets(0).Shapes.Cast(Of SpreadsheetGear.Shapes.IShape)().Select(Function(s) s.Name).ToArray()
                ' Another shape name must point to a different, existing file in the same folder
                ' as the first presentation.
                Assert.Contains(sNames, Function(n) n <> sPresentation AndAlso Path.GetDirectoryName(n) = Path.GetDirectoryName(sPresentation) AndAlso File.Exists(n))
            Finally
                File.Delete(sReport)
            End Try
        End Sub

        <Fact>
        Public Sub ReportViewShowsTheWorkbookWithItsPictures()
            Program.Start()
            Dim sReport As String = WriteAdvancedReport(Path.Combine(NewFolder(), "Book.xls"), WritePresentation(NewFolder(), "Mortality"))
            Using oForm As New frmReportView()
                oForm.ReportFileWPath = sReport
                oForm.Show()
                ' The title is "Advanced Reports - " followed by the file name without its
                ' extension.
                Assert.Equal("Advanced Reports - Book", oForm.Text)
                ' The one picture written by WriteAdvancedReport is loaded with the workbook.
                Assert.Equal(1, oForm.moSpreadSheet.ActiveWorkbook.Worksheets(0).Shapes.Count)
            End Using
        End Sub

        ''' <summary>
        ''' Single fails when the name is missing or appears twice, so each test uses a name of its
        ''' own.
        ''' </summary>
        Private Shared Sub Pick(ByVal list As Control, ByVal name As String)
            ListOf(list).Items.Cast(Of ListViewItem)().Single(Function(i) i.Text = name).Selected = True
        End Sub

        ''' <summary>
        ''' The toolbar handler is private and takes the button type as its only argument, as a
        ''' toolbar click passes it.
        ''' </summary>
        Private Shared Sub Click(ByVal form As frmReports, ByVal button As GaltaRio.UC.DI_UCToolbarControl.ButtonTypes)
            GetType(frmReports).GetMethod("DI5_ToolBar1_ButtonClicked", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(form, {button})
        End Sub

    End Class

End Namespace
