Imports System.IO
Imports System.Reflection
Imports GaltaRio.DI_UserInterface
Imports GaltaRio.Lib.DI_LibBAL.UI.DataViewPage
Imports GaltaRio.Lib.DI_LibBAL.UI.UserPreference
Imports SpreadsheetGear
Imports SpreadsheetGear.Charts
Imports Xunit

Namespace Graph

    ''' <summary>
    ''' A graph of the total population (IUS 1) of the three regions in 2000 and 2010, made and
    ''' saved by the graph wizard, then replicated from the gallery (Replicate, Indicator
    ''' "Advanced") for the female and the male population (IUS 2 and 3), with "Show Excel" off
    ''' (the workbook through SpreadsheetGear) and on (through Excel, from the graph template); and
    ''' reports refreshed in the same dialog; and a graph placed into an advanced report.
    ''' </summary>
    Public Class GraphRefreshTests
        Implements IDisposable

        Private ReadOnly msFolder As String = Path.Combine(Path.GetTempPath(), "GraphRefreshTests" & Guid.NewGuid().ToString("N"))
        Private moGallery As frmGallery

        Public Sub New()
            Program.Start()
            ' A workbook cached by an earlier wizard would be shown instead of a new one.
            Dim sCache As String = Path.Combine([Global].gsFldrStock, "Temp", "Cache")
            If Directory.Exists(sCache) Then Array.ForEach(Directory.GetFiles(sCache, "Graph.*"), AddressOf File.Delete)
            Directory.CreateDirectory(msFolder)
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            If moGallery IsNot Nothing AndAlso Not moGallery.IsDisposed Then moGallery.Close()
            [Global].goUserPreference.General.ShowExcel = False
        End Sub

        ''' <summary>Answers once each window of type T the action shows, as the user would.</summary>
        Private Shared Sub Answer(Of T As Form)(ByVal reply As Action(Of T), ByVal action As Action)
            Dim oSeen As New HashSet(Of Form)()
            Dim oIdle As EventHandler = Sub(s, e)
                                            For Each oForm As T In Application.OpenForms.OfType(Of T)().Where(Function(f) f.Visible AndAlso oSeen.Add(f)).ToArray()
                                                reply(oForm)
                                            Next
                                        End Sub
            AddHandler Application.Idle, oIdle
            Try
                Gallery.GalleryFormTests.AnswerMessages(action)
            Finally
                RemoveHandler Application.Idle, oIdle
            End Try
        End Sub

        ''' <summary>Makes the graph in the wizard and finishes it as "Regions"; gives the saved workbook.</summary>
        Private Function SaveGraph(ByVal showExcel As Boolean, Optional ByVal iusNIds As String = "1") As String
            [Global].goUserPreference.General.ShowExcel = showExcel
            Dim oPreference As UserPreference = CType([Global].goUserPreference.Clone(), UserPreference)
            oPreference.UserSelection.ShowIUS = True
            oPreference.UserSelection.IndicatorNIds = iusNIds
            oPreference.UserSelection.AreaNIds = "2,3,4"
            oPreference.UserSelection.TimePeriodNIds = "1,3"
            oPreference.Chart.ChartType = 51
            Dim oWizard As New frmGraphWizard()
            oWizard.DbConnection = [Global].goDIConnection
            oWizard.DbQuery = [Global].goDIQueries
            oWizard.DbUserPreference = oPreference
            oWizard.DbDataview = New DIDataView(oPreference, [Global].goDIConnection, [Global].goDIQueries, "", "")
            oWizard.Show()
            Application.DoEvents()
            oWizard.NvBar.diprop_SelectedItem = "3"
            oWizard.txtGalleryLocation.Text = msFolder
            oWizard.txtFileName.Text = "Regions"
            Gallery.GalleryFormTests.AnswerMessages(Sub() GetType(frmGraphWizard).GetMethod("DI5_NavigationBar1_DINav_Finish_Clicked", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(oWizard, Nothing))
            Return Path.Combine(msFolder, "Regions - Graph.xls")
        End Function

        ''' <summary>Replicates a saved graph from the gallery for the female and the male population.</summary>
        Private Sub ReplicateForFemaleAndMale(ByVal savedGraph As String)
            moGallery = New frmGallery()
            moGallery.Show()
            Application.DoEvents()
            Dim oPick As Action(Of frmGalleryIndicatorRefresh) = Sub(p)
                                                                     p.trvIndicatorSelectionControl.SelectedNIds.Clear()
                                                                     p.trvIndicatorSelectionControl.SelectedNIds.Add("2")
                                                                     p.trvIndicatorSelectionControl.SelectedNIds.Add("3")
                                                                     p.btnOk.PerformClick()
                                                                 End Sub
            Answer(Of frmPresentationRefresh)(Sub(f) Answer(oPick, AddressOf f.btnIndicatorAdvanced.PerformClick),
                                              Sub() GetType(frmGallery).GetMethod("ReplicatePresentation", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(moGallery, {savedGraph}))
        End Sub

        ''' <summary>The saved graph of a subgroup: its table's subgroup and the East's values in 2000 and 2010, and its chart.</summary>
        Private Function Saved(ByVal subgroup As String, ByRef chart As IChart) As String()
            Dim oBook As IWorkbook = Factory.GetWorkbook(Path.Combine(msFolder, "Population " & subgroup & " - Graph.xls"))
            Dim oTable As IWorksheet = oBook.Worksheets("Table")
            chart = oBook.Worksheets("Graph").Shapes(0).Chart
            Return {2, 4, 5}.Select(Function(c) Convert.ToString(oTable.Cells(1, c).Value, Globalization.CultureInfo.InvariantCulture)).ToArray()
        End Function

        <Fact>
        Public Sub ReplicatedGraphsHoldTheDataOfTheirOwnIndicator()
            ReplicateForFemaleAndMale(SaveGraph(False))
            Dim oChart As IChart = Nothing
            Assert.Equal({"Female", "408000", "473279"}, Saved("Female", oChart))
            Assert.Equal({"Male", "392000", "454719"}, Saved("Male", oChart))
        End Sub

        <Fact>
        Public Sub WithExcelTheGraphIsMadeSavedAndReplicatedFromTheGraphTemplate()
            Dim sSaved As String = SaveGraph(True)
            Dim oChart As IChart = Nothing
            Dim oBook As IWorkbook = Factory.GetWorkbook(sSaved)
            Assert.Equal("800000", Convert.ToString(oBook.Worksheets("Table").Cells(1, 4).Value, Globalization.CultureInfo.InvariantCulture))
            Assert.Equal("Population" & vbLf & "Number", oBook.Worksheets("Graph").Shapes(0).Chart.ChartTitle.Text)
            ReplicateForFemaleAndMale(sSaved)
            Assert.Equal({"Female", "408000", "473279"}, Saved("Female", oChart))
            Assert.Equal(ChartType.ColumnClustered, oChart.ChartType)
            Assert.Equal({"Male", "392000", "454719"}, Saved("Male", oChart))
            Assert.Equal("Population" & vbLf & "Number", oChart.ChartTitle.Text)
        End Sub

        ''' <summary>The refresh dialog opened for a report file that is no workbook: it shows the error and closes.</summary>
        <Fact>
        Public Sub ReportThatIsNoWorkbookShowsTheErrorAndClosesTheDialog()
            Dim sReport As String = Path.Combine(msFolder, "Book.xls")
            File.WriteAllText(sReport, "Not a workbook")
            Using oForm As New frmPresentationRefresh()
                oForm.FilePath = sReport
                oForm.RefreshFileType = [Global].ReplicateType.Report
                Assert.Equal(1, Gallery.GalleryFormTests.AnswerMessages(Sub() oForm.ShowDialog()))
                Assert.False(oForm.Visible)
            End Using
        End Sub

        ''' <summary>Writes an advanced report holding the presentation and refreshes it with Save; gives the report.</summary>
        Private Function RefreshReportOf(ByVal presentation As String) As String
            Dim sReport As String = Reports.WriteAdvancedReport(Path.Combine(msFolder, "Book.xls"), presentation)
            Using oForm As New frmPresentationRefresh()
                oForm.FilePath = sReport
                oForm.OutputFolderPath = msFolder
                oForm.RefreshFileType = [Global].ReplicateType.Report
                Answer(Of frmPresentationRefresh)(Sub(f) f.btnSave.PerformClick(), Sub() oForm.ShowDialog())
            End Using
            Return sReport
        End Function

        ''' <summary>A report of one table refreshed with Save: its picture is replaced by the one of the table made again.</summary>
        <Fact>
        Public Sub RefreshedReportHoldsOnlyThePictureOfTheRegeneratedTable()
            Dim sTable As String = Gallery.SamplePresentation.WriteTable([Global].goDIConnection.ConnectionStringParameters, msFolder, "Mortality", 4, "1,2,3,4", 4)
            Dim sReport As String = RefreshReportOf(sTable)
            Dim sNames As String() = Factory.GetWorkbook(sReport).Worksheets(0).Shapes.Cast(Of SpreadsheetGear.Shapes.IShape)().Select(Function(s) s.Name).ToArray()
            Assert.Equal({Path.Combine(msFolder, "Infant mortality rate Total - Table.xls")}, sNames)
        End Sub

        ''' <summary>A report of one graph of three subgroups refreshed with Save: the graph it was made from keeps its thumbnail, and the regenerated graph its name.</summary>
        <Fact>
        Public Sub RefreshedReportOfAGraphLeavesTheGraphItsThumbnailAndItsName()
            Dim sGraph As String = SaveGraph(False, "1,2,3")
            Dim sReport As String = RefreshReportOf(sGraph)
            Assert.True(File.Exists(Path.ChangeExtension(sGraph, ".jpg")))
            Assert.Equal(Path.Combine(msFolder, "Copy Of Regions - Graph.xls"), Factory.GetWorkbook(sReport).Worksheets(0).Shapes(0).Name)
        End Sub

        ''' <summary>With Excel, a graph placed by Edit into an advanced report at 200 by 100: the picture keeps the graph's proportions.</summary>
        <Fact>
        Public Sub GraphPlacedIntoAnAdvancedReportWithExcelKeepsItsProportions()
            Dim sGraph As String = SaveGraph(True)
            Dim sSaved As String = Path.Combine([Global].gsFldrReports, "Book.xls")
            Dim sGalleryBefore As String = [Global].gsFldrGall
            [Global].gsFldrGall = msFolder
            Try
                Using oForm As New frmAdvanceReport()
                    oForm.WizardType = frmAdvanceReport.ReportWizardType.EditReport
                    oForm.ReportName = Reports.WriteAdvancedReport(Path.Combine(msFolder, "Book.xls"), sGraph)
                    oForm.Show()
                    oForm.DI5_NavigationBar1.diprop_SelectedItem = "2"
                    Gallery.GalleryFormTests.Answer(Of frmPresentationImageSize)(Sub(f)
                                                                                    f.txtWidth.Text = "200"
                                                                                    f.txtHeight.Text = "100"
                                                                                    f.btnOk.PerformClick()
                                                                                End Sub, Sub() GetType(frmAdvanceReport).GetMethod("picThumbnail_DoubleClick", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(oForm, {oForm.pnlPreview.Controls(0), EventArgs.Empty}))
                    GetType(frmAdvanceReport).GetMethod("DI5_NavigationBar1_DINav_Finish_Clicked", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(oForm, Nothing)
                End Using
                Dim oPicture As SpreadsheetGear.Shapes.IShape = Factory.GetWorkbook(sSaved).Worksheets(0).Shapes(1)
                Using oImage As Image = Image.FromFile(Path.Combine([Global].gsFldrStock, "Temp", "Regions - Graph.jpg"))
                    Assert.Equal(oImage.Width / oImage.Height, oPicture.Width / oPicture.Height, 1)
                End Using
            Finally
                [Global].gsFldrGall = sGalleryBefore
                File.Delete(sSaved)
            End Try
        End Sub

    End Class

End Namespace
