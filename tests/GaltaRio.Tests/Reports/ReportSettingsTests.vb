Imports System.IO
Imports GaltaRio.DI_UserInterface
Imports GaltaRio.Lib.DI_LibBAL.UI.Presentations
Imports GaltaRio.Lib.DI_LibBAL.UI.Presentations.Common
Imports GaltaRio.Lib.DI_LibBAL.UI.Presentations.Table
Imports Xunit

Namespace Reports

    ''' <summary>
    ''' A standard report run from the reports window: its settings dialog (frmReportSettings) on
    ''' a report of infant mortality total (IUS 4; data in 2010 and 2015), then its table.
    ''' </summary>
    Public Class ReportSettingsTests

        ''' <summary>
        ''' Finish on the first step saves the report's level formats into a style template named
        ''' after the report file, in the stock Format folder. The test reads that template back and
        ''' checks that the data view's own template, "None.xml", is left as it was.
        ''' </summary>
        <Fact>
        Public Sub FinishWritesTheLevelFormatsToTheReportsOwnTemplate()
            Program.Start()
            Dim sReport As String = Path.Combine(NewFolder(), "Levels of mortality.xml")
            ' Primary area level 1, with levels 1 and 3 included.
            WriteStandardReport(sReport, "1", "1,3")
            Dim oReport As TablePresentation = TablePresentation.Load(sReport)
            ' A format for area level 2 that hides data values. It is saved into the report first,
            ' because the dialog reads the report from disk and the later assertion looks for this
            ' flag in the template it writes.
            oReport.TableReport.LevelFormat.Add(New AreaLevelFormat("2", New FontSetting()) With {.ShowDataValues = False})
            oReport.Save(sReport, True)
            Dim sFormat As String = Path.Combine([Global].gsFldrStock, "Format")
            Dim sDataView As String = Path.Combine(sFormat, "None.xml")
            ' This is Nothing when the data view has no template, so the comparison after Finish
            ' also holds when the file is still absent then.
            Dim sBefore As String = If(File.Exists(sDataView), File.ReadAllText(sDataView), Nothing)
            Try
                Using oForm As New frmReportSettings()
                    oForm.ReportFilenameWPath = sReport
                    ' Show rather than ShowDialog keeps the test running, so it can press the
                    ' dialog's buttons itself.
                    oForm.Show()
                    oForm.btnFinish.PerformClick()
                    Assert.Equal(DialogResult.OK, oForm.DialogResult)
                End Using
                ' The template is looked up by the report's file name and its format by level "2".
                ' False proves the level format came from the report.
                Assert.False(StyleTemplate.LoadStyleTemplate(Path.Combine(sFormat, "Levels of mortality.xml")).LevelFormat("2").ShowDataValues)
                ' The data view's tables keep their template.
                Assert.Equal(sBefore, If(File.Exists(sDataView), File.ReadAllText(sDataView), Nothing))
            Finally
                ' This is in Finally because the Format folder belongs to the running program, so
                ' a failed assertion would otherwise leave the template behind.
                File.Delete(Path.Combine(sFormat, "Levels of mortality.xml"))
            End Try
        End Sub

        <Fact>
        Public Sub SourceStepListsTheSourcesOfTheReportsIUS()
            Using oForm As frmReportSettings = ShowSourceStep("Mortality sources.xml", "4")
                ' IUS 4, not indicator 4 (safe drinking water): its three sources.
                Dim oRows As DataRow() = CType(oForm.dgvSource.DataSource, DataTable).Rows.Cast(Of DataRow)().ToArray()
                ' Each of the three rows carries IUSNId 4.
                Assert.Equal({"4", "4", "4"}, oRows.Select(Function(r) r("IUSNId").ToString()).ToArray())
                Assert.Equal({"Infant mortality rate"}, oRows.Select(Function(r) CStr(r("Indicator_Name"))).Distinct().ToArray())
            End Using
        End Sub

        <Fact>
        Public Sub SourceStepShowsItsLastRowWhenScrolledToTheEnd()
            ' Enumerable.Range(1, 17) joined gives "1,2,…,17", so the grid holds the sources of
            ' seventeen IUS rather than a handful.
            Using oForm As frmReportSettings = ShowSourceStep("All sources.xml", String.Join(",", Enumerable.Range(1, 17)))
                ' Ctrl+End: the last row's tick box becomes current and is scrolled into view.
                Dim oGrid As DataGridView = oForm.dgvSource
                ' Setting CurrentCell makes the grid scroll that cell into view, as Ctrl+End does.
                oGrid.CurrentCell = oGrid.Rows(oGrid.Rows.Count - 1).Cells("Selected")
                ' With cutOverflow False the rectangle is the whole cell in grid coordinates. It
                ' is empty when the cell is not displayed.
                Dim oCell As Rectangle = oGrid.GetCellDisplayRectangle(oGrid.CurrentCell.ColumnIndex, oGrid.CurrentCell.RowIndex, False)
                ' The centre is mapped from grid to screen, then to tab page coordinates, because
                ' GetChildAtPoint takes the parent's client coordinates. For example, a cell at X
                ' 100 and width 20 gives a centre X of 110 before mapping.
                Dim oCentre As Point = oForm.tpSource.PointToClient(oGrid.PointToScreen(New Point(oCell.X + oCell.Width \ 2, oCell.Y + oCell.Height \ 2)))
                ' If the point falls outside the grid's bounds, or another child covers it, the
                ' control found there is not the grid.
                Assert.Same(oGrid, oForm.tpSource.GetChildAtPoint(oCentre))
            End Using
        End Sub

        <Fact>
        Public Sub FinishOnTheAreaStepOfAReportWithoutRecommendedSourcesClosesWithOK()
            Program.Start()
            Dim sReport As String = Path.Combine(NewFolder(), "Mortality by source.xml")
            ' IUS 4 only, with recommended sources switched off.
            WriteReportWithoutRecommendedSources(sReport, "4")
            Using oForm As New frmReportSettings()
                oForm.ReportFilenameWPath = sReport
                oForm.Show()
                ' Finish before the Source step has filled its grid.
                oForm.btnFinish.PerformClick()
                Assert.Equal(DialogResult.OK, oForm.DialogResult)
            End Using
        End Sub

        <Fact>
        Public Sub FinishOnTheAreaStepKeepsTheRanksTheReportLeavesOut()
            Program.Start()
            Dim sReport As String = Path.Combine(NewFolder(), "Mortality by rank.xml")
            WriteReportWithoutRecommendedSources(sReport, "4")
            Dim oReport As TablePresentation = TablePresentation.Load(sReport)
            ' Rank 2 is saved into the report as left out before the dialog opens, so the dialog
            ' has to carry it through Finish.
            oReport.UserPreference.UserSelection.DataViewFilters.DeletedRanks = "2"
            oReport.Save(sReport, True)
            Using oForm As New frmReportSettings()
                oForm.ReportFilenameWPath = sReport
                oForm.Show()
                oForm.btnFinish.PerformClick()
                Assert.Equal("2", oForm.DbUserPreference.UserSelection.DataViewFilters.DeletedRanks)
            End Using
        End Sub

        ''' <summary>The settings dialog of a standard report over the IUS (comma list), without recommended sources, on its Source step.</summary>
        Private Shared Function ShowSourceStep(ByVal name As String, ByVal iusNIds As String) As frmReportSettings
            ' The dialog is returned shown and not disposed, and each caller disposes it with
            ' Using. The report goes into a new temp folder, so tests never share a file.
            Program.Start()
            Dim sReport As String = Path.Combine(NewFolder(), name)
            WriteReportWithoutRecommendedSources(sReport, iusNIds)
            Dim oForm As New frmReportSettings()
            oForm.ReportFilenameWPath = sReport
            oForm.Show()
            ' The first Next moves from the Area step to the periods, as in the reports tests, and
            ' the second moves to Source.
            oForm.btnNext.PerformClick()
            oForm.btnNext.PerformClick()
            Return oForm
        End Function

        <Fact>
        Public Sub MostRecentReportShowsEachAreasLatestPeriod()
            Program.Start()
            Dim sFolder As String = NewFolder()
            Dim sReport As String = Path.Combine(sFolder, "Latest mortality.xml")
            ' Primary level 1 with levels 1 and 2. The data has periods 2010 and 2015.
            WriteStandardReport(sReport, "1", "1,2")
            Dim sPeriods As String() = Nothing
            Using oSettings As New frmReportSettings()
                oSettings.ReportFilenameWPath = sReport
                oSettings.Show()
                ' Finish builds DbUserPreference, which the viewer below takes as its selection.
                oSettings.btnFinish.PerformClick()
                ' As the reports window then shows the report's table (frmReports.StandardReports.vb).
                Using oViewer As New frmTable1()
                    oViewer.WizardMode = Presentation.WizardMode.Presentation
                    oViewer.DbConnection = [Global].goDIConnection
                    oViewer.DbQuery = [Global].goDIQueries
                    oViewer.DbUserPreference = oSettings.DbUserPreference
                    oViewer.ReportName = sReport
                    oViewer.PresentationPath = sFolder
                    oViewer.ReportSelectionType = frmTable1.SelectionReportType.DataView
                    ' The handler reads the table once the window is up. ToTable(True,
                    ' "TimePeriod") keeps one row per distinct period, so sPeriods lists each
                    ' period once.
                    Gallery.GalleryFormTests.Answer(Of frmTable1)(Sub(f)
                                                                       sPeriods = f.TablePresentation.PresentationData.ToTable(True, "TimePeriod").Rows.Cast(Of DataRow)().Select(Function(r) CStr(r(0))).ToArray()
                                                                       ' The save prompt answered No.
                                                                       Gallery.GalleryFormTests.Answer(Of GaltaRio.UC.DI_UCMessageBoxControl.MessageBoxForm)(Sub(m) m.Controls(0).Controls.OfType(Of FlowLayoutPanel)().Single().Controls.OfType(Of Button)()(1).PerformClick(), Sub() f.Close())
                                                                   End Sub, Sub() oViewer.ShowDialog())
                End Using
            End Using
            ' Only 2015, the newer of the two periods, is left in the table.
            Assert.Equal({"2015"}, sPeriods)
        End Sub

    End Class

End Namespace
