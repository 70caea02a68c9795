' Runs the area selection page of the main window. It sets up TreeSelectionControlArea from the
' global adaptation and user preference settings, sends toolbar buttons to search, import, export
' and metadata actions, and flags changes to the selection in the user preference. ActivateForm
' applies language text, sizes the top panel and sets the toolbar and the tree's properties before
' it finally loads the tree with the global connection and queries. The Name and Map labels switch
' the selection view between list and map. Export reads the selected areas through the default
' view of the tree's selected-items table.
Imports GaltaRio.Lib.DI_LibDAL
Imports GaltaRio.Lib.DI_LibDAL.Queries
Imports GaltaRio.Lib.DI_LibBAL.Utility
Imports System.Xml
Imports System.IO


Public Class frmArea
    Inherits GaltaRio.UC.DI_UCRTLControl.RTLForm
#Region "-- Variable Declaration --"
    ''' <summary>
    ''' Set while ActivateForm applies language settings, so a nested call does not apply them
    ''' again; it goes back to False before the tree is loaded.
    ''' </summary>
    Private mbProcessing As Boolean
    ''' <summary>
    ''' Members after FullExtent count up from 1, so ZoomInRect is 2 and MapSelect is 6;
    ''' Select_Default alone is negative.
    ''' </summary>
    Private Enum MapFunction As Integer
        Select_Default = -1
        FullExtent = 1
        ZoomInRect
        ZoomIn
        ZoomOut
        Pan
        MapSelect
    End Enum

    Dim eMapFunction As MapFunction
#End Region

#Region "-- Constructor --"
    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
        Me.Mirrored = GaltaRio.Lib.DI_LibBAL.Utility.DILanguage.IsRTL
    End Sub
#End Region

#Region "-- Form Events --"
    ''' <summary>
    ''' The simulated click on lblName starts the page in name view with that label highlighted,
    ''' before the main window's selection context menu is attached to the tree.
    ''' </summary>
    Private Sub frmArea_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        CustomizeScreen()
        lblName_Click(lblName, Nothing)
        TreeSelectionControlArea.SetListMenu(goFrmMain.mnu_CtxSel)
    End Sub

#Region "List menus of the main window"
    ' frmMain's menu of selected lists calls these on the active page.
    Public Sub RemoveFromSelected(ByVal highlightedOnly As Boolean)
        ' The flag is passed through unchanged; the tree control decides which items go.
        TreeSelectionControlArea.RemoveFromSelected(highlightedOnly)
    End Sub

    Public Sub ShowInformation()
        TreeSelectionControlArea.ShowMetadataInfo()
    End Sub
#End Region
    Private Sub frmArea_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        ' A width of zero or less, such as a minimized window, ends the handler at once.
        If Me.Width <= 0 Then Exit Sub

    End Sub


    Private Sub frmArea_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.GotFocus
        ' Hands focus to the tree so keyboard input reaches the selection control.
        TreeSelectionControlArea.Select()
    End Sub

    ''' <summary>
    ''' Both labels share this handler. Both are first reset to the link color, and then only the
    ''' sender gets the selection color. The sender must be a Label, or CType throws.
    ''' </summary>
    Private Sub lblName_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblName.Click, lblMap.Click
        lblName.ForeColor = ColorTranslator.FromHtml(goAdaptation.Graphics.LinkColor)
        lblMap.ForeColor = ColorTranslator.FromHtml(goAdaptation.Graphics.LinkColor)

        ' The name is lowercased before comparing, so "lblName" becomes "lblname" and picks name
        ' view; any other label, here lblMap, picks map view.
        If CType(sender, Windows.Forms.Label).Name.ToLower = "lblname" Then
            TreeSelectionControlArea.ShowAreaMapForSelection = False
        Else
            TreeSelectionControlArea.ShowAreaMapForSelection = True
        End If

        CType(sender, Windows.Forms.Label).ForeColor = ColorTranslator.FromHtml(goAdaptation.Graphics.LinkSelectionColor)
    End Sub

