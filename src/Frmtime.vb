' A form for choosing time periods. It wraps a selection control and a toolbar, and mirrors its
' layout for right-to-left languages. Load sizes the panels and attaches the main window's list
' context menus. ActivateForm must run before the selection control holds any data: it applies
' language settings, sets the control's options, and then loads the control from the shared user
' preference, connection and query objects. Toolbar clicks open, import or export the selected
' periods. Each selection change raises shared flags in the global state.
Imports System.Data
Imports System.Windows.Forms
Imports GaltaRio.Lib.DI_LibBAL
Imports GaltaRio.Lib.DI_LibDAL
Imports GaltaRio.Lib.DI_LibBAL.UI
Imports GaltaRio.Lib.DI_LibBAL.UI.UserPreference
Imports GaltaRio.Lib.DI_LibBAL.Controls
Imports GaltaRio.UC.DI_UCToolbarControl

Public Class frmTime
    Inherits GaltaRio.UC.DI_UCRTLControl.RTLForm


    '-----------------------------------------------------------------------------
    ' FUNCTION: InitializeComponent
    ' PURPOSE: Initialize the component of Form
    ' PARAMETERS: 
    ' RETURNS: 
    '-----------------------------------------------------------------------------
#Region "Forms constructor"
    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Mirroring is applied after InitializeComponent, so the layout built by the designer is
        ' flipped as a whole whenever the current language reads right to left.
        Mirrored = GaltaRio.Lib.DI_LibBAL.Utility.DILanguage.IsRTL

    End Sub
#End Region

#Region "PRIVATE EVENT PROCEDURE"
    '-----------------------------------------------------------------------------
    ' PROCEDURE: frmTime_Load
    ' PURPOSE: on form loading set control properties
    ' PARAMETERS: sender as object, e as eventargs
    ' RETURNS: 
    '-----------------------------------------------------------------------------
    Private Sub frmTime_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) _
    Handles MyBase.Load
        ' The panels are sized and painted before the main window's two context menus are attached
        ' to the selection control.
        CustomizeScreen()
        TimeperiodControl.SetListMenus(goFrmMain.mnu_CtxAvl, goFrmMain.mnu_CtxSel)
    End Sub

#Region "List menus of the main window"
    ' frmMain's menus of the lists call these on the active page.
    Public Sub Add_All(ByVal sender As Object, ByVal e As EventArgs)
        ' Both add handlers pass True as the first argument and differ only in the second: False
        ' moves every item, True moves only the highlighted ones.
        TimeperiodControl.MoveItems(True, False)
    End Sub

    Public Sub Add_Highlighted(ByVal sender As Object, ByVal e As EventArgs)
        TimeperiodControl.MoveItems(True, True)
    End Sub

    ''' <summary>
    ''' This has no event-handler signature, so the caller supplies the highlighted-only flag
    ''' itself; the False first argument moves items back out of the selection.
    ''' </summary>
    Public Sub RemoveFromSelected(ByVal highlightedOnly As Boolean)
        TimeperiodControl.MoveItems(False, highlightedOnly)
    End Sub
