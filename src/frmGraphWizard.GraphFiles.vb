' Builds the graph wizard's workbook and chart files and shows them either in a docked Excel
' window or in a SpreadsheetGear control, depending on the user preference ShowExcel.
' GenerateNewExcelFile drives the work: it copies chart styling into the table template and
' produces the workbook. It then formats the chart through Excel or loads it into SpreadsheetGear,
' and caches both the workbook and the serialized GraphPresentation. TempGraphPresentation holds a
' snapshot taken after generation, which ApplyTemplate compares against so an unchanged
' presentation is not reformatted. The later wizard steps fill the gallery location, file list and
' template list that decide how the result is saved and styled.
Imports GaltaRio.Lib.DI_LibDAL.Connection
Imports GaltaRio.Lib.DI_LibBAL.UI.Printing
Imports GaltaRio.Lib.DI_LibBAL.UI.Common
Imports GaltaRio.Lib.DI_LibSDMX.Utility
Imports GaltaRio.Lib.DI_LibDAL
Imports GaltaRio.Lib.DI_LibBAL.UI
Imports GaltaRio.Lib.DI_LibBAL.UI.Presentations
Imports GaltaRio.Lib.DI_LibBAL.UI.Presentations.Common
Imports GaltaRio.Lib.DI_LibBAL.UI.Presentations.Graph
Imports GaltaRio.Lib.DI_LibBAL.UI.UserPreference
Imports GaltaRio.Lib.DI_LibBAL.Utility
Imports GaltaRio.Lib.DI_LibExcel
Imports GaltaRio.UC.DI_UCControls
Imports GaltaRio.Lib.DI_LibBAL.DataView
Imports System.Runtime.InteropServices.Marshal
Imports System.IO
Imports System.Globalization