#End Region

#Region "-- Toolbar Events --"
    Friend Sub DI5_ToolBar1_ButtonClicked(ByVal ButtonType As GaltaRio.UC.DI_UCToolbarControl.ButtonTypes) Handles DI5_ToolBar1.ButtonClicked
        Select Case ButtonType
            Case UC.DI_UCToolbarControl.ButtonTypes.NewSearch
                [Global].NewSearch()
            Case UC.DI_UCToolbarControl.ButtonTypes.OpenDatabase
                [Global].ShowOpenDatabase()
            Case UC.DI_UCToolbarControl.ButtonTypes.ExportPDF
                ' PDF export runs only when at least one area is selected; otherwise the button
                ' does nothing.
                If TreeSelectionControlArea.SelectedNIds.Count > 0 Then
                    Me.Cursor = Cursors.WaitCursor
                    ExportData.ExportDataValue(GetDataviewForExport, ExportData.DIExportType.PDF)
                    Me.Cursor = Cursors.Default
                End If
            Case UC.DI_UCToolbarControl.ButtonTypes.ImportData
                Dim frm As New frmImport
                frm.ShowDialog()
                Me.Refresh()
                frm.Dispose()
            Case UC.DI_UCToolbarControl.ButtonTypes.ExportData
                ' Returns before the options dialog opens when nothing is selected.
                If TreeSelectionControlArea.SelectedNIds.Count = 0 Then Exit Sub
                Dim objExportOption As New frmExportOptions
                ' The area option is pre-checked because export starts from this page.
                objExportOption.chkArea.Checked = True
                objExportOption.ShowDialog()
                Me.Refresh()
                If objExportOption.IsCanceled = False Then
                    Me.Cursor = Cursors.WaitCursor
                    ' XML export uses the dialog's indicator, area, time and source choices, while
                    ' every other format writes the selected areas' view in the chosen format.
                    If objExportOption.GetExportOption = ExportData.DIExportType.XML Then
                        ExportData.Export_XML(objExportOption.GetExportIndicatorOption, objExportOption.GetExportAreaOption, objExportOption.GetExportTimeOption, objExportOption.GetExportSourceOption)
                    Else
                        If TreeSelectionControlArea.SelectedNIds.Count > 0 Then
                            ExportData.ExportDataValue(GetDataviewForExport, objExportOption.GetExportOption)
                        End If

                    End If
                    Me.Cursor = Cursors.Default
                End If
                objExportOption.Dispose()
            Case UC.DI_UCToolbarControl.ButtonTypes.Metadata
                TreeSelectionControlArea.ShowMetadataInfo()
            Case UC.DI_UCToolbarControl.ButtonTypes.ToggleAreaTree
                ' The preference and the tree's dock orientation are flipped together so they stay
                ' in step; ActivateForm sets the orientation again from the preference.
                If [Global].goUserPreference.General.AreaDockHorizontal = False Then
                    [Global].goUserPreference.General.AreaDockHorizontal = True
                    TreeSelectionControlArea.DockToHorizontal = True
                Else
                    [Global].goUserPreference.General.AreaDockHorizontal = False
                    TreeSelectionControlArea.DockToHorizontal = False
                End If

        End Select
    End Sub

    Private Sub DI5_ToolBar1_FreeTextSearchChanged(ByVal indicatorNIds As String, ByVal areaNIds As String, ByVal timePeriodNIds As String, ByVal sourceNIds As String) Handles DI5_ToolBar1.FreeTextSearchChanged
        ' Only the area IDs are used; an empty or blank list leaves the current tree contents
        ' unchanged.
        If Not String.IsNullOrEmpty(areaNIds.Trim) Then
            '-- set the search results...
            TreeSelectionControlArea.SetSearchResults(areaNIds)
        End If
    End Sub
#End Region

