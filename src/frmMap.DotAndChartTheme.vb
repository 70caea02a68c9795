' Handles the dot-density and chart parts of the map form's theme editor. The load routines pass a
' thematic file and a Theme to mo_Map, then call SetDotTheme or SetChart to copy the theme's
' values into the controls, and the event handlers write control changes back into the theme. Most
' handlers find their theme as mo_Map.Themes(cboTheme.SelectedIndex), so the combo's index and the
' Themes collection must stay aligned. Several handlers act only when mb_FormLoad is True, so
' control changes made while it is False are not written back to the theme. Resetting legends
' rebuilds the selected theme from its indicator, unit, subgroup and type, keeping its
' multi-legend keys.
Imports GaltaRio.Lib.DI_LibBAL.UI.Presentations.Map
Imports System.Math
Imports GaltaRio.Lib.DI_LibDAL.Connection
Imports System.IO
Imports GaltaRio.Lib.DI_LibDAL
Imports GaltaRio.Lib.DI_LibBAL.Utility
Imports GaltaRio.Lib.DI_LibBAL.UI
Imports System.ComponentModel
Imports GaltaRio.Lib.DI_LibBAL.UI.Presentations.Map.Hotspots
Imports System.Drawing.Drawing2D
Imports Microsoft.VisualBasic.ControlChars
Imports System.Runtime.InteropServices
Imports System.Xml
Partial Public Class frmMap
    Inherits UC.DI_UCRTLControl.RTLForm

#Region "Variables"
    'To Update Status of Form Load

#End Region

#Region "Properties"

#End Region

