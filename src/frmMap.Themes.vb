' Drives the map form's theme settings area: it shows the settings panels that fit the selected
' theme, writes the legend title back, adds new themes, recomputes legend breaks and builds the
' legend grid's columns. Every handler reads the theme at cboTheme.SelectedIndex from
' mo_Map.Themes, so the combo's items must stay in the same order as that collection.
' btnBreakApply_Click changes the theme's range, break settings and legends and then calls
' SetColorLegends to redisplay them. AddTableStyle only lays out empty columns for dgvColorLegend;
' it adds no rows.
Option Strict On
Option Explicit On

Imports System.Math
Imports System.Xml
Imports GaltaRio.Lib.DI_LibBAL
Imports GaltaRio.Lib.DI_LibBAL.Utility
Imports GaltaRio.Lib.DI_LibBAL.UI
Imports GaltaRio.Lib.DI_LibBAL.UI.Presentations
Imports GaltaRio.Lib.DI_LibBAL.UI.Presentations.Map
Imports GaltaRio.Lib.DI_LibBAL.UI.Presentations.Map.param
Imports GaltaRio.Lib.DI_LibBAL.DA.Access
Imports GaltaRio.Lib.DI_LibBAL.DA
Imports GaltaRio.UC.DI_UCMessageBoxControl

Partial Public Class frmMap
    Inherits GaltaRio.UC.DI_UCRTLControl.RTLForm

