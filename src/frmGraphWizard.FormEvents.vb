' Drives the graph wizard form from opening to closing. On load it sizes the form either as a full
' window or as a fixed single-page dialog, then builds the shared GraphPresentation: in Create
' mode from a serialized cache or from defaults, in Edit mode from the saved report file. It then
' fills the step navigator, seeds the style template files, and selects the starting page. On
' close, the Closing handler asks about saving, saves the workbook, shuts Excel and copies the
' cache file; FormClosing then checks DialogueMessage, set by Closing, before deleting cache files
' and rewriting the Excel template. Excel interop calls run under the en-US culture, and the
' previous culture is put back in Finally blocks.
Imports GaltaRio.Lib.DI_LibBAL.UI.Presentations
Imports GaltaRio.Lib.DI_LibDAL.Metadata
Imports GaltaRio.Lib.DI_LibDAL.UserSelection
Imports GaltaRio.Lib.DI_LibDAL.WorldPopulation
Imports GaltaRio.Lib.DI_LibSdmx
Imports GaltaRio.UC.DI_UCMessageBoxControl
Imports System.ComponentModel
Imports System.Globalization
Imports System.IO
Imports GaltaRio.Lib.DI_LibDAL
Imports GaltaRio.Lib.DI_LibBAL.UI
Imports GaltaRio.Lib.DI_LibBAL.Utility
Imports GaltaRio.UC.DI_UCMeasurementControl
Imports GaltaRio.UC.DI_UCMeasurementDetailControl
Imports GaltaRio.UC.DI_UCSpatialUnitControl
Imports GaltaRio.UC.DI_UCPresentationLayout
Imports GaltaRio.Lib.DI_LibBAL.UI.Presentations.Graph
Imports GaltaRio.Lib.DI_LibExcel
Imports System.Xml
Imports GaltaRio.Lib.DI_LibBAL.File
Imports GaltaRio.Lib.DI_LibBAL.UI.Presentations.Common
Imports GaltaRio.Lib.DI_LibBAL.UI.Presentations.Table
Imports Microsoft.Office.Interop
Imports GaltaRio.Lib.DI_LibBAL.Connection

Partial Public Class frmGraphWizard
    Inherits GaltaRio.UC.DI_UCRTLControl.RTLForm

#Region "Form Events"