Partial Public Class frmGraphWizard
    Inherits GaltaRio.UC.DI_UCRTLControl.RTLForm

    ''' <summary>
    ''' Late-bound Excel workbook opened or reused by LoadExcel; later calls to LoadExcel save it,
    ''' and DisposeExcel closes it without saving.
    ''' </summary>
    Private mxlBook As Object
    ''' <summary>
    ''' Late-bound Excel worksheet reference; DisposeExcel clears it.
    ''' </summary>
    Private mxlSheet As Object

    Private ImageName As String
    ''' <summary>
    ''' Folder holding the graph style template files; its file names, without extension, fill
    ''' cmbTemplate, and None.xml is the fallback style.
    ''' </summary>
    Private GraphTemplateFolder As String = Path.Combine(gsFldrStock, "Format\Graph")
    ''' <summary>
    ''' Chooses LoadExcel's final step: when True the saved print settings are applied, otherwise
    ''' the page setup is loaded.
    ''' </summary>
    Dim ApplySavedPrintSettings As Boolean

#Region "Graph Presentation Mode "
    ' Flag that determines the mode of current presentation
    ' viz. Wizard Mode, Gallery Mode, Excel Mode
    Private _WizardMode As GaltaRio.Lib.DI_LibBAL.UI.Presentations.Presentation.WizardMode

#End Region

#Region "Graph Wizard 4 Step Private Variables "
#End Region

#Region "Graph Wizard 4 Step Public Variables "
#End Region

#Region "Graph Wizard Step 4 Private Variables "
#End Region

    ''' <summary>
    ''' Only runs when Excel is not shown. It fills a copy of the blank template workbook with grid
    ''' data, then renders a chart image from it.
    ''' </summary>
    Private Sub GenerateNonExcelFile()
        If Not _DbUserPreference.General.ShowExcel Then

            GraphPresentation.TablePresentation.PresentationType = Presentation.PresentationType.Grid
            GraphPresentation.TablePresentation.XLSSheetIndex = 1

            ' The name is year, month, day, hour, minute and second joined without separators or
            ' padding; for instance hour 9, minute 5 and second 7 contribute "957".
            _ExcelFileName = Now.Year.ToString & Now.Month.ToString & Now.Day.ToString & Now.TimeOfDay.Hours.ToString() & Now.TimeOfDay.Minutes.ToString() & Now.TimeOfDay.Seconds.ToString() & ".xls"

            ' The template is copied over any file of the same name, so generation always starts
            ' from an unmodified template.
            File.Copy(Path.Combine(gsFldrGraphTemplate, "GraphNonExcelTemplate.xls"), Path.Combine(Path.Combine(gsFldrStock, "Temp\Graph\"), _ExcelFileName), True)

            ' GeneratePresentation returns the name of the file it wrote; an empty result skips
            ' the chart image entirely.
            _ExcelFileName = GraphPresentation.TablePresentation.GeneratePresentation(gsFldrStock + "Temp\Graph", _ExcelFileName)

            If Not String.IsNullOrEmpty(_ExcelFileName) Then

                GraphPresentation.Height = 600
                GraphPresentation.Width = 800
                ' The user's Excel chart type preference is mapped to the matching SpreadsheetGear
                ' chart type. ApplyInfragisticsDefaultSettings reads it next, so this mapping has
                ' to come first.
                GraphPresentation.SpreadsheetGearChartType = GraphPresentation.GetSpreadsheetChartTypeFromXlChartType(goUserPreference.Chart.ChartType)

                ApplyInfragisticsDefaultSettings()
                ImageName = GraphPresentation.GenerateGraph(gsFldrStock + "Temp\Graph", True)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Only runs when Excel is not shown. It prepares a bare data grid, with footnotes inline by
    ''' indicator and type and with comments, title rows, source and Excel display off, and builds
    ''' the chart workbook from it.
    ''' </summary>
    Private Sub GenerateNonExcelSpreadsheetFile()
        If Not _DbUserPreference.General.ShowExcel Then
            GraphPresentation.TablePresentation.PresentationType = Presentation.PresentationType.Grid

            GraphPresentation.TablePresentation.TemplateStyle.Footnotes.FontTemplate.TableFootnoteInLine = FootNoteDisplayStyle.ByIndictorAndType
            GraphPresentation.TablePresentation.TemplateStyle.Comments.Show = False

            GraphPresentation.TablePresentation.HideTitleSubtitleRows = True
            GraphPresentation.TablePresentation.ShowSource = False
            GraphPresentation.TablePresentation.ShowExcel = False
            GraphPresentation.TablePresentation.XLSSheetIndex = 1

            _ExcelFileName = Now.Year.ToString & Now.Month.ToString & Now.Day.ToString & Now.TimeOfDay.Hours.ToString() & Now.TimeOfDay.Minutes.ToString() & Now.TimeOfDay.Seconds.ToString() & ".xls"
            File.Copy(Path.Combine(gsFldrGraphTemplate, "GraphNonExcelTemplate.xls"), Path.Combine(Path.Combine(gsFldrStock, "Temp\Graph\"), _ExcelFileName), True)

            ' _ExcelFileName is replaced by the name GenerateGraph returns; GenerateNewExcelFile
            ' treats an empty value as failure.
            _ExcelFileName = GraphPresentation.GenerateGraph(gsFldrStock + "Temp\Graph", _ExcelFileName)
        End If
    End Sub

    ''' <summary>
    ''' Reformats the open Excel chart only when the presentation differs from the last snapshot,
    ''' ignoring indicator differences, or when a new file was requested.
    ''' </summary>
    Private Sub ApplyTemplate()
        If _DbUserPreference.General.ShowExcel Then
            Try
                GraphPresentation.GraphObjectComparison = GraphPresentation.ObjectComparison.AllExceptIndicator
                If Not GraphPresentation.Equals(TempGraphPresentation) Or IsGenerateNewExcelFile Then

                    Dim bOpenFromBlank As Boolean = False
                    ' The workbook is reopened when none is open or when the active workbook's
                    ' file name differs from _ExcelFileName, compared case-insensitively.
                    If goExcel.ExcelApp.Workbooks.Count = 0 OrElse Not Path.GetFileName(goExcel.ExcelApp.ActiveWorkbook.FullName).ToLower = _ExcelFileName.ToLower Then
                        bOpenFromBlank = True
                    End If

                    If bOpenFromBlank = True Then
                        ' Any other open workbook is closed first so the newly opened file becomes
                        ' the active one.
                        If goExcel.ExcelApp.Workbooks.Count <> 0 Then
                            goExcel.CloseWorkbook()
                        End If

                        goExcel.ExcelApp.Workbooks.Open(Path.Combine(Path.Combine(gsFldrStock, "Temp\Graph\"), _ExcelFileName))
                    End If

                    goExcel.ExcelChartFormatting(GraphPresentation, False, _DbUserPreference.Chart.ChartType)

                End If

            Catch ex As Exception
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Applies the chart look to the table template, generates the workbook, then shows and caches
    ''' it. Any exception outside the inner block is caught and ignored.
    ''' </summary>
    Private Sub GenerateNewExcelFile()
        Dim prvCI As CultureInfo

        Try

            GraphPresentation.GraphAppearence.Comments.Show = False
            GraphPresentation.TablePresentation.HideTitleSubtitleRows = True

            'Convert Chart Properties to Template Format
            GraphPresentation.TablePresentation.TemplateStyle = DirectCast(GraphPresentation.GraphAppearence.Clone(), StyleTemplate)
            GenerateExcelFile()
            ' When Excel is shown this call does nothing, so _ExcelFileName keeps the value set by
            ' GenerateExcelFile.
            GenerateNonExcelSpreadsheetFile()
            If Not String.IsNullOrEmpty(_ExcelFileName) Then

                prvCI = System.Threading.Thread.CurrentThread.CurrentCulture
                ' The thread culture is switched to en-US for the Excel and file work below and is
                ' restored in the Finally block, even after an error.
                System.Threading.Thread.CurrentThread.CurrentCulture = New CultureInfo("en-US")

                Try

                    If _DbUserPreference.General.ShowExcel Then
                        ' The chart range, template and legend are set up only for a freshly
                        ' generated file; ApplyTemplate then runs in either case.
                        If IsGenerateNewExcelFile Then
                            goExcel.DefineChartRange(gsFldrStock + "Temp\Graph\" + _ExcelFileName, _DbUserPreference.Chart.ChartType, GraphPresentation.TablePresentation.Title, GraphPresentation.TablePresentation.Subtitle, 0, GraphPresentation.TablePresentation.DataTableRowCount, GetLngStringValue(GetLanguageFile(), "GRAPH"), "")
                            goExcel.LoadTemplate(gsFldrGraphTemplate, Path.Combine(Path.Combine(gsFldrStock, "Temp\Graph\"), _ExcelFileName))

                            goExcel.LegendFormatting(GraphPresentation)
                        End If
                        ApplyTemplate()

                        ' Legend colors are set for every chart type except pie.
                        If Not _DbUserPreference.Chart.ChartType = Excel.XlChartType.xlPie Then
                            goExcel.SetLegendColor(_DbUserPreference.Chart.ChartType)
                        End If

                    Else
                        If Not _DbUserPreference.General.ShowExcel Then
                            LoadSpreadsheetGear(_ExcelFileName)
                        End If
                    End If

                    ' The workbook and the serialized presentation are cached under fixed names,
                    ' so each generation overwrites the previous cache.
                    If Not Directory.Exists(msFldrCache) Then Directory.CreateDirectory(msFldrCache)
                    File.Copy(Path.Combine(gsFldrStock, "Temp\Graph\" & _ExcelFileName), Path.Combine(msFldrCache, GRAPH_CACHE), True)
                    GraphPresentation.Save(Path.Combine(msFldrCache, SERIALIZE_GRAPH_CACHE))

                    ' The snapshot is taken only in wizard mode with a page number other than -1;
                    ' ApplyTemplate compares against it to decide whether to reformat.
                    If _PresentationMode = GraphPresentationMode.WizardMode AndAlso miPgNumber <> -1 Then
                        TempGraphPresentation = DirectCast(GraphPresentation.Clone(), GraphPresentation)
                    End If

                Catch ex As Exception
                    ShowErrorMessage(ex)
                Finally
                    System.Threading.Thread.CurrentThread.CurrentCulture = prvCI
                End Try
            End If

        Catch ex As Exception
        End Try
    End Sub

#Region "Excel Presentations"


    ''' <summary>
    ''' Opens or reuses the chart workbook when a new file was requested, then docks Excel inside
    ''' pnlExcel. Any exception stops the remaining steps without notice.
    ''' </summary>
    Private Sub LoadExcel()
        Try

            If IsGenerateNewExcelFile Then
                goExcel.SetExcelToForeground()

                ' The first open workbook is reused only if its file name matches _ExcelFileName,
                ' ignoring case; otherwise the open workbook is closed and the file reopened.
                If goExcel.ExcelApp.Workbooks.Count > 0 AndAlso Path.GetFileName(goExcel.ExcelApp.Workbooks(1).FullName).ToLower = Path.GetFileName(_ExcelFileName).ToLower Then
                    'Open presentation from saved / existing xls
                    mxlBook = goExcel.ExcelApp.ActiveWorkbook
                Else

                    goExcel.CloseWorkbook()

                    ' A bare file name is resolved against the temp graph folder; a name with a
                    ' directory is opened as given.
                    If String.IsNullOrEmpty(Path.GetDirectoryName(_ExcelFileName)) Then
                        mxlBook = goExcel.ExcelApp.Workbooks.Open(gsFldrStock + "Temp\Graph\" + _ExcelFileName)
                    Else
                        mxlBook = goExcel.ExcelApp.Workbooks.Open(_ExcelFileName)
                    End If
                End If

                ' The first sheet is selected and then the first chart, which leaves the chart in
                ' front.
                mxlBook.Sheets(1).Select()
                goExcel.ExcelApp.Charts(1).Select()
            End If

            'Dock Excel in the Window
            goExcel.SetParent(pnlExcel.Handle.ToInt32())
            ' The size is set again after the workbook is saved, which follows these display
            ' changes.
            goExcel.SetAppSize(pnlExcel, False, True)

            goExcel.ExcelApp.DisplayFormulaBar = False
            goExcel.ExcelApp.DisplayStatusBar = False
            goExcel.ExcelApp.DisplayExcel4Menus = False
            goExcel.ExcelApp.DisplayFunctionToolTips = False

            goExcel.ExcelApp.CommandBars.ActiveMenuBar.Enabled = True

            goExcel.ExcelApp.Visible = True

            ' A failure setting the zoom is ignored so that docking and saving still run.
            Try
                goExcel.ExcelApp.ActiveWindow.Zoom = 75
            Catch ex As Exception
            End Try
            pnlExcel.Visible = True

            ' When no new file was requested, mxlBook must still hold the workbook from an earlier
            ' call; otherwise the exception ends this method early.
            mxlBook.Save()
            goExcel.SetAppSize(pnlExcel, False, True)

            mbRegenrateGraph = False

            If ApplySavedPrintSettings Then
                ApplyPrintSettings(False)
            Else
                LoadPageSetup()
            End If
        Catch ex As Exception
        End Try
    End Sub



#End Region

#Region "Loads Spreadsheet Gear"
    ''' <summary>
    ''' Shows the given workbook in the SpreadsheetGear control, closing whatever was open. A name
    ''' with no directory is taken from the temp graph folder.
    ''' </summary>
    Private Sub LoadSpreadsheetGear(ByVal excelfilename As String)

        moSpreadsheet.Visible = True

        ' The control is locked while its workbook is swapped and configured.
        moSpreadsheet.GetLock()

        If Not IsNothing(moSpreadsheet.ActiveWorkbook) Then
            moSpreadsheet.ActiveWorkbook.Close()
        End If

        If Not String.IsNullOrEmpty(Path.GetDirectoryName(excelfilename)) Then
            moSpreadsheet.ActiveWorkbook = SpreadsheetGear.Factory.GetWorkbook(excelfilename)
        Else
            moSpreadsheet.ActiveWorkbook = SpreadsheetGear.Factory.GetWorkbook(gsFldrStock + "Temp\Graph\" + excelfilename)
        End If
        moSpreadsheet.ActiveWorkbook.DisplayDrawingObjects = CType(0, SpreadsheetGear.DisplayDrawingObjects)
        ' Worksheet headings are hidden so only the data and chart remain visible.
        moSpreadsheet.ActiveWorksheetWindowInfo.DisplayHeadings = False
        moSpreadsheet.ReleaseLock()

        ' The graph is marked as current, the same as after LoadExcel.
        mbRegenrateGraph = False
    End Sub

#End Region

#Region "Dispose off instances"
    ''' <summary>
    ''' Closes the Excel workbook without saving, deletes the session file and closes the Excel
    ''' app's workbook. The thread culture is set to en-US for the duration and restored afterwards.
    ''' </summary>
    Private Sub DisposeExcel()
        Dim prvCI As CultureInfo = System.Threading.Thread.CurrentThread.CurrentCulture
        Try

            System.Threading.Thread.CurrentThread.CurrentCulture = New System.Globalization.CultureInfo("en-US")
            mxlSheet = Nothing

            If Not IsNothing(mxlBook) Then
                mxlBook.Close(False)
            End If

            mxlBook = Nothing

            ' Deletes the file used for current session
            File.Delete(gsFldrStock + "\temp\Graph.xls")

            ' Close the current Excel File
            If IsNothing(goExcel) = False AndAlso IsNothing(goExcel.ExcelApp) = False Then
                goExcel.CloseWorkbook()
            End If

        Catch ex As Exception
        Finally
            System.Threading.Thread.CurrentThread.CurrentCulture = prvCI
        End Try
    End Sub


#End Region

    ''' <summary>
    ''' Sets default axis extents before a chart image is rendered. For chart type values 6 or 39
    ''' the Y axis extent is 10, or 70 when X axis series labels are shown.
    ''' </summary>
    Private Sub ApplyInfragisticsDefaultSettings()

        If GraphPresentation.SpreadsheetGearChartType = CType(6, SpreadsheetGear.Charts.ChartType) Or GraphPresentation.SpreadsheetGearChartType = CType(39, SpreadsheetGear.Charts.ChartType) Then
            'Setting default Graph Sppearance on changing Chart type
            'To protect series lable being hide on changing the type of chart

            GraphPresentation.GraphAppearence.YAxis.Extent = 10
            If GraphPresentation.GraphAppearence.XAxisSeriesLabel.Show Then
                GraphPresentation.GraphAppearence.YAxis.Extent = 70
            End If
        Else
            ' For other chart types the X axis extent grows with the row count: 15 rows or fewer
            ' give 20, 16 to 25 give 40, and 26 or more give 60.
            If GraphPresentation.TablePresentation.PresentationDataRowCount <= 15 Then
                GraphPresentation.GraphAppearence.XAxis.Extent = 20
            ElseIf GraphPresentation.TablePresentation.PresentationDataRowCount <= 25 Then
                GraphPresentation.GraphAppearence.XAxis.Extent = 40
            Else
                GraphPresentation.GraphAppearence.XAxis.Extent = 60
            End If
        End If
    End Sub

    ''' <summary>
    ''' Replaces the chart on the localized graph sheet with a new chart built from the used range
    ''' of the localized Table sheet, then saves the workbook.
    ''' </summary>
    Private Sub InsertChart()
        LoadSpreadsheetGear(_ExcelFileName)

        Dim sheet As SpreadsheetGear.IWorksheet
        Dim chartObject As SpreadsheetGear.Shapes.IShape
        Dim chartObjects As SpreadsheetGear.Shapes.IShapes
        Dim albChart As SpreadsheetGear.Charts.IChart
        Dim dataSource As SpreadsheetGear.IRange
        moSpreadsheet.GetLock()
        Try

        ' Selecting the graph sheet makes it the active worksheet, so the shapes read next belong
        ' to it.
        moSpreadsheet.ActiveWorkbook.Sheets(DILanguage.GetLanguageString(GRAPH)).Select()

        sheet = CType(moSpreadsheet.ActiveWorkbook.Sheets(DILanguage.GetLanguageString("Table")), SpreadsheetGear.IWorksheet)
        chartObjects = moSpreadsheet.ActiveWorksheet.Shapes

        ' Only the first shape is deleted, so a graph sheet with a single chart ends up with
        ' exactly the new one.
        If chartObjects.Count > 0 Then chartObjects.Item(0).Delete()

        ' The chart is placed at 10,10 with a size of 500 by 400.
        chartObject = chartObjects.AddChart(10, 10, 500, 400)
        albChart = chartObject.Chart
        dataSource = sheet.Range(moSpreadsheet.ActiveWorkbook.Worksheets(DILanguage.GetLanguageString("Table")).UsedRange.Address)
        albChart.SetSourceData(dataSource, CType(0, SpreadsheetGear.Charts.RowCol))
        albChart.ChartType = CType(16, SpreadsheetGear.Charts.ChartType)
        moSpreadsheet.ActiveWorkbook.Save()

        Finally
            ' The lock taken above is released here even if building the chart fails.
            moSpreadsheet.ReleaseLock()
        End Try
    End Sub

    ''' <summary>
    ''' Wizard and gallery modes let the user choose a save location and file name. Excel mode
    ''' clears and disables those inputs and the browse button.
    ''' </summary>
    Private Sub InitiateStep4()
        'Step 1: Initialize required fields with appropriate values
        'Step 2: Load appropriate set of field persentations
        'This procedure is called after the graph has been generated
        Select Case _WizardMode
            Case GaltaRio.Lib.DI_LibBAL.UI.Presentations.Presentation.WizardMode.WizardMode, GaltaRio.Lib.DI_LibBAL.UI.Presentations.Presentation.WizardMode.GalleryMode
                If Not Directory.Exists(gsFldrGall) Then
                    Directory.CreateDirectory(gsFldrGall)
                End If

                ' The last saved location wins; the gallery folder is used only when none has been
                ' recorded.
                If Not String.IsNullOrEmpty(gsLastSavedPresentationLocation) Then
                    txtGalleryLocation.Text = gsLastSavedPresentationLocation
                Else
                    txtGalleryLocation.Text = gsFldrGall
                End If
                txtGalleryLocation.Enabled = True

                txtFileName.Focus()
                txtFileName.Enabled = True
                LoadGalleryFiles()

            Case GaltaRio.Lib.DI_LibBAL.UI.Presentations.Presentation.WizardMode.ExcelMode
                txtGalleryLocation.Text = ""
                txtGalleryLocation.Enabled = False

                txtFileName.Text = ""
                txtFileName.Enabled = False

                btnBrowse.Enabled = False
                LoadGalleryFiles()
        End Select
        ' The step is flagged as processed in every mode, including one that matches neither case.
        mbProcessedStep4 = True
    End Sub

    ''' <summary>
    ''' A missing last saved location is set to the gallery folder here. The chosen folder only
    ''' reaches the text box when the dialog returns OK.
    ''' </summary>
    Private Sub btnBrowse_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnBrowse.Click
        Dim fdlg As New FolderBrowserDialog

        fdlg.ShowNewFolderButton = True
        If String.IsNullOrEmpty(gsLastSavedPresentationLocation) Then
            gsLastSavedPresentationLocation = gsFldrGall
        End If
        fdlg.SelectedPath = gsLastSavedPresentationLocation

        If fdlg.ShowDialog = Windows.Forms.DialogResult.OK Then
            txtGalleryLocation.Text = fdlg.SelectedPath
        End If
        fdlg = Nothing
    End Sub

    ''' <summary>
    ''' Lists .xls files from the gallery folder, not the folder in txtGalleryLocation. Names are
    ''' added without extensions and appended to the existing list items.
    ''' </summary>
    Private Sub LoadGalleryFiles()
        Dim folderPath As String = gsFldrGall
        Dim fileName As String = ""

        Dim directory As DirectoryInfo = New DirectoryInfo(folderPath)

        For Each fi As FileInfo In directory.GetFiles("*.xls")
            fileName = Path.GetFileNameWithoutExtension(fi.Name)
            lstFiles.Items.Add(fileName)
        Next
    End Sub

    ''' <summary>
    ''' Loads the template lists and selects the first template item. When Excel is not shown it
    ''' hides the plot area controls and turns off and disables the title border and background
    ''' options.
    ''' </summary>
    Private Sub InitiateFormat()
        Try
            RefreshListBox()
            FillTemplateList()
            lvwTemplate.Items(0).Selected = True

            If Not goUserPreference.General.ShowExcel Then

                lblPlotArea.Visible = False
                chkShowPlotBgColor.Visible = False
                pnlPloBgColor.Visible = False
                lblPlotBgColor.Visible = False

                chkPlotShowBorder.Visible = False
                pnlPlotBorderColor.Visible = False
                lblPlotBorderColor.Visible = False

                ucTbFormatTitle.DisableFormattingButton(GaltaRio.UC.DI_UCToolbarFormatControl.ToolBarFormatControl.FormatButtonType.Border)

                chkShowBgColor.Checked = False
                chkShowBgColor.Enabled = False

                chkTitleShowBorderColor.Checked = False
                chkTitleShowBorderColor.Enabled = False
                pnlTitleBorderColor.Enabled = False
                lblTitleShowBorderColor.Enabled = False

            End If

        Catch ex As Exception
        End Try
    End Sub


    ''' <summary>
    ''' Lists every file in the template folder by name without extension, leaving out the one named
    ''' None, compared case-insensitively.
    ''' </summary>
    Private Sub LoadTemplateList()
        cmbTemplate.Items.Clear()

        For Each fi As IO.FileInfo In New IO.DirectoryInfo(GraphTemplateFolder).GetFiles
            If IO.Path.GetFileNameWithoutExtension(fi.FullName).ToLower <> "None".ToLower Then
                cmbTemplate.Items.Add(IO.Path.GetFileNameWithoutExtension(fi.FullName))
            End If
        Next
    End Sub

    ''' <summary>
    ''' Makes sure None.xml exists and selects the presentation's template. It falls back to the
    ''' None style when that template cannot be selected.
    ''' </summary>
    Private Sub FillTemplateList()
        Try
            LoadTemplateList()

            ' When None.xml is missing it is created from the current graph appearance.
            If Not File.Exists(Path.Combine(GraphTemplateFolder, "None.xml")) Then
                GraphPresentation.GraphAppearence.SaveStyleTemplate(Path.Combine(GraphTemplateFolder, "None.xml"), GraphPresentation.GraphAppearence)
            End If

            If _WizardMode = GaltaRio.Lib.DI_LibBAL.UI.Presentations.Presentation.WizardMode.WizardMode And String.IsNullOrEmpty(GraphPresentation.TablePresentation.TemplateFileName) Then
                cmbTemplate.SelectedItem = "None"
            Else
                ' A named template with no file is created from the current appearance and added
                ' to the list, unless its name is None.
                If Not File.Exists(GraphTemplateFolder + "\" + GraphPresentation.TablePresentation.TemplateFileName + ".xml") Then
                    GraphPresentation.GraphAppearence.SaveStyleTemplate(GraphTemplateFolder + "\" + GraphPresentation.TablePresentation.TemplateFileName + ".xml", GraphPresentation.GraphAppearence)

                    If Not GraphPresentation.TablePresentation.TemplateFileName.ToLower = "None".ToLower Then
                        cmbTemplate.Items.Add(GraphPresentation.TablePresentation.TemplateFileName)
                    End If
                End If

                cmbTemplate.SelectedItem = GraphPresentation.TablePresentation.TemplateFileName

                ' With TemplateFileName "None", None.xml already exists and "None" is not among
                ' the items, so the selection stays -1 and the None style is loaded.
                If cmbTemplate.SelectedIndex = -1 Then
                    GraphPresentation.TablePresentation.TemplateStyle = StyleTemplate.LoadStyleTemplate(Path.Combine(GraphTemplateFolder, "None.xml"))
                    UpdateTemplate()

                    LoadTemplateFile()
                End If
            End If

        Catch ex As Exception
            ' Errors in this method are reported to the user.
            ShowErrorMessage(ex)
        End Try
    End Sub

End Class