#End Region

    Private Sub Splitter1_Paint(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Splitter1.Paint
        ' The gradient is redrawn on every Paint of the splitter, using the graphics from the
        ' paint event arguments.
        SetControlGradientEffect(CType(sender, Control), GRAD_EffectFor.BARS, e)
    End Sub

    '-----------------------------------------------------------------------------
    ' PROCEDURE: DI5_ToolBar1_ButtonClicked
    ' PURPOSE: Toolbar common operation
    ' PARAMETERS: Toolbar common button types
    ' RETURNS: 
    '-----------------------------------------------------------------------------
    Private Sub DI5_ToolBar1_ButtonClicked(ByVal ButtonType As GaltaRio.UC.DI_UCToolbarControl.ButtonTypes) Handles DI5_ToolBar1.ButtonClicked
        Select Case ButtonType
            Case ButtonTypes.OpenDatabase
                [Global].ShowOpenDatabase()
            Case ButtonTypes.ExportToPDF
                ' With no time period selected, PDF export returns silently, before the cursor
                ' changes.
                If (TimeperiodControl.SelectedNids.Count = 0) Then Exit Sub
                Me.Cursor = Cursors.WaitCursor
                ExportData.ExportDataValue(GETDataViewForExport(), ExportData.DIExportType.PDF)
                Me.Cursor = Cursors.Default
            Case ButtonTypes.Import
                Dim mImportForm As New frmImport
                mImportForm.ShowDialog()
                ' The dialog is modal, so the form is refreshed after it closes and disposed only
                ' after that.
                Me.Refresh()
                mImportForm.Dispose()

            Case ButtonTypes.Export
                If (TimeperiodControl.SelectedNids.Count = 0) Then Exit Sub
                Dim mExportOptions As New frmExportOptions
                ' The time option is pre-checked because the dialog is opened from the time period
                ' screen.
                mExportOptions.chkTime.Checked = True
                mExportOptions.ShowDialog()
                Me.Refresh()
                If Not mExportOptions.IsCanceled Then
                    Me.Cursor = Cursors.WaitCursor
                    ' XML export builds its output from the four option getters and ignores the
                    ' selected view; every other format exports the view of the selected items.
                    If mExportOptions.GetExportOption = ExportData.DIExportType.XML Then
                        ExportData.Export_XML(mExportOptions.GetExportIndicatorOption, mExportOptions.GetExportAreaOption, mExportOptions.GetExportTimeOption, mExportOptions.GetExportSourceOption)
                    Else
                        If (TimeperiodControl.SelectedNids.Count > 0) Then
                            Try
                                ExportData.ExportDataValue(GETDataViewForExport(), mExportOptions.GetExportOption)
                            Catch ex As Exception
                                ' A failed export is shown to the user as a message box instead of
                                ' propagating out of the toolbar handler.
                                MessageBox.Show(ex.Message)
                            End Try
                        Else
                            Exit Sub
                        End If
                    End If
                    Me.Cursor = Cursors.Default
                End If
                mExportOptions.Dispose()
            Case ButtonTypes.NewSearch
                [Global].NewSearch()
        End Select
    End Sub
#End Region

    '-----------------------------------------------------------------------------
    ' PROCEDURE: CustomizeScreen
    ' PURPOSE: Set the panel heights, gradient effects and splitters of the screen
    ' PARAMETERS: 
    ' RETURNS: 
    '-----------------------------------------------------------------------------
#Region "PRIVATE PROCEDURE & FUNCTION"
    Private Sub CustomizeScreen()
        ' The top panel is 71 high with the big toolbar, otherwise 54. ActivateForm repeats this
        ' check, so a changed toolbar setting takes effect on the next activation.
        pnlClassification.Height = 26
        If goAdaptation.General.BigToolbar Then
            pnlTop.Height = 71
        Else
            pnlTop.Height = 54
        End If
        SetControlGradientEffect(pnlClassification, [Global].GRAD_EffectFor.BACKGROUND, Nothing)
        SetControlGradientEffect(pnlToolBarBottom, [Global].GRAD_EffectFor.BOTTOM_LINE1, Nothing)
        SetSplitters(Me)
    End Sub

#End Region

#Region "PUBLIC METHODS"
    '-----------------------------------------------------------------------------
    ' PROCEDURE: ActivateForm
    ' PURPOSE: Initialize the common controls for time period screen
    ' PARAMETERS: 
    ' RETURNS: 
    '-----------------------------------------------------------------------------
    Public Sub ActivateForm(Optional ByVal bChangeData As Boolean = True)
        ApplyLanguageSettings()
        If goAdaptation.General.BigToolbar Then
            pnlTop.Height = 71
        Else
            pnlTop.Height = 54
        End If
        ' The toolbar is given the button set for the time screen before the selection control is
        ' configured.
        SetToolBar(DI5_ToolBar1, TopPanelBAL.ButtonType.TimeButton)

        'set timeperiodcontrol property
        TimeperiodControl.ShowAssociatedIcons = True
        ' These options are set before LoadDISelectionControl so that the control uses them while
        ' it loads.
        TimeperiodControl.XmlLanguageFileNameWPath = gsLanguageFilePath
        TimeperiodControl.MultiSelect = True
        TimeperiodControl.ShowStartDateEndDate = False
        TimeperiodControl.StartDateEndDateVisible = True

        'Load the DISelection control
        TimeperiodControl.LoadDISelectionControl(DISelectionBAL.DISelectionType.TimePeriodScreen, goUserPreference, goDIConnection, goDIQueries, True)
        ' Descending sort is applied only after the control has been loaded.
        TimeperiodControl.SortTimePeriods = SortOrder.Descending

    End Sub


    Private Sub ApplyLanguageSettings()
        Dim xmlLDoc As Xml.XmlDocument = [Global].GetLanguageFile()
        UC.Common.CommonUtility.ApplyFont(Me)
        ' The splitter follows the global right-to-left flag, separately from the form's own
        ' mirroring.
        Splitter1.Mirrored = [Global].gbRTL
        xmlLDoc = Nothing
        DI5_ToolBar1.ApplyLanguageSettings()
        TimeperiodControl.ApplyLanguageSettings()
    End Sub

    ''' <summary>
    ''' When the stored time period string is null or empty, the selected list is cleared first. In
    ''' both cases the string is then passed to SetItemsIntoSelectedList.
    ''' </summary>
    Public Sub ReloadSelections()
        'update list of selected item. 
        If String.IsNullOrEmpty(goUserPreference.UserSelection.TimePeriodNIds) Then
            TimeperiodControl.ClearSelectedList()
        End If
        TimeperiodControl.SetItemsIntoSelectedList(goUserPreference.UserSelection.TimePeriodNIds)
    End Sub


#End Region

#Region "Private Events"

    Private Sub TimeperiodControl_ItemChanged() Handles TimeperiodControl.ItemChanged
        ' Every add or remove sets these two shared flags, which record that the user's selection
        ' changed and that the pivot column must be reset.
        goUserPreference.UserSelection.UserSelectionChanged = True
        gbResetPivotColumn = True
    End Sub


#End Region


    ''' <summary>
    ''' Returns Nothing when the control gives back no table; otherwise returns that table's
    ''' DefaultView, which both export paths pass straight to ExportDataValue.
    ''' </summary>
    Private Function GETDataViewForExport() As DataView
        Dim dtTimeSelected As DataTable = TimeperiodControl.GetSelectedItemsDataTable()
        GETDataViewForExport = Nothing
        If Not IsNothing(dtTimeSelected) Then
            GETDataViewForExport = dtTimeSelected.DefaultView
        End If
    End Function
End Class