#Region "Form Events"
    ''' <summary>
    ''' Initializes various controls on the form load
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub frmGraphWizard_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Used only in the fixed-size dialog branch; the full window size is computed from the
        ' screen.
        Dim FrameNewSize As Size
        Dim iScreeWidth, iScreeHeight As Integer
        Dim iWidth, iHeight As Integer
        Dim sLanguageFile As XmlDocument

        ' The language XML is read once and reused for the form title and for the three step
        ' captions further down.
        sLanguageFile = [Global].GetLanguageFile()

        ' The wait animator shown here is hidden on every exit path: each early Exit Sub below
        ' hides it, and so does the end of the method.
        [Global].goWaitControl.ShowWaitAnimator()
        'Enable Download menu and disable Excel Menu

        AddHandler ExcelWorkbookClose, AddressOf DisableOnClose
        AddHandler ExcelWorkbookOpen, AddressOf EnableOnWorkopenOpen

        'Checks whether directory not exist for saving Template
        If Directory.Exists(GraphTemplateFolder) = False Then

            Directory.CreateDirectory(GraphTemplateFolder)

        End If

        ' Layout is suspended and resumed in two separate pairs, first around sizing and then
        ' around language, toolbar and panel setup.
        Me.SuspendLayout()

        ' False means the full wizard window and True means a fixed-size dialog for one page
        ' (Format or X/Y axis), chosen through miPgNumber.
        If _ApplyCustomSize = False Then

            'Getting 80% of the screen size
            iWidth = System.Windows.Forms.Screen.PrimaryScreen.Bounds.Width - System.Windows.Forms.Screen.PrimaryScreen.Bounds.Width * 20 / 100

            iHeight = System.Windows.Forms.Screen.PrimaryScreen.Bounds.Height - System.Windows.Forms.Screen.PrimaryScreen.Bounds.Height * 20 / 100

            'Getting 10% of the screen size
            iScreeWidth = System.Windows.Forms.Screen.PrimaryScreen.Bounds.Width * 10 / 100
            ' The location is 10% of the screen in from the top-left, so the 80% window has an
            ' equal margin on each side; 1080 pixels high gives a top offset of 108.
            iScreeHeight = System.Windows.Forms.Screen.PrimaryScreen.Bounds.Height * 10 / 100

            Me.Size = New Size(iWidth, iHeight)
            Me.Location = New Point(iScreeWidth, iScreeHeight)
            Me.Text = GetLngStringValue(sLanguageFile, "GRAPH")

            ' The full window only offers Close, while the dialog branch offers Ok, Cancel and
            ' Apply instead.
            Me.btnClose.Visible = True
            Me.btnOk.Visible = False
            Me.btnCancel.Visible = False
            Me.btnApply.Visible = False

            Me.MaximizeBox = True
            xptbsSort.IsExpanded = False
            xptbsFormat.IsExpanded = False
            xptbsPrint.IsExpanded = False
        ElseIf _ApplyCustomSize = True Then

            ' The dialog is hidden while it is resized and titled; the Me.Show call later in this
            ' method makes it visible again.
            Me.Hide()
            FrameNewSize = New Size(700, 570)
            Me.Size = FrameNewSize
            Me.StartPosition = FormStartPosition.WindowsDefaultLocation
            Me.btnClose.Visible = False
            Me.btnOk.Visible = True
            Me.btnCancel.Visible = True
            Me.btnApply.Visible = True
            ' -1 gives the Format title and 1 the X/Y axis title; any other page number leaves the
            ' title as it was.
            Select Case miPgNumber
                Case -1 'Format
                    Me.Text = GetLngStringValue(sLanguageFile, "FORMAT")
                Case 1 ' X Y axis
                    Me.Text = GetLngStringValue(sLanguageFile, "XYAXIS")
            End Select
            Me.MaximizeBox = False
        End If


        Me.ResumeLayout()
        Me.SuspendLayout()
        'Apply 
        Me.ApplyLanguageSettings()

        Me.Icon = [Global].goFrmMain.Icon
        LoadImages()
        ScreenSettings()

        'Initialize Status Bar
        InitializeStatusBar()
        [Global].SetControlGradientEffect(Me.pnlToolBarBottom, [Global].GRAD_EffectFor.BOTTOM_LINE1, Nothing)
        LoadToolbar()
        ' Single-step mode hides the step navigator and shows the bottom button panel; every other
        ' mode does the opposite.
        If _PresentationMode = GraphPresentationMode.SingleStepMode Then
            pnlNavigation.Visible = False
            pnlBottom.Visible = True
        Else
            pnlNavigation.Visible = True
            pnlBottom.Visible = False
        End If

        AddHandler Me.pnlExcel.Resize, AddressOf pnlExcel_Resize

        Me.ResumeLayout()

        ' Only Create and Edit build GraphPresentation here; other wizard modes reach the
        ' navigator setup with whatever presentation is already set.
        Select Case _WizardMode
            Case Presentation.WizardMode.Create

                ' The record limits are checked only for the full window, not for the single-page
                ' dialog.
                If _ApplyCustomSize = False Then
                    ' Too many records for a graph ends the load before any presentation is built:
                    ' the form is disposed and closed, and the method exits.
                    If _DbDataview.RecordCount > [Global].goUserPreference.DataView.GraphPresentationLimit Then
                        goWaitControl.HideWaitAnimator()
                        MessageBoxControl.ShowMsg(DIMessage.LOW_MEMORY, Msg_IconType.INFO, Msg_ButtonType.OK, True)
                        Me.Dispose()
                        Me.Close()
                        Exit Sub
                    End If

                    If _DbDataview.PresentationRecordCount = 0 Then
                        goWaitControl.HideWaitAnimator()
                        MessageBoxControl.ShowMsg(DIMessage.MSG_NO_DATA, Msg_IconType.INFO, Msg_ButtonType.OK, True)
                        Me.Dispose()
                        Me.Close()
                        Exit Sub
                    End If
                End If

                ' The previous presentation is restored only when the wizard opens on page 2 and
                ' the serialized cache file exists; otherwise defaults are built.
                If miPgNumber = 2 AndAlso File.Exists(Path.Combine(msFldrCache, SERIALIZE_GRAPH_CACHE)) Then

                    Try
                        'If the Last Presentation is Saved successfully 
                        GraphPresentation = GaltaRio.Lib.DI_LibBAL.UI.Presentations.Graph.GraphPresentation.Load(Path.Combine(msFldrCache, SERIALIZE_GRAPH_CACHE), _DbConnection, _DbQuery)

                        'When Graph Saved and Graph wizard cache exists means There 
                        'is not Unsaved changes, so restore the Last saved presentation
                        GraphPresentation.IntializeGraphPresentation(_DbConnection, _DbQuery, gsLanguageFilePath, _DbDataview)
                        ' The snapshot of the appearance, together with
                        ' DoNotApplyTemplateSettings, keeps the restored formatting from being
                        ' replaced by template settings.
                        TempStyleTemplate = CType(GraphPresentation.GraphAppearence.Clone, StyleTemplate)
                        ApplyFormat = TemplateComparison.DoNotApplyTemplateSettings

                        TempGraphPresentation = CType(GraphPresentation.Clone, Graph.GraphPresentation)
                        ApplySavedPrintSettings = True
                        LoadSavePageSettings()

                        GraphPresentation.TablePresentation.SetMetadataInfo(_DbUserPreference.DataView.MetadataIndicatorField, _DbUserPreference.DataView.MetadataAreaField, _DbUserPreference.DataView.MetadataSourceField)
                        GraphPresentation.TablePresentation.SetICInfo(_DbUserPreference.DataView.ICFields)

                    Catch ex As Exception
                        GraphPresentation = Nothing
                        CreateGraphWizard()
                    End Try
                Else
                    CreateGraphWizard()
                End If

                MovetoXaxis()


                ' The toolbar shows the chart type from user preferences, not the one stored in a
                ' restored presentation.
                SetToolbarChekedStatus(_DbUserPreference.Chart.ChartType)

            Case Presentation.WizardMode.Edit

                ' In Edit mode the close prompt checks IsFileSavedInEditMode, not this flag.
                IsFileSaved = True

                If File.Exists(_ReportName) Then


                    ' The report file is loaded without a connection; a Nothing result is reported
                    ' as a failed load and the form closes.
                    GraphPresentation = GaltaRio.Lib.DI_LibBAL.UI.Presentations.Graph.GraphPresentation.Load(_ReportName)
                    If IsNothing(GraphPresentation) Then
                        goWaitControl.HideWaitAnimator()
                        MessageBoxControl.ShowMsg(DIMessage.LOAD_PRESENTATION_FAILED, Msg_IconType.INFO, Msg_ButtonType.OK, True)
                        Me.Dispose()
                        Me.Close()
                        Exit Sub
                    End If

                    ' The selection is copied before UpdateNIdsFromGIds changes it, so the
                    ' comparison below can set the stored selection against the refreshed one.
                    Dim sSelectionOldTable As GaltaRio.Lib.DI_LibDAL.UserSelection.UserSelection = CType(GraphPresentation.TablePresentation.UserPreference.UserSelection.Clone, GaltaRio.Lib.DI_LibDAL.UserSelection.UserSelection)

                    GraphPresentation.TablePresentation.UserPreference.UserSelection.UpdateNIdsFromGIds(_DbConnection, _DbQuery)
                    'Upadate the NIDs_ for all the GIds related records

                    TempGraphPresentation = CType(GraphPresentation.Clone, Graph.GraphPresentation)
                    TempStyleTemplate = CType(GraphPresentation.GraphAppearence.Clone, StyleTemplate)
                    ApplyFormat = TemplateComparison.DoNotApplyTemplateSettings
                    'Previous saved settings are stored sothat they can be brought on preview if apllied
                    ApplySavedPrintSettings = True
                    LoadSavePageSettings()

                    'If Changes on table, Saved Presentation and current wizard selections 
                    If UserSelection.CompareIndicatorTimePeriodArea(sSelectionOldTable, GraphPresentation.TablePresentation.UserPreference.UserSelection) = True Then
                        MessageBoxControl.ShowMsg(DIMessage.MSG_NO_DATA, Msg_IconType.INFO, Msg_ButtonType.OK, True)
                        goWaitControl.HideWaitAnimator()
                        Me.Dispose()
                        Me.Close()
                        Exit Sub
                    End If

                    ' In this path the mask folder is passed, while the cache path passes the data
                    ' view; a False result is reported as a missing file.
                    If Me.GraphPresentation.IntializeGraphPresentation(Me._DbConnection, Me._DbQuery, gsLanguageFilePath, Me.msMaskFolder) = False Then
                        MessageBoxControl.ShowMsg(DIMessage.FILE_NOT_FOUND, Msg_IconType.ERROR, Msg_ButtonType.OK, True)
                        goWaitControl.HideWaitAnimator()
                        Me.Dispose()
                        Me.Close()
                        Exit Sub
                    End If
                Else
                    MessageBoxControl.ShowMsg(DIMessage.LOAD_PRESENTATION_FAILED, Msg_IconType.ERROR, Msg_ButtonType.OK, True)
                    goWaitControl.HideWaitAnimator()
                    Me.Dispose()
                    Me.Close()
                    Exit Sub
                End If

                'called after Setting the PresentationType to Spreadsheet
                Try
                    ' The Excel file takes the report's base name with an .xls extension inside
                    ' _PresentationPath, so "Sales.xml" becomes "Sales.xls".
                    _ExcelFileName = Path.Combine(_PresentationPath, Path.GetFileNameWithoutExtension(_ReportName) & ".xls")
                    ' The shared open-presentation flag is set here and cleared again by both
                    ' closing handlers.
                    gbPresentationOpen = True
                    If Directory.Exists(msFldrCache) = False Then
                        Directory.CreateDirectory(msFldrCache)
                    End If

                    ' Failures in naming the file, creating the cache folder or setting the
                    ' toolbar are ignored, and loading continues.
                    SetToolbarChekedStatus(GraphPresentation.TablePresentation.ChartType)

                Catch ex As Exception

                End Try

        End Select


        ' Three rows, one per wizard step, each holding the step number and its localized caption
        ' for the navigator.
        Dim DIFormAray(2, 1) As String 'declaring the array as for the DI_Nav_Leftcontrol 
        DIFormAray(0, 0) = "1"
        DIFormAray(0, 1) = GetLngStringValue(sLanguageFile, "GRA_STEP1")
        DIFormAray(1, 0) = "2"
        DIFormAray(1, 1) = GetLngStringValue(sLanguageFile, "GRA_STEP2")
        DIFormAray(2, 0) = "3"
        DIFormAray(2, 1) = GetLngStringValue(sLanguageFile, "GRA_STEP3")

        NvBar.diprop_SetForms = DIFormAray

        ' The form is shown before the steps load, which also brings back a dialog that was hidden
        ' during sizing.
        Me.Show()
        LoadGraphSteps()

        ' None.xml is written only once, from the current appearance, creating a new appearance
        ' first if there is none; UpdateGraphXLSTemplate reads this file back on close.
        If File.Exists(Path.Combine(GraphTemplateFolder, "None.xml")) = False Then
            If IsNothing(GraphPresentation.GraphAppearence) Then
                GraphPresentation.GraphAppearence = New StyleTemplate(Presentation.PresentationType.Graph, _DbUserPreference.General.ShowExcel)
            End If

            GraphPresentation.GraphAppearence.SaveStyleTemplate(Path.Combine(GraphTemplateFolder, "None.xml"), GraphPresentation.GraphAppearence)
        End If

        UpdateTemplate()

        ' Page 2 or wizard mode always opens on step 2, with a new snapshot taken first. Otherwise
        ' the navigator selects the page number, and page -1 also brings the Format panel to the
        ' front.
        If miPgNumber = 2 Or _PresentationMode = GraphPresentationMode.WizardMode Then

            TempGraphPresentation = CType(GraphPresentation.Clone(), Graph.GraphPresentation)
            NvBar.diprop_SelectedItem = "2"
            miPgNumber = 2
        Else
            NvBar.diprop_SelectedItem = miPgNumber.ToString()
            If miPgNumber = -1 Then
                pnlFormat.BringToFront()
            End If
        End If

        [Global].goWaitControl.HideWaitAnimator()
        ' The flag is set only when loading finishes, so every early exit above leaves it unset.
        mbFormLoad = True

    End Sub

