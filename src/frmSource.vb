' Hosts the source selection tree together with a toolbar and turns toolbar clicks into database,
' import, export, metadata, docking and search actions. ActivateForm sets up the toolbar and the
' tree from the global connection, queries and user preferences, while frmSource_Load does the
' one-time layout and menu hookup. Selections live in TreeSelectionControlSource: export builds a
' DataView from them, and ReloadSelections restores them from
' goUserPreference.UserSelection.SourceNIds. Any change in the tree flags the stored user
' selection as changed and asks for the pivot columns to be reset.
Imports System.Xml
Imports GaltaRio.Lib.DI_LibDAL
Imports GaltaRio.Lib.DI_LibDAL.Public
Imports GaltaRio.Lib.DI_LibBAL
Imports GaltaRio.Lib.DI_LibBAL.DIException
Imports GaltaRio.Lib.DI_LibBAL.UI
Imports GaltaRio.Lib.DI_LibBAL.Bookmarks
Imports GaltaRio.Lib.DI_LibBAL.Catalog.Base
Imports GaltaRio.Lib.DI_LibBAL.WebFX
Imports GaltaRio.Lib.DI_LibBAL.Utility
Imports GaltaRio.Lib.DI_LibSDMX.Utility
Imports GaltaRio.Lib.DI_LibBAL.Catalog
Imports GaltaRio.Lib.DI_LibBAL.Catalog.DataView
Imports GaltaRio.Lib.DI_LibBAL.Classes
Imports GaltaRio.Lib.DI_LibSdmx.Source.FileSystemSource
Imports GaltaRio.Lib.DI_LibBAL.Controls
Imports GaltaRio.UC.Common

Partial Public Class frmSource
    Inherits GaltaRio.UC.DI_UCRTLControl.RTLForm

    ''' <summary>
    ''' True while ActivateForm is running, so a nested call to ActivateForm skips
    ''' ApplyLanguageSettings.
    ''' </summary>
    Private mbProcessing As Boolean
    Public Sub New()
        InitializeComponent()
        ' Lays the form out right-to-left whenever DILanguage.IsRTL reports a right-to-left
        ' language.
        Me.Mirrored = DILanguage.IsRTL
    End Sub

    ''' <summary>
    ''' Runs in this order: language settings, panel height, toolbar, dock orientation, colour, then
    ''' tree type, load and classification type.
    ''' </summary>
    Public Sub ActivateForm(Optional ByVal bChangeData As Boolean = True)
        If Not mbProcessing Then
            mbProcessing = True

            ApplyLanguageSettings()
        End If

        ' Uses the same heights as CustomizeScreen (71 for a big toolbar, 54 otherwise), so both
        ' paths give the same layout.
        If goAdaptation.General.BigToolbar Then
            pnlTop.Height = 71
        Else
            pnlTop.Height = 54
        End If

        SetToolBar(Me.DI5_ToolBar1, TopPanelBAL.ButtonType.FullToolbar)
        ' Reads the saved orientation that the DockHorizontal toolbar button toggles and writes
        ' back.
        If goUserPreference.General.SourceDockHorizontal = True Then
            Me.TreeSelectionControlSource.DockToHorizontal = True
        Else
            Me.TreeSelectionControlSource.DockToHorizontal = False
        End If
        ' The preference holds an HTML colour string, so a value like "#FF0000" becomes red.
        TreeSelectionControlSource.GlobalColor = System.Drawing.ColorTranslator.FromHtml(goUserPreference.General.GlobalColor)
        Me.TreeSelectionControlSource.TreeType = GaltaRio.UC.DI_UCTreeControl.TreeType.Source
        ' The temp folder path appends "Temp" straight onto gsFldrStock with no separator added.
        TreeSelectionControlSource.LoadTreeSelectionControl(goDIConnection, goDIQueries, [Global].gsLanguageFilePath, gsFldrStock & "Temp", goUserPreference)

        Me.TreeSelectionControlSource.IndicatorClassificationType = Queries.ICType.IUS
        mbProcessing = False
    End Sub

    Public Sub ReloadSelections()
        ' A Nothing or empty SourceNIds first clears the list, and the same value is then still
        ' passed to SetItemsIntoSelectedList.
        If String.IsNullOrEmpty(goUserPreference.UserSelection.SourceNIds) Then
            Me.TreeSelectionControlSource.ClearAllSelectedItems()
        End If
        Me.TreeSelectionControlSource.SetItemsIntoSelectedList(goUserPreference.UserSelection.SourceNIds)
    End Sub


    Friend Sub DI5_ToolBar1_ButtonClicked(ByVal ButtonType As GaltaRio.UC.DI_UCToolbarControl.ButtonTypes) Handles DI5_ToolBar1.ButtonClicked
        Select Case ButtonType
            Case GaltaRio.UC.DI_UCToolbarControl.ButtonTypes.OpenDB
                ShowOpenDatabase()
            Case GaltaRio.UC.DI_UCToolbarControl.ButtonTypes.Export_PDF
                ' With nothing selected the PDF export returns before the wait cursor is shown.
                If Me.TreeSelectionControlSource.SelectedNIds.Count <= 0 Then
                    Exit Sub
                End If
                Me.Cursor = Cursors.WaitCursor
                ExportData.ExportDataValue(GetDataviewForExport, ExportData.DIExportType.PDF)
                Me.Cursor = Cursors.Default
            Case GaltaRio.UC.DI_UCToolbarControl.ButtonTypes.Import
                Dim frmImportwizard As New frmImport
                frmImportwizard.ShowDialog()
                Me.Refresh()
                frmImportwizard.Dispose()
            Case GaltaRio.UC.DI_UCToolbarControl.ButtonTypes.Export
                ' The export dialog opens only when at least one source is selected.
                If Me.TreeSelectionControlSource.SelectedNIds.Count = 0 Then
                    Exit Sub
                End If
                Dim frmExport As New frmExportOptions
                ' Pre-ticks the source option so the dialog opens with sources chosen.
                frmExport.chkSource.Checked = True
                frmExport.ShowDialog()
                Me.Refresh()
                ' A cancelled dialog exports nothing, but the dialog is still disposed below.
                If frmExport.IsCanceled = False Then
                    Me.Cursor = Cursors.WaitCursor
                    ' XML export is built from the four option getters of the dialog, not from the
                    ' selected-items DataView used by the other formats.
                    If frmExport.GetExportOption = ExportData.DIExportType.XML Then
                        'export xml here
                        ExportData.Export_XML(frmExport.GetExportIndicatorOption, frmExport.GetExportAreaOption, frmExport.GetExportTimeOption, frmExport.GetExportSourceOption)
                    Else
                        If Me.TreeSelectionControlSource.SelectedNIds.Count > 0 Then
                            ExportData.ExportDataValue(GetDataviewForExport, frmExport.GetExportOption)
                        End If
                    End If
                    Me.Cursor = Cursors.Default
                End If
                frmExport.Dispose()
            Case GaltaRio.UC.DI_UCToolbarControl.ButtonTypes.Metadata
                Me.TreeSelectionControlSource.ShowMetadataInfo()
            Case GaltaRio.UC.DI_UCToolbarControl.ButtonTypes.DockHorizontal
                'set the prefrences for later use
                If goUserPreference.General.SourceDockHorizontal = False Then
                    goUserPreference.General.SourceDockHorizontal = True
                    Me.TreeSelectionControlSource.DockToHorizontal = True
                Else
                    goUserPreference.General.SourceDockHorizontal = False
                    Me.TreeSelectionControlSource.DockToHorizontal = False
                End If
            Case GaltaRio.UC.DI_UCToolbarControl.ButtonTypes.Search
                NewSearch()
        End Select
    End Sub

    ''' <summary>
    ''' Returns the DefaultView of the table of currently selected items, so each export call reads
    ''' the live selection.
    ''' </summary>
    Private Function GetDataviewForExport() As System.Data.DataView
        Dim tbl As DataTable = Me.TreeSelectionControlSource.GetSelectedItemsDataTable()
        Return tbl.DefaultView
    End Function

    Private Sub frmSource_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Sizes and decorates the panels first, then attaches the main window's context menu to
        ' the tree's list.
        CustomizeScreen()
        TreeSelectionControlSource.SetListMenu(goFrmMain.mnu_CtxSel)
    End Sub

