' Creates or edits one theme of a Map in a dialog. The constructor gets a theme index, where -1
' means a new theme, and Load fills linked indicator, unit and subgroup combo boxes from the map's
' IUS data view. Each of these combos has a StringCollection that holds the NIds in the same
' order, so one SelectedIndex gives both the shown name and its NId. Changing the indicator
' refills the units, changing the unit refills the subgroups, and a multi-legend grid is built
' from the chosen criteria. On Apply the theme is rebuilt through Map.CreateTheme when its data or
' type changed, then its name, offsets, multi-legend colours and legend titles are written, and
' the caller reads Apply, ThemeType and ModifiedThemeIndex after the form closes.
Imports GaltaRio.Lib.DI_LibBAL.UI.Presentations.Map
Imports GaltaRio.Lib.DI_LibBAL.Utility
Imports GaltaRio.Lib.DI_LibDAL.Connection
Imports GaltaRio.UC.DI_UCMessageBoxControl
Imports GaltaRio.UC.DI_UCRTLControl
Imports GaltaRio.UC.DI_UCRTLControl.RTLForm

Public Class frmMapTheme
    Inherits RTLForm
    ''' <summary>
    ''' -1 means a new theme. After a successful Apply it holds the theme's final position in
    ''' mo_Map.Themes.
    ''' </summary>
    Private mi_ThemeIndex As Integer = -1
    Private mo_Map As Map ' Reference to the original map
    ''' <summary>
    ''' The theme being edited. On Apply it may be replaced by the object that CreateTheme returns.
    ''' </summary>
    Private mo_Theme As Theme
    ''' <summary>
    ''' Shared by the three combo handlers: each one sets a RowFilter, reads the rows and then
    ''' resets the filter to empty.
    ''' </summary>
    Private mo_DataView As DataView  'IUS source data view
    ''' <summary>
    ''' Source view cached by the first source-criteria grid build and reused after that.
    ''' </summary>
    Private moDvSource As DataView
    ''' <summary>
    ''' ms_Indicator, ms_Unit and ms_Subgroup hold NIds as strings at the same index as the matching
    ''' combo item. The unit and subgroup lists may end with "-1" for the Select All entry.
    ''' </summary>
    Private ms_Indicator As New Specialized.StringCollection
    Private ms_Unit As New Specialized.StringCollection
    Private ms_Subgroup As New Specialized.StringCollection
    Private mb_Apply As Boolean
    ''' <summary>
    ''' False until Load has made its first selections. Handlers check it so that events fired
    ''' during load neither reset those selections nor build the grid early.
    ''' </summary>
    Private mb_FormLoad As Boolean
    Private m_ThemeType As ThemeType
    ''' <summary>
    ''' Metadata column names shown in the criteria combo, in the same order; the combo index minus
    ''' 2 gives the key.
    ''' </summary>
    Private moMDSrcKeys() As Object

    ''' <summary>
    ''' Keeps the map reference and mirrors the layout for right-to-left languages.
    ''' </summary>
    Public Sub New(ByVal ThemeIndex As Integer, ByRef Map As Map)
        MyBase.New()
        mi_ThemeIndex = ThemeIndex
        mo_Map = Map
        InitializeComponent()

        Me.Mirrored = gbRTL
        pnlTheme.Mirrored = gbRTL
        pnlOffset.Mirrored = gbRTL
        pnlMultiLegend.Mirrored = gbRTL

        ' CInt(True) is -1 in VB, so Abs gives 1 when RTL is on and 0 otherwise, which matches
        ' RightToLeft.Yes and RightToLeft.No.
        Dim iRtl As Integer = Math.Abs(CInt(gbRTL))
        txtTheme.RightToLeft = iRtl
        cboIndicator.RightToLeft = iRtl
        cboSubgroup.RightToLeft = iRtl
        cboUnit.RightToLeft = iRtl
        nudXOffset.RightToLeft = iRtl
        nudYOffset.RightToLeft = iRtl

        cboMultiLegendCriteria.RightToLeft = iRtl
        dgvMultiLegend.RightToLeft = iRtl
    End Sub

#Region " Properties "
    ''' <summary>
    ''' Set True in btnApply_Click and cleared only for an empty name or a no-data result. The
    ''' caller reads it after the form closes.
    ''' </summary>
    Public ReadOnly Property Apply() As Boolean
        Get
            Return mb_Apply
        End Get
    End Property

    ''' <summary>
    ''' Filled from the applied theme only when Apply runs to the end; otherwise it keeps its
    ''' default.
    ''' </summary>
    Public ReadOnly Property ThemeType() As ThemeType
        Get
            Return m_ThemeType
        End Get
    End Property

    Public ReadOnly Property ModifiedThemeIndex() As Integer
        Get
            Return mi_ThemeIndex
        End Get
    End Property
#End Region

    ''' <summary>
    ''' The order of steps matters. Indicators and the criteria combo are filled first, then
    ''' selections flow through the combo handlers while mb_FormLoad is False, and only after that
    ''' is mb_FormLoad set so the multi-legend controls react.
    ''' </summary>
    Private Sub frmMapTheme_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Dim drv As DataRowView

        mo_DataView = mo_Map.GetIUSDataView

        ms_Indicator.Clear()
        cboIndicator.Items.Clear()

        ' Add Indicator
        For Each drv In mo_DataView
            ' Indicators are deduplicated by NId, and the first row with each NId supplies the
            ' shown name.
            If Not (ms_Indicator.Contains(drv("Indicator_NId").ToString)) Then
                ms_Indicator.Add(drv("Indicator_NId").ToString)
                cboIndicator.Items.Add(drv("Indicator_Name"))
            End If
        Next
        drv = Nothing

        ' Must run before the multi-legend check box is set, because it builds moMDSrcKeys, which
        ' chkMultiLegend_CheckedChanged uses.
        ApplylanguageSettings()

        ' Create New Theme
        If mi_ThemeIndex = -1 Then
            mo_Theme = New Theme
            rbColor.Checked = True
            ' Selecting index 0 fires cboIndicator_SelectedIndexChanged, which fills the units;
            ' selecting a unit then fills the subgroups.
            If cboIndicator.Items.Count > 0 Then cboIndicator.SelectedIndex = 0
            If cboUnit.Items.Count > 0 Then cboUnit.SelectedIndex = 0
            If cboSubgroup.Items.Count > 0 Then cboSubgroup.SelectedIndex = 0

            chkMultiLegend.Checked = False
            cboMultiLegendCriteria.Enabled = False
            dgvMultiLegend.Enabled = False
        Else
            ' Modify Theme
            mo_Theme = mo_Map.Themes.Item(mi_ThemeIndex)
            Select Case mo_Theme.Type
                Case ThemeType.Color
                    rbColor.Checked = True
                Case ThemeType.Hatch
                    rbHatch.Checked = True
                Case ThemeType.DotDensity
                    rbDotDensity.Checked = True
                Case ThemeType.Chart
                    rbChart.Checked = True
                Case ThemeType.Symbol
                    rbSymbol.Checked = True
                Case ThemeType.Label
                    rbLabel.Checked = True
            End Select
            ' The theme's NIds are looked up in the parallel collections to find combo indexes.
            ' Each selection refills the next combo before that combo is selected.
            cboIndicator.SelectedIndex = ms_Indicator.IndexOf(mo_Theme.IndicatorNId.Item(0))
            ' A UnitNId of -1 means Select All, which is the last unit item whenever it is
            ' present.
            If mo_Theme.UnitNId = -1 Then
                cboUnit.SelectedIndex = cboUnit.Items.Count - 1
            Else
                cboUnit.SelectedIndex = ms_Unit.IndexOf(mo_Theme.UnitNId.ToString)
            End If
            If mo_Theme.SubgroupNId.Item(0).ToString = "-1" Then
                cboSubgroup.SelectedIndex = cboSubgroup.Items.Count - 1
            Else
                cboSubgroup.SelectedIndex = ms_Subgroup.IndexOf(mo_Theme.SubgroupNId.Item(0).ToString)
            End If
            txtTheme.Text = mo_Theme.Name
        End If
        nudXOffset.Value = mo_Theme.X_Offset
        nudYOffset.Value = mo_Theme.Y_Offset

        ' Set only now, so the selection changes above did not auto-select the first unit or
        ' subgroup.
        mb_FormLoad = True
        ' Setting Checked fires chkMultiLegend_CheckedChanged, which selects the saved criteria
        ' and, since mb_FormLoad is now True, builds the grid.
        chkMultiLegend.Checked = mo_Theme.MultiLegend
        If Not chkMultiLegend.Checked Then
            cboMultiLegendCriteria.Enabled = chkMultiLegend.Checked
            dgvMultiLegend.Enabled = chkMultiLegend.Checked
        End If
        cboChartType.Items.Add([Enum].GetName(GetType(ChartType), ChartType.Pie))
        cboChartType.Items.Add([Enum].GetName(GetType(ChartType), ChartType.Bar))
        cboChartType.Items.Add([Enum].GetName(GetType(ChartType), ChartType.Line))
        ' The theme's ChartType value is used as an item index, so the Add order Pie, Bar, Line
        ' must match those values.
        cboChartType.SelectedItem = cboChartType.Items(mo_Theme.ChartType)

    End Sub

    ''' <summary>
    ''' Loads localized text for the labels, tooltips and title, fills the criteria combo and
    ''' applies the common font.
    ''' </summary>
    Private Sub ApplylanguageSettings()
        Dim doc As Xml.XmlDocument
        Dim toolTip1 As ToolTip
        ' Read the file and display it from the beginning.
        doc = GetLanguageFile()
        Dim flowDirection As Integer = Math.Abs(CInt(gbRTL))
        toolTip1 = New ToolTip
        With toolTip1
            .SetToolTip(rbColor, GetLngStringValue(doc, "COLOR"))
            .SetToolTip(rbHatch, GetLngStringValue(doc, "HATCH"))
            .SetToolTip(rbDotDensity, GetLngStringValue(doc, "DOTDENSITY"))
            .SetToolTip(rbChart, GetLngStringValue(doc, "CHART"))
            .SetToolTip(rbSymbol, GetLngStringValue(doc, "ADVMAP_SYMBOL"))
            .SetToolTip(rbLabel, GetLngStringValue(doc, "LABEL"))

            .SetToolTip(btnApply, GetLngStringValue(doc, "OK"))
            .SetToolTip(btnCancel, GetLngStringValue(doc, "CANCEL"))
        End With

        Me.Text = GetLngStringValue(doc, "THEME")
        lblTheme.Text = GetLngStringValue(doc, "MAPTHEME")
        lblIndicator.Text = GetLngStringValue(doc, "INDICATOR")
        lblSubgroups.Text = GetLngStringValue(doc, "SUBGROUP")
        lblUnits.Text = GetLngStringValue(doc, "UNIT")
        lblThemeType.Text = GetLngStringValue(doc, "THEMETYPE")
        lblCentroid.Text = GetLngStringValue(doc, "ADVMAP_POS_CENTROID")
        lblXOffset.Text = GetLngStringValue(doc, "ADVMAP_X_OFFSET")
        lblYOffset.Text = GetLngStringValue(doc, "ADVMAP_Y_OFFSET")
        lblChartType.Text = DILanguage.GetLanguageString("CHARTTYPE")
        chkMultiLegend.Text = GetLngStringValue(doc, "ADVMAP_MUL_LEGEND")
        lblMultiLegendCriteria.Text = GetLngStringValue(doc, "ADVMAP_CRITERIA")

        chkMultiLegend.RightToLeft = flowDirection

        ' Criteria items keep a fixed layout: 0 is the indicator's source, 1 is subgroup, and 2
        ' onward are metadata columns.
        cboMultiLegendCriteria.Items.Clear()
        cboMultiLegendCriteria.Items.Add(GetLngStringValue(doc, "SOURCECOMMON"))
        cboMultiLegendCriteria.Items.Add(GetLngStringValue(doc, "SUBGROUP"))

        ' Add MetadataSource Columns in the combo list
        If mo_Map.UserPreference.DataView.MetadataSourceField.Length <> 0 Then
            Dim oKeys As New List(Of Object)
            ' Keys come from the comma-separated MetadataSourceField. Only keys that exist as
            ' MetadataSource columns are kept, so the combo and moMDSrcKeys stay index-aligned.
            ' Example: with "A,B,C" where B is not a column, A and C go to combo indexes 2 and 3
            ' and moMDSrcKeys becomes A, C.
            moMDSrcKeys = mo_Map.UserPreference.DataView.MetadataSourceField.Split(CChar(","))
            For i As Integer = 0 To moMDSrcKeys.Length - 1
                If mo_Map.DIDataView.MetadataSource.Columns.Contains(moMDSrcKeys(i).ToString) Then
                    Me.cboMultiLegendCriteria.Items.Add(mo_Map.DIDataView.MetadataSource.Columns(moMDSrcKeys(i).ToString).Caption)
                    oKeys.Add(moMDSrcKeys(i))
                End If
            Next
            moMDSrcKeys = oKeys.ToArray()
        End If

        toolTip1 = Nothing
        doc = Nothing
        GaltaRio.UC.Common.CommonUtility.ApplyFont(Me)
    End Sub

    ''' <summary>
    ''' Runs for both the button losing the check and the button gaining it, so every state is taken
    ''' from the current Checked flags and not from sender.
    ''' </summary>
    Private Sub ThemeType_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles _
    rbColor.CheckedChanged, _
    rbHatch.CheckedChanged, _
    rbDotDensity.CheckedChanged, _
    rbChart.CheckedChanged, _
    rbSymbol.CheckedChanged, _
    rbLabel.CheckedChanged

        ' All buttons are reset first so that only the sender ends with AutoSize set.
        Me.rbColor.AutoSize = False
        Me.rbHatch.AutoSize = False
        Me.rbDotDensity.AutoSize = False
        Me.rbChart.AutoSize = False
        Me.rbSymbol.AutoSize = False
        Me.rbLabel.AutoSize = False

        DirectCast(sender, RadioButton).AutoSize = True

        ' Chart themes use all subgroups (Apply passes "-1"), so the subgroup combo is disabled
        ' and the chart type combo enabled.
        If rbChart.Checked Then
            cboSubgroup.Enabled = False
            cboChartType.Enabled = True
        Else
            cboSubgroup.Enabled = True
            cboChartType.Enabled = False
        End If

        ' X and Y offsets are editable only for symbol and label themes.
        If rbSymbol.Checked = True Or rbLabel.Checked = True Then
            Me.pnlOffset.Enabled = True
        Else
            pnlOffset.Enabled = False
        End If

        ' Multi-legend is offered only for colour themes. Unchecking it also clears the criteria
        ' selection through chkMultiLegend_CheckedChanged.
        If rbColor.Checked Then
            Me.pnlMultiLegend.Enabled = True
        Else
            chkMultiLegend.Checked = False
            Me.pnlMultiLegend.Enabled = False
        End If
        SetThemeTitle()

    End Sub

    ''' <summary>
    ''' Refills the units for the selected indicator from mo_DataView, then resets the filter.
    ''' </summary>
    Private Sub cboIndicator_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) _
    Handles cboIndicator.SelectedIndexChanged
        Dim drv As DataRowView
        cboUnit.Items.Clear()
        ms_Unit.Clear()

        mo_DataView.RowFilter = "Indicator_NId = " & ms_Indicator.Item(cboIndicator.SelectedIndex)

        'Fill Units for selected Indicator
        For Each drv In mo_DataView
            If Not (ms_Unit.Contains(drv("Unit_NId").ToString)) Then
                ms_Unit.Add(drv("Unit_NId").ToString)
                cboUnit.Items.Add(drv("Unit_Name"))
            End If
        Next

        ' Add Select All
        If cboUnit.Items.Count > 1 Then
            ms_Unit.Add(CStr(-1))
            cboUnit.Items.Add(GetLngStringValue(GetLanguageFile, "SELECTALL"))
        End If

        ' During load the caller picks the unit itself. After load the first unit is chosen, which
        ' in turn refills the subgroups.
        If mb_FormLoad Then
            cboUnit.SelectedIndex = 0

            ' The source grid depends on the indicator, so a grid that is already open is rebuilt.
            If (chkMultiLegend.Checked And cboMultiLegendCriteria.SelectedIndex > -1) Then
                cboMultiLegendCriteria_SelectedIndexChanged(Nothing, Nothing)
            End If
        End If

        drv = Nothing
        ' Cleared so that later handlers see the whole view.
        mo_DataView.RowFilter = ""
    End Sub

    Private Sub cboUnit_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboUnit.SelectedIndexChanged
        Dim drv As DataRowView

        cboSubgroup.Items.Clear()
        ms_Subgroup.Clear()

        ' The Select All unit filters by indicator alone, so the subgroups of every unit are
        ' listed; otherwise the filter uses both NIds.
        If ms_Unit.Item(cboUnit.SelectedIndex) = -1 Then
            mo_DataView.RowFilter = "Indicator_NId = " & ms_Indicator.Item(cboIndicator.SelectedIndex)
        Else
            mo_DataView.RowFilter = "Indicator_NId = " & ms_Indicator.Item(cboIndicator.SelectedIndex) & " AND  Unit_NId = " & ms_Unit.Item(cboUnit.SelectedIndex)
        End If

        'Fill Subgroups for Selected Indicator and Unit
        For Each drv In mo_DataView
            If Not (ms_Subgroup.Contains(drv("Subgroup_Val_NId").ToString)) Then
                ms_Subgroup.Add(drv("Subgroup_Val_NId").ToString)
                cboSubgroup.Items.Add(drv("Subgroup_Val"))
            End If
        Next

        ' Add Select All
        If cboSubgroup.Items.Count > 1 Then
            ms_Subgroup.Add(CStr(-1))
            cboSubgroup.Items.Add(GetLngStringValue(GetLanguageFile, "SELECTALL"))
        End If

        If mb_FormLoad Then
            cboSubgroup.SelectedIndex = 0
        End If

        drv = Nothing
        mo_DataView.RowFilter = ""
    End Sub

    Private Sub cboSubgroup_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboSubgroup.SelectedIndexChanged
        SetThemeTitle()
    End Sub

    ''' <summary>
    ''' Builds the default theme name from the selected combo texts.
    ''' </summary>
    Private Sub SetThemeTitle()
        'Keep the existing title of a theme being modified until the form is loaded
        If Not mb_FormLoad And Not (mi_ThemeIndex = -1) Then Exit Sub
        ' The subgroup is left out for charts and when the last subgroup item is selected. That
        ' item is Select All when there are several subgroups, and the only subgroup when there is
        ' one. Example: indicator X and unit Y with a single subgroup give "X - Y".
        If rbChart.Checked Or cboSubgroup.SelectedIndex = cboSubgroup.Items.Count - 1 Then
            txtTheme.Text = cboIndicator.Text & " - " & cboUnit.Text
        Else
            txtTheme.Text = cboIndicator.Text & " - " & cboUnit.Text & " - " & cboSubgroup.Text
        End If
    End Sub

    ''' <summary>
    ''' Maps the stored criteria string to a combo index: "SRC" is 0, "SGP" is 1, and any other
    ''' value is looked up in moMDSrcKeys and shifted by the two fixed items. Changing SelectedIndex
    ''' fires cboMultiLegendCriteria_SelectedIndexChanged, which rebuilds the grid.
    ''' </summary>
    Private Sub chkMultiLegend_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkMultiLegend.CheckedChanged
        If Not chkMultiLegend.Checked Then
            cboMultiLegendCriteria.SelectedIndex = -1
        Else
            Select Case mo_Theme.MultiLegendCriteria
                Case ""
                    cboMultiLegendCriteria.SelectedIndex = -1
                Case "SRC"
                    cboMultiLegendCriteria.SelectedIndex = 0
                Case "SGP"
                    cboMultiLegendCriteria.SelectedIndex = 1
                Case Else
                    cboMultiLegendCriteria.SelectedIndex = Array.IndexOf(moMDSrcKeys, mo_Theme.MultiLegendCriteria) + 2
            End Select
        End If
        cboMultiLegendCriteria.Enabled = chkMultiLegend.Checked
        dgvMultiLegend.Enabled = chkMultiLegend.Checked
    End Sub

    ''' <summary>
    ''' Rebuilds the multi-legend grid for the chosen criteria. Column 0 is hidden and holds the key
    ''' later stored in MultiLegendCol, column 1 is the include check box, and column 2 is the shown
    ''' text.
    ''' </summary>
    Private Sub cboMultiLegendCriteria_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboMultiLegendCriteria.SelectedIndexChanged
        ' Ignored during load, before the combos hold their final selections.
        If mb_FormLoad = False Then
            Return
        End If
        Dim i As Integer
        Dim ocSgpVal As Specialized.StringCollection
        Dim colFlag As New DataGridViewCheckBoxColumn
        Dim rowLegendList As New DataGridViewRow
        Dim colTxt As New DataGridViewTextBoxColumn

        dgvMultiLegend.Rows.Clear()
        dgvMultiLegend.Columns.Clear()

        colTxt.Visible = False
        colTxt.ReadOnly = True
        ' Clones are added because colTxt is reused with different settings for the third column.
        dgvMultiLegend.Columns.Add(colTxt.Clone)

        colFlag.Width = 50
        colFlag.ReadOnly = False
        dgvMultiLegend.Columns.Add(colFlag.Clone)

        colTxt.Visible = True
        colTxt.AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
        dgvMultiLegend.Columns.Add(colTxt.Clone)

        dgvMultiLegend.Columns(1).HeaderText = ""
        dgvMultiLegend.Columns(2).HeaderText = cboMultiLegendCriteria.Text
        ocSgpVal = New Specialized.StringCollection

        Select Case cboMultiLegendCriteria.SelectedIndex
            Case -1
                ' With no criteria selected, the grid keeps its columns but has no rows.
                Return
                'Same source as Indicator
            Case 0
                ' The source view is built once per form. When deleted source NIds are set, they
                ' are filtered out and the result is copied with ToTable, so clearing RowFilter
                ' below does not bring them back.
                If IsNothing(moDvSource) Then
                    moDvSource = mo_Map.DIDataView.IUSSource.DefaultView
                    If Not String.IsNullOrEmpty(mo_Map.UserPreference.UserSelection.DataViewFilters.DeletedSourceNIds) Then
                        ' ShowSourceByIUS decides whether the deleted list is matched on
                        ' IUSNId_IC_NId or on IC_NId.
                        If mo_Map.UserPreference.UserSelection.DataViewFilters.ShowSourceByIUS Then
                            moDvSource.RowFilter = "IUSNId_IC_NId NOT IN (" & mo_Map.UserPreference.UserSelection.DataViewFilters.DeletedSourceNIds & ")"
                        Else
                            moDvSource.RowFilter = "IC_NId NOT IN (" & mo_Map.UserPreference.UserSelection.DataViewFilters.DeletedSourceNIds & ")"
                        End If
                        moDvSource = moDvSource.ToTable.DefaultView
                    End If
                End If
                moDvSource.RowFilter = ""
                ' If the indicator filter throws, the view stays unfiltered and every source is
                ' listed.
                Try
                    moDvSource.RowFilter = "Indicator_NId = " & ms_Indicator.Item(cboIndicator.SelectedIndex)
                Catch ex As Exception

                End Try
                Dim dr As DataRowView
                For Each dr In moDvSource
                    ' Sources are deduplicated by IC_Name, and the counter i tracks the next grid
                    ' row.
                    If Not (ocSgpVal.Contains(dr("IC_Name").ToString)) Then
                        ocSgpVal.Add(CStr(dr("IC_Name")))
                        dgvMultiLegend.Rows.Add(rowLegendList.Clone)
                        dgvMultiLegend.Rows(i).Cells(0).Value = dr("IC_Name")
                        ' For a theme already using multi-legend, only names already in
                        ' MultiLegendCol are checked; otherwise every row starts checked. The
                        ' other two criteria cases follow the same rule.
                        If mo_Theme.MultiLegend Then
                            dgvMultiLegend.Rows(i).Cells(1).Value = mo_Theme.MultiLegendCol.ContainsKey(dr("IC_Name"))
                        Else
                            dgvMultiLegend.Rows(i).Cells(1).Value = True
                        End If
                        dgvMultiLegend.Rows(i).Cells(2).Value = dr("IC_Name")
                        i += 1
                    End If

                Next
                dr = Nothing
                ' Subgroup
            Case 1
                ' Skips the trailing Select All item. With one subgroup the loop covers index 0;
                ' with n items it stops at n - 2. Example: 4 items (3 subgroups plus Select All)
                ' give rows 0 to 2.
                Dim lmtSgp As Integer : If cboSubgroup.Items.Count = 1 Then lmtSgp = 1 Else lmtSgp = 2
                For i = 0 To cboSubgroup.Items.Count - lmtSgp
                    dgvMultiLegend.Rows.Add(rowLegendList.Clone)
                    dgvMultiLegend.Rows(i).Cells(0).Value = cboSubgroup.Items(i)
                    If mo_Theme.MultiLegend Then
                        dgvMultiLegend.Rows(i).Cells(1).Value = mo_Theme.MultiLegendCol.ContainsKey(cboSubgroup.Items(i))
                    Else
                        dgvMultiLegend.Rows(i).Cells(1).Value = True
                    End If

                    dgvMultiLegend.Rows(i).Cells(2).Value = cboSubgroup.Items(i)
                Next
            Case Else
                i = 0
                Dim arrTemp As New ArrayList
                ' Seeded with an empty string so that empty metadata values never become grid
                ' rows; every other value is listed once.
                arrTemp.Add("")

                For Each drMDSrc As DataRow In mo_Map.DIDataView.MetadataSource.Rows
                    ' SelectedIndex - 2 maps the combo entry to its key in moMDSrcKeys.
                    If mo_Map.DIDataView.MetadataSource.Columns.Contains(moMDSrcKeys(cboMultiLegendCriteria.SelectedIndex - 2)) Then
                        If Not arrTemp.Contains(drMDSrc.Item(moMDSrcKeys(cboMultiLegendCriteria.SelectedIndex - 2))) Then
                            arrTemp.Add(drMDSrc.Item(moMDSrcKeys(cboMultiLegendCriteria.SelectedIndex - 2)))
                            dgvMultiLegend.Rows.Add(rowLegendList.Clone)
                            dgvMultiLegend.Rows(i).Cells(0).Value = drMDSrc.Item(moMDSrcKeys(cboMultiLegendCriteria.SelectedIndex - 2))
                            If Not mo_Theme.MultiLegend Then
                                dgvMultiLegend.Rows(i).Cells(1).Value = True
                            Else
                                dgvMultiLegend.Rows(i).Cells(1).Value = mo_Theme.MultiLegendCol.ContainsKey(drMDSrc.Item(moMDSrcKeys(cboMultiLegendCriteria.SelectedIndex - 2)))
                            End If

                            dgvMultiLegend.Rows(i).Cells(2).Value = drMDSrc.Item(moMDSrcKeys(cboMultiLegendCriteria.SelectedIndex - 2))
                            i += 1
                        End If
                    End If
                Next

        End Select
    End Sub

    ''' <summary>
    ''' Checks the name, rebuilds the theme through Map.CreateTheme when its data or type changed,
    ''' then writes the editable settings and closes the form.
    ''' </summary>
    Private Sub btnApply_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnApply.Click
        Dim sName As String
        Dim ThemeType As ThemeType
        Dim colMLDClr As System.Drawing.Color
        ' Apply is already True for every exit below except the empty-name and no-data cases.
        mb_Apply = True
        If rbColor.Checked Then ThemeType = ThemeType.Color
        If rbHatch.Checked Then ThemeType = ThemeType.Hatch
        If rbDotDensity.Checked Then ThemeType = ThemeType.DotDensity
        If rbChart.Checked Then ThemeType = ThemeType.Chart
        If rbSymbol.Checked Then ThemeType = ThemeType.Symbol
        If rbLabel.Checked Then ThemeType = ThemeType.Label

        If txtTheme.Text.Trim = "" Then
            MessageBoxControl.ShowMsg(DIMessage.MsgInput_Name, Msg_IconType.Information)
            mb_Apply = False
            txtTheme.Focus()
            Exit Sub
        End If

        ' For an existing theme, it is rebuilt only when the indicator, unit, subgroup, theme type
        ' or chart type differs. Otherwise only the name, offsets and multi-legend settings below
        ' are changed.
        If (mi_ThemeIndex = -1) OrElse (mi_ThemeIndex > -1 And (ms_Indicator.Item(cboIndicator.SelectedIndex) <> mo_Theme.IndicatorNId.Item(0) Or _
           ms_Unit.Item(cboUnit.SelectedIndex) <> mo_Theme.UnitNId Or ms_Subgroup.Item(cboSubgroup.SelectedIndex) <> mo_Theme.SubgroupNId.Item(0) Or _
           ThemeType <> mo_Theme.Type Or mo_Theme.ChartType <> [Enum].Parse(GetType(ChartType), cboChartType.SelectedItem))) Then

            Dim SubgroupNid As String = ""

            ' A subgroup NId of -1 asks for all subgroups. It is used for charts and for the
            ' Select All item, which exists only when there are at least two items.
            If ThemeType = ThemeType.Chart Then
                SubgroupNid = "-1"
            Else
                If cboSubgroup.Items.Count > 1 And cboSubgroup.SelectedIndex = cboSubgroup.Items.Count - 1 Then
                    SubgroupNid = "-1"
                Else
                    SubgroupNid = ms_Subgroup.Item(cboSubgroup.SelectedIndex)
                End If
            End If
            Cursor = Cursors.WaitCursor
            Try
                mo_Theme.Name = txtTheme.Text
                ' New themes go through CreateTheme; chart themes also pass the chart type, 0 and
                ' the index -1.
                If mi_ThemeIndex = -1 Then
                    If ThemeType = ThemeType.Chart Then
                        mo_Theme = mo_Map.CreateTheme(ms_Indicator.Item(cboIndicator.SelectedIndex), ms_Unit.Item(cboUnit.SelectedIndex), SubgroupNid, ThemeType, [Enum].Parse(GetType(ChartType), cboChartType.SelectedItem.ToString), 0, mi_ThemeIndex)
                    Else
                        mo_Theme = mo_Map.CreateTheme(ms_Indicator.Item(cboIndicator.SelectedIndex), ms_Unit.Item(cboUnit.SelectedIndex), SubgroupNid, ThemeType)
                    End If
                Else
                    ' Switching an existing non-colour theme to colour creates the new theme and
                    ' removes the old one by its ID. The index set here is replaced by the lookup
                    ' at the end of the method.
                    If ThemeType = ThemeType.Color And mo_Map.Themes.Item(mi_ThemeIndex).Type <> ThemeType.Color Then
                        sName = mo_Map.Themes.Item(mi_ThemeIndex).ID
                        mo_Theme = mo_Map.CreateTheme(ms_Indicator.Item(cboIndicator.SelectedIndex), ms_Unit.Item(cboUnit.SelectedIndex), SubgroupNid, ThemeType)
                        mo_Map.Themes.Remove(mo_Map.Themes.ItemIndex(sName))
                        mi_ThemeIndex = 0
                    Else
                        If ThemeType = ThemeType.Chart Then
                            'makes the Excluded Areas of the CustomChart to the NewLy Created Chart which is inserted at passed
                            'index "mi_ThemeIndex"
                            mo_Map.Themes.Item(mi_ThemeIndex).ID = "Temp ID"
                            Dim sExcluedeArr As List(Of String)
                            ' Excluded areas carry over only from a theme that was already a
                            ' chart; otherwise the list starts empty.
                            If mo_Map.Themes.Item(mi_ThemeIndex).Type = ThemeType.Chart Then

                                sExcluedeArr = mo_Map.Themes.Item(mi_ThemeIndex).ExcludeAreaIDs
                            End If
                            mo_Theme = mo_Map.CreateTheme(ms_Indicator.Item(cboIndicator.SelectedIndex), ms_Unit.Item(cboUnit.SelectedIndex), SubgroupNid, ThemeType, [Enum].Parse(GetType(ChartType), cboChartType.SelectedItem.ToString), 0, mi_ThemeIndex)
                            mo_Theme.ExcludeAreaIDs = sExcluedeArr
                            If IsNothing(mo_Theme.ExcludeAreaIDs) Then
                                mo_Theme.ExcludeAreaIDs = New List(Of String)
                            End If
                        Else
                            mo_Theme = mo_Map.CreateTheme(ms_Indicator.Item(cboIndicator.SelectedIndex), ms_Unit.Item(cboUnit.SelectedIndex), SubgroupNid, ThemeType, mi_ThemeIndex)
                        End If
                        mo_Map.Themes.RemoveAt(mi_ThemeIndex + 1)
                        'If different theme type make it visible
                        Dim iV As Integer = -1, bV As Boolean = False
                        ' Finds the last colour theme (iV) and whether any colour theme is
                        ' visible. If none is visible, that last colour theme is shown.
                        For i As Integer = 0 To mo_Map.Themes.Count - 1
                            If mo_Map.Themes.Item(i).Type = ThemeType.Color Then
                                iV = i
                                If mo_Map.Themes.Item(i).Visible Then
                                    bV = True
                                End If
                            End If
                        Next
                        If Not iV = -1 And Not bV Then
                            mo_Map.Themes.Item(iV).Visible = True
                        End If
                        ' A non-colour theme placed before the last colour theme is moved to that
                        ' theme's position.
                        If mo_Map.Themes.Item(mi_ThemeIndex).Type <> ThemeType.Color And Not iV = -1 Then
                            If mi_ThemeIndex < iV Then
                                mo_Map.Themes.Move(mi_ThemeIndex, iV)
                                mi_ThemeIndex = iV
                            End If
                        End If
                    End If
                End If
            Catch ex As Exception
                Cursor = Cursors.Default
                ' The exception message is a code. "3" shows the no-data message and clears Apply,
                ' and "5" shows the already-exists message. Any exception leaves the form open.
                If ex.Message = "3" Then
                    MessageBoxControl.ShowMsg(DIMessage.MsgNoData, Msg_IconType.Information)
                    mb_Apply = False
                ElseIf ex.Message = "5" Then
                    MessageBoxControl.ShowMsg(DIMessage.PCM_Already_Exists, Msg_IconType.Information)
                End If
                Exit Sub
            End Try
            Cursor = Cursors.Default
        End If

        ' Runs whether or not the theme was rebuilt above.
        If rbChart.Checked Then
            mo_Theme.ChartType = [Enum].Parse(GetType(ChartType), cboChartType.SelectedItem.ToString)
        End If
        ' Line charts never display chart data values.
        If mo_Theme.ChartType = ChartType.Line Then
            mo_Theme.DisplayChartData = False
        End If
        mo_Theme.Name = txtTheme.Text
        ' Everything from here on is written for both rebuilt and unchanged themes.
        m_ThemeType = mo_Theme.Type
        mo_Theme.X_Offset = Convert.ToInt32(nudXOffset.Value)
        mo_Theme.Y_Offset = Convert.ToInt32(nudYOffset.Value)

        If chkMultiLegend.Checked Then

            mo_Theme.MultiLegend = True
            ' The criteria is stored as "SRC", "SGP" or a metadata column name, the reverse of the
            ' mapping in chkMultiLegend_CheckedChanged.
            Select Case cboMultiLegendCriteria.SelectedIndex
                Case -1
                    mo_Theme.MultiLegendCriteria = ""
                    'Same source as Indicator
                Case 0
                    mo_Theme.MultiLegendCriteria = "SRC"
                Case 1
                    mo_Theme.MultiLegendCriteria = "SGP"
                Case Else
                    mo_Theme.MultiLegendCriteria = moMDSrcKeys(cboMultiLegendCriteria.SelectedIndex - 2)

            End Select
            ' The collection is rebuilt from the checked grid rows. Each key gets a clone of the
            ' theme's legends, and its colours are then changed according to the grid row index.
            mo_Theme.MultiLegendCol.Clear()

            For iCnt As Integer = 0 To dgvMultiLegend.RowCount - 1
                If dgvMultiLegend.Rows(iCnt).Cells(1).Value = True Then
                    If Not mo_Theme.MultiLegendCol.ContainsKey(dgvMultiLegend.Rows(iCnt).Cells(0).Value) Then
                        mo_Theme.MultiLegendCol.Add(dgvMultiLegend.Rows(iCnt).Cells(0).Value, mo_Theme.Legends.Clone)
                        Dim legend As Legends = CType(mo_Theme.MultiLegendCol(dgvMultiLegend.Rows(iCnt).Cells(0).Value), Legends)
                        ' The grid row at index 1 gets the base colours in reverse order and
                        ' inverted, except that the last legend keeps its base colour. Example
                        ' with 4 legends: legend 0 takes base 2, legend 1 takes base 1, legend 2
                        ' takes base 0, and legend 3 copies base 3. A base colour of (200, 50, 10)
                        ' becomes (55, 205, 245). Row 0 keeps the clone unchanged.
                        If iCnt = 1 Then
                            For i As Integer = 0 To legend.Count() - 1
                                If i = legend.Count() - 1 Then
                                    legend(i).Color = mo_Theme.Legends(i).Color
                                Else
                                    colMLDClr = mo_Theme.Legends(legend.Count - 2 - i).Color
                                    colMLDClr = Color.FromArgb(255 - colMLDClr.R, 255 - colMLDClr.G, 255 - colMLDClr.B)
                                    legend(i).Color = colMLDClr
                                End If
                            Next
                        ElseIf iCnt > 1 Then
                            ' Rows after index 1 sum each channel over the legends already stored
                            ' for rows 0 to iCnt - 1, then divide the sum by iCnt. Example: iCnt 2
                            ' with red values 100 and 200 gives 150.
                            For i As Integer = 0 To legend.Count() - 1
                                Dim iR, iG, iB As Integer
                                iR = 0 : iG = 0 : iB = 0
                                For j As Integer = 0 To iCnt - 1
                                    Try
                                        If mo_Theme.MultiLegendCol.ContainsKey(dgvMultiLegend.Rows(j).Cells(0).Value) Then
                                            iR += (CType(mo_Theme.MultiLegendCol(dgvMultiLegend.Rows(j).Cells(0).Value), Legends)(i)).Color.R
                                            iG += (CType(mo_Theme.MultiLegendCol(dgvMultiLegend.Rows(j).Cells(0).Value), Legends)(i)).Color.G
                                            iB += (CType(mo_Theme.MultiLegendCol(dgvMultiLegend.Rows(j).Cells(0).Value), Legends)(i)).Color.B
                                        End If
                                    Catch ex As Exception

                                    End Try
                                Next
                                iR = iR / iCnt
                                iG = iG / iCnt
                                iB = iB / iCnt
                                ' A black result falls back to the base legend colour.
                                If iR = 0 And iG = 0 And iB = 0 Then
                                    legend(i).Color = mo_Theme.Legends(i).Color
                                Else
                                    legend(i).Color = Color.FromArgb(iR, iG, iB)
                                End If

                            Next
                        End If
                        legend = Nothing
                    End If
                End If
            Next
            ' When no row is checked, multi-legend is turned off.
            If mo_Theme.MultiLegendCol.Count = 0 Then
                mo_Theme.MultiLegend = False
                mo_Theme.MultiLegendCriteria = ""
                mo_Theme.MultiLegendCol.Clear()
            End If
        Else
            mo_Theme.MultiLegend = False
            mo_Theme.MultiLegendCriteria = ""
            mo_Theme.MultiLegendCol.Clear()
        End If


        ' When all subgroups are selected, the third title part repeats the indicator and unit in
        ' place of a subgroup name.
        If mo_Theme.SubgroupSelectAll Then
            mo_Theme.SetLegendTitle(cboIndicator.SelectedItem, cboUnit.SelectedItem, cboIndicator.SelectedItem & " - " & cboUnit.SelectedItem)
        Else
            mo_Theme.SetLegendTitle(cboIndicator.SelectedItem, cboUnit.SelectedItem, cboSubgroup.SelectedItem)
        End If
        ' The theme may have been recreated or moved, so its index is looked up again by ID for
        ' ModifiedThemeIndex.
        mi_ThemeIndex = mo_Map.Themes.ItemIndex(mo_Theme.ID)

        Me.Close()
    End Sub

    ''' <summary>
    ''' Closes without changing mb_Apply, so Apply keeps the value left by the last Apply click, or
    ''' False if there was none.
    ''' </summary>
    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub

    Private Sub lblUnits_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblUnits.Click

    End Sub

    Private Sub lblIndicator_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblIndicator.Click

    End Sub

    Private Sub lblSubgroups_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblSubgroups.Click

    End Sub

    ''' <summary>
    ''' The chart type is read only when Apply is clicked.
    ''' </summary>
    Private Sub cboChartType_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboChartType.SelectedIndexChanged

    End Sub

End Class