#Region "Load Functions"

    ''' Loads Chart Theme settings while changing themes on Theme Editor.
    Private Sub LoadChartSettings(ByVal plfFileName As String, ByVal _CurrentTheme As Theme)
        'load theme file
        mo_Map.UpdateChartSettings(_CurrentTheme, plfFileName)
        'set GUI for current theme
        Me.SetChart(_CurrentTheme)
    End Sub

    'Updating current theme with thematic PLF (DOTTHEME.PLF) file
    'also updating the Step 1 actions for DotTheme.
    Private Sub LoadDotSettings(ByVal plfFileName As String, ByVal _CurrentTheme As Theme)
        'update current theme with the settings loaded from the thematic PLF
        mo_Map.UpdateDotThemeSettings(_CurrentTheme, plfFileName)
        'set the GUI acc to the current theme
        Me.SetDotTheme(_CurrentTheme)
    End Sub

#End Region

#Region "Events"

    ''' reset legends when Reset Legend button clicked.
    Private Sub btnResetLegend_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnResetLegend.Click
        Dim subGroupVal As Integer
        Dim indVal As Integer
        Dim unitNId As Integer
        Dim subgroupTypeVal As ThemeType
        Dim multiLegendCriteria As String = ""

        ' The selected index is used both to find the theme being reset and as the position passed
        ' to CreateTheme for its replacement.
        Dim _CurrentIndex As Integer = cboTheme.SelectedIndex

        Cursor = Cursors.WaitCursor
        Dim CurrentTheme As Theme = Me.mo_Map.Themes(_CurrentIndex)
        ' Only the first indicator and the first subgroup of the old theme feed the rebuilt theme.
        indVal = CurrentTheme.IndicatorNId(0)
        unitNId = CurrentTheme.UnitNId
        subGroupVal = CurrentTheme.SubgroupNId(0)
        subgroupTypeVal = CurrentTheme.Type

        ' Sized from the key count only when MultiLegend is on. An empty array sends the reset
        ' down the single-legend branch.
        Dim multiLegendKeys(-1) As Object
        If CurrentTheme.MultiLegend Then
            ' ReDim with Count - 1 gives one slot per key, so three keys give indices 0 to 2; the
            ' keys and the criteria are captured before the old theme is removed.
            ReDim multiLegendKeys(CurrentTheme.MultiLegendCol.Keys.Count - 1)
            CurrentTheme.MultiLegendCol.Keys.CopyTo(multiLegendKeys, 0)
            multiLegendCriteria = CurrentTheme.MultiLegendCriteria
        End If

        ' The old theme is removed before the new one is created, and CreateTheme receives the
        ' same index.
        Me.mo_Map.Themes.Remove(_CurrentIndex)

        Dim NewTheme As Theme = mo_Map.CreateTheme(indVal, unitNId, subGroupVal, subgroupTypeVal, _CurrentIndex)
        If multiLegendKeys.Length > 0 Then
            NewTheme.MultiLegend = True
            NewTheme.MultiLegendCriteria = multiLegendCriteria
            NewTheme.MultiLegendCol.Clear()

            For i As Integer = 0 To multiLegendKeys.Length - 1
                ' Every saved key is added with the result of NewTheme.Legends.Clone, so each key
                ' starts from the rebuilt theme's default legends.
                NewTheme.MultiLegendCol.Add(multiLegendKeys(i), NewTheme.Legends.Clone)
                'Reverse Legends Color From any Line Graph not only MRD
                If i = 0 Then
                    ' Only the first key's legends are recoloured; all later keys keep the colours
                    ' returned by Clone.
                    Dim tmpLegends As Legends = CType(NewTheme.MultiLegendCol(multiLegendKeys(i)), Legends)
                    Dim curColor As Color

                    For j As Integer = 0 To tmpLegends.Count - 1
                        curColor = NewTheme.Legends.Item(j).Color
                        ' Each channel is inverted and the three-argument FromArgb gives full
                        ' alpha, so (200, 50, 0) becomes opaque (55, 205, 255).
                        curColor = Color.FromArgb(255 - curColor.R, 255 - curColor.G, 255 - curColor.B)
                        tmpLegends(j).Color = curColor
                    Next
                End If
            Next
        Else
            ' With no saved keys the rebuilt theme is forced to a single legend with an empty
            ' criteria string and an empty key collection.
            NewTheme.MultiLegend = False
            NewTheme.MultiLegendCriteria = ""
            NewTheme.MultiLegendCol.Clear()
        End If


        ' The controls are refreshed to match the rebuilt theme: dot and chart themes have their
        ' own setup routines, and all other types go through SetColorLegends.
        Select Case NewTheme.Type
            Case ThemeType.Dot
                Me.SetDotTheme(NewTheme)
            Case ThemeType.Chart
                Me.SetChart(NewTheme)
            Case Else
                SetColorLegends(NewTheme)
        End Select
        Cursor = Cursors.Default
    End Sub

    ''' Sets the Dot Theme selected with proper user selected values in the form controls.
    Private Sub SetDotTheme(ByVal _Theme As Theme)
        With _Theme
            'dot --- (default values for legend, transparency ,shape, font , characters
            'tab dots 4
            nudDotSize.Value = CDec(.DotSize)
            lblDotColor.BackColor = .DotColor
            txtDotValue.Text = CType(.DotValue, String)
            ' Alpha 0 to 255 is scaled to a 0 to 100 percentage, so alpha 255 shows 100 and alpha
            ' 51 shows 20.
            nudDotDensityOpacity.Value = CDec(.DotColor.A * 100 / 255)
            cboDotStyle.SelectedIndex = CType(.DotStyle, Integer)
            ' FindString returns -1 when no entry matches the font family name, which leaves the
            ' font combo with no selection.
            cboCustomFont.SelectedIndex = cboCustomFont.FindString(.DotFont.FontFamily.Name)

            ' The symbol grid has 14 rows of 16 cells covering character codes 32 to 255 in row
            ' order, so a cell's code is 32 + row * 16 + column. A DotChar outside that range
            ' selects no cell.
            Dim mi_ascCode As Integer = 32
            For mi_row As Int16 = 0 To 13
                For mi_col As Integer = 0 To 15
                    If _Theme.DotChar = Chr(mi_ascCode) Then
                        dgDotCustomSymbol.Rows(mi_row).Cells(mi_col).Selected = True
                    End If
                    mi_ascCode += 1
                Next
            Next
        End With
    End Sub

    'event handler for cboDotStyle
    'occurs on the draw event
    Private Sub cboDotStyle_DrawItem(ByVal sender As Object, ByVal e As System.Windows.Forms.DrawItemEventArgs) Handles cboDotStyle.DrawItem, cboMarkerStyle.DrawItem
        Dim rectOrigX, rectHeight As Integer
        ' The glyph side length is derived from the item height, so a 20 pixel item gives a 15
        ' pixel shape drawn 25 pixels from the left and 2 pixels below the item top.
        rectOrigX = e.Bounds.Height - 5
        rectHeight = 25
        Dim LeaderLinePen As Pen
        ' The indexes match the DotStyle values: 0 circle, 1 square, 2 triangle, 3 cross, and 4
        ' the theme's custom character. The same handler also draws cboMarkerStyle, and any other
        ' index, including -1, draws nothing.
        Select Case e.Index
            Case 0
                e.Graphics.FillEllipse(Brushes.Black, New Rectangle(rectHeight, e.Bounds.Y + 2, rectOrigX, rectOrigX))
            Case 1
                e.Graphics.FillRectangle(Brushes.Black, New Rectangle(rectHeight, e.Bounds.Y + 2, rectOrigX, rectOrigX))
            Case 2
                Dim vertices As PointF()
                ReDim vertices(2)
                vertices(0).X = rectHeight
                ' The triangle's base sits one pixel above the item bottom and its apex is centred
                ' over the base, so a 15 pixel side puts the apex at x 32.5.
                vertices(0).Y = e.Bounds.Bottom - 1
                vertices(1).X = rectHeight + rectOrigX
                vertices(1).Y = e.Bounds.Bottom - 1
                vertices(2).X = rectHeight + rectOrigX / 2
                vertices(2).Y = e.Bounds.Y + 2
                e.Graphics.FillPolygon(Brushes.Black, vertices)
            Case 3
                LeaderLinePen = New Pen(Color.Black, 2)
                ' The cross is a horizontal line through the item's vertical middle and a vertical
                ' line through the glyph's horizontal middle, both drawn with a 2 pixel pen that
                ' is disposed after use.
                e.Graphics.DrawLine(LeaderLinePen, rectHeight, e.Bounds.Y + (e.Bounds.Height \ 2), rectHeight + rectOrigX, e.Bounds.Y + (e.Bounds.Height \ 2))
                e.Graphics.DrawLine(LeaderLinePen, rectHeight + (rectOrigX \ 2), e.Bounds.Y + 2, rectHeight + (rectOrigX \ 2), e.Bounds.Bottom - 1)
                LeaderLinePen.Dispose()
            Case 4
                ' The custom-character preview reads DotChar from the selected theme and draws it
                ' in the symbol grid's font, so the preview follows changes to both.
                Dim theme As Theme = mo_Map.Themes(cboTheme.SelectedIndex)
                If theme IsNot Nothing Then
                    e.Graphics.DrawString(theme.DotChar, dgDotCustomSymbol.Font, Brushes.Black, rectHeight, e.Bounds.Y)
                End If
        End Select
    End Sub

    ''' changes the size of the dot in Theme
    ''' when the value of nudDotSize changed
    Private Sub nudDotSize_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles nudDotSize.ValueChanged
        ' Without this check, setting nudDotSize.Value from SetDotTheme would raise this event and
        ' write the value straight back into the theme.
        If mb_FormLoad = True Then
            Dim theme As Theme = mo_Map.Themes(cboTheme.SelectedIndex)
            theme.DotSize = Convert.ToSingle(nudDotSize.Value)
        End If
    End Sub

    ''' changes the color of the Dot on the Theme
    ''' when the value of lblDotColor changes on click
    Private Sub lblDotColor_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblDotColor.Click
        Dim theme As Theme = mo_Map.Themes(cboTheme.SelectedIndex)
        ClrDlg.Color = theme.DotColor
        If ClrDlg.ShowDialog <> Windows.Forms.DialogResult.Cancel Then
            ' The RGB comes from the dialog and the alpha from the opacity control, so an opacity
            ' of 40 gives alpha 40 * 255 / 100 = 102.
            theme.DotColor = Color.FromArgb((nudDotDensityOpacity.Value * 255) / 100, ClrDlg.Color)
            lblDotColor.BackColor = theme.DotColor
        End If
    End Sub

    ''' changes the Marker Style of the dot to be displayed, in the theme
    ''' when cboDotStyle SelectedIndex changed
    Private Sub cboDotStyle_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) _
    Handles cboDotStyle.SelectedIndexChanged

        If mb_FormLoad = True Then
            Dim theme As Theme = mo_Map.Themes(cboTheme.SelectedIndex)
            theme.DotStyle = cboDotStyle.SelectedIndex
            ' Style 4 is the custom-character style, the only one that uses the font combo and the
            ' symbol grid, so those controls are enabled only for it and greyed out otherwise.
            If cboDotStyle.SelectedIndex = 4 Then
                cboCustomFont.Enabled = True
                dgDotCustomSymbol.Enabled = True
                dgDotCustomSymbol.ForeColor = Color.Black
            Else
                cboCustomFont.Enabled = False
                dgDotCustomSymbol.Enabled = False
                dgDotCustomSymbol.ForeColor = Color.Gray
            End If
        End If
    End Sub

    ''' <summary>
    ''' The theme's font uses the dot size as its point size, while the grid's font is fixed at 10
    ''' points for display. If either Font constructor throws, for example for a family name that
    ''' cannot be resolved, the error is ignored and the theme and grid keep their previous fonts.
    ''' </summary>
    Private Sub cboCustomFont_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles cboCustomFont.SelectedIndexChanged
        Dim theme As Theme = mo_Map.Themes(cboTheme.SelectedIndex)
        Try
            theme.DotFont = New Font(New FontFamily(cboCustomFont.Text), theme.DotSize)
            dgDotCustomSymbol.Font = New Font(cboCustomFont.Text, 10)
        Catch
        End Try
    End Sub


    ''' <summary>
    ''' Only the first character of the combo text becomes the dot character, and the style combo is
    ''' refreshed so its custom-character item redraws with that character.
    ''' </summary>
    Private Sub cboCustomCharacter_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboCustomCharacter.SelectedIndexChanged
        Dim theme As Theme = mo_Map.Themes(cboTheme.SelectedIndex)
        theme.DotChar = cboCustomCharacter.Text.Chars(0)
        cboDotStyle.Refresh()
    End Sub

    Private Sub dgDotCustomSymbol_CellEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles dgDotCustomSymbol.CellEnter

        Dim theme As Theme = mo_Map.Themes(cboTheme.SelectedIndex)
        ' Only a cell the user enters picks the character: the grid also makes its first cell
        ' current when it is created, before anything is selected.
        If theme IsNot Nothing AndAlso dgDotCustomSymbol.ContainsFocus AndAlso e.RowIndex >= 0 AndAlso e.ColumnIndex >= 0 Then
            ' (row + 2) * 16 + column gives the same mapping SetDotTheme uses, so row 1, column 1
            ' gives code 49, the character "1".
            theme.DotChar = Chr((e.RowIndex + 2) * 16 + e.ColumnIndex)
        End If
        ' The style combo is redrawn after every cell entry so item 4 previews the theme's current
        ' DotChar.
        cboDotStyle.Refresh()
    End Sub

    ''' <summary>
    ''' The value is checked only when the box loses focus: numeric text is stored in the theme, and
    ''' anything else is replaced with the theme's current value.
    ''' </summary>
    Private Sub txtDotValue_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtDotValue.Leave
        Dim theme As Theme = mo_Map.Themes(cboTheme.SelectedIndex)
        If IsNumeric(txtDotValue.Text) Then
            theme.DotValue = CType(txtDotValue.Text, Double)
        Else
            txtDotValue.Text = CType(theme.DotValue, String)
        End If
    End Sub

    ''' <summary>
    ''' There is no mb_FormLoad check here, so this also runs when the value is set from code, but
    ''' it only changes dot themes. It keeps the RGB and replaces only the alpha, so 100 gives 255.
    ''' If FromArgb throws, the colour is left unchanged.
    ''' </summary>
    Private Sub nudDotDensityOpacity_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles nudDotDensityOpacity.ValueChanged
        If Not IsNothing(mo_Map) Then
            Dim theme As Theme = mo_Map.Themes(cboTheme.SelectedIndex)
            If Not IsNothing(theme) AndAlso theme.Type = ThemeType.Dot Then
                Try
                    theme.DotColor = Color.FromArgb((nudDotDensityOpacity.Value * 255) / 100, theme.DotColor)
                Catch
                End Try
            End If
        End If
    End Sub

    ''' <summary>
    ''' Checking or unchecking the box sets DisplayChartData on the selected theme directly.
    ''' </summary>
    Private Sub chkChartData_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkChartData.CheckedChanged
        mo_Map.Themes(cboTheme.SelectedIndex).DisplayChartData = chkChartData.Checked
    End Sub

    ''' <summary>
    ''' The new size is stored at once; in popup mode the main map form also redraws its image, and
    ''' any error from that redraw is ignored.
    ''' </summary>
    Private Sub tbChartSize_Scroll(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbChartSize.Scroll
        mo_Map.Themes(cboTheme.SelectedIndex).ChartSize = tbChartSize.Value

        Try
            If PopupMode = True Then
                MainfrmMap.SetMapImage()
            End If
        Catch
        End Try

    End Sub

    ''' <summary>
    ''' Works like the size slider: the width is stored, and in popup mode the main form's image is
    ''' redrawn with errors ignored.
    ''' </summary>
    Private Sub tbChartWidth_Scroll(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbChartWidth.Scroll
        mo_Map.Themes(cboTheme.SelectedIndex).ChartWidth = tbChartWidth.Value
        Try
            If PopupMode = True Then
                MainfrmMap.SetMapImage()
            End If
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' The list rows are in the same order as the series built in SetChart, so the row index is
    ''' passed as the series index. CBool maps Unchecked to False and both Checked and Indeterminate
    ''' to True.
    ''' </summary>
    Private Sub lvChart_ItemCheck(ByVal sender As Object, ByVal e As System.Windows.Forms.ItemCheckEventArgs) Handles lvChart.ItemCheck
        Dim theme As Theme = mo_Map.Themes(cboTheme.SelectedIndex)
        theme.SetChartSeriesVisibility(e.Index, CBool(e.NewValue))
    End Sub

    Private Sub lvChart_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lvChart.MouseUp
        ' Clicks less than 50 pixels from the list's left edge do not open the colour dialog.
        If e.X < 50 Then
            Exit Sub
        End If
        Dim item As ListViewItem
        item = lvChart.GetItemAt(e.X, e.Y)

        If item IsNot Nothing Then
            Dim _Theme As Theme = mo_Map.Themes(cboTheme.SelectedIndex)
            ' SubgroupFillStyle holds ARGB integers as strings, one per row, so the row's stored
            ' value is converted to seed the dialog.
            ClrDlg.Color = Color.FromArgb(_Theme.SubgroupFillStyle(item.Index))

            If ClrDlg.ShowDialog() <> Windows.Forms.DialogResult.Cancel Then
                ' The alpha comes from the chart opacity control, not from the dialog; 50 percent
                ' gives 50 * 255 / 100 = 127.5 before conversion to an integer.
                Dim _newClr As Color = Color.FromArgb((nudChartOpacity.Value * 255) / 100, ClrDlg.Color)

                item.SubItems(1).BackColor = _newClr

                Dim _subgroupFillColors() As String = _Theme.SubgroupFillStyle
                ' The new colour is stored back as the string form of its ARGB integer, the same
                ' format SetChart reads.
                _subgroupFillColors(item.Index) = _newClr.ToArgb.ToString
                'Changing the Subgroupfillstyle will automatically Marks the Theme Dirty.
                _Theme.SubgroupFillStyle = _subgroupFillColors
                ' The array is assigned back through the property so its setter runs. Focus then
                ' moves to the size slider.
                tbChartSize.Focus()
            End If

            ' The clicked row is deselected whether or not a colour was chosen.
            item.Selected = False
        End If
    End Sub

    Private Sub chkLeaderLine_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkLeaderLine.CheckedChanged
        mo_Map.Themes(cboTheme.SelectedIndex).ChartLeaderVisible = chkLeaderLine.Checked
    End Sub

    ''' <summary>
    ''' One handler serves both colour labels; the sender's name decides whether the leader colour
    ''' or the axis colour is stored.
    ''' </summary>
    Private Sub lblLeaderColor_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblLeaderColor.Click, lblChartAxisColor.Click
        ClrDlg.Color = lblLeaderColor.BackColor
        If ClrDlg.ShowDialog() <> Windows.Forms.DialogResult.Cancel Then
            Select Case DirectCast(sender, Label).Name
                Case lblLeaderColor.Name
                    mo_Map.Themes(cboTheme.SelectedIndex).ChartLeaderColor = ClrDlg.Color
                    lblLeaderColor.BackColor = ClrDlg.Color
                Case lblChartAxisColor.Name
                    mo_Map.Themes(cboTheme.SelectedIndex).ChartAxisColor = ClrDlg.Color
                    lblChartAxisColor.BackColor = ClrDlg.Color
            End Select
        End If
    End Sub

    ''' <summary>
    ''' Changes made while mb_FormLoad is False are ignored, and the theme is only written when the
    ''' selected style differs from the stored one.
    ''' </summary>
    Private Sub cboLeaderStyle_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboLeaderStyle.SelectedIndexChanged
        If Not mb_FormLoad Then
            Return
        End If

        Dim _theme As Theme = mo_Map.Themes(cboTheme.SelectedIndex)
        If Not IsNothing(_theme) _
            AndAlso _theme.ChartLeaderStyle <> cboLeaderStyle.SelectedIndex Then
            _theme.ChartLeaderStyle = cboLeaderStyle.SelectedIndex
        End If
    End Sub

    ''' <summary>
    ''' Like the other leader controls, this writes only when mb_FormLoad is True; the decimal value
    ''' is converted to an integer width.
    ''' </summary>
    Private Sub nudLeaderSize_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles nudLeaderSize.ValueChanged

        If Not mb_FormLoad Then
            Return
        End If

        mo_Map.Themes(cboTheme.SelectedIndex).ChartLeaderWidth = Convert.ToInt32(nudLeaderSize.Value)
    End Sub

    ''' <summary>
    ''' Clearing ModifiedCharts drops every stored chart change on the selected theme; no other
    ''' chart setting is reset here.
    ''' </summary>
    Private Sub btnChartReset_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnChartReset.Click
        'Clear Modified Dictionary
        mo_Map.Themes(cboTheme.SelectedIndex).ModifiedCharts.Clear()
    End Sub

    ''' <summary>
    ''' Index -1 means there is no item to draw.
    ''' </summary>
    Private Sub cboLeaderStyle_DrawItem(ByVal sender As Object, ByVal e As System.Windows.Forms.DrawItemEventArgs) Handles cboLeaderStyle.DrawItem
        If e.Index = -1 Then Return
        ' The item index is used directly as the DashStyle (0 Solid, 1 Dash, 2 Dot, 3 DashDot, 4
        ' DashDotDot). The pen uses the leader label's colour, so the previews show the current
        ' leader colour.
        Dim _leaderLinePen As Pen = New Pen(lblLeaderColor.BackColor, 2)
        _leaderLinePen.DashStyle = e.Index
        With e.Bounds
            e.Graphics.DrawLine(_leaderLinePen, 0, CInt(.Top + .Height / 2), .Width + 1, CInt(.Top + .Height / 2))
        End With
        _leaderLinePen.Dispose()
    End Sub

#End Region

#Region "Private Functions"

    ''' <summary>
    ''' Copies a chart theme's values into the chart controls, rebuilds the series and time-period
    ''' lists, and shows or hides panels by chart type. SetChartAreasList runs last.
    ''' </summary>
    Private Sub SetChart(ByVal _Theme As Theme)
        With _Theme
            ' The language file supplies the localized column headers for the series and
            ' time-period lists.
            Dim _LngDocXml As XmlDocument = GetLanguageFile()

            'Chart Options-->Size Tab

            tbChartSize.Value = .ChartSize
            tbChartWidth.Value = .ChartWidth
            chkChartData.Checked = .DisplayChartData
            lvChart.View = View.Details
            lvChart.Columns.Clear()
            lvChart.Columns.Add(GetLngStringValue(_LngDocXml, "SUBGROUP"), 200, HorizontalAlignment.Left)
            lvChart.Columns.Add(GetLngStringValue(_LngDocXml, "COLOR"), 150, HorizontalAlignment.Left)
            lvChart.Items.Clear()
            Dim item As ListViewItem = Nothing
            ' One row is built for each entry in SubgroupFillStyle. The row is named from
            ' SubgroupName or SourceName depending on the series type, and is checked when the
            ' matching visibility string is "1".
            For i As Integer = 0 To .SubgroupFillStyle.Length - 1
                If .ChartSeriestype = ChartSeriesType.Subgroup Then
                    item = New ListViewItem(.SubgroupName(i))
                    If .SubgroupVisible(i) = "1" Then
                        item.Checked = True
                    End If
                Else
                    item = New ListViewItem(.SourceName(i))
                    If .SourceVisible(i) = "1" Then
                        item.Checked = True
                    End If
                End If
                ' UseItemStyleForSubItems must be False, or the colour subitem would take the
                ' row's style and its BackColor would not show.
                item.UseItemStyleForSubItems = False
                item.SubItems.Add("")
                item.SubItems(1).BackColor = Color.FromArgb(.SubgroupFillStyle(i))
                lvChart.Items.Add(item)
            Next
            ' The opacity control is set from the alpha of the last row built, so alpha 255 gives
            ' 100.
            nudChartOpacity.Value = CDec(item.SubItems(1).BackColor.A * 100 / 255)

            'leaderline
            chkLeaderLine.Checked = .ChartLeaderVisible
            lblLeaderColor.BackColor = .ChartLeaderColor
            cboLeaderStyle.SelectedIndex = .ChartLeaderStyle
            nudLeaderSize.Value = .ChartLeaderWidth

            'piechart
            cmbChartRoundDecimals.Value = CDec(.RoundDecimals)

            cmbStep1PieSize.Value = CDec(.PieSize)

            'chartaxis
            lblChartAxisColor.BackColor = .ChartAxisColor

            'Step1

            rdBtnPieAutoSize.Checked = .PieAutoSize
            ' Exactly one of the two size radio buttons ends up checked; the custom size is
            ' written to the pie size control again when automatic sizing is off.
            If .PieAutoSize Then
                rdBtnPieAutoSize.Checked = True
            Else
                rdBtnPieCustomSize.Checked = True
                cmbStep1PieSize.Value = _Theme.PieSize
            End If


            ' Pie and bar charts share the group-by panel, the axis option and the time-series
            ' list; the pyramid branch below hides the group-by and axis panels and disables the
            ' time-series panel. Other chart types change none of these panels.
            If _Theme.ChartType = ChartType.PieChart Or _Theme.ChartType = ChartType.BarChart Then
                PnlStep1ChartGroupBy.Visible = True
                pnlStep1ChartSize.Visible = False
                lvChart.Top = PnlStep1ChartGroupBy.Bottom
                chkStep1ChartShowAxis.Checked = .ShowChartAxis
                pnlStep1ChartTimeSeries.Enabled = True
                Dim _chartTimeRemailsItem As ListViewItem
                rtlListStep1TimeSeries.Columns.Clear()
                rtlListStep1TimeSeries.View = View.Details
                rtlListStep1TimeSeries.Columns.Add(GetLngStringValue(_LngDocXml, "TIMEPERIOD"), rtlListStep1TimeSeries.Width - 25, HorizontalAlignment.Left)
                rtlListStep1TimeSeries.Items.Clear()
                For i As Integer = 0 To .ChartTimePeriods.Count - 1
                    ' Time periods with a null or empty key are skipped, so the list can hold
                    ' fewer rows than ChartTimePeriods.
                    If Not String.IsNullOrEmpty(.ChartTimePeriods.Keys(i)) Then
                        _chartTimeRemailsItem = New ListViewItem(.ChartTimePeriods.Keys(i))
                        _chartTimeRemailsItem.Checked = .ChartTimePeriods.Values(i)
                        rtlListStep1TimeSeries.Items.Add(_chartTimeRemailsItem)
                    End If
                Next

                ' Bar charts show the shared size panel in place of the column-gap panel, add line
                ' thickness, and disable the MRD option. Pie charts show the column-gap panel and
                ' choose between MRD and time-series display.
                If _Theme.ChartType = ChartType.BarChart Then
                    pnlStep1ChartSize.Visible = True
                    pnlStep1ChartAxis.Visible = True
                    pnlStep1BarChartSize.Visible = False
                    rdbStep1ChartMRD.Enabled = False

                    pnlStep1ChartSize.Left = pnlStep1BarChartSize.Left
                    lblChartLineThickness.Visible = True
                    cmbChartLineThickness.Visible = True
                    cmbChartLineThickness.Value = .ChartLineThickness
                    nudPieAutoSizeFactor.Value = CDec(_Theme.PieAutoSizeFactor)
                Else
                    pnlStep1BarChartSize.Visible = True
                    pnlStep1ChartAxis.Visible = True
                    pnlStep1ChartSize.Visible = False
                    rdbStep1ChartMRD.Enabled = True
                    pnlStep1ChartSize.Left = pnlStep1BarChartSize.Right
                    lblChartLineThickness.Visible = False
                    cmbChartLineThickness.Visible = False

                    cmbStep1ChartColumnGap.Value = _Theme.ColumnsGap


                    If _Theme.DisplayChartMRD Then

                        rdbStep1ChartMRD.Checked = True
                    Else
                        rdbStep1ChartTimeSeries.Checked = True
                    End If
                End If
                ' The group-by combo is selected by the enum member's name, so it only matches
                ' when the combo holds those names as strings.
                cmbStep1ChartGroupBy.SelectedItem = System.Enum.GetName(GetType(ChartSeriesType), _Theme.ChartSeriestype)

                If _Theme.ChartSeriestype = ChartSeriesType.Subgroup Then
                    lblStep1ChartSubgroups.Visible = False
                    cmbStep1ChartSubgroups.Visible = False
                    ' The first column header, first set from the language file, is replaced by
                    ' the DILanguage string for the grouping in use.
                    lvChart.Columns(0).Text = DILanguage.GetLanguageString("SUBGROUP")
                Else
                    lblStep1ChartSubgroups.Visible = True
                    cmbStep1ChartSubgroups.Visible = True
                    lvChart.Columns(0).Text = DILanguage.GetLanguageString("SOURCE")
                End If
            ElseIf _Theme.ChartType = ChartType.PyramidChart Then
                ' For pyramid charts the size panel takes the place of the column-gap panel, and
                ' BringToFront keeps it above any panel at that spot.
                pnlStep1ChartSize.Visible = True

                pnlStep1BarChartSize.Visible = False
                pnlStep1ChartSize.Left = pnlStep1BarChartSize.Left
                pnlStep1ChartSize.BringToFront()

                pnlStep1ChartAxis.Visible = False
                PnlStep1ChartGroupBy.Visible = False

                'cmbChartLineThickness 
                lblChartLineThickness.Visible = False
                cmbChartLineThickness.Visible = False
                'Pyramid Chart 
                pnlStep1ChartTimeSeries.Enabled = False

                cmbStep1PieSize.Value = _Theme.PieSize
                nudPieAutoSizeFactor.Value = CDec(_Theme.PieAutoSizeFactor)
            End If
            SetChartAreasList()
        End With
    End Sub

#End Region

End Class