#Region "Theme Events"
    ''' <summary>
    ''' Reconfigures the step-1 area whenever a different theme is picked. Base, hatch, symbol
    ''' (AdvMap) and label themes all use the colour-settings panel, filled by SetColorLegends. Dot
    ''' and chart themes use their own panels, filled by SetDotTheme and SetChart. The border and
    ''' smoothing controls are shown for base and hatch themes and hidden for symbol and label
    ''' themes. A theme type that matches no case leaves the panels as they were, but its legend
    ''' title is still copied.
    ''' </summary>
    Private Sub cboTheme_SelectedValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboTheme.SelectedValueChanged
        Dim xmlLang As XmlDocument
        xmlLang = [Global].GetLanguageFile()

        Dim th As Theme
        ' The combo position is used directly as the index into mo_Map.Themes, so it relies on the
        ' two lists lining up item for item.
        th = mo_Map.Themes(cboTheme.SelectedIndex)
        With th
            ' The old image is kept so it can be released once it has been replaced.
            ' Image.FromFile holds the file and GDI resources open until Dispose is called.
            Dim imgOld As System.Drawing.Image = lblThemeType.Image
            Select Case .Type
                Case GaltaRio.Lib.DI_LibBAL.UI.Presentations.Map.ThemeType.BaseTheme
                    ' Only the base theme stretches pnlStep1 to the full width of the form.
                    pnlStep1.Width = Me.Width
                    SetColorLegends(th)
                    pnlStep1ColorSetting.Visible = True
                    pnlStep1DotDensity.Visible = False
                    pnlStep1ChartSetting.Visible = False
                    ' The icon path is gsFldrMapImages plus a fixed subfolder name. Image.FromFile
                    ' throws if the file is missing.
                    lblThemeType.Image = System.Drawing.Image.FromFile(gsFldrMapImages & "Theme/Color.png")
                    lblBorder.Visible = True
                    lblBorderColor.Visible = True
                    cboBorderStyle.Visible = True
                    nudBorderSize.Visible = True
                    btnSmooth.Visible = True
                    btnLoadLegend.Visible = True
                    btnSaveLegend.Visible = True
                    btnResetLegend.Visible = True
                Case GaltaRio.Lib.DI_LibBAL.UI.Presentations.Map.ThemeType.HatchTheme
                    SetColorLegends(th)
                    pnlStep1ColorSetting.Visible = True
                    pnlStep1DotDensity.Visible = False
                    pnlStep1ChartSetting.Visible = False
                    lblThemeType.Image = System.Drawing.Image.FromFile(gsFldrMapImages & "Theme/Hatch.png")
                    lblBorder.Visible = True
                    lblBorderColor.Visible = True
                    cboBorderStyle.Visible = True
                    nudBorderSize.Visible = True
                    btnSmooth.Visible = True
                    btnLoadLegend.Visible = True
                    btnSaveLegend.Visible = True
                    btnResetLegend.Visible = True
                Case GaltaRio.Lib.DI_LibBAL.UI.Presentations.Map.ThemeType.AdvMapTheme
                    SetColorLegends(th)
                    pnlStep1ColorSetting.Visible = True
                    pnlStep1DotDensity.Visible = False
                    pnlStep1ChartSetting.Visible = False
                    lblThemeType.Image = System.Drawing.Image.FromFile(gsFldrMapImages & "Theme/Symbol.png")
                    ' Symbol themes hide the border and smoothing controls, but the legend load,
                    ' save and reset buttons stay available.
                    lblBorder.Visible = False
                    lblBorderColor.Visible = False
                    cboBorderStyle.Visible = False
                    nudBorderSize.Visible = False
                    btnSmooth.Visible = False
                    btnLoadLegend.Visible = True
                    btnSaveLegend.Visible = True
                    btnResetLegend.Visible = True
                Case GaltaRio.Lib.DI_LibBAL.UI.Presentations.Map.ThemeType.LabelTheme
                    SetColorLegends(th)
                    pnlStep1ColorSetting.Visible = True
                    pnlStep1DotDensity.Visible = False
                    pnlStep1ChartSetting.Visible = False
                    lblThemeType.Image = System.Drawing.Image.FromFile(gsFldrMapImages & "Theme/Label.png")
                    lblBorder.Visible = False
                    lblBorderColor.Visible = False
                    cboBorderStyle.Visible = False
                    nudBorderSize.Visible = False
                    btnSmooth.Visible = False
                    btnLoadLegend.Visible = True
                    btnSaveLegend.Visible = True
                    btnResetLegend.Visible = True
                Case GaltaRio.Lib.DI_LibBAL.UI.Presentations.Map.ThemeType.DotTheme
                    ' Dot and chart themes never touch the border and smooth controls. Those
                    ' controls keep whatever visibility the previously selected theme gave them.
                    SetDotTheme(th)
                    pnlStep1ColorSetting.Visible = False
                    pnlStep1DotDensity.Visible = True
                    pnlStep1ChartSetting.Visible = False
                    lblThemeType.Image = System.Drawing.Image.FromFile(gsFldrMapImages & "Theme/DotDensity.png")
                    btnLoadLegend.Visible = True
                    btnSaveLegend.Visible = True
                    btnResetLegend.Visible = True
                Case GaltaRio.Lib.DI_LibBAL.UI.Presentations.Map.ThemeType.ChartTheme
                    SetChart(th)
                    lblThemeType.Image = System.Drawing.Image.FromFile(gsFldrMapImages & "Theme/Chart.png")
                    pnlStep1ColorSetting.Visible = False
                    pnlStep1DotDensity.Visible = False
                    pnlStep1ChartSetting.Visible = True
                    btnLoadLegend.Visible = True
                    btnSaveLegend.Visible = True
                    btnResetLegend.Visible = True
            End Select
            ' The old image is disposed only if a case actually replaced it. When no case matched,
            ' the label still paints imgOld, so disposing it then would leave the label with a
            ' dead image.
            If imgOld IsNot Nothing AndAlso imgOld IsNot lblThemeType.Image Then imgOld.Dispose()
            ' The legend title is refreshed for every theme type, including one that matched no
            ' case.
            txtLegendTitle.Text = .LegendTitle
        End With
        xmlLang = Nothing
    End Sub

    ''' <summary>
    ''' Commits the typed title to whichever theme is selected when focus leaves the box. Until
    ''' Leave fires, the theme still holds the old title.
    ''' </summary>
    Private Sub txtLegendTitle_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtLegendTitle.Leave
        Dim th As Theme
        th = mo_Map.Themes(cboTheme.SelectedIndex)
        th.LegendTitle = txtLegendTitle.Text
    End Sub

    ''' <summary>
    ''' Opens frmMapTheme modally, passing -1 as the theme index. Only when the dialog reports Apply
    ''' does it rebuild the theme combo, select the new entry and switch off time-period playback.
    ''' </summary>
    Private Sub AddNewTheme()
        Dim i As Integer = -1
        Dim dlg As frmMapTheme
        dlg = New frmMapTheme(i, mo_Map)
        dlg.ShowDialog()
        If dlg.Apply = True Then
            UpdateThemeCombo()

            If dlg.ThemeType = GaltaRio.Lib.DI_LibBAL.UI.Presentations.Map.ThemeType.BaseTheme Then
                ' A base theme is selected at position 0 of the rebuilt combo; any other type is
                ' selected at the last position. Changing the selection fires
                ' cboTheme_SelectedValueChanged, which lays out the panels for that theme.
                cboTheme.SelectedIndex = 0
            Else
                cboTheme.SelectedIndex = cboTheme.Items.Count - 1
            End If

            ' Adding a theme leaves time-period mode. The tab is hidden, the play button is
            ' unchecked and the map flag is cleared together, so the three stay in agreement.
            If mo_Map.ShowTimePeriods Then
                tcTimePeriod.Visible = False
                DI5_ToolBar1.Buttons(GaltaRio.UC.DI_UCToolbarControl.ButtonTypes.PlayTimePeriod).Checked = False
                mo_Map.ShowTimePeriods = False
            End If
        End If
        ' A form shown with ShowDialog is not disposed when it closes, so it is released here once
        ' its results have been read.
        dlg.Dispose()
    End Sub

    ''' <summary>
    ''' Validates the min and max boxes, rounds them outward to the chosen number of decimals and
    ''' stores the break settings on the selected theme. It then regenerates the legends for the
    ''' current time and area mode and applies the per-type marker settings. Next it restores the
    ''' user's end colours, smooths, and rebuilds any multi-legend copies before the grid is
    ''' redrawn.
    ''' </summary>
    Private Sub btnBreakApply_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnBreakApply.Click

        Dim intTimePeriodNId As Integer = -1
        Dim intAreaLevel As Integer = -1
        Dim thSelected As Theme
        ' All three failures show the same MSG0005 warning and select the offending text. For
        ' example, min "10" and max "5" pass IsNumeric, but 10 > 5, so the min box is selected and
        ' focused.
        If Not IsNumeric(txtMin.Text) Then
            MessageBoxControl.ShowMsg(DIMessage.MSG0005, Msg_IconType.Warning, Msg_ButtonType.OK, True)
            txtMin.SelectionStart = 0
            txtMin.SelectionLength = txtMin.Text.Length
            txtMin.Focus()
            Return
        ElseIf Not IsNumeric(txtMax.Text) Then
            MessageBoxControl.ShowMsg(DIMessage.MSG0005, Msg_IconType.Warning, Msg_ButtonType.OK, True)
            txtMax.SelectionStart = 0
            txtMax.SelectionLength = txtMax.Text.Length
            txtMax.Focus()
            Return
        ElseIf CSng(txtMin.Text) > CSng(txtMax.Text) Then
            MessageBoxControl.ShowMsg(DIMessage.MSG0005, Msg_IconType.Warning, Msg_ButtonType.OK, True)
            txtMin.SelectionStart = 0
            txtMin.SelectionLength = txtMin.Text.Length
            txtMin.Focus()
            Return
        End If

        ' The validation returns happen before this line, so an early exit never leaves the wait
        ' cursor showing.
        Me.Cursor = Cursors.WaitCursor

        ' Round off min,max as per decimal setting
        txtMin.Text = GaltaRio.Lib.DI_LibBAL.Utility.DICommon.RoundDecimalValueTowardsZero(txtMin.Text, Convert.ToInt32(nudDecimalPrecision.Value))
        ' Min is rounded toward zero and max away from zero at the same precision. For example,
        ' with 2 decimals, 12.345 becomes 12.34 and 98.761 becomes 98.77, so for positive values
        ' the range widens. FormatNumber then adds group separators in the current culture (1234.5
        ' becomes "1,234.50"), and CDec parses that text back later using the same culture.
        txtMin.Text = FormatNumber(txtMin.Text, Convert.ToInt32(nudDecimalPrecision.Value))
        txtMax.Text = GaltaRio.Lib.DI_LibBAL.Utility.DICommon.RoundDecimalValueAwayFromZero(txtMax.Text, Convert.ToInt32(nudDecimalPrecision.Value))
        txtMax.Text = FormatNumber(txtMax.Text, Convert.ToInt32(nudDecimalPrecision.Value))

        thSelected = mo_Map.Themes(cboTheme.SelectedIndex)
        With thSelected
            ' The break method is cast from the combo position, so the combo's items must follow
            ' the BreakType enum order.
            .BreakType = CType(cboBreakMethod.SelectedIndex, BreakType)
            .BreakCount = CInt(nudBreakCount.Value)
            .Decimals = CInt(nudDecimalPrecision.Value)
            .Minimum = CDec(txtMin.Text)
            .Maximum = CDec(txtMax.Text)

            Dim clMin As System.Drawing.Color
            Dim clMax As System.Drawing.Color
            ' The colours of the first legend and the second-to-last legend are saved before the
            ' legends are regenerated. The last legend is not used here; the symbol branch below
            ' treats it as the no-data entry. This needs at least two legends, or Count - 2 is -1.
            clMin = .Legends(0).Color
            clMax = .Legends(.Legends.Count - 2).Color

            ' Both branches read the same time period. Only the area level differs: in popup mode
            ' it comes from MainfrmMap instead of this form.
            If Me.PopupMode Then
                intTimePeriodNId = LastTimePeriodNId
                intAreaLevel = MainfrmMap.LastAreaLevel
            Else
                intTimePeriodNId = LastTimePeriodNId
                intAreaLevel = LastAreaLevel
            End If

            ' There are four combinations of time-period and area-level display. A dimension that
            ' is switched off is passed as -1. When both are off, the legends are cleared and
            ' setThemeRange rebuilds them from the theme's stored range and break settings.
            If mo_Map.ShowTimePeriods And mo_Map.ShowAreaLevels Then
                mo_Map.UpdateThemeLegend(mo_Map.ShowTimePeriods, intAreaLevel, cboTheme.SelectedIndex, True)
                mo_Map.UpdateRenderingInfo(intTimePeriodNId, intAreaLevel, cboTheme.SelectedIndex)
            ElseIf Not mo_Map.ShowTimePeriods And mo_Map.ShowAreaLevels Then
                mo_Map.UpdateThemeLegend(mo_Map.ShowTimePeriods, intAreaLevel, cboTheme.SelectedIndex, True)
                mo_Map.UpdateRenderingInfo(-1, intAreaLevel, cboTheme.SelectedIndex)
            ElseIf mo_Map.ShowTimePeriods And Not mo_Map.ShowAreaLevels Then
                mo_Map.UpdateThemeLegend(mo_Map.ShowTimePeriods, -1, cboTheme.SelectedIndex, True)
                mo_Map.UpdateRenderingInfo(intTimePeriodNId, -1, cboTheme.SelectedIndex)
            Else
                ' remove all legends and set range
                .Legends.Clear()
                mo_Map.setThemeRange(cboTheme.SelectedIndex)
            End If

            'Set symbol type
            Select Case .Type
                ' Applying breaks to a base theme turns off the colour-theme and play buttons,
                ' hides both selector tabs and collapses pnlTimeArea to zero height.
                Case GaltaRio.Lib.DI_LibBAL.UI.Presentations.Map.ThemeType.BaseTheme
                    DI5_ToolBar1.Buttons(GaltaRio.UC.DI_UCToolbarControl.ButtonTypes.ColorTheme).Checked = False
                    DI5_ToolBar1.Buttons(GaltaRio.UC.DI_UCToolbarControl.ButtonTypes.PlayTimePeriod).Checked = False
                    tcTimePeriod.Visible = False
                    tcAreaLevel.Visible = False
                    pnlTimeArea.Height = 0

                ' Symbol themes draw the Webdings "n" glyph, and each range's marker is 5 points
                ' larger than the one before. With four ranges plus no data, the sizes are 10, 15,
                ' 20, 25, then 10 for the last entry. The no-data entry takes the theme's missing
                ' colour at alpha 128, which is half transparent.
                Case GaltaRio.Lib.DI_LibBAL.UI.Presentations.Map.ThemeType.AdvMapTheme
                    Dim i As Integer
                    For i = 0 To .Legends.Count - 1
                        .Legends(i).MarkerType = GaltaRio.Lib.DI_LibBAL.UI.Presentations.Map.MarkerStyle.WebdingsFont
                        If i < .Legends.Count - 1 Then
                            .Legends(i).MarkerFont = New System.Drawing.Font("Webdings", 10 + i * 5)
                            .Legends(i).MarkerSize = 10 + i * 5
                        Else
                            .Legends(i).MarkerFont = New System.Drawing.Font("Webdings", 10)
                            .Legends(i).MarkerSize = 10
                            'Set color of no data legend to missing color
                            .Legends(i).Color = System.Drawing.Color.FromArgb(128, thSelected.MissingColor)
                        End If
                        .Legends(i).MarkerChar = "n"c
                    Next

                Case GaltaRio.Lib.DI_LibBAL.UI.Presentations.Map.ThemeType.LabelTheme
                    ' One Arial 8 font instance is assigned to every label legend rather than
                    ' creating one per legend.
                    Dim fnt8 As New Font("Arial", 8)
                    Dim i As Integer
                    For i = 0 To .Legends.Count - 1
                        .Legends(i).MarkerFont = fnt8
                    Next

            End Select

            'Reset min and max colors
            .Legends(0).Color = clMin
            ' The saved end colours are written back after regeneration, so the user's chosen
            ' extremes survive a re-break. Smooth is called after this, so it sees the restored
            ' colours.
            .Legends(.Legends.Count - 2).Color = clMax

            .Smooth()

            ' Update multilegend collection
            If .MultiLegend Then
                ' The upper bound is Count - 1, so the array holds exactly one slot per key. The
                ' keys are copied out before Clear because clearing the collection drops them.
                Dim arrTimePeriod(CInt(.MultiLegendCol.Keys.Count - 1)) As Object
                Dim intIndex As Integer

                .MultiLegendCol.Keys.CopyTo(arrTimePeriod, 0)
                .MultiLegendCol.Clear()
                For intIndex = 0 To arrTimePeriod.Length - 1
                    ' Every key gets its own clone of the freshly built legends. Only the clone
                    ' for the first copied key has its colours inverted. For example, a legend
                    ' colour of (200, 50, 0) becomes (55, 205, 255), and FromArgb with three
                    ' arguments makes it fully opaque.
                    .MultiLegendCol.Add(arrTimePeriod(intIndex), .Legends.Clone)
                    If intIndex = 0 Then
                        Dim multiLegends As Legends
                        multiLegends = CType(.MultiLegendCol(arrTimePeriod(intIndex)), Legends)

                        Dim clr As System.Drawing.Color
                        Dim i As Integer
                        For i = 0 To multiLegends.Count - 1
                            clr = thSelected.Legends(i).Color
                            ' Invert color's RGB value
                            clr = Color.FromArgb(255 - clr.R, 255 - clr.G, 255 - clr.B)
                            multiLegends(i).Color = clr
                        Next
                        multiLegends = Nothing
                    End If
                Next
                ' Smooth runs again once the multi-legend copies have been rebuilt from the new
                ' legends.
                .Smooth()
            End If
        End With

        ' The colour legend display is refreshed from the theme's updated legends after all
        ' changes to it are finished.
        SetColorLegends(thSelected)
        Me.Cursor = Cursors.Default

    End Sub
    ''' <summary>
    ''' Clears dgvColorLegend and recreates its columns for the given theme's type. The columns are
    ''' Caption, Range, From, To and Count, then one colour column or one per multi-legend entry. A
    ''' Polygon column follows for hatch themes, and Point and Size columns for base themes on maps
    ''' that contain a point layer. Every column shares one computed width, and Range takes whatever
    ''' width is left over.
    ''' </summary>
    Public Sub AddTableStyle(ByRef _Theme As Theme)
        Dim xmlLang As XmlDocument

        Dim dgvColCaption As DataGridViewTextBoxColumn
        Dim dgvColFrom As DataGridViewTextBoxColumn
        Dim dgvColRange As DataGridViewTextBoxColumn
        Dim dgvColTo As DataGridViewTextBoxColumn
        Dim dgvColCount As DataGridViewTextBoxColumn
        Dim dgvColColor As DataGridViewTextBoxColumn
        Dim dgvColPolygon As DataGridViewTextBoxColumn
        Dim dgvColPoint As DataGridViewTextBoxColumn
        Dim dgvColSize As DataGridViewTextBoxColumn

        Dim i As Integer
        Dim ColumnCount As Integer
        Dim LegendColumnCount As Integer
        Dim colWidth As Integer
        Dim blnAddPoint As Boolean
        Dim Layer As Layer
        Dim iLegendEnu As IDictionaryEnumerator

        xmlLang = [Global].GetLanguageFile()

        With Me.dgvColorLegend
            .Columns.Clear()
            .Rows.Clear()
            .AllowUserToAddRows = False
            .AllowUserToDeleteRows = False
            .AllowUserToResizeRows = False
            .AllowUserToOrderColumns = False
            .RowHeadersVisible = False

            .RowTemplate.Height = cboFillStyle.Height
            .BorderStyle = Windows.Forms.BorderStyle.None
            .ShowCellToolTips = False
        End With


        ' Point and size columns are added only for a base theme, and only once a point layer is
        ' found; the loop stops at the first one.
        If _Theme.Type = GaltaRio.Lib.DI_LibBAL.UI.Presentations.Map.ThemeType.BaseTheme Then
            If Not IsNothing(mo_Map) Then
                For Each Layer In mo_Map.Layers
                    If Layer.LayerType = ShapeType.PointLayer Then
                        blnAddPoint = True
                        Exit For
                    End If
                Next
            End If
        End If

        ' A multi-legend theme gets one colour column per entry in MultiLegendCol.
        If _Theme.MultiLegend Then
            LegendColumnCount = _Theme.MultiLegendCol.Count
        Else
            LegendColumnCount = 1
        End If


        ' ColumnCount equals the number of columns added below and is used only for width. Only
        ' the four colour-style theme types assign it. For example, a base theme with no point
        ' layer and one legend gives 4 + 1 + 1 = 6.
        Select Case _Theme.Type
            Case GaltaRio.Lib.DI_LibBAL.UI.Presentations.Map.ThemeType.BaseTheme
                If blnAddPoint = True Then
                    ' Caption + Range + From/To + Count + Color + Min(1)
                    ' Caption + Point + Size
                    ColumnCount = 4 + LegendColumnCount + 2 + 1
                Else
                    ColumnCount = 4 + LegendColumnCount + 1
                End If
            Case GaltaRio.Lib.DI_LibBAL.UI.Presentations.Map.ThemeType.HatchTheme
                ' Caption + Range + From/To + Count + Color + Min(1)
                ColumnCount = 5 + LegendColumnCount + 1
            Case GaltaRio.Lib.DI_LibBAL.UI.Presentations.Map.ThemeType.AdvMapTheme
                ' Caption + Range + From/To + Count + Color 
                ColumnCount = 4 + LegendColumnCount + 1
            Case GaltaRio.Lib.DI_LibBAL.UI.Presentations.Map.ThemeType.LabelTheme
                ' Caption + Range + From/To + Count + Color 
                ColumnCount = 4 + LegendColumnCount + 1
        End Select

        ' The 150 pixels held back go to the Range column. For example, with a grid width of 450
        ' and 6 columns, colWidth is (450 - 150) / 5 = 60.
        colWidth = CInt((dgvColorLegend.Width - 150) / (ColumnCount - 1))

        dgvColCaption = New DataGridViewTextBoxColumn
        With dgvColCaption
            .Name = "Caption"
            ' Header captions come from the current language file, looked up by key.
            .HeaderText = [Global].GetLngStringValue(xmlLang, "Caption")
            .HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleLeft
            .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft
            .DefaultCellStyle.NullValue = ""
            .Width = colWidth
            .SortMode = DataGridViewColumnSortMode.NotSortable
        End With
        dgvColorLegend.Columns.Add(dgvColCaption)

        dgvColRange = New DataGridViewTextBoxColumn
        With dgvColRange
            .Name = "Range"
            .HeaderText = [Global].GetLngStringValue(xmlLang, "RANGE")
            .HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleLeft
            .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft
            .DefaultCellStyle.NullValue = ""
            .ReadOnly = True
            ' Range takes the remainder minus 3 pixels. Continuing the example, 450 - (60 × 5 + 3)
            ' = 147.
            .Width = dgvColorLegend.Width - ((colWidth * (ColumnCount - 1)) + 3)
            .SortMode = DataGridViewColumnSortMode.NotSortable
        End With
        dgvColorLegend.Columns.Add(dgvColRange)

        dgvColFrom = New DataGridViewTextBoxColumn
        With dgvColFrom
            .Name = "From"
            .HeaderText = [Global].GetLngStringValue(xmlLang, "FROM")
            .HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleRight
            .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            .DefaultCellStyle.NullValue = ""
            .Width = colWidth
            .SortMode = DataGridViewColumnSortMode.NotSortable
        End With
        dgvColorLegend.Columns.Add(dgvColFrom)

        dgvColTo = New DataGridViewTextBoxColumn
        With dgvColTo
            .Name = "To"
            .HeaderText = [Global].GetLngStringValue(xmlLang, "TO")
            .HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleRight
            .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            .DefaultCellStyle.NullValue = ""
            .Width = colWidth
            .SortMode = DataGridViewColumnSortMode.NotSortable
        End With
        dgvColorLegend.Columns.Add(dgvColTo)

        dgvColCount = New DataGridViewTextBoxColumn
        With dgvColCount
            .Name = "Count"
            .HeaderText = [Global].GetLngStringValue(xmlLang, "COUNT")
            .HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleRight
            .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            ' Range and Count are read-only; Caption, From and To remain editable.
            .ReadOnly = True
            .DefaultCellStyle.NullValue = ""
            .Width = colWidth
            .SortMode = DataGridViewColumnSortMode.NotSortable
        End With
        dgvColorLegend.Columns.Add(dgvColCount)


        If _Theme.MultiLegend Then
            iLegendEnu = _Theme.MultiLegendCol.GetEnumerator
            While iLegendEnu.MoveNext
                dgvColColor = New DataGridViewTextBoxColumn
                With dgvColColor
                    ' All colour columns share the name "Color". Multi-legend columns are told
                    ' apart by their Tag, which holds the MultiLegendCol key, also shown as the
                    ' header text.
                    .Name = "Color"
                    .HeaderText = CStr(iLegendEnu.Key)
                    .HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter
                    .ReadOnly = True
                    .DefaultCellStyle.NullValue = ""
                    .Width = colWidth
                    ' Transparent selection colours make a selected cell keep showing its own
                    ' background instead of the selection highlight.
                    .DefaultCellStyle.SelectionBackColor = System.Drawing.Color.Transparent
                    .DefaultCellStyle.SelectionForeColor = System.Drawing.Color.Transparent
                    .Tag = iLegendEnu.Key
                    .SortMode = DataGridViewColumnSortMode.NotSortable
                End With
                dgvColorLegend.Columns.Add(dgvColColor)
                i = i + 1
            End While
        Else
            dgvColColor = New DataGridViewTextBoxColumn
            With dgvColColor
                .Name = "Color"
                ' The header depends on the theme type: "COLOR" for base and hatch, the symbol
                ' caption for AdvMap, and "LABEL" for label themes. Any other type leaves the
                ' header empty.
                If _Theme.Type = GaltaRio.Lib.DI_LibBAL.UI.Presentations.Map.ThemeType.BaseTheme Or _
                    _Theme.Type = GaltaRio.Lib.DI_LibBAL.UI.Presentations.Map.ThemeType.HatchTheme Then
                    .HeaderText = [Global].GetLngStringValue(xmlLang, "COLOR")
                ElseIf _Theme.Type = GaltaRio.Lib.DI_LibBAL.UI.Presentations.Map.ThemeType.AdvMapTheme Then
                    .HeaderText = [Global].GetLngStringValue(xmlLang, "ADVMAP_SYMBOL")
                ElseIf _Theme.Type = GaltaRio.Lib.DI_LibBAL.UI.Presentations.Map.ThemeType.LabelTheme Then
                    .HeaderText = [Global].GetLngStringValue(xmlLang, "LABEL")
                End If
                .HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter
                .ReadOnly = True
                .DefaultCellStyle.NullValue = ""
                .Width = colWidth
                .DefaultCellStyle.SelectionBackColor = System.Drawing.Color.Transparent
                .DefaultCellStyle.SelectionForeColor = System.Drawing.Color.Transparent
                .SortMode = DataGridViewColumnSortMode.NotSortable
            End With
            dgvColorLegend.Columns.Add(dgvColColor)
        End If

        If _Theme.Type = GaltaRio.Lib.DI_LibBAL.UI.Presentations.Map.ThemeType.HatchTheme Then
            dgvColPolygon = New DataGridViewTextBoxColumn
            With dgvColPolygon
                .Name = "Polygon"
                .HeaderText = [Global].GetLngStringValue(xmlLang, "POLYGON")
                .HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter
                .ReadOnly = True
                .DefaultCellStyle.NullValue = ""
                .Width = colWidth
                .SortMode = DataGridViewColumnSortMode.NotSortable
            End With
            dgvColorLegend.Columns.Add(dgvColPolygon)
        End If

        If blnAddPoint = True Then
            dgvColPoint = New DataGridViewTextBoxColumn
            With dgvColPoint
                .Name = "Point"
                .HeaderText = [Global].GetLngStringValue(xmlLang, "POINT")
                .HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter
                .ReadOnly = True
                .DefaultCellStyle.NullValue = ""
                .Width = colWidth
                .SortMode = DataGridViewColumnSortMode.NotSortable
            End With
            dgvColorLegend.Columns.Add(dgvColPoint)

            dgvColSize = New DataGridViewTextBoxColumn
            With dgvColSize
                .Name = "Size"
                .HeaderText = [Global].GetLngStringValue(xmlLang, "SIZE")
                .HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter
                .DefaultCellStyle.NullValue = ""
                .Width = colWidth
                ' Size is the only new column that is editable without being read-only by default,
                ' and input is capped at two characters, so values up to 99.
                .MaxInputLength = 2
                .SortMode = DataGridViewColumnSortMode.NotSortable
            End With
            dgvColorLegend.Columns.Add(dgvColSize)
        End If
        xmlLang = Nothing
    End Sub
#End Region

End Class