#Region "List menus of the main window"
    ' frmMain's menu of selected lists calls these on the active page.
    Public Sub RemoveFromSelected(ByVal highlightedOnly As Boolean)
        TreeSelectionControlSource.RemoveFromSelected(highlightedOnly)
    End Sub

    Public Sub ShowInformation()
        TreeSelectionControlSource.ShowMetadataInfo()
    End Sub
#End Region

    Private Sub CustomizeScreen()
        ' Fixes the classification strip at 26 pixels before the gradients are painted on it.
        pnlClassification.Height = 26

        If goAdaptation.General.BigToolbar Then
            pnlTop.Height = 71
        Else
            pnlTop.Height = 54
        End If
        'grad
        [Global].SetControlGradientEffect(pnlClassification, [Global].GRAD_EffectFor.BACKGROUND, Nothing)
        [Global].SetControlGradientEffect(pnlToolBarBottom, [Global].GRAD_EffectFor.BOTTOM_LINE1, Nothing)
        ' Styles the splitters of the whole form in one call.
        [Global].SetSplitters(Me)
    End Sub

    ''' <summary>
    ''' Applies the font and mirrors the three panels by gbRTL before handing off to the tree
    ''' control's own language update.
    ''' </summary>
    Friend Sub ApplyLanguageSettings()
        Dim xmlDoc As XmlDocument = GetLanguageFile()
        Call CommonUtility.ApplyFont(Me)
        pnlClassification.Mirrored = gbRTL
        pnlBottom.Mirrored = gbRTL
        pnlTop.Mirrored = gbRTL

        xmlDoc = Nothing
        TreeSelectionControlSource.ApplyLanguageSettings()
    End Sub

    Private Sub TreeSelectionControlSource_ItemChanged() Handles TreeSelectionControlSource.ItemChanged
        ' Marks the saved selection as stale and requests a pivot column reset on every change
        ' made in the tree.
        goUserPreference.UserSelection.UserSelectionChanged = True
        gbResetPivotColumn = True
    End Sub
End Class
