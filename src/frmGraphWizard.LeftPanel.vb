' Partial code of the graph wizard form that runs its left panel and dialog buttons and pushes the
' edited graph into the parent presentation window. OK and Apply both check the axis lists on page
' 1 and save a style template on page -1. Apply then calls UpdateParentPresentation, which picks
' one of two paths from the user preference. One path builds the chart in an Excel workbook
' embedded in the parent's panel; the other loads the workbook into the parent's SpreadsheetGear
' view. Both paths copy the workbook to the cache folder and serialize the GraphPresentation
' beside it. The shared flag IsGenerateNewExcelFile is computed before each regeneration and set
' back to True afterwards.
Imports GaltaRio.UC
Imports System.IO
Imports GaltaRio.Lib.DI_LibBAL
Imports GaltaRio.Lib.DI_LibExcel
Imports GaltaRio.Lib.DI_LibBAL.UI.UserPreference
Imports GaltaRio.Lib.DI_LibBAL.UI.Presentations
Imports GaltaRio.Lib.DI_LibBAL.Utility
Imports Microsoft.Office.Interop
Imports GaltaRio.Lib.DI_LibBAL.UI.Presentations.Graph
Imports GaltaRio.Lib.DI_LibDAL
Imports GaltaRio.Lib.DI_LibSDMX

Partial Public Class frmGraphWizard
    Inherits GaltaRio.UC.DI_UCRTLControl.RTLForm