#Region "-- Procedure to Customize Screen --"
    Private Sub CustomizeScreen()
        Me.pnlClassification.Height = 26
        If [Global].goAdaptation.General.BigToolbar = True Then
            ' 71 pixels fits the big toolbar and 54 the normal one; ActivateForm repeats the same
            ' choice.
            Me.pnlTop.Height = 71
        Else
            Me.pnlTop.Height = 54
        End If

        [Global].SetControlGradientEffect(Me.pnlClassification, GRAD_EffectFor.BACKGROUND, Nothing)

        lblName.ForeColor = ColorTranslator.FromHtml([Global].goAdaptation.Graphics.LinkColor)
        lblMap.ForeColor = ColorTranslator.FromHtml([Global].goAdaptation.Graphics.LinkColor)

        [Global].SetControlGradientEffect(Me.pnlToolBarBottom, GRAD_EffectFor.BOTTOM_LINE1, Nothing)

        [Global].SetSplitters(Me)

    End Sub
#End Region

#Region "-- Procedure to Activate Screen --"
    ''' <summary>
    ''' The tree's properties are all set first, and LoadTreeSelectionControl is called last so that
    ''' the load uses them.
    ''' </summary>
    Public Sub ActivateForm(Optional ByVal bChangeData As Boolean = True)
        If mbProcessing = False Then
            mbProcessing = True
            ApplyLanguageSettings()
        End If
        If goAdaptation.General.BigToolbar = True Then
            Me.pnlTop.Height = 71
        Else
            Me.pnlTop.Height = 54
        End If
        [Global].SetToolBar(Me.DI5_ToolBar1, GaltaRio.Lib.DI_LibBAL.Controls.TopPanelBAL.ButtonType.Search)

        If goUserPreference.General.AreaDockHorizontal = True Then
            TreeSelectionControlArea.DockToHorizontal = True
        Else
            TreeSelectionControlArea.DockToHorizontal = False
        End If


        mbProcessing = False
        TreeSelectionControlArea.TreeType = UC.DI_UCTreeControl.TreeType.Area
        ' The folder name is joined straight onto gsFldrStock, so gsFldrStock must end with a
        ' separator: "D:\Stock\" gives "D:\Stock\Map\SpatialMaps".
        If System.IO.Directory.Exists(gsFldrStock & "Map\SpatialMaps") = False Then
            System.IO.Directory.CreateDirectory(gsFldrStock & "Map\SpatialMaps")
        End If

        ' The preference picks the sort order: area ID when True, area name otherwise.
        If [Global].goUserPreference.General.SortAreaTreeByAreaId = True Then
            TreeSelectionControlArea.DITreeControl.AreaTreeSortingType = GaltaRio.Lib.DI_LibBAL.Controls.TreeSelectionBAL.AreaTreeSortType.Sort_By_Id
        Else
            TreeSelectionControlArea.DITreeControl.AreaTreeSortingType = GaltaRio.Lib.DI_LibBAL.Controls.TreeSelectionBAL.AreaTreeSortType.Sort_By_Name
        End If
        TreeSelectionControlArea.MapIconFolderPath = gsFldrMapImages
        TreeSelectionControlArea.SpatialFolderPath = [Global].GetSpatialMapFolder([Global].goDIConnection)
        TreeSelectionControlArea.CanvasColor = ColorTranslator.FromHtml(goAdaptation.Graphics.AreaMapCanvasColor)
        TreeSelectionControlArea.SelectionColorForMap = ColorTranslator.FromHtml(goAdaptation.Graphics.AreaMapSelectColor)
        TreeSelectionControlArea.LayerColor = ColorTranslator.FromHtml(goAdaptation.Graphics.AreaMapFillColor)
        TreeSelectionControlArea.ShowSearchIcon = False
        TreeSelectionControlArea.ShowAreaLevelSelector = True
        TreeSelectionControlArea.DITreeControl.AreaTreeDisplay = UC.DI_UCTreeControl.TreeDisplayType.All
        ' The temporary folder passed here is gsFldrStock with "Temp" added.
        TreeSelectionControlArea.LoadTreeSelectionControl([Global].goDIConnection, [Global].goDIQueries, [Global].gsLanguageFilePath, gsFldrStock & "Temp", goUserPreference)

    End Sub
