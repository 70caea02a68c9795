' Provides a dialog for creating and editing a map's custom feature layers. Each layer maps keys,
' such as IC names, areas, indicators, units, subgroups, time periods or one metadata column's
' values, to a FeatureInfo with optional symbol, label and fill settings. The constructor binds
' either a new CustomFeature (index -1) or an existing element of the map's CFL list, and Load
' fills the criteria list and, for an existing layer, the layer list and grid. For a new layer,
' changing the criteria or the data source clears the entries and SetDataGrid refills them from
' GetDataView or the metadata tables. Grid clicks and the Delete key then edit or reset each
' entry. Save writes the layer with BinaryFormatter to a .dif file and adds new layers to the
' map's list, while mbFormLoad keeps handlers idle while code changes the controls.
Imports GaltaRio.Lib.DI_LibDAL
Imports GaltaRio.Lib.DI_LibBAL.UI
Imports GaltaRio.Lib.DI_LibBAL.UI.GIS
Imports GaltaRio.Lib.DI_LibBAL.UI.Presentations
Imports GaltaRio.Lib.DI_LibBAL.Utility
Imports GaltaRio.Lib.DI_LibBAL
Imports GaltaRio.UC.DI_UCMessageBoxControl

Public Class frmMapCFL
    ''' <summary>
    ''' Folder that holds one binary file per layer, named by the layer's Name; btnSave creates it
    ''' when it is absent.
    ''' </summary>
    Private msCFLFldr As String = gsFldrStock & "Map\Custom Feature Layers"
    ''' <summary>
    ''' Stays False while code changes controls. Every handler that rebuilds the grid or opens an
    ''' editor returns early while it is False, so SelectedIndex or Checked changes made by code
    ''' don't trigger a rebuild.
    ''' </summary>
    Private mbFormLoad As Boolean
    ''' <summary>
    ''' Holds the same List object as the map's CFL, so Add and RemoveAt here change the map's layer
    ''' list directly.
    ''' </summary>
    Private moCFlCol As List(Of Presentations.Map.CustomFeature)
    ''' <summary>
    ''' The layer being edited: a fresh CustomFeature when miIndex is -1, otherwise the very element
    ''' of moCFlCol at miIndex, so edits act on the map's own object.
    ''' </summary>
    Private moCFL As [Lib].DI_LibBAL.UI.Presentations.Map.CustomFeature
    ''' <summary>
    ''' -1 marks a new, unsaved layer; otherwise it is the position in both moCFlCol and cboCFL,
    ''' which are filled and trimmed in the same order.
    ''' </summary>
    Private miIndex As Integer = -1
    ''' <summary>
    ''' Placeholder "..." image for symbol and fill cells that have no setting; it is built once in
    ''' Load.
    ''' </summary>
    Private moImgEllipses As Image
    ''' <summary>
    ''' Localized header texts for grid columns 2 to 4; ApplyLanguageSettings fills them and
    ''' SetDataGrid reads them.
    ''' </summary>
    Private Structure ColHeader
        Public Symbol As String
        Public Label As String
        Public Color As String
    End Structure
    Private oColHeader As ColHeader
    ''' <summary>
    ''' Metadata column keys, stored in the order their captions are appended to cboCriteria after
    ''' the seven fixed items, so criteria index n (n &gt; 6) maps to moMDKeys(n - 7).
    ''' </summary>
    Private moMDKeys As New ArrayList
    Private mo_Map As Presentations.Map.Map

    ''' <summary>
    ''' A CFLIndex of -1 opens a blank layer; any other value edits that element of the map's CFL
    ''' list in place.
    ''' </summary>
    Public Sub New(ByRef moMap As Presentations.Map.Map, ByVal CFLIndex As Integer)
        mo_Map = moMap
        moCFlCol = mo_Map.CFL
        miIndex = CFLIndex
        If miIndex = -1 Then
            moCFL = New Presentations.Map.CustomFeature
        Else
            moCFL = moCFlCol(miIndex)
        End If
        ' This call is required by the Windows Form Designer.
        InitializeComponent()
        Me.Mirrored = gbRTL
        ' VB converts True to -1 and False to 0, so Abs gives 1 or 0, which mean RightToLeft.Yes
        ' or RightToLeft.No when assigned to the controls.
        Dim i As Integer = Math.Abs(CType(gbRTL, Integer))
        cboCFL.RightToLeft = i
        cboCriteria.RightToLeft = i
        rbDataView.RightToLeft = i
        rbDatabase.RightToLeft = i
        dgvCFL.RightToLeft = i
    End Sub
    
    Private Sub frmMapCFL_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        moImgEllipses = GetSymbolImg("...", Control.DefaultFont, Color.Black, New Size(16, 16))
        ApplyLanguageSettings()
        ' This runs while mbFormLoad is still False, so the SelectedIndex it sets on cboCriteria
        ' doesn't rebuild the grid yet.
        SetCriteriaList()

        ' A new layer gets an editable combo so the user can type the file name to save under.
        If miIndex = -1 Then
            rbDataView.Checked = True
            cboCFL.DropDownStyle = ComboBoxStyle.DropDown
        Else
            ' For an existing layer the source and criteria are fixed. The combo lists every layer
            ' by file name without extension, in list order, so combo index equals list index.
            rbDataView.Enabled = False
            rbDatabase.Enabled = False
            cboCriteria.Enabled = False
            cboCFL.DropDownStyle = ComboBoxStyle.DropDownList
            cboCFL.Items.Clear()
            For i As Integer = 0 To moCFlCol.Count - 1
                cboCFL.Items.Add(IO.Path.GetFileNameWithoutExtension(moCFlCol(i).Name))
            Next
            ' The index is set before mbFormLoad turns True, so cboCFL_SelectedIndexChanged
            ' ignores it and SetDataGrid runs only once, from the next line.
            cboCFL.SelectedIndex = miIndex
            SetDataGrid()
        End If
        mbFormLoad = True

        ' A new layer's grid is filled only here, through the criteria handler, which does nothing
        ' until mbFormLoad is True.
        If miIndex = -1 Then
            cboCriteria_SelectedIndexChanged(Nothing, Nothing)
        End If
    End Sub

    Private Sub ApplyLanguageSettings()
        Dim myLanguage As Xml.XmlDocument
        Dim toolTip As ToolTip

        myLanguage = GetLanguageFile()
        Me.Text = GetLngStringValue(myLanguage, "ADVMAP_CUST_FEAT_LYR")
        lblSelect.Text = GetLngStringValue(myLanguage, "ADVMAP_CUST_FEAT_LYR")
        lblCriteria.Text = GetLngStringValue(myLanguage, "ADVMAP_CRITERIA")
        rbDataView.Text = GetLngStringValue(myLanguage, "DATAVIEW_COMMON")
        rbDatabase.Text = GetLngStringValue(myLanguage, "DATABASE")
        oColHeader.Symbol = GetLngStringValue(myLanguage, "ADVMAP_SYMBOL")
        oColHeader.Label = GetLngStringValue(myLanguage, "LABEL")
        oColHeader.Color = GetLngStringValue(myLanguage, "COLOR")

        toolTip = New ToolTip
        toolTip.SetToolTip(btnNew, GetLngStringValue(myLanguage, "NEW"))
        toolTip.SetToolTip(btnDelete, GetLngStringValue(myLanguage, "DELETE"))
        toolTip.SetToolTip(btnSave, GetLngStringValue(myLanguage, "SAVE"))
        toolTip.SetToolTip(btnCancel, GetLngStringValue(myLanguage, "CANCEL"))
        toolTip = Nothing
        myLanguage = Nothing
        GaltaRio.UC.Common.CommonUtility.ApplyFont(Me)
    End Sub

    ''' <summary>
    ''' Fills cboCriteria as follows: items 0 to 5 are the fixed feature types, item 6 is blank, and
    ''' items 7 and up are captions of the metadata columns named in the user preferences. It then
    ''' selects the entry that matches the layer.
    ''' </summary>
    Private Sub SetCriteriaList()
        Dim olanguage As Xml.XmlDocument = GetLanguageFile()
        cboCriteria.DropDownStyle = ComboBoxStyle.DropDownList
        cboCriteria.Items.Clear()
        cboCriteria.Items.Add(GetLngStringValue(olanguage, "SOURCECOMMON"))
        cboCriteria.Items.Add(GetLngStringValue(olanguage, "AREA"))
        cboCriteria.Items.Add(GetLngStringValue(olanguage, "INDICATOR"))
        cboCriteria.Items.Add(GetLngStringValue(olanguage, "UNIT"))
        cboCriteria.Items.Add(GetLngStringValue(olanguage, "SUBGROUP"))
        cboCriteria.Items.Add(GetLngStringValue(olanguage, "TIMEPERIOD"))
        ' Blank separator at index 6; btnSave refuses to save a new layer while it is selected.
        cboCriteria.Items.Add("")

        Dim sMDIUSKey, sMDIAUSKey, sMDISUSKey As String
        ' Each preference field is a comma-separated list of column keys, and blank pieces are
        ' skipped; for example "K1,,K2" adds two items. The text shown is the column's Caption in
        ' the matching DIDataView metadata table.
        For Each sMDIUSKey In mo_Map.UserPreference.DataView.MetadataIndicatorField.Split(",")
            If sMDIUSKey.Trim.Length > 0 Then
                cboCriteria.Items.Add(mo_Map.DIDataView.MetadataIndicator.Columns(sMDIUSKey).Caption)
                moMDKeys.Add(sMDIUSKey)
            End If
        Next
        For Each sMDIAUSKey In mo_Map.UserPreference.DataView.MetadataAreaField.Split(",")
            If sMDIAUSKey.Trim.Length > 0 Then
                cboCriteria.Items.Add(mo_Map.DIDataView.MetadataArea.Columns(sMDIAUSKey).Caption)
                moMDKeys.Add(sMDIAUSKey)
            End If
        Next
        For Each sMDISUSKey In mo_Map.UserPreference.DataView.MetadataSourceField.Split(",")
            If sMDISUSKey.Trim.Length > 0 Then
                cboCriteria.Items.Add(mo_Map.DIDataView.MetadataSource.Columns(sMDISUSKey).Caption)
                moMDKeys.Add(sMDISUSKey)
            End If
        Next

        ' New layers start on item 1. For an existing layer with no metadata field, the
        ' FeatureType value is used as the combo index. Otherwise the item is the key's position
        ' plus 7: a key at moMDKeys index 1 selects item 8, and a key missing from the preferences
        ' gives -1, which means no selection.
        If miIndex = -1 Then
            cboCriteria.SelectedIndex = 1
        Else
            If moCFL.MetadataField = "" Then
                cboCriteria.SelectedIndex = moCFL.FeatureType
            Else
                cboCriteria.SelectedIndex = IIf(moMDKeys.IndexOf(moCFL.MetadataField) > -1, moMDKeys.IndexOf(moCFL.MetadataField) + 7, -1)
            End If
        End If
        olanguage = Nothing
    End Sub

    ''' <summary>
    ''' A copy of the column with a header cell and a cell style of its own, as Clone gives on .NET;
    ''' Mono's Clone shares both with the original, so every copy would show the last header text.
    ''' </summary>
    Private Shared Function CloneColumn(ByVal column As DataGridViewColumn) As DataGridViewColumn
        Dim oColumn As DataGridViewColumn = CType(column.Clone, DataGridViewColumn)
        oColumn.HeaderCell = CType(column.HeaderCell.Clone, DataGridViewColumnHeaderCell)
        oColumn.DefaultCellStyle = column.DefaultCellStyle.Clone
        Return oColumn
    End Function

    ''' <summary>
    ''' Rebuilds the grid with five columns: hidden key, caption, symbol, label and fill. For a new
    ''' layer the rows come from the data source and also populate moCFL.FeatureCol; for an existing
    ''' layer the rows come from the entries already in FeatureCol.
    ''' </summary>
    Private Sub SetDataGrid()
        ' Keeps the handlers inert while the grid and cboCriteria change; it is set back to True
        ' at the end.
        mbFormLoad = False
        dgvCFL.Rows.Clear()
        dgvCFL.Columns.Clear()
        Dim oTextColTemp As New DataGridViewTextBoxColumn
        Dim oImgColTemp As New DataGridViewImageColumn
        Dim oRowTemp As DataGridViewRow
        oTextColTemp.Visible = False
        ' Column 0 stays hidden and keeps the entry key; column 1 shows the caption.
        dgvCFL.Columns.Add(CloneColumn(oTextColTemp))
        oTextColTemp.Visible = True
        ' The caption column takes the width left after the three 90-pixel columns (270) plus 20
        ' more; for example, a grid 500 wide gives 210.
        oTextColTemp.Width = dgvCFL.Width - 270 - 20
        dgvCFL.Columns.Add(CloneColumn(oTextColTemp))
        oImgColTemp.HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter
        ' CloneColumn copies the cell style, so this centring reaches only the text column added
        ' after it (column 3), not the two already added.
        oTextColTemp.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
        oImgColTemp.Width = 90
        oTextColTemp.Width = 90
        ' The resulting column order is 2 symbol image, 3 label text and 4 fill image, which the
        ' index checks in CellMouseClick and KeyUp depend on.
        dgvCFL.Columns.Add(CloneColumn(oImgColTemp))
        dgvCFL.Columns.Add(CloneColumn(oTextColTemp))
        dgvCFL.Columns.Add(CloneColumn(oImgColTemp))
        dgvCFL.Columns(1).HeaderText = cboCriteria.Text
        dgvCFL.Columns(2).HeaderText = oColHeader.Symbol
        dgvCFL.Columns(3).HeaderText = oColHeader.Label
        dgvCFL.Columns(4).HeaderText = oColHeader.Color

        ' Counts the rows added so far. Because the grid was just cleared and rows are only
        ' appended, it is also the index of the row that was just added.
        Dim oRowIndex As Integer
        oRowTemp = New DataGridViewRow
        ' FeatureCol doubles as the set of keys already seen. Keys are lowercased, so values that
        ' differ only in case give one row: "A1" followed by "a1" yields a single entry keyed
        ' "a1". This works only because the criteria handler clears FeatureCol before calling
        ' here.
        If miIndex = -1 Then
            ' Reads from the database or from the data view, following the radio buttons.
            ' GetDataView returns Nothing for IND_CLS and MetadataField, and the IsNothing checks
            ' below skip those cases.
            Dim oDv As DataView = GetDataView(mo_Map, moCFL.FeatureType, rbDataView.Checked, moCFL.MetadataField)
            moCFL.Visible = True
            Select Case moCFL.FeatureType
                ' The IC name serves as both key and caption.
                Case Presentations.Map.CustomFeature.FeatureField.IC_GID 'IC
                    If Not IsNothing(oDv) Then
                        For Each odrv As DataRowView In oDv
                            If Not moCFL.FeatureCol.Contains(odrv("IC_Name").ToString.ToLower) Then
                                dgvCFL.Rows.Add(oRowTemp.Clone)
                                dgvCFL.Rows(oRowIndex).Cells(0).Value = odrv("IC_Name")
                                dgvCFL.Rows(oRowIndex).Cells(1).Value = odrv("IC_Name")
                                dgvCFL.Rows(oRowIndex).Cells(2).Value = moImgEllipses
                                dgvCFL.Rows(oRowIndex).Cells(3).Style.Alignment = DataGridViewContentAlignment.MiddleCenter
                                dgvCFL.Rows(oRowIndex).Cells(3).Value = "..."
                                dgvCFL.Rows(oRowIndex).Cells(4).Value = moImgEllipses
                                moCFL.FeatureCol.Add(odrv("IC_Name").ToString.ToLower, New Presentations.Map.FeatureInfo(odrv("IC_Name")))
                                oRowIndex += 1
                            End If
                        Next
                    End If
                ' The area case keys on Area_ID and shows Area_Name; the indicator, unit and
                ' subgroup cases follow the same pattern with their own ID and name columns.
                Case Presentations.Map.CustomFeature.FeatureField.area_ID 'Area
                    If Not IsNothing(oDv) Then
                        For Each odrv As DataRowView In oDv
                            If Not moCFL.FeatureCol.Contains(odrv("Area_ID").ToString.ToLower) Then
                                dgvCFL.Rows.Add(oRowTemp.Clone)
                                dgvCFL.Rows(oRowIndex).Cells(0).Value = odrv("Area_ID")
                                dgvCFL.Rows(oRowIndex).Cells(1).Value = odrv("Area_Name")
                                dgvCFL.Rows(oRowIndex).Cells(2).Value = moImgEllipses
                                dgvCFL.Rows(oRowIndex).Cells(3).Style.Alignment = DataGridViewContentAlignment.MiddleCenter
                                dgvCFL.Rows(oRowIndex).Cells(3).Value = "..."
                                dgvCFL.Rows(oRowIndex).Cells(4).Value = moImgEllipses
                                moCFL.FeatureCol.Add(odrv("Area_ID").ToString.ToLower, New Presentations.Map.FeatureInfo(odrv("Area_Name")))
                                oRowIndex += 1
                            End If
                        Next
                    End If
                Case Presentations.Map.CustomFeature.FeatureField.Indicator_GID 'Indicator
                    If Not IsNothing(oDv) Then
                        For Each odrv As DataRowView In oDv
                            If Not moCFL.FeatureCol.Contains(odrv("Indicator_GId").ToString.ToLower) Then
                                dgvCFL.Rows.Add(oRowTemp.Clone)
                                dgvCFL.Rows(oRowIndex).Cells(0).Value = odrv("Indicator_GId")
                                dgvCFL.Rows(oRowIndex).Cells(1).Value = odrv("Indicator_Name")
                                dgvCFL.Rows(oRowIndex).Cells(2).Value = moImgEllipses
                                dgvCFL.Rows(oRowIndex).Cells(3).Style.Alignment = DataGridViewContentAlignment.MiddleCenter
                                dgvCFL.Rows(oRowIndex).Cells(3).Value = "..."
                                dgvCFL.Rows(oRowIndex).Cells(4).Value = moImgEllipses
                                moCFL.FeatureCol.Add(odrv("Indicator_GId").ToString.ToLower, New Presentations.Map.FeatureInfo(odrv("Indicator_Name")))
                                oRowIndex += 1
                            End If
                        Next
                    End If
                Case Presentations.Map.CustomFeature.FeatureField.unit_Gid 'Unit
                    If Not IsNothing(oDv) Then
                        For Each odrv As DataRowView In oDv
                            If Not moCFL.FeatureCol.Contains(odrv("Unit_GId").ToString.ToLower) Then
                                dgvCFL.Rows.Add(oRowTemp.Clone)
                                dgvCFL.Rows(oRowIndex).Cells(0).Value = odrv("Unit_GId")
                                dgvCFL.Rows(oRowIndex).Cells(1).Value = odrv("Unit_Name")
                                dgvCFL.Rows(oRowIndex).Cells(2).Value = moImgEllipses
                                dgvCFL.Rows(oRowIndex).Cells(3).Style.Alignment = DataGridViewContentAlignment.MiddleCenter
                                dgvCFL.Rows(oRowIndex).Cells(3).Value = "..."
                                dgvCFL.Rows(oRowIndex).Cells(4).Value = moImgEllipses
                                moCFL.FeatureCol.Add(odrv("Unit_GId").ToString.ToLower, New Presentations.Map.FeatureInfo(odrv("Unit_Name")))
                                oRowIndex += 1
                            End If
                        Next
                    End If
                Case Presentations.Map.CustomFeature.FeatureField.Subgroup_val_GNId 'Subgroup Val
                    If Not IsNothing(oDv) Then
                        For Each odrv As DataRowView In oDv
                            If Not moCFL.FeatureCol.Contains(odrv("Subgroup_Val_GId").ToString.ToLower) Then
                                dgvCFL.Rows.Add(oRowTemp.Clone)
                                dgvCFL.Rows(oRowIndex).Cells(0).Value = odrv("Subgroup_Val_GId")
                                dgvCFL.Rows(oRowIndex).Cells(1).Value = odrv("Subgroup_Val")
                                dgvCFL.Rows(oRowIndex).Cells(2).Value = moImgEllipses
                                dgvCFL.Rows(oRowIndex).Cells(3).Style.Alignment = DataGridViewContentAlignment.MiddleCenter
                                dgvCFL.Rows(oRowIndex).Cells(3).Value = "..."
                                dgvCFL.Rows(oRowIndex).Cells(4).Value = moImgEllipses
                                moCFL.FeatureCol.Add(odrv("Subgroup_Val_GId").ToString.ToLower, New Presentations.Map.FeatureInfo(odrv("Subgroup_Val")))
                                oRowIndex += 1
                            End If
                        Next
                    End If
                ' The time period value serves as both key and caption.
                Case Presentations.Map.CustomFeature.FeatureField.Time_Period 'TimePeriod
                    If Not IsNothing(oDv) Then
                        For Each odrv As DataRowView In oDv
                            If Not moCFL.FeatureCol.Contains(odrv("TimePeriod").ToString.ToLower) Then
                                dgvCFL.Rows.Add(oRowTemp.Clone)
                                dgvCFL.Rows(oRowIndex).Cells(0).Value = odrv("TimePeriod")
                                dgvCFL.Rows(oRowIndex).Cells(1).Value = odrv("TimePeriod")
                                dgvCFL.Rows(oRowIndex).Cells(2).Value = moImgEllipses
                                dgvCFL.Rows(oRowIndex).Cells(3).Style.Alignment = DataGridViewContentAlignment.MiddleCenter
                                dgvCFL.Rows(oRowIndex).Cells(3).Value = "..."
                                dgvCFL.Rows(oRowIndex).Cells(4).Value = moImgEllipses
                                moCFL.FeatureCol.Add(odrv("TimePeriod").ToString.ToLower, New Presentations.Map.FeatureInfo(odrv("TimePeriod")))
                                oRowIndex += 1
                            End If
                        Next
                    End If
                Case Presentations.Map.CustomFeature.FeatureField.IND_CLS
                Case Presentations.Map.CustomFeature.FeatureField.MetadataField
                    ' Takes the values of one column from the DIDataView metadata table named by
                    ' the key prefix. dt starts as an empty new table, so any other prefix adds no
                    ' rows. Each value is used as both key and caption.
                    Dim ssMDKey As String = moCFL.MetadataField
                    Dim dt As New DataTable
                    If ssMDKey.StartsWith("MD_IND") Then
                        dt = mo_Map.DIDataView.MetadataIndicator
                    ElseIf ssMDKey.StartsWith("MD_AREA") Then
                        dt = mo_Map.DIDataView.MetadataArea
                    ElseIf ssMDKey.StartsWith("MD_SRC") Then
                        dt = mo_Map.DIDataView.MetadataSource
                    End If
                    For Each odr As DataRow In dt.Rows
                        ' Each row is read only when the chosen table actually has the key column.
                        If dt.Columns.Contains(ssMDKey) AndAlso dt.Columns.Count > 0 Then
                            If Not moCFL.FeatureCol.Contains(odr(ssMDKey).ToString.ToLower) Then
                                If Not String.IsNullOrEmpty(ssMDKey) Then
                                    dgvCFL.Rows.Add(oRowTemp.Clone)
                                    dgvCFL.Rows(oRowIndex).Cells(0).Value = odr(ssMDKey)
                                    dgvCFL.Rows(oRowIndex).Cells(1).Value = odr(ssMDKey)
                                    dgvCFL.Rows(oRowIndex).Cells(2).Value = moImgEllipses
                                    dgvCFL.Rows(oRowIndex).Cells(3).Style.Alignment = DataGridViewContentAlignment.MiddleCenter
                                    dgvCFL.Rows(oRowIndex).Cells(3).Value = "..."
                                    dgvCFL.Rows(oRowIndex).Cells(4).Value = moImgEllipses
                                    moCFL.FeatureCol.Add(odr(ssMDKey).ToString.ToLower, New Presentations.Map.FeatureInfo(odr(ssMDKey).ToString))
                                    oRowIndex += 1
                                End If
                            Else
                            End If
                        End If
                    Next
            End Select
        Else
            ' For an existing layer, reselects the matching criterion using the same mapping as
            ' SetCriteriaList. mbFormLoad is False here, so the criteria handler doesn't clear the
            ' entries.
            If moCFL.MetadataField = "" Then
                cboCriteria.SelectedIndex = moCFL.FeatureType
            Else
                cboCriteria.SelectedIndex = IIf(moMDKeys.IndexOf(moCFL.MetadataField) > -1, moMDKeys.IndexOf(moCFL.MetadataField) + 7, -1)
            End If
            dgvCFL.Columns(1).HeaderText = cboCriteria.Text
            ' Adds one row per stored entry, with cell 0 holding the stored lowercase key. Each
            ' cell shows the saved setting or the placeholder.
            Dim oEnum As IDictionaryEnumerator = moCFL.FeatureCol.GetEnumerator
            While oEnum.MoveNext
                Dim oCf As [Lib].DI_LibBAL.UI.Presentations.Map.FeatureInfo = oEnum.Value
                With oCf
                    dgvCFL.Rows.Add(oRowTemp.Clone)
                    dgvCFL.Rows(oRowIndex).Cells(0).Value = oEnum.Key
                    dgvCFL.Rows(oRowIndex).Cells(1).Value = .Caption
                    ' A stored SymbolImage takes precedence over the 16x16 glyph drawn from
                    ' SymbolChar, SymbolFont and SymbolColor.
                    If oCf.SymbolSet Then
                        If IsNothing(.SymbolImage) Then
                            dgvCFL.Rows(oRowIndex).Cells(2).Value = _
                                GetSymbolImg(.SymbolChar, .SymbolFont, .SymbolColor, New Size(16, 16))
                        Else
                            dgvCFL.Rows(oRowIndex).Cells(2).Value = .SymbolImage
                        End If
                    Else
                        dgvCFL.Rows(oRowIndex).Cells(2).Value = moImgEllipses
                    End If
                    dgvCFL.Rows(oRowIndex).Cells(3).Style.Alignment = DataGridViewContentAlignment.MiddleCenter
                    ' The label cell previews the caption in the saved font and colour.
                    If oCf.LabelSet Then
                        dgvCFL.Rows(oRowIndex).Cells(3).Style.ForeColor = .LabelColor
                        dgvCFL.Rows(oRowIndex).Cells(3).Style.Font = .LabelFont
                        dgvCFL.Rows(oRowIndex).Cells(3).Value = .Caption
                    Else
                        dgvCFL.Rows(oRowIndex).Cells(3).Value = "..."
                    End If
                    ' The fill cell shows an 85x18 swatch drawn from the fill and border settings.
                    If oCf.FillSet Then
                        dgvCFL.Rows(oRowIndex).Cells(4).Value = _
                            GetSymbolImg(.FillColor, .FillStyle, .BorderColor, .BorderStyle, .BorderSize, New Size(85, 18))
                    Else
                        dgvCFL.Rows(oRowIndex).Cells(4).Value = moImgEllipses
                    End If
                    oRowIndex += 1
                End With
                ' Orders the rows by the caption column.
                dgvCFL.Sort(dgvCFL.Columns(1), System.ComponentModel.ListSortDirection.Ascending)
            End While
        End If
        mbFormLoad = True
    End Sub

    ''' <summary>
    ''' Refreshes the captions of a layer's entries from the database, because GetDataView is called
    ''' with bDataView False. It looks up each entry key in the matching ID or name column. Keys
    ''' with no match keep their old caption. The method is Shared, so it needs no open form.
    ''' </summary>
    Public Shared Sub SetCFLCaption(ByRef oCfl As [Lib].DI_LibBAL.UI.Presentations.Map.CustomFeature, ByRef moMap As Presentations.Map.Map)
        Dim oDv As DataView = GetDataView(moMap, oCfl.FeatureType, False, oCfl.MetadataField)
        Dim oEnum As IDictionaryEnumerator = oCfl.FeatureCol.GetEnumerator
        While oEnum.MoveNext
            Dim oCf As [Lib].DI_LibBAL.UI.Presentations.Map.FeatureInfo = oEnum.Value
            With oCf
                If Not IsNothing(oDv) Then
                    Select Case oCfl.FeatureType
                        Case Presentations.Map.CustomFeature.FeatureField.IC_GID 'IC
                            ' Each pass replaces the previous RowFilter. Single quotes are doubled
                            ' so a key stays one string literal; for example, ab'c becomes
                            ' 'ab''c'.
                            oDv.RowFilter = "IC_Name = '" & oEnum.Key.ToString.Replace("'", "''") & "'"
                            If oDv.Count > 0 Then
                                oCf.Caption = oDv(0)("IC_Name")
                            End If
                        Case Presentations.Map.CustomFeature.FeatureField.area_ID 'Area
                            oDv.RowFilter = "Area_ID = '" & oEnum.Key.ToString.Replace("'", "''") & "'"
                            If oDv.Count > 0 Then
                                oCf.Caption = oDv(0)("Area_Name")
                            End If
                        Case Presentations.Map.CustomFeature.FeatureField.Indicator_GID 'Indicator
                            oDv.RowFilter = "Indicator_GId = '" & oEnum.Key.ToString.Replace("'", "''") & "'"
                            If oDv.Count > 0 Then
                                oCf.Caption = oDv(0)("Indicator_Name")
                            End If
                        Case Presentations.Map.CustomFeature.FeatureField.unit_Gid 'Unit
                            oDv.RowFilter = "Unit_GId = '" & oEnum.Key.ToString.Replace("'", "''") & "'"
                            If oDv.Count > 0 Then
                                oCf.Caption = oDv(0)("Unit_Name")
                            End If
                        Case Presentations.Map.CustomFeature.FeatureField.Subgroup_val_GNId 'Subgroup Val
                            oDv.RowFilter = "Subgroup_Val_GId = '" & oEnum.Key.ToString.Replace("'", "''") & "'"
                            If oDv.Count > 0 Then
                                oCf.Caption = oDv(0)("Subgroup_Val")
                            End If
                        Case Presentations.Map.CustomFeature.FeatureField.Time_Period 'TimePeriod
                            oDv.RowFilter = "TimePeriod = '" & oEnum.Key.ToString.Replace("'", "''") & "'"
                            If oDv.Count > 0 Then
                                oCf.Caption = oDv(0)("TimePeriod")
                            End If
                        Case Presentations.Map.CustomFeature.FeatureField.IND_CLS 'IC
                            oDv.RowFilter = "IC_GId = '" & oEnum.Key.ToString.Replace("'", "''") & "'"
                            If oDv.Count > 0 Then
                                oCf.Caption = oDv(0)("IC_Name")
                            End If
                        Case Presentations.Map.CustomFeature.FeatureField.MetadataField
                    End Select
                End If
            End With
        End While
    End Sub

    ''' <summary>
    ''' Picks the rows for a feature type. With bDataView True it uses the in-memory DIDataView
    ''' tables, or, for area and time period, a query limited to the user's selected NIds. With
    ''' bDataView False it queries the whole database. It returns Nothing for IND_CLS and for types
    ''' without a case, such as MetadataField.
    ''' </summary>
    Public Shared Function GetDataView(ByRef moMap As Presentations.Map.Map, ByVal eFeatureType As [Lib].DI_LibBAL.UI.Presentations.Map.CustomFeature.FeatureField, ByVal bDataView As Boolean, Optional ByVal sMetaDataField As String = "") As DataView
        Dim oDv As DataView
        Dim orelDv As DataView
        Select Case eFeatureType
            Case Presentations.Map.CustomFeature.FeatureField.IC_GID 'IC
                If bDataView Then
                    oDv = moMap.DIDataView.IUSSource.DefaultView
                Else
                    orelDv = moMap.DIConnection.ExecuteDataTable(moMap.DIQueries.IndicatorClassification.GetIC(Queries.FilterFieldType.None, String.Empty, Queries.ICType.Source, Queries.FieldSelection.Minimum)).DefaultView
                    ' Keeps only rows that have a parent. ToTable copies those rows into a new
                    ' table, so a later RowFilter on the returned view, such as the one
                    ' SetCFLCaption sets, can't bring the other rows back.
                    orelDv.RowFilter = "IC_Parent_NId <> -1"
                    oDv = orelDv.ToTable.DefaultView
                End If
            Case Presentations.Map.CustomFeature.FeatureField.area_ID 'Area
                If bDataView Then
                    oDv = moMap.DIConnection.ExecuteDataTable(moMap.DIQueries.Area.GetArea(Queries.FilterFieldType.NId, moMap.UserPreference.UserSelection.AreaNIds, Queries.Area.Select.OrderBy.AreaName)).DefaultView
                Else
                    oDv = moMap.DIConnection.ExecuteDataTable(moMap.DIQueries.Area.GetArea(Queries.FilterFieldType.None, String.Empty, Queries.Area.Select.OrderBy.AreaName)).DefaultView
                End If
            Case Presentations.Map.CustomFeature.FeatureField.Indicator_GID 'Indicator
                If bDataView Then
                    oDv = moMap.DIDataView.IUSIndicator.DefaultView
                Else
                    oDv = moMap.DIConnection.ExecuteDataTable(moMap.DIQueries.Indicators.GetIndicator(Queries.FilterFieldType.None, String.Empty, Queries.FieldSelection.Minimum)).DefaultView
                End If
            Case Presentations.Map.CustomFeature.FeatureField.unit_Gid 'Unit
                If bDataView Then
                    oDv = moMap.DIDataView.IUSUnit.DefaultView
                Else
                    oDv = moMap.DIConnection.ExecuteDataTable(moMap.DIQueries.Unit.GetUnit(Queries.FilterFieldType.None, String.Empty)).DefaultView
                End If
            Case Presentations.Map.CustomFeature.FeatureField.Subgroup_val_GNId 'Subgroup Val
                If bDataView Then
                    oDv = moMap.DIDataView.IUSSubgroupVal.DefaultView
                Else
                    oDv = moMap.DIConnection.ExecuteDataTable(moMap.DIQueries.Subgroup.GetSubgroupVals(Queries.FilterFieldType.None, String.Empty)).DefaultView
                End If
            Case Presentations.Map.CustomFeature.FeatureField.Time_Period 'TimePeriod
                If bDataView Then
                    oDv = moMap.DIConnection.ExecuteDataTable(moMap.DIQueries.Timeperiod.GetTimePeriod(Queries.FilterFieldType.NId, moMap.UserPreference.UserSelection.TimePeriodNIds)).DefaultView
                Else
                    oDv = moMap.DIConnection.ExecuteDataTable(moMap.DIQueries.Timeperiod.GetTimePeriod(Queries.FilterFieldType.None, String.Empty)).DefaultView
                End If
            Case Presentations.Map.CustomFeature.FeatureField.IND_CLS 'IC
                If bDataView Then
                Else
                End If
        End Select
        Return oDv
    End Function

    ''' <summary>
    ''' Switches the grid to another saved layer. Changes made during load or rebuilds are ignored,
    ''' and a cleared combo reports -1.
    ''' </summary>
    Private Sub cboCFL_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboCFL.SelectedIndexChanged
        If cboCFL.SelectedIndex > -1 And mbFormLoad Then
            miIndex = cboCFL.SelectedIndex
            moCFL = moCFlCol(miIndex)
            SetDataGrid()
        End If
    End Sub

    ''' <summary>
    ''' Also handles both radio buttons, so switching between data view and database rebuilds the
    ''' grid. It acts only for new layers, because an existing layer's criteria stay fixed.
    ''' </summary>
    Private Sub cboCriteria_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboCriteria.SelectedIndexChanged, rbDataView.CheckedChanged, rbDatabase.CheckedChanged
        If Not mbFormLoad Then Exit Sub
        If miIndex = -1 Then
            ' Items above 6 are metadata columns. Metadata comes only from DIDataView tables, so
            ' the data view is forced and the database option disabled. If rbDataView was not
            ' already checked, that assignment raises CheckedChanged and re-enters this handler
            ' before it continues.
            If cboCriteria.SelectedIndex > 6 Then
                moCFL.FeatureType = Presentations.Map.CustomFeature.FeatureField.MetadataField
                moCFL.MetadataField = moMDKeys(cboCriteria.SelectedIndex - 7)
                rbDataView.Checked = True
                rbDatabase.Enabled = False
            Else
                ' Items 0 to 5 are used directly as the FeatureType value.
                moCFL.FeatureType = cboCriteria.SelectedIndex
                moCFL.MetadataField = ""
                rbDatabase.Enabled = True
            End If
            ' Clearing is needed because SetDataGrid adds only keys not already in FeatureCol;
            ' without it, the old entries would stay and the new source would show no rows for
            ' them.
            moCFL.FeatureCol.Clear()
            SetDataGrid()
        Else
        End If
    End Sub

    
    ''' <summary>
    ''' A click on a symbol, label or fill cell opens that setting's editor for the row's entry. The
    ''' key from column 0 is lowercased so it matches FeatureCol keys from either branch of
    ''' SetDataGrid.
    ''' </summary>
    Private Sub dgvCFL_CellMouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellMouseEventArgs) Handles dgvCFL.CellMouseClick
        If Not mbFormLoad Then Exit Sub
        ' A click on the header row reports -1 and is ignored.
        If e.RowIndex = -1 Then Exit Sub
        Dim skey As String = ""
        skey = dgvCFL.Rows(e.RowIndex).Cells(0).Value.ToString.ToLower
        If moCFL.FeatureCol.Contains(skey) Then
            Dim oCf As [Lib].DI_LibBAL.UI.Presentations.Map.FeatureInfo = moCFL.FeatureCol.Item(skey)
            With oCf
                Select Case e.ColumnIndex
                    Case 2  'Symbol
                        Dim oSymbolFrm As New frmMapSymbol(oCf, frmMapSymbol.ObjectType.FeatureInfo)
                        oSymbolFrm.DbUserPreference = mo_Map.UserPreference
                        oSymbolFrm.ShowDialog()
                        oSymbolFrm.Dispose()
                        oSymbolFrm = Nothing
                        ' The cell is refreshed only if the dialog left SymbolSet True.
                        If oCf.SymbolSet Then
                            If IsNothing(.SymbolImage) Then
                                dgvCFL.Rows(e.RowIndex).Cells(2).Value = _
                                    GetSymbolImg(.SymbolChar, .SymbolFont, .SymbolColor, New Size(16, 16))
                            Else
                                dgvCFL.Rows(e.RowIndex).Cells(2).Value = .SymbolImage
                            End If
                        End If

                    Case 3   'Label
                        ' Clicking a placeholder label turns LabelSet on before the dialog opens,
                        ' so it starts with the label enabled. The cell is updated only when the
                        ' dialog returns OK.
                        If dgvCFL.Rows(e.RowIndex).Cells(3).Value = "..." Then
                            oCf.LabelSet = True
                        End If
                        Dim oLabelFrm As New frmMapLabel(oCf)
                        If oLabelFrm.ShowDialog = Windows.Forms.DialogResult.OK Then
                            If .LabelSet Then
                                dgvCFL.Rows(e.RowIndex).Cells(3).Style.ForeColor = .LabelColor
                                dgvCFL.Rows(e.RowIndex).Cells(3).Style.Font = .LabelFont
                                dgvCFL.Rows(e.RowIndex).Cells(3).Value = .Caption
                            Else
                                dgvCFL.Rows(e.RowIndex).Cells(3).Value = "..."
                            End If
                        End If
                        oLabelFrm.Dispose()
                        oLabelFrm = Nothing

                    Case 4   'Fill Style
                        Dim oLayerFrm As New frmMapLayerSetting(oCf)
                        oLayerFrm.ShowDialog()
                        oLayerFrm.Dispose()
                        oLayerFrm = Nothing
                        ' The swatch is redrawn only if the dialog left FillSet True.
                        If oCf.FillSet Then
                            dgvCFL.Rows(e.RowIndex).Cells(4).Value = _
                                GetSymbolImg(.FillColor, .FillStyle, .BorderColor, .BorderStyle, .BorderSize, New Size(85, 18))
                        End If

                End Select
            End With
        End If
    End Sub

    ''' <summary>
    ''' The Delete key resets the setting under the current cell: the symbol, label or fill of that
    ''' entry. It clears the matching Set flag, copies default values from a freshly built
    ''' FeatureInfo, and puts the placeholder back. Other columns and other keys do nothing.
    ''' </summary>
    Private Sub dgvCFL_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles dgvCFL.KeyUp
        If dgvCFL.CurrentCell Is Nothing Then Exit Sub
        Dim skey As String = ""
        skey = dgvCFL.Rows(dgvCFL.CurrentCell.RowIndex).Cells(0).Value.ToString.ToLower
        If e.KeyCode = Keys.Delete Then
            If moCFL.FeatureCol.Contains(skey) Then
                Dim oCf As [Lib].DI_LibBAL.UI.Presentations.Map.FeatureInfo = moCFL.FeatureCol.Item(skey)
                With oCf
                    Dim otmpCf As New [Lib].DI_LibBAL.UI.Presentations.Map.FeatureInfo("")
                    Select Case dgvCFL.CurrentCell.ColumnIndex
                        Case 2  'Symbol
                            .SymbolSet = False
                            .SymbolChar = otmpCf.SymbolChar
                            .SymbolColor = otmpCf.SymbolColor
                            .SymbolFont = otmpCf.SymbolFont
                            .SymbolImage = Nothing
                            dgvCFL.CurrentCell.Value = moImgEllipses
                        Case 3  'Font
                            .LabelSet = False
                            .LabelFont = otmpCf.LabelFont
                            .LabelColor = otmpCf.LabelColor
                            dgvCFL.CurrentCell.Style.Font = otmpCf.LabelFont
                            dgvCFL.CurrentCell.Style.ForeColor = otmpCf.LabelColor
                            dgvCFL.CurrentCell.Value = "..."
                        Case 4  'background color
                            .FillSet = False
                            .FillColor = otmpCf.FillColor
                            .FillStyle = otmpCf.FillStyle
                            .BorderColor = otmpCf.BorderColor
                            .BorderSize = otmpCf.BorderSize
                            .BorderStyle = otmpCf.BorderStyle
                            dgvCFL.CurrentCell.Value = moImgEllipses
                    End Select
                    otmpCf = Nothing
                End With
            End If
        ElseIf e.KeyCode = Keys.Enter Then
        End If
    End Sub

    ''' <summary>
    ''' Resets the form to a blank new layer. mbFormLoad is False during the reset, so the Checked
    ''' and Items changes don't rebuild the grid. The current criteria selection is kept, and the
    ''' explicit handler call at the end then clears and refills the grid once.
    ''' </summary>
    Private Sub btnNew_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnNew.Click
        mbFormLoad = False
        miIndex = -1
        moCFL = New Presentations.Map.CustomFeature
        rbDataView.Enabled = True
        rbDatabase.Enabled = True
        cboCFL.Items.Clear()
        cboCFL.DropDownStyle = ComboBoxStyle.DropDown
        cboCriteria.Enabled = True
        rbDataView.Checked = True
        mbFormLoad = True
        cboCriteria_SelectedIndexChanged(Nothing, Nothing)
    End Sub

    ''' <summary>
    ''' For a saved layer, and only after confirmation, deletes its file and removes it from the
    ''' list and the combo at the same index, so both stay aligned. For an unsaved layer it just
    ''' starts a new one.
    ''' </summary>
    Private Sub btnDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDelete.Click
        If miIndex > -1 Then
            If MessageBoxControl.ShowMsg(DIMessage.MsgId_ConfirmDelete, Msg_IconType.MsgIcon_Warning, Msg_ButtonType.MsgButton_YesNo) = Msg_Buttons.Button_Yes Then
                Try
                    If IO.File.Exists(msCFLFldr & "\" & moCFL.Name) Then
                        IO.File.Delete(msCFLFldr & "\" & moCFL.Name)
                    End If
                    ' An exception from deleting the file is reported before anything is removed
                    ' from the list or the combo.
                    moCFlCol.RemoveAt(miIndex)
                    cboCFL.Items.RemoveAt(miIndex)
                    If cboCFL.Items.Count > 0 Then
                        ' Selecting item 0 raises cboCFL_SelectedIndexChanged, which loads that
                        ' layer into the grid. An empty list falls back to a blank new layer.
                        cboCFL.SelectedIndex = 0
                        miIndex = 0
                    Else
                        miIndex = -1
                        btnNew_Click(Nothing, Nothing)
                    End If
                Catch ex As Exception
                    MessageBox.Show(ex.Message)
                End Try
            End If
        Else
            btnNew_Click(Nothing, Nothing)
        End If
    End Sub

    Private Sub btnSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSave.Click
        ' Validation runs only for new layers: the blank criteria item, an empty name, a name that
        ' GetValidFileName would change, and a file that already exists.
        Dim sCFLFile As String = cboCFL.Text
        If Not IO.Directory.Exists(msCFLFldr) Then
            IO.Directory.CreateDirectory(msCFLFldr)
        End If
        If miIndex = -1 Then
            If cboCriteria.SelectedIndex = 6 Then
                MessageBoxControl.ShowMsg(DIMessage.MsgId_InvalidInput, Msg_IconType.MsgIcon_Info, Msg_ButtonType.MsgButton_OK)
                cboCriteria.Focus()
                Exit Sub
            End If
            If cboCFL.Text.Trim = "" Then
                MessageBoxControl.ShowMsg(DIMessage.MsgId_InvalidName, Msg_IconType.MsgIcon_Error, Msg_ButtonType.MsgButton_OK)
                cboCFL.SelectionStart = 0
                cboCFL.SelectionLength = cboCFL.Text.Length
                cboCFL.Focus()
                Exit Sub
            End If

            If sCFLFile <> DICommon.GetValidFileName(sCFLFile) Then
                MessageBoxControl.ShowMsg(DIMessage.MsgId_InvalidInput, Msg_IconType.MsgIcon_Info, Msg_ButtonType.MsgButton_OK)
                cboCFL.SelectionStart = 0
                cboCFL.SelectionLength = cboCFL.Text.Length
                cboCFL.Focus()
                Exit Sub
            End If
            If IO.File.Exists(msCFLFldr & "\" & cboCFL.Text & ".dif") Then
                MessageBoxControl.ShowMsg(DIMessage.MsgId_FileExist, Msg_IconType.MsgIcon_Info, Msg_ButtonType.MsgButton_OK)
                cboCFL.SelectionStart = 0
                cboCFL.SelectionLength = cboCFL.Text.Length
                cboCFL.Focus()
                Exit Sub
            End If
        End If
        ' Existing layers are listed without extension, so adding .dif rebuilds the file name they
        ' were listed from, provided their Name ended in .dif.
        sCFLFile = sCFLFile & ".dif"
        Dim bnFmtr As New Runtime.Serialization.Formatters.Binary.BinaryFormatter
        ' OpenOrCreate followed by SetLength(0) overwrites an existing file completely, so no
        ' bytes from a longer earlier version remain.
        Dim fs As New IO.FileStream(msCFLFldr & "\" & sCFLFile, IO.FileMode.OpenOrCreate)
        fs.SetLength(0)
        ' Name is set before serializing, so the stored object carries its own file name, which
        ' btnDelete later uses to find the file.
        moCFL.Name = sCFLFile
        bnFmtr.Serialize(fs, moCFL)
        fs.Close()
        ' Only new layers are appended; an existing layer already is the list's own object.
        If miIndex = -1 Then
            moCFlCol.Add(moCFL)
        End If
        Me.Close()
    End Sub

    ''' <summary>
    ''' Closes without writing a file. Entry settings already reset with the Delete key on an
    ''' existing layer stay changed on the map's object.
    ''' </summary>
    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub

End Class