#End Region

    ''' <summary>
    ''' Loads the left panel on page 2 or in wizard mode, then opens the Format page for -1 or step
    ''' 1 for any other page. It then matches the appearance with the file named by
    ''' TemplateFileName: if "Default.xml" exists it replaces the appearance, otherwise the current
    ''' appearance is saved under that name. All exceptions are swallowed.
    ''' </summary>
    Private Sub LoadGraphSteps()
        Try
            If Not IsNothing(GraphPresentation) Then

                If miPgNumber = 2 Or _PresentationMode = GraphPresentationMode.WizardMode Then

                    LoadLeftPanel()
                End If
                'Loading the graph from graph page nov bar on click of 
                'graph Step 2

                Select Case miPgNumber
                    Case -1
                        InitiateFormat()
                    Case 1
                        InitiateStep1()

                    Case Else
                        InitiateStep1()

                End Select

            End If

            If File.Exists(Path.Combine(GraphTemplateFolder, GraphPresentation.TablePresentation.TemplateFileName + ".xml")) Then
                GraphPresentation.GraphAppearence = StyleTemplate.LoadStyleTemplate(Path.Combine(GraphTemplateFolder, GraphPresentation.TablePresentation.TemplateFileName + ".xml"))
            Else
                GraphPresentation.GraphAppearence.SaveStyleTemplate(Path.Combine(GraphTemplateFolder, GraphPresentation.TablePresentation.TemplateFileName + ".xml"), GraphPresentation.GraphAppearence)

            End If

        Catch ex As Exception

        End Try

    End Sub