#Region "Declaration Section"
#Region "Enumeration"
    ''' <summary>
    ''' Distinguishes the multi-step wizard from a single-step view of the same form.
    ''' </summary>
    Public Enum GraphPresentationMode As Integer
        WizardMode = 0
        SingleStepMode = 1
    End Enum
    Private Enum SaveMode
        Save = 0
        SaveAs = 1
    End Enum


    'Generate workbook again or not.
    Public Enum TemplateComparison As Integer
        ''' <summary>
        ''' ApplyWithoutCompare is the value btnApply_Click hands to the parent before it updates
        ''' the presentation.
        ''' </summary>
        ApplyWithoutCompare = 0
        ApplyWithCompare = 1
        DoNotApplyTemplateSettings = 2
    End Enum

#End Region

    ''' <summary>
    ''' File name, inside msFldrCache, under which GraphPresentation is serialized next to the
    ''' workbook copied to GRAPH_CACHE.
    ''' </summary>
    Friend Const SERIALIZE_GRAPH_CACHE As String = "Graph.xml"
#End Region

#Region "Declaration Section"

    Private IsGenerateNewPresentation As Boolean


    'User preferences

    'Excel File Name

#End Region

#Region "Controls"
#End Region

#Region "Property"

#End Region


#Region "Functions/Subs"
    ''' <summary>
    ''' Set checked status Toolbar Button
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub SetToolbarChekedStatus(ByVal chartytype As Integer)
        ' Maps a chart type code to the toolbar so that exactly one of the four chart-type buttons
        ' is checked. Code 4 checks Column, 5 checks Area, 51 checks Line and 57 checks Bar; any
        ' other code leaves all four buttons as they were.
        Select Case chartytype
            Case 4
                DI5_ToolBar1.Buttons(UC.DI_UCToolbarControl.ButtonTypes.ChartTypeBar).Checked = False
                DI5_ToolBar1.Buttons(UC.DI_UCToolbarControl.ButtonTypes.ChartTypeLine).Checked = False
                DI5_ToolBar1.Buttons(UC.DI_UCToolbarControl.ButtonTypes.ChartTypeColumn).Checked = True
                DI5_ToolBar1.Buttons(UC.DI_UCToolbarControl.ButtonTypes.ChartTypeArea).Checked = False
            Case 5
                DI5_ToolBar1.Buttons(UC.DI_UCToolbarControl.ButtonTypes.ChartTypeBar).Checked = False
                DI5_ToolBar1.Buttons(UC.DI_UCToolbarControl.ButtonTypes.ChartTypeLine).Checked = False
                DI5_ToolBar1.Buttons(UC.DI_UCToolbarControl.ButtonTypes.ChartTypeColumn).Checked = False
                DI5_ToolBar1.Buttons(UC.DI_UCToolbarControl.ButtonTypes.ChartTypeArea).Checked = True
                IsPieChart = True
            Case 51
                DI5_ToolBar1.Buttons(UC.DI_UCToolbarControl.ButtonTypes.ChartTypeBar).Checked = False
                DI5_ToolBar1.Buttons(UC.DI_UCToolbarControl.ButtonTypes.ChartTypeLine).Checked = True
                DI5_ToolBar1.Buttons(UC.DI_UCToolbarControl.ButtonTypes.ChartTypeColumn).Checked = False
                DI5_ToolBar1.Buttons(UC.DI_UCToolbarControl.ButtonTypes.ChartTypeArea).Checked = False
            Case 57
                DI5_ToolBar1.Buttons(UC.DI_UCToolbarControl.ButtonTypes.ChartTypeBar).Checked = True
                DI5_ToolBar1.Buttons(UC.DI_UCToolbarControl.ButtonTypes.ChartTypeLine).Checked = False
                DI5_ToolBar1.Buttons(UC.DI_UCToolbarControl.ButtonTypes.ChartTypeColumn).Checked = False
                DI5_ToolBar1.Buttons(UC.DI_UCToolbarControl.ButtonTypes.ChartTypeArea).Checked = False
            Case Else

        End Select
        ' The footnote button follows the current footnote setting for every code, including codes
        ' that match no case above.
        If GraphPresentation.GraphAppearence.Footnotes.Show Then
            DI5_ToolBar1.Buttons(UC.DI_UCToolbarControl.ButtonTypes.ViewFootNode).Checked = True
        Else
            DI5_ToolBar1.Buttons(UC.DI_UCToolbarControl.ButtonTypes.ViewFootNode).Checked = False
        End If

    End Sub
    ''' <summary>
    ''' Save style template if requested and close the wizard with OK
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub btnOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOk.Click
        ' On page 1 the rows list must pass CheckAxisContent; if it fails, the handler returns and
        ' the dialog stays open with no result set.
        If miPgNumber = 1 Then
            If Not CheckAxisContent(lstRows) Then Exit Sub
        End If
        ' Page -1 means a style template is being saved. SaveTemplateValue runs first so the
        ' appearance holds the form's values before it is written. The file is named
        ' TemplateFileName plus ".xml" inside GraphTemplateFolder, for example "MyStyle" becomes
        ' "MyStyle.xml" there.
        If miPgNumber = -1 Then ''IF Save style template signal receive
            SaveTemplateValue()
            GraphPresentation.GraphAppearence.SaveStyleTemplate(System.IO.Path.Combine(GraphTemplateFolder, GraphPresentation.TablePresentation.TemplateFileName & ".xml"), GraphPresentation.GraphAppearence)
        End If

        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub
    ''' <summary>
    ''' Apply graph settings to the parent presentation
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub btnApply_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnApply.Click
        Try
            If miPgNumber = 1 Then
                If Not CheckAxisContent(lstRows) Then Exit Sub
            End If
            If miPgNumber = -1 Then ''IF Save style template signal receive
                SaveTemplateValue()
                GraphPresentation.GraphAppearence.SaveStyleTemplate(System.IO.Path.Combine(GraphTemplateFolder, GraphPresentation.TablePresentation.TemplateFileName & ".xml"), GraphPresentation.GraphAppearence)
            End If
            ' The parent is told to apply the format without comparison before its presentation is
            ' rebuilt.
            ParentRef.ApplyFormat = TemplateComparison.ApplyWithoutCompare
            UpdateParentPresentation()
            ' UpdateParentPresentation passes ParentRef.TempGraphPresentation to CreateNewExcel
            ' before this line replaces it with a clone of the current settings, so that call
            ' still sees the snapshot from the previous apply. Any exception in these steps ends
            ' the handler without a message.
            ParentRef.TempGraphPresentation = GraphPresentation.Clone

        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Close the wizard
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
        Me.Close()
    End Sub
    ''' <summary>
    ''' Cancel the wizard
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        ' Setting DialogResult on a modally shown form closes it, so no explicit Close is needed
        ' here.
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
    End Sub


    ''' <summary>
    ''' Call during load of wizard, load print settings and sort list
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub LoadLeftPanel()


        ' In the lite setup the slide bar save link is disabled.
        If [Global].IsDILiteSetup Then
            lnlSlidebarSave.Enabled = False
        End If
        ' Saved print settings win over the default page setup. The sort list is filled in either
        ' case.
        If ApplySavedPrintSettings Then
            ApplyPrintSettings(False)
        Else
            LoadPageSetup()
        End If
        FillSort()

    End Sub
    ''' <summary>
    ''' Update Steps
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub UpdateSteps()
        ' Only page 1 reloads the graph steps and marks the presentation as open; every other page
        ' number does nothing.
        Select Case miPgNumber
            Case 1
                miPgNumber = 1
                LoadGraphSteps()
                [Global].gbPresentationOpen = True
        End Select
    End Sub
    Private Sub UpdateParentPresentation()

        [Global].goWaitControl.ShowWaitAnimator()
        'When generating graph through Presentation Wizard
        [Global].gbPresentationOpen = True

        ' The table presentation gets its own copy of the graph appearance as its template style,
        ' so later edits in the wizard do not change it through a shared object.
        GraphPresentation.TablePresentation.TemplateStyle = GraphPresentation.GraphAppearence.Clone()

        'Check tempPath and ActualPath
        IsGenerateNewExcelFile = CreateNewExcel(ParentRef.TempGraphPresentation)


        ''for hiding title subtitle rows of excel sheet
        GraphPresentation.TablePresentation.HideTitleSubtitleRows = True


        ''Make table use SpreadsheetGear instead of Excel
        If _DbUserPreference.General.ShowExcel = True Then
            ' The ShowExcel preference selects the rendering path: Excel interop when True,
            ' SpreadsheetGear otherwise.
            LoadParentExcel()
        Else
            LoadParentSpreadsheetGear()
        End If
        ' The flag is set back to True after each update, so it holds CreateNewExcel's result only
        ' for the duration of this call.
        IsGenerateNewExcelFile = True

        [Global].goWaitControl.HideWaitAnimator()

    End Sub

    Private Sub LoadParentExcel()
        Try
            'For hiding title subtitle rows of excel spreadsheet
            GraphPresentation.TablePresentation.HideTitleSubtitleRows = True

            'Make graph in Excel
            GenerateExcelFile()
            ' The old workbook is closed only when a new file is to be generated, so an unchanged
            ' graph keeps its open workbook.
            Try
                If IsGenerateNewExcelFile Then
                    '' Remove any extra workbooks in the preview excel application
                    If Not IsNothing([Global].goExcel) AndAlso Not IsNothing([Global].goExcel.ExcelApp) Then
                        [Global].goExcel.CloseWorkbook()
                    End If
                End If

                'TM-The Excel function 'ApplyTemplate' uses the sheet names on the basis of English.
                'but for other lang there is possibility to change the sheet names. Which makes this
                'function unsuccessful
                Dim ci As System.Globalization.CultureInfo = Threading.Thread.CurrentThread.CurrentCulture
                Threading.Thread.CurrentThread.CurrentCulture = New System.Globalization.CultureInfo("en-US")
                Try

                    ' The template load, chart range, legend format and legend colour steps run
                    ' only for a newly generated file. ApplyTemplate below runs on every call.
                    If IsGenerateNewExcelFile Then
                        clsExcel.LoadTemplate([Global].goExcel, [Global].gsFldrGraphTemplate, Path.Combine(Path.Combine([Global].gsFldrStock, "Temp\Graph\"), _ExcelFileName))
                        clsExcel.DefineChartRange([Global].goExcel, [Global].gsFldrStock + "Temp\Graph\" + _ExcelFileName, _DbUserPreference.Chart.ChartType, GraphPresentation.TablePresentation.Title, GraphPresentation.TablePresentation.Subtitle, 0, GraphPresentation.TablePresentation.DataTableRowCount, [Global].GetLngStringValue([Global].GetLanguageFile(), "GRAPH"), "")
                        clsExcel.LegendFormatting([Global].goExcel, GraphPresentation)
                        clsExcel.SetLegendColor([Global].goExcel, _DbUserPreference.Chart.ChartType)
                    End If

                    ApplyTemplate()

                    ' The snapshot is taken before the cache copy. A failed copy or serialization
                    ' is caught on its own so it does not stop the embedding steps that follow.
                    TempGraphPresentation = GraphPresentation.Clone
                    Try
                        File.Copy(Path.Combine([Global].gsFldrStock, "Temp\Graph\" + _ExcelFileName), Path.Combine(msFldrCache, GRAPH_CACHE), True)
                        GraphPresentation.Save(Path.Combine(msFldrCache, SERIALIZE_GRAPH_CACHE))
                    Catch ex As Exception

                    End Try

                    ' Excel is brought forward, re-parented into the parent's pnlExcel through the
                    ' panel's window handle, and sized to it.
                    [Global].goExcel.SetExcelToForeground()
                    [Global].goExcel.SetParent(ParentRef.pnlExcel.Handle.ToInt32)
                    [Global].goExcel.SetAppSize(ParentRef.pnlExcel, False, True)
                    ' Only file names are compared, in lower case, so "C:\a\Chart.XLS" matches
                    ' "chart.xls". If Excel has no workbook, or the first one is another file, the
                    ' workbook is closed and reopened from the stock Temp\Graph folder.
                    If ((Not [Global].goExcel.ExcelApp.Workbooks.Count <= 0) AndAlso _
                     (Path.GetFileName([Global].goExcel.ExcelApp.Workbooks(1).FullName).ToLower = Path.GetFileName(_ExcelFileName).ToLower)) Then
                        mxlBook = [Global].goExcel.ExcelApp.ActiveWorkbook
                    Else
                        [Global].goExcel.CloseWorkbook()
                        mxlBook = [Global].goExcel.ExcelApp.Workbooks.Open([Global].gsFldrStock + "Temp\Graph\" + _ExcelFileName)
                    End If

                    ' Selects the first sheet and then the first chart, so the embedded view opens
                    ' on the chart.
                    mxlBook.Sheets(1).Select()
                    [Global].goExcel.ExcelApp.Charts(1).Select()

                    ' Hides the formula bar, status bar, Excel 4 menus and function tooltips in
                    ' the embedded Excel window.
                    [Global].goExcel.ExcelApp.DisplayFormulaBar = False
                    [Global].goExcel.ExcelApp.DisplayStatusBar = False
                    [Global].goExcel.ExcelApp.DisplayExcel4Menus = False
                    [Global].goExcel.ExcelApp.DisplayFunctionToolTips = False

                    '' Make sure new toolbar version is active
                    [Global].goExcel.ExcelApp.CommandBars.ActiveMenuBar.Enabled = True

                    [Global].goExcel.ExcelApp.Visible = True

                    ' The zoom is set in its own Try so a window that rejects it does not skip
                    ' showing the panel and saving the book.
                    Try
                        [Global].goExcel.ExcelApp.ActiveWindow.Zoom = 75
                    Catch ex As Exception
                    End Try
                    ParentRef.pnlExcel.Visible = True
                    mxlBook.Save()
                Catch ex As Exception
                Finally
                    ' The culture captured before the switch to en-US is restored whether or not
                    ' any step failed.
                    Threading.Thread.CurrentThread.CurrentCulture = ci
                End Try

            Catch ex As Exception

            End Try
            ' Reached even when the inner steps failed, since their exceptions are caught above.
            mbRegenrateGraph = False

        Catch ex As Exception

        End Try
    End Sub
    Private Sub LoadParentSpreadsheetGear()

        Try


            ''Check that UserPreference is changed.Then only take action.
            If ([Global].goUserPreference.General.ShowExcel = False) Then

                ' This view belongs to the wizard; the parent's moSpreadsheet is updated below.
                moSpreadsheet.Visible = True


                GenerateNonExcelSpreadsheetFile()


                ' With no file name there is nothing to load, and the parent view keeps its
                ' current workbook.
                If Not String.IsNullOrEmpty(_ExcelFileName) Then
                    Dim ci As System.Globalization.CultureInfo = Threading.Thread.CurrentThread.CurrentCulture
                    Threading.Thread.CurrentThread.CurrentCulture = New System.Globalization.CultureInfo("en-US")
                    Try
                        ' The view is locked while its ActiveWorkbook is closed, replaced and
                        ' changed, and released in Finally, also when one of these steps fails.
                        ParentRef.moSpreadsheet.GetLock()
                        ParentRef.moSpreadsheet.ActiveWorkbook.Close()

                        ' A name with a directory part is used as given. A bare name such as
                        ' "Book.xls" is resolved to the stock folder plus "Temp\Graph\Book.xls".
                        If Not String.IsNullOrEmpty(Path.GetDirectoryName(_ExcelFileName)) Then
                            ParentRef.moSpreadsheet.ActiveWorkbook = SpreadsheetGear.Factory.GetWorkbook(_ExcelFileName)
                        Else
                            ParentRef.moSpreadsheet.ActiveWorkbook = SpreadsheetGear.Factory.GetWorkbook([Global].gsFldrStock + "Temp\Graph\" + _ExcelFileName)
                        End If

                        ParentRef.moSpreadsheet.Visible = True
                        ' The workbook is saved before the file is copied to the cache, so the
                        ' copy holds the state just loaded.
                        ParentRef.moSpreadsheet.ActiveWorkbook.Save()
                        Try
                            File.Copy(_ExcelFileName, Path.Combine(msFldrCache, GRAPH_CACHE), True)
                            GraphPresentation.Save(Path.Combine(msFldrCache, SERIALIZE_GRAPH_CACHE))
                        Catch ex As Exception

                        End Try
                        ' Row and column headings are hidden, and drawing objects are set to show
                        ' shapes, so the chart is displayed.
                        ParentRef.moSpreadsheet.ActiveWorksheetWindowInfo.DisplayHeadings = False
                        ParentRef.moSpreadsheet.ActiveWorkbook.DisplayDrawingObjects = SpreadsheetGear.DisplayDrawingObjects.DisplayShapes
                    Catch ex As Exception
                    Finally
                        ParentRef.moSpreadsheet.ReleaseLock()
                        Threading.Thread.CurrentThread.CurrentCulture = ci
                    End Try
                End If
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Paint gradient effect on the splitter
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub RtlSplitter1_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles RtlSplitter1.Paint
        ' Paints the splitter with the shared gradient used for bars.
        [Global].SetControlGradientEffect(sender, [Global].GRAD_EffectFor.BARS, e)
    End Sub

    Private Sub UpdatePresentation()
        [Global].goWaitControl.ShowWaitAnimator()
        mbRegenrateGraph = True


        ' Here the comparison uses the form's own TempGraphPresentation snapshot, not the
        ' parent's. Step 3 is rebuilt only when a new file is needed.
        IsGenerateNewExcelFile = CreateNewExcel(TempGraphPresentation)
        If IsGenerateNewExcelFile = True Then
            [Global].gbPresentationOpen = True
            InitiateStep3()
        End If
        ' Reset to True, as in UpdateParentPresentation, once the step is done.
        IsGenerateNewExcelFile = True
        [Global].goWaitControl.HideWaitAnimator()
    End Sub


    Private Sub picShowLeftPanel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles picShowLeftPanel.Click
        ' Each click toggles the left panel between shown and hidden.
        If pnlLeft.Visible Then
            pnlLeft.Visible = False
        Else
            pnlLeft.Visible = True
        End If
    End Sub

    Private Sub picShowLeftPanel_MouseMove(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles picShowLeftPanel.MouseMove
        ' The pan cursor is mirrored for right-to-left languages. A visible panel shows PanWest in
        ' left-to-right and PanEast in right-to-left, and a hidden panel shows the opposite.
        If DILanguage.IsRTL Then
            If pnlLeft.Visible Then
                picShowLeftPanel.Cursor = Cursors.PanEast
            Else
                picShowLeftPanel.Cursor = Cursors.PanWest
            End If
        Else
            If pnlLeft.Visible Then
                picShowLeftPanel.Cursor = Cursors.PanWest
            Else
                picShowLeftPanel.Cursor = Cursors.PanEast
            End If
        End If
    End Sub

    Private Sub UpdateTemplate()

        ' Only footnote and denominator visibility are taken from TempStyleTemplate; all other
        ' appearance settings stay as they are.
        GraphPresentation.GraphAppearence.Footnotes.Show = TempStyleTemplate.Footnotes.Show
        GraphPresentation.GraphAppearence.Denominator.Show = TempStyleTemplate.Denominator.Show
    End Sub
#End Region

End Class