#End Region

#Region "-- Procedure to Apply Langauge --"
    Friend Sub ApplyLanguageSettings()
        Dim oXmlDoc As XmlDocument
        ' The language file is read once, and both label texts are looked up from it by the keys
        ' NAME and MAP.
        oXmlDoc = GetLanguageFile()
        GaltaRio.UC.Common.CommonUtility.ApplyFont(Me)

        pnlClassification.Mirrored = gbRTL
        pnlBottom.Mirrored = gbRTL
        pnlTop.Mirrored = gbRTL

        lblName.Text = GetLngStringValue(oXmlDoc, "NAME")
        '-- Calculate the location of seperator
        lblSepArea.Text = "|"
        lblMap.Text = GetLngStringValue(oXmlDoc, "MAP")
        ' Placed after the texts are set, so the positions use the labels' widths at that point:
        ' with lblName.Right 80 the separator sits at 90, and if it is 8 wide, lblMap starts at
        ' 108.
        lblSepArea.Left = lblName.Right + 10
        lblMap.Left = lblSepArea.Right + 10
        oXmlDoc = Nothing
        TreeSelectionControlArea.ApplyLanguageSettings()
    End Sub
#End Region

#Region "-- Reload Selections --"
    Public Sub ReloadSelections()

        ' An empty saved list first clears the tree's selected items. The saved list is then
        ' applied either way, and the free-text search box is cleared.
        If String.IsNullOrEmpty(goUserPreference.UserSelection.AreaNIds) Then
            TreeSelectionControlArea.ClearAllSelectedItems()
        End If
        TreeSelectionControlArea.SetItemsIntoSelectedList(goUserPreference.UserSelection.AreaNIds)

        DI5_ToolBar1.ClearFreeTextSearch()

    End Sub
#End Region

#Region "-- Procedure to fill DataTable from Listview --"
    Private Function GetDTFromList(ByVal oLstView As ListView) As DataTable
        Dim dtNewTable As New DataTable
        Dim dColumns(0) As DataColumn
        With dtNewTable
            ' Area_NId is the unique primary key, so adding a second row with the same area ID
            ' raises an error.
            dColumns(0) = .Columns.Add("Area_NId", GetType(Int32))
            dColumns(0).Unique = True
            .PrimaryKey = dColumns

            .Columns.Add("Area_Name", GetType(String))
            .Columns.Add("Area_ID", GetType(String))
            .Columns.Add("Area_Level", GetType(Int32))
        End With

        dtNewTable.AcceptChanges()

        Dim dsDTcount As New DataSet
        dsDTcount.Tables.Add(dtNewTable)

        ' Returns the same table object that was just built; the DataSet only holds it.
        Return dsDTcount.Tables(0)
    End Function
#End Region

#Region "-- Function to get DataView for Export --"
    Private Function GetDataviewForExport() As DataView
        ' Export sees whatever the tree control reports as selected at the moment of the click.
        Dim oDTSelectedAreas As DataTable = Me.TreeSelectionControlArea.GetSelectedItemsDataTable
        Return oDTSelectedAreas.DefaultView
    End Function

#End Region


#Region "-- Event to set User Selection Changed --"
    Private Sub TreeSelectionControlArea_ItemChanged() Handles TreeSelectionControlArea.ItemChanged
        ' Any change to the area selection marks the user selection as changed and asks for pivot
        ' columns to be rebuilt.
        goUserPreference.UserSelection.UserSelectionChanged = True
        gbResetPivotColumn = True
    End Sub
#End Region
End Class