#Region "Create Graph Wizard With Defaults values"
    ''' <summary>
    ''' Builds a default presentation only when none exists; a presentation restored earlier keeps
    ''' its chart type and is only reset to the graph type with comments, footnotes and the
    ''' denominator hidden. The style snapshot is taken after those resets. Metadata and IC fields
    ''' are applied only when the data view has more records than the graph preview limit.
    ''' </summary>
    Private Sub CreateGraphWizard()
        'Setting the graph style setting default 
        moSpreadsheet.Visible = False
        If IsNothing(GraphPresentation) Then
            GraphPresentation = New Graph.GraphPresentation(_DbDataview, Me._DbConnection, Me._DbQuery, _DbUserPreference, Path.Combine(gsFldrStock, "Temp\Graph"), PresentationOutputType.ExcelSpreadsheet)
            TempGraphPresentation = CType(GraphPresentation.Clone, Graph.GraphPresentation)
            GraphPresentation.TablePresentation.ChartType = _DbUserPreference.Chart.ChartType
        End If
        GraphPresentation.TablePresentation.PresentationType = Presentation.PresentationType.Graph
        GraphPresentation.GraphAppearence.Comments.Show = False
        GraphPresentation.GraphAppearence.Footnotes.FontTemplate.GraphFootnoteInLine = FootNoteDisplayStyle.Hidden
        GraphPresentation.GraphAppearence.Comments.Show = False
        GraphPresentation.GraphAppearence.Comments.FontTemplate.Inline = False
        GraphPresentation.GraphAppearence.Denominator.Show = False

        TempStyleTemplate = CType(GraphPresentation.GraphAppearence.Clone, StyleTemplate)
        If IsNothing(_DbDataview) = False AndAlso _DbDataview.RecordCount > [Global].goUserPreference.DataView.GraphPreviewLimit Then
            GraphPresentation.TablePresentation.SetMetadataInfo(_DbUserPreference.DataView.MetadataIndicatorField, _DbUserPreference.DataView.MetadataAreaField, _DbUserPreference.DataView.MetadataSourceField)
            GraphPresentation.TablePresentation.SetICInfo(_DbUserPreference.DataView.ICFields)
        End If
    End Sub
#End Region

#Region "Form Closing"
    ''' <summary>
    ''' 'Saving the Template when form closing.
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks>
    ''' Avoid form closing on cancel buton pressed on save dialogue box
    ''' </remarks>
    Private Sub frmGraphWizard_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' Runs after the Closing handler for the same close, and does nothing when Closing left
        ' DialogueMessage at CANCEL.
        Dim oCultureInfo As CultureInfo
        If DialogueMessage <> Msg_Buttons.CANCEL Then
            ' Only the full window owns the Excel application, so the single-page dialog leaves
            ' Excel open.
            If ApplyCustomSize = False Then
                oCultureInfo = System.Threading.Thread.CurrentThread.CurrentCulture
                Try

                    System.Threading.Thread.CurrentThread.CurrentCulture = New CultureInfo("en-US")

                    If [Global].goUserPreference.General.ShowExcel = True AndAlso IsNothing(goExcel) = False AndAlso IsNothing(goExcel.ExcelApp) = False Then
                        goExcel.CloseWorkbook()
                        goExcel.CloseExcelApplication([Global].goFrmMain.pnlExcelParent.Handle)
                    End If

                Catch ex As Exception

                Finally

                    System.Threading.Thread.CurrentThread.CurrentCulture = oCultureInfo

                End Try
            End If

            ' Deleting both cache files after Open or Edit means a later Create on page 2 cannot
            ' restore this presentation from the serialized cache.
            If _WizardMode = Presentation.WizardMode.Open Or _WizardMode = Presentation.WizardMode.Edit Then

                If File.Exists(Path.Combine(msFldrCache, SERIALIZE_GRAPH_CACHE)) Then
                    File.Delete(Path.Combine(msFldrCache, SERIALIZE_GRAPH_CACHE))
                End If

                If File.Exists(Path.Combine(msFldrCache, GRAPH_CACHE)) Then
                    File.Delete(Path.Combine(msFldrCache, GRAPH_CACHE))
                End If

            End If

            gbPresentationOpen = False

            Me.Hide()

            Try
                ' Errors while rewriting the template are ignored so the close still completes.
                If _ApplyCustomSize = False Then
                    UpdateGraphXLSTemplate()
                End If

            Catch ex As Exception

            End Try

        End If


    End Sub

    ''' <summary>
    ''' Method to update the Graph Type 
    ''' default template XML file
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub UpdateGraphXLSTemplate()

        ' The test reads the wizard's own preference object, while FormClosing tests the global
        ' one. The appearance is first reset to None.xml. In Create mode the Excel template
        ' workbook is reopened, given a chart in that default format and the current chart type,
        ' saved and closed. All errors are swallowed.
        If _DbUserPreference.General.ShowExcel = True Then
            Try
                TempGraphPresentation.GraphAppearence = StyleTemplate.LoadStyleTemplate(Path.Combine(GraphTemplateFolder, "None.xml"))
                goExcel.CloseWorkbook()
                goExcel.CloseExcelApplication([Global].goFrmMain.pnlExcelParent.Handle)
                If _WizardMode = Presentation.WizardMode.Create Then
                    goExcel.ExcelApp.Workbooks.Open(Path.Combine(gsFldrGraphTemplate, "GraphExcelTemplate.xls"))
                    clsExcel.ExcelChartFormatting(goExcel, TempGraphPresentation, False, _DbUserPreference.Chart.ChartType)
                    goExcel.ExcelApp.ActiveWorkbook.Save()
                    goExcel.CloseWorkbook()

                End If
            Catch ex As Exception

            End Try
        End If

    End Sub

    ''' <summary>
    ''' Prepares the workbook for saving. With Excel shown, it selects the first sheet and the first
    ''' chart, and in Create mode writes the active chart's type back into preferences. Otherwise it
    ''' selects and saves sheet 0 of the embedded spreadsheet under its lock, then adds the
    ''' selection sheet to the saved file.
    ''' </summary>
    Private Sub SetFocusOnGraphSeet()
        Dim oCultureInfo As CultureInfo = System.Threading.Thread.CurrentThread.CurrentCulture

        System.Threading.Thread.CurrentThread.CurrentCulture = New CultureInfo("en-US")

        Try

            If _DbUserPreference.General.ShowExcel = True Then

                If IsNothing(goExcel) = False AndAlso IsNothing(goExcel.ExcelApp.ActiveWorkbook) = False AndAlso [Global].goUserPreference.General.ShowExcel Then

                    ' Excel collections here are 1-based, while the embedded spreadsheet branch
                    ' below uses Sheets(0).
                    mxlBook = goExcel.ExcelApp.Workbooks(1)
                    mxlBook.Sheets(1).Select()
                    goExcel.ExcelApp.Charts(1).Select()


                    If _WizardMode = Presentation.WizardMode.Create Then
                        _DbUserPreference.Chart.ChartType = Convert.ToInt32(goExcel.ExcelApp.ActiveChart.ChartType)
                    End If
                End If

            Else


                ' The lock is released in Finally, so a failing Select or Save cannot leave the
                ' spreadsheet locked.
                moSpreadsheet.GetLock()
                Try
                    moSpreadsheet.ActiveWorkbook.Sheets(0).Select()
                    moSpreadsheet.ActiveWorkbook.Save()
                Finally
                    moSpreadsheet.ReleaseLock()
                End Try
                Presentation.InsertSelectionSheet(GraphPresentation, moSpreadsheet.ActiveWorkbook.FullName, Presentation.PresentationType.Graph)
            End If

        Catch ex As Exception
        Finally
            System.Threading.Thread.CurrentThread.CurrentCulture = oCultureInfo
        End Try
    End Sub

    ''' <summary>
    ''' Avoid form closing on cancel buton pressed on save dialogue box
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub frmGraphWizard_Closing(ByVal sender As Object, ByVal e As CancelEventArgs) Handles Me.Closing

        Dim oCultureInfo As CultureInfo = System.Threading.Thread.CurrentThread.CurrentCulture

        ' Avoid form save dialogue on closing 
        DialogueMessage = Msg_Buttons.NO

        ' Runs before any save so that the chart type and the selection sheet are up to date when
        ' the workbook is written.
        SetFocusOnGraphSeet()

        If _ApplyCustomSize = False Then
            SetPageSetupInLibrary()
        End If


        If [Global].goUserPreference.General.ShowPresentationSaveDialog = True Then

            'Ask only if the presentation has not been saved

            If _ApplyCustomSize = False Then
                Try
                    ' Only unsaved work triggers the prompt: Create checks IsFileSaved, while Edit
                    ' and Open check IsFileSavedInEditMode.
                    If (_WizardMode = Presentation.WizardMode.Create AndAlso IsFileSaved = False) Then
                        DialogueMessage = MessageBoxControl.ShowMsg(DIMessage.WARNING_SAVE_PRESENTATION, Msg_IconType.WARNING, Msg_ButtonType.YESNOCANCEL, True)
                    ElseIf (_WizardMode = Presentation.WizardMode.Edit Or _WizardMode = Presentation.WizardMode.Open) AndAlso IsFileSavedInEditMode = False Then
                        DialogueMessage = MessageBoxControl.ShowMsg(DIMessage.WARNING_SAVE_PRESENTATION, Msg_IconType.WARNING, Msg_ButtonType.YESNOCANCEL, True)
                    End If

                    If DialogueMessage = Msg_Buttons.YES Then
                        If miPgNumber <> 2 Then
                            ' The save is run from step 2, so the navigator is moved there first
                            ' when another page is active.
                            NvBar.diprop_SelectedItem = 2 'Jump to 2nd PPT_Format Seeting If not 
                        End If
                        lnlSave_LinkClicked(Nothing, Nothing) 'Save without dialogue
                    End If


                    ' In Create mode the workbook is saved for both YES and NO; only CANCEL skips
                    ' it.
                    If _WizardMode = Presentation.WizardMode.Create AndAlso DialogueMessage <> Msg_Buttons.CANCEL Then
                        SaveExcelWorkbook()
                    End If

                    ' Setting Cancel keeps the form open, and the early exit skips the Excel
                    ' shutdown and the cache copy below.
                    If DialogueMessage = Msg_Buttons.CANCEL Then e.Cancel = True : Exit Sub

                Catch ex As Exception
                    ' A save that failed is shown and stops the close as Cancel does, so the graph
                    ' stays open and is not lost.
                    ShowErrorMessage(ex)
                    e.Cancel = True : Exit Sub
                End Try


            End If
        ElseIf ([Global].goUserPreference.General.ShowPresentationSaveDialog = False AndAlso _WizardMode = Presentation.WizardMode.Create) Then
            SaveExcelWorkbook()
        End If

        'Added for Exiting Excel Process and turning off Selected Excel menu Download

        'Avoid saving Temp Excel graph file untill user Saves the Presentation
        If ApplyCustomSize = False Then
            Try

                System.Threading.Thread.CurrentThread.CurrentCulture = New CultureInfo("en-US")

                ' The active workbook is saved before Excel is shut, and this happens only in
                ' Create mode; Edit leaves Excel running for FormClosing to close.
                If [Global].goUserPreference.General.ShowExcel = True AndAlso IsNothing(goExcel) = False AndAlso IsNothing(goExcel.ExcelApp) = False AndAlso _WizardMode = Presentation.WizardMode.Create Then

                    goExcel.ExcelApp.ActiveWorkbook.Save()
                    goExcel.CloseWorkbook()
                    goExcel.CloseExcelApplication([Global].goFrmMain.pnlExcelParent.Handle)


                End If

            Catch ex As Exception

            Finally

                System.Threading.Thread.CurrentThread.CurrentCulture = oCultureInfo

            End Try

            'Saving the Presentation to the sub Folder Temp\Graph Folder
            Try
                If _WizardMode = Presentation.WizardMode.Create Then
                    If Directory.Exists(Path.Combine(gsFldrStock, "Temp\Graph")) = True Then
                        ' Any earlier copy is deleted, then the cache file is copied over it, so
                        ' Temp\Graph holds the latest graph under the presentation's Excel file
                        ' name.
                        If File.Exists(Path.Combine(Path.Combine(gsFldrStock, "Temp\Graph"), _ExcelFileName)) = True Then
                            File.Delete(Path.Combine(Path.Combine(gsFldrStock, "Temp\Graph"), _ExcelFileName))
                        End If
                        File.Copy(Path.Combine(msFldrCache, GRAPH_CACHE), Path.Combine(Path.Combine(gsFldrStock, "Temp\Graph"), _ExcelFileName), True)
                    End If

                End If
            Catch ex As Exception
            End Try

        End If
        gbPresentationOpen = False
        ' Set on every close that gets this far, whatever the user chose.
        AvoidGraphGeneration = True

    End Sub
#End Region

#Region "Resise Handling Code"
    ''' <summary>
    ''' Call Of PageFormatting(Double buffering called)
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub frmGraph_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize

        ' Runs on every size change, including the sizing done during load.
        Me.PageFormatting()

    End Sub

#End Region

    Private Sub frmGraphWizard_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtFileName.KeyDown
        ' Enter in the file name box on step 3 acts as the Finish button; Enter on other pages is
        ' ignored.
        If (miPgNumber = 3) AndAlso (e.KeyData = Keys.Enter) Then
            DI5_NavigationBar1_DINav_Finish_Clicked()
        End If
    End Sub

#End Region

End Class
