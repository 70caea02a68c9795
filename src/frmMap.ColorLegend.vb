' Fills and edits the color-legend grid of the map form for the theme picked in cboTheme, and
' loads or saves legend settings for that theme. SetColorLegends builds the grid with a blank
' separator row placed before the last legend, so legend i sits at row i, except the last legend,
' which sits one row lower; UpdateColorLegend and every grid and combo handler rely on that
' mapping. The mb_FormLoad flag is cleared while code writes cells, so the validating and
' value-changed handlers ignore those writes. Edits go straight into mo_Map.Themes at
' cboTheme.SelectedIndex. Option Strict Off lets cell text be compared with and assigned to
' numbers through implicit conversion.
Option Strict Off
Option Explicit On
Imports System.Windows.Forms
Imports GaltaRio.Lib.DI_LibBAL.UI.Presentations.Map

Partial Public Class frmMap
    Inherits GaltaRio.UC.DI_UCRTLControl.RTLForm

#Region "Methods..."

    ''' <summary>
    ''' Rebuilds the whole legend panel from the theme: header controls first, then one grid row per
    ''' legend plus the separator row, then column locking by break method and the border controls.
    ''' With N legends the grid gets N+1 rows; for example, with N = 3, legends 0 and 1 fill rows 0
    ''' and 1, row 2 is blank and legend 2 is row 3. With no legends, the loop adds nothing and the
    ''' grid stays empty.
    ''' </summary>
    Private Sub SetColorLegends(ByRef _Theme As Theme)

        pnlStep1ColorSetting.Width = pnlStep1.Width

        ' Runs before any rows are added, so the grid's columns are in place when cells are looked
        ' up by name below.
        AddTableStyle(_Theme)

        ' These assignments raise the shared cboBreakMethod_SelectedValueChanged handler, which
        ' hides the grid for most theme types; the grid is shown again at the end of this method.
        txtLegendTitle.Text = _Theme.LegendTitle
        cboBreakMethod.SelectedIndex = _Theme.BreakType
        nudBreakCount.Value = _Theme.BreakCount
        ' NumericUpDown rejects a Value above its Maximum with an exception, so the decimal count
        ' is clamped first; a theme with 12 decimals and a Maximum of 10 shows 10.
        nudDecimalPrecision.Value = Math.Min(_Theme.Decimals, nudDecimalPrecision.Maximum)
        txtMin.Text = _Theme.Minimum
        txtMax.Text = _Theme.Maximum

        Dim lo_LegendCol As GaltaRio.Lib.DI_LibBAL.UI.Presentations.Map.Legend
        Dim li_I As Integer
        Dim li_RowIndex As Integer
        Dim li_LegendCount As Integer = _Theme.Legends.Count

        ' Cleared before the rows are written so the CellValidating and CellValueChanged handlers
        ' return early for these programmatic changes.
        mb_FormLoad = False

        dgvColorLegend.Rows.Clear()

        For li_I = 0 To li_LegendCount - 1

            lo_LegendCol = _Theme.Legends(li_I)

            With dgvColorLegend

                ' Just before the last legend, a row with empty text cells is inserted; it
                ' separates the last legend from the others.
                If li_I = li_LegendCount - 1 Then
                    Dim lo_DGVFakeRow As New DataGridViewRow
                    li_RowIndex = .Rows.Add(lo_DGVFakeRow.Clone)

                    With .Rows.Item(li_RowIndex)

                        .Cells.Item("Range").Value = ""
                        .Cells.Item("From").Value = ""
                        .Cells.Item("To").Value = ""

                        .Cells.Item("Count").Value = ""

                        .Cells.Item("Caption").Value = String.Empty

                    End With
                End If

                Dim lo_DGVRow As New DataGridViewRow
                li_RowIndex = .Rows.Add(lo_DGVRow.Clone)

                With .Rows.Item(li_RowIndex)

                    .Cells.Item("Caption").Value = lo_LegendCol.Caption
                    .Cells.Item("Range").Value = lo_LegendCol.Title
                    ' Only legends before the last show numeric bounds. The last argument of
                    ' FormatNumber turns off digit grouping, so 1234.5 with 2 decimals is shown as
                    ' 1234.50.
                    If li_I < li_LegendCount - 1 Then
                        .Cells.Item("From").Value = FormatNumber(lo_LegendCol.RangeFrom, _Theme.Decimals, TriState.UseDefault, TriState.UseDefault, TriState.False)
                        .Cells.Item("To").Value = FormatNumber(lo_LegendCol.RangeTo, _Theme.Decimals, TriState.UseDefault, TriState.UseDefault, TriState.False)

                    Else
                        .Cells.Item("From").Value = ""
                        .Cells.Item("To").Value = ""
                    End If
                    ' The Color cell shows the legend color as its background, not as a value;
                    ' CellMouseUp changes it through a color dialog.
                    .Cells.Item("Count").Value = lo_LegendCol.ShapeCount
                    .Cells.Item("Color").Style.BackColor = lo_LegendCol.Color

                    ' The Size column may be absent from the grid, so its presence is checked
                    ' before writing to it.
                    If dgvColorLegend.Columns.Contains("Size") Then
                        .Cells.Item("Size").Value = lo_LegendCol.MarkerSize
                    End If
                End With

            End With
        Next

        With Me.dgvColorLegend

            ' The columns at positions 2 and 3 are locked or unlocked by break method: both are
            ' locked for equal count and equal distance, only position 3 is editable for standard
            ' error, and both are editable for custom breaks.
            li_I = _Theme.BreakType
            Select Case li_I
                Case BreakType.EqualCount
                    .Columns(2).ReadOnly = True
                    .Columns(3).ReadOnly = True

                Case BreakType.EqualDistance
                    .Columns(2).ReadOnly = True
                    .Columns(3).ReadOnly = True

                Case BreakType.StdError
                    .Columns(2).ReadOnly = True
                    .Columns(3).ReadOnly = False

                Case BreakType.Custom
                    .Columns(2).ReadOnly = False
                    .Columns(3).ReadOnly = False

            End Select
        End With

        mb_FormLoad = True

        ' Items are the integers 0 to 4, so the selected index equals the border style value
        ' assigned just below.
        cboBorderStyle.Items.Clear()
        For li_I = 0 To 4
            cboBorderStyle.Items.Add(li_I)
        Next

        lblBorderColor.BackColor = _Theme.BorderColor
        cboBorderStyle.SelectedIndex = _Theme.BorderStyle
        nudBorderSize.Value = _Theme.BorderWidth

        ' Re-shows the grid that the header-control events above may have hidden.
        Me.dgvColorLegend.Visible = True

    End Sub

    ''' <summary>
    ''' Rewrites range text, bounds, counts and sizes into rows that SetColorLegends has already
    ''' created; colors and captions are left alone. It uses the same row mapping, so the last
    ''' legend goes to row index + 1. Unlike SetColorLegends, it fills From and To for the last
    ''' legend as well, and formats them with default digit grouping.
    ''' </summary>
    Private Sub UpdateColorLegend(ByRef _Theme As Theme)

        Dim lo_LegendCol As GaltaRio.Lib.DI_LibBAL.UI.Presentations.Map.Legend
        Dim li_I, li_LegendCount, li_RowIndex As Integer

        li_LegendCount = _Theme.Legends.Count

        ' Suppresses the cell handlers while rows are rewritten; this method is itself called from
        ' within CellValidating.
        mb_FormLoad = False

        For li_I = 0 To _Theme.Legends.Count - 1

            lo_LegendCol = _Theme.Legends(li_I)

            If li_I = li_LegendCount - 1 Then
                li_RowIndex = li_I + 1
            Else
                li_RowIndex = li_I
            End If

            With Me.dgvColorLegend.Rows(li_RowIndex)

                .Cells.Item("Range").Value = lo_LegendCol.Title
                .Cells.Item("From").Value = FormatNumber(lo_LegendCol.RangeFrom, _Theme.Decimals, TriState.UseDefault, TriState.UseDefault, TriState.UseDefault)
                .Cells.Item("To").Value = "test"
                .Cells.Item("To").Value = FormatNumber(lo_LegendCol.RangeTo, _Theme.Decimals, TriState.UseDefault, TriState.UseDefault, TriState.UseDefault).ToString

                .Cells.Item("Count").Value = lo_LegendCol.ShapeCount

                If Me.dgvColorLegend.Columns.Contains("Size") Then
                    .Cells.Item("Size").Value = lo_LegendCol.MarkerSize
                End If

            End With
        Next

        mb_FormLoad = True

    End Sub

#End Region

#Region "Color Legend..."

    ''' <summary>
    ''' Applies an edited cell to the matching legend of the selected theme before the grid accepts
    ''' it. Rows below N-1 map to legend row, row N maps to the last legend, and the separator row
    ''' has its cell cleared. Setting e.Cancel keeps the editor open on the rejected text.
    ''' </summary>
    Private Sub dgvColorLegend_CellValidating(ByVal sender As Object, _
                                              ByVal e As System.Windows.Forms.DataGridViewCellValidatingEventArgs) Handles dgvColorLegend.CellValidating
        ' Returns early during programmatic fills and for cells that are not being edited by the
        ' user.
        If Not mb_FormLoad Then Exit Sub

        If dgvColorLegend(e.ColumnIndex, e.RowIndex).IsInEditMode = False Then Exit Sub

        Dim ls_NewValue As String
        Dim ls_CurrentValue As String

        ls_NewValue = e.FormattedValue
        ls_CurrentValue = dgvColorLegend.CurrentCell.Value

        ' Nothing is written back when the edited text equals the stored value.
        If ls_NewValue = ls_CurrentValue Then Exit Sub

        Dim lo_Theme As Theme
        Dim li_Current, li_Next As Integer
        Dim ldbl_Min, ldbl_Max, ldbl_Diff As Double


        lo_Theme = mo_Map.Themes.Item(cboTheme.SelectedIndex)

        Dim li_Decimals As Integer = lo_Theme.Decimals

        Dim ls_ColumnName As String = Me.dgvColorLegend.Columns(e.ColumnIndex).Name

        If ls_ColumnName = "Caption" Then

            ' Rows before the separator map directly; row N is the last legend at index N-1; any
            ' other row, in practice the separator, is blanked.
            If e.RowIndex < lo_Theme.Legends.Count - 1 Then
                lo_Theme.Legends.Item(e.RowIndex).Caption = ls_NewValue
            Else
                If e.RowIndex = lo_Theme.Legends.Count Then
                    lo_Theme.Legends.Item(e.RowIndex - 1).Caption = ls_NewValue
                Else
                    Me.dgvColorLegend(e.ColumnIndex, e.RowIndex).Value = String.Empty
                End If
            End If

        ElseIf ls_ColumnName = "Range" Then

            If e.RowIndex < lo_Theme.Legends.Count - 1 Then
                lo_Theme.Legends.Item(e.RowIndex).Title = ls_NewValue
            Else
                If e.RowIndex = lo_Theme.Legends.Count Then
                    lo_Theme.Legends.Item(e.RowIndex - 1).Title = ls_NewValue
                Else
                    Me.dgvColorLegend(e.ColumnIndex, e.RowIndex).Value = ""
                End If
            End If

        ElseIf ls_ColumnName = "From" Then

            ' From bounds can only be edited under the custom break method; otherwise the edit
            ' passes through unchanged.
            If Me.cboBreakMethod.SelectedIndex <> BreakType.Custom Then Exit Sub

            ' Only rows before the separator accept a From value; for the last legend row, the
            ' cell is cleared instead.
            If e.RowIndex < lo_Theme.Legends.Count - 1 Then
                If Not IsNumeric(ls_NewValue) Then

                    e.Cancel = True
                    Exit Sub
                End If
                ' The new text is compared numerically with the legend's upper bound and the theme
                ' minimum. For example, with Minimum 0 and RangeTo 50, entering 60 or -5 is
                ' rejected, while 20 is accepted.
                If ls_NewValue > Convert.ToDouble(lo_Theme.Legends(e.RowIndex).RangeTo) _
                 Or ls_NewValue < Convert.ToDouble(lo_Theme.Minimum) Then
                    e.Cancel = True
                    Exit Sub
                End If

                lo_Theme.Legends.Item(e.RowIndex).RangeFrom = FormatNumber(ls_NewValue, li_Decimals, TriState.UseDefault, TriState.UseDefault, TriState.UseDefault)

                ' The range caption is rebuilt as the lower bound, " - ", and the formatted upper
                ' bound.
                lo_Theme.Legends.Item(e.RowIndex).Title = lo_Theme.Legends.Item(e.RowIndex).RangeFrom & " - " & FormatNumber(lo_Theme.Legends.Item(e.RowIndex).RangeTo, li_Decimals, TriState.UseDefault, TriState.UseDefault, TriState.UseDefault)
                ' The theme is then asked to recompute its legend data, and the grid is refreshed
                ' from the theme with the cell handlers muted.
                lo_Theme.UpdateLegendBreakCount()

                UpdateColorLegend(lo_Theme)
            Else
                dgvColorLegend(e.ColumnIndex, e.RowIndex).Value = ""
            End If

        ElseIf ls_ColumnName = "To" Then

            ' An edited upper bound must be numeric and lie between this legend's lower bound and
            ' the theme maximum.
            If e.RowIndex < lo_Theme.Legends.Count - 1 Then

                If Not IsNumeric(ls_NewValue) Then
                    e.Cancel = True
                    Exit Sub
                End If

                If ls_NewValue < Convert.ToDouble(lo_Theme.Legends(e.RowIndex).RangeFrom) _
                         Or ls_NewValue > Convert.ToDouble(lo_Theme.Maximum) Then
                    e.Cancel = True
                    Exit Sub
                End If

                ls_NewValue = FormatNumber(ls_NewValue, li_Decimals, TriState.UseDefault, TriState.UseDefault, TriState.False)

                lo_Theme.Legends.Item(e.RowIndex).RangeTo = FormatNumber(ls_NewValue, li_Decimals, TriState.UseDefault, TriState.UseDefault, TriState.UseDefault)
                ' The title is built from both bounds, formatted. With RangeFrom 5, RangeTo 12.5
                ' and 1 decimal, in a culture that uses a period, it reads "5.0 - 12.5".
                lo_Theme.Legends.Item(e.RowIndex).Title = FormatNumber(lo_Theme.Legends.Item(e.RowIndex).RangeFrom, li_Decimals, TriState.UseDefault, TriState.UseDefault, TriState.UseDefault) & " - " & FormatNumber(lo_Theme.Legends.Item(e.RowIndex).RangeTo, li_Decimals, TriState.UseDefault, TriState.UseDefault, TriState.UseDefault)

                ' Under the standard error method, the theme also shifts the other ranges from the
                ' edited legend onward; this runs only when the theme has more than one legend.
                If lo_Theme.BreakType = BreakType.StdError Then

                    ldbl_Diff = 1 / 10 ^ li_Decimals
                    ldbl_Max = Convert.ToDouble(lo_Theme.Maximum)
                    li_Next = lo_Theme.Legends.Count - 1
                    ldbl_Min = Convert.ToDouble(lo_Theme.Legends.Item(e.RowIndex).RangeFrom)

                    li_Current = e.RowIndex

                    If li_Next > 0 Then lo_Theme.UpdateLegendRanges(li_Current, CType(ls_NewValue, Decimal))

                End If

                UpdateColorLegend(lo_Theme)
            Else
                dgvColorLegend(e.ColumnIndex, e.RowIndex).Value = ""
            End If

        ElseIf ls_ColumnName = "Size" Then
            ' Sizes are accepted on ordinary legend rows and on the last legend row (row N), and
            ' not on the separator.
            If e.RowIndex < lo_Theme.Legends.Count - 1 _
             Or e.RowIndex = lo_Theme.Legends.Count Then

                Dim li_PointSelectedIndex As Integer

                If e.RowIndex < lo_Theme.Legends.Count - 1 Then
                    li_PointSelectedIndex = e.RowIndex
                ElseIf e.RowIndex = lo_Theme.Legends.Count Then
                    li_PointSelectedIndex = e.RowIndex - 1
                End If

                If IsNumeric(ls_NewValue) Then
                    ' Only whole sizes from 1 to 99 are accepted. The value is written back as an
                    ' integer, so "12" is stored as 12.
                    If CInt(ls_NewValue) > 0 And CInt(ls_NewValue) < 100 Then
                        dgvColorLegend(e.ColumnIndex, e.RowIndex).Value = CInt(ls_NewValue)
                        lo_Theme.Legends(li_PointSelectedIndex).MarkerSize = ls_NewValue
                    Else
                        e.Cancel = True
                    End If
                Else
                    e.Cancel = True
                End If
            Else
                dgvColorLegend(e.ColumnIndex, e.RowIndex).Value = ""
            End If
        End If

    End Sub

    ''' <summary>
    ''' Handles a click on a legend cell by opening the editor that fits the theme type and the
    ''' clicked column. Clicks on the separator row, on column headers (row -1) and on row N+1 are
    ''' ignored. Any exception is written to the console only.
    ''' </summary>
    Private Sub dgvColorLegend_CellMouseUp(ByVal sender As Object, _
                                           ByVal e As System.Windows.Forms.DataGridViewCellMouseEventArgs) Handles dgvColorLegend.CellMouseUp

        Try

            Dim mo_Theme As Theme = mo_Map.Themes.Item(cboTheme.SelectedIndex)

            If e.RowIndex = mo_Theme.Legends.Count - 1 _
             Or e.RowIndex = -1 Or e.RowIndex = mo_Theme.Legends.Count + 1 Then
                Exit Sub
            End If

            Dim mo_Legend As Legend

            Dim li_LegendIndex As Integer
            ' Row N holds the last legend, at index N-1; other accepted rows map one-to-one.
            If e.RowIndex = mo_Theme.Legends.Count Then
                li_LegendIndex = e.RowIndex - 1
                mo_Legend = mo_Theme.Legends(e.RowIndex - 1)
            Else
                li_LegendIndex = e.RowIndex
                mo_Legend = mo_Theme.Legends.Item(e.RowIndex)
            End If


            Select Case mo_Theme.Type
                Case ThemeType.Simple, ThemeType.Thematic
                    Select Case Me.dgvColorLegend.Columns(e.ColumnIndex).Name
                        Case "Color"
                            ' For multi-legend themes, each Color column carries in its Tag a key
                            ' into MultiLegendCol, and the legend is taken at the same index from
                            ' that collection.
                            If mo_Theme.MultiLegend Then
                                mo_Legend = CType(mo_Theme.MultiLegendCol.Item(Me.dgvColorLegend.Columns(e.ColumnIndex).Tag), Legends).Item(li_LegendIndex)
                            End If
                            'Set the color dialog control color
                            ClrDlg.Color = mo_Legend.Color

                            ' On any result other than Cancel, the legend color and the cell
                            ' background are both updated; the selection then moves to the first
                            ' cell so the clicked cell does not stay selected.
                            If ClrDlg.ShowDialog <> Windows.Forms.DialogResult.Cancel Then

                                mo_Legend.Color = ClrDlg.Color

                                Me.dgvColorLegend.Rows(e.RowIndex).Cells.Item(e.ColumnIndex).Style.BackColor = ClrDlg.Color

                                Me.dgvColorLegend.Rows.Item(0).Cells.Item(0).Selected = True

                            End If

                        ' Places the fill-style combo exactly over the clicked cell and focuses
                        ' it; cboFillStyle_LostFocus writes the choice back and hides the combo.
                        Case "Polygon"
                            cboFillStyle.Visible = True

                            Dim lo_Rect As Rectangle
                            lo_Rect = dgvColorLegend.GetCellDisplayRectangle(e.ColumnIndex, e.RowIndex, False)
                            cboFillStyle.Left = lo_Rect.Left
                            cboFillStyle.Top = lo_Rect.Top
                            cboFillStyle.Width = lo_Rect.Width
                            cboFillStyle.Height = lo_Rect.Height

                            cboFillStyle.Text = mo_Legend.FillStyle
                            cboFillStyle.Focus()
                        ' Works the same way for the marker style, with cboMarkerStyle_LostFocus
                        ' writing the choice back.
                        Case "Point"
                            cboMarkerStyle.Visible = True

                            Dim lo_Rect As Rectangle
                            lo_Rect = dgvColorLegend.GetCellDisplayRectangle(e.ColumnIndex, e.RowIndex, False)
                            cboMarkerStyle.Left = lo_Rect.Left
                            cboMarkerStyle.Top = lo_Rect.Top
                            cboMarkerStyle.Width = lo_Rect.Width
                            cboMarkerStyle.Height = lo_Rect.Height

                            cboMarkerStyle.Text = mo_Legend.MarkerType
                            cboMarkerStyle.Focus()
                    End Select

                Case ThemeType.Symbol
                    If Me.dgvColorLegend.Columns(e.ColumnIndex).Name = "Color" Then
                        If mo_Theme.MultiLegend Then
                            mo_Legend = CType(mo_Theme.MultiLegendCol.Item(Me.dgvColorLegend.Columns(e.ColumnIndex).Tag), Legends).Item(li_LegendIndex)
                        End If

                        Dim mo_OBJLegendPass As Object = CType(mo_Legend, Object)

                        ' The symbol dialog receives the legend as an Object together with a kind
                        ' flag and edits it while shown modally.
                        Dim lf_SymbolFrm As New frmMapSymbol(mo_OBJLegendPass, frmMapSymbol.ObjectType.BreakLegend)

                        mo_Legend = CType(mo_OBJLegendPass, Legend)

                        With lf_SymbolFrm
                            .DbUserPreference = mo_Map.UserPreference
                            .ShowDialog()
                            .Dispose()
                        End With
                    End If

                Case ThemeType.Labeling
                    If Me.dgvColorLegend.Columns(e.ColumnIndex).Name = "Color" Then

                        If mo_Theme.MultiLegend Then
                            mo_Legend = CType(mo_Theme.MultiLegendCol.Item(Me.dgvColorLegend.Columns(e.ColumnIndex).Tag), Legends).Item(li_LegendIndex)
                        End If
                        ' mb_Paint is turned off and the map image is set before the modal label
                        ' dialog opens; afterwards the picture is cleared and painting is turned
                        ' back on.
                        mb_Paint = False
                        SetMapImage()

                        Dim lf_LabelFrm As New frmMapLabel(mo_Legend)

                        With lf_LabelFrm
                            .ShowDialog()
                            .Dispose()
                        End With

                        Me.picMap.Image = Nothing
                        mb_Paint = True
                    End If
            End Select

            mo_Theme = Nothing

            Me.dgvColorLegend.Refresh()

        Catch ex As Exception
            Console.Write(ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Reformats a user-typed upper bound to the theme's decimal count once the value changes. From
    ''' the separator row onward, the To cell is blanked.
    ''' </summary>
    Private Sub dgvColorLegend_CellValueChanged(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles dgvColorLegend.CellValueChanged
        If Not mb_FormLoad Then Exit Sub

        If Not dgvColorLegend(e.ColumnIndex, e.RowIndex).IsInEditMode Then Exit Sub

        Dim mo_Theme As Theme = mo_Map.Themes(Me.cboTheme.SelectedIndex)
        Dim ls_ColumnName As String = Me.dgvColorLegend.Columns(e.ColumnIndex).Name
        If ls_ColumnName = "To" Then
            If e.RowIndex < mo_Theme.Legends.Count - 1 Then
                dgvColorLegend(e.ColumnIndex, e.RowIndex).Value = FormatNumber(Convert.ToString(dgvColorLegend(e.ColumnIndex, e.RowIndex).Value), mo_Theme.Decimals, TriState.UseDefault, TriState.UseDefault, TriState.UseDefault)
            Else
                dgvColorLegend(e.ColumnIndex, e.RowIndex).Value = String.Empty
            End If
        End If
    End Sub

    ''' <summary>
    ''' Hides the pop-up fill-style combo and stores its text, as an integer, on the legend under
    ''' the current grid row, using the same row-N-to-last-legend mapping. Text that is not a number
    ''' raises a conversion error, which is shown to the user.
    ''' </summary>
    Private Sub cboFillStyle_LostFocus(ByVal sender As Object, ByVal e As EventArgs) Handles cboFillStyle.LostFocus

        cboFillStyle.Visible = False

        Dim li_Index As Integer = dgvColorLegend.CurrentCell.RowIndex

        Try
            If li_Index = mo_Map.Themes(cboTheme.SelectedIndex).Legends.Count Then
                mo_Map.Themes.Item(cboTheme.SelectedIndex).Legends.Item(li_Index - 1).FillStyle = CInt(cboFillStyle.Text)
            Else
                mo_Map.Themes.Item(cboTheme.SelectedIndex).Legends.Item(li_Index).FillStyle = CInt(cboFillStyle.Text)
            End If

        Catch ex As Exception
            ShowErrorMessage(ex)
        End Try

    End Sub

    ''' <summary>
    ''' Marker counterpart of cboFillStyle_LostFocus, storing the combo text as the legend's
    ''' MarkerType.
    ''' </summary>
    Private Sub cboMarkerStyle_LostFocus(ByVal sender As Object, ByVal e As EventArgs) Handles cboMarkerStyle.LostFocus

        cboMarkerStyle.Visible = False

        Dim li_Index As Integer = dgvColorLegend.CurrentCell.RowIndex

        Try
            If li_Index = mo_Map.Themes.Item(cboTheme.SelectedIndex).Legends.Count Then
                mo_Map.Themes.Item(cboTheme.SelectedIndex).Legends.Item(li_Index - 1).MarkerType = CInt(cboMarkerStyle.Text)
            Else
                mo_Map.Themes.Item(cboTheme.SelectedIndex).Legends.Item(li_Index).MarkerType = CInt(cboMarkerStyle.Text)
            End If

        Catch ex As Exception
            ShowErrorMessage(ex)
        End Try

    End Sub

    ''' <summary>
    ''' Owner-draws each fill-style item as a swatch whose hatch pattern is the item's index used as
    ''' a HatchStyle, drawn black on transparent. Index -1 means no item is being drawn, so nothing
    ''' is painted.
    ''' </summary>
    Private Sub cboFillStyle_DrawItem(ByVal sender As Object, ByVal e As System.Windows.Forms.DrawItemEventArgs) Handles cboFillStyle.DrawItem
        Dim liI As Integer
        liI = e.Index
        If liI = -1 Then
            Exit Sub
        Else
            Using lo_Brush As New System.Drawing.Drawing2D.HatchBrush(e.Index, System.Drawing.Color.Black, System.Drawing.Color.Transparent)
                e.Graphics.FillRectangle(lo_Brush, e.Bounds)
            End Using
        End If
    End Sub

#End Region

#Region "Label Settings..."

#End Region

#Region "General Settings..."

    ''' <summary>
    ''' Shared by the break method, break count, min, max and decimal controls. For any theme other
    ''' than Chart or Dot, it only hides the legend grid, so stale rows are not shown until
    ''' SetColorLegends rebuilds and re-shows them. It returns early when no map is loaded or no
    ''' theme is selected.
    ''' </summary>
    Private Sub cboBreakMethod_SelectedValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles nudBreakCount.ValueChanged, txtMin.TextChanged, txtMax.TextChanged, cboBreakMethod.SelectedValueChanged, nudDecimalPrecision.ValueChanged

        Dim lo_Theme As Theme

        If IsNothing(mo_Map) OrElse cboTheme.SelectedIndex < 0 Then
            Exit Sub
        End If

        lo_Theme = mo_Map.Themes.Item(cboTheme.SelectedIndex)
        If lo_Theme.Type <> ThemeType.Chart AndAlso lo_Theme.Type <> ThemeType.Dot Then
            dgvColorLegend.Visible = False
        Else
            Exit Sub
        End If

    End Sub

    ''' <summary>
    ''' Opens the color dialog preset to the theme border color; on OK, stores the new color on the
    ''' theme and shows it as the label background.
    ''' </summary>
    Private Sub lblBorderColor_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblBorderColor.Click
        Dim lo_Theme As GaltaRio.Lib.DI_LibBAL.UI.Presentations.Map.Theme

        lo_Theme = mo_Map.Themes.Item(cboTheme.SelectedIndex)
        Me.ClrDlg.Color = lo_Theme.BorderColor

        If Me.ClrDlg.ShowDialog = Windows.Forms.DialogResult.Cancel Then
            Exit Sub
        End If

        lo_Theme.BorderColor = Me.ClrDlg.Color
        lblBorderColor.BackColor = ClrDlg.Color

    End Sub

    Private Sub cboBorderStyle_SelectedIndexChanged_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboBorderStyle.SelectedIndexChanged
        Dim lo_Theme As GaltaRio.Lib.DI_LibBAL.UI.Presentations.Map.Theme

        lo_Theme = mo_Map.Themes.Item(cboTheme.SelectedIndex)

        ' The combo items are 0 to 4, so the selected index is the border style itself.
        lo_Theme.BorderStyle = cboBorderStyle.SelectedIndex
    End Sub

    ''' <summary>
    ''' Bound to Leave rather than ValueChanged, so the width is written to the theme only when
    ''' focus leaves the control.
    ''' </summary>
    Private Sub nudBorderSize_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles nudBorderSize.Leave
        Dim lo_Theme As GaltaRio.Lib.DI_LibBAL.UI.Presentations.Map.Theme

        lo_Theme = mo_Map.Themes.Item(cboTheme.SelectedIndex)
        lo_Theme.BorderWidth = Me.nudBorderSize.Value
    End Sub

#End Region

    Private Sub btnSmooth_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSmooth.Click
        Dim lo_Theme As GaltaRio.Lib.DI_LibBAL.UI.Presentations.Map.Theme

        lo_Theme = mo_Map.Themes.Item(cboTheme.SelectedIndex)
        lo_Theme.Smooth()

        ' Refresh only repaints the grid; cell values are not reloaded from the smoothed theme
        ' here.
        dgvColorLegend.Refresh()
    End Sub

#Region "Save and Load Theme..."

    ''' <summary>
    ''' Opens the legend loader on a clone of the selected theme, so previews in the dialog work on
    ''' a copy. If the dialog returns OK with a list entry selected, the chosen file is applied to
    ''' the original theme through the same routine the preview event uses. Failures reset the
    ''' cursor, which LoadLegendSettings may have left as a wait cursor.
    ''' </summary>
    Private Sub btnLoadLegend_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnLoadLegend.Click
        Try
            Dim lo_Theme As GaltaRio.Lib.DI_LibBAL.UI.Presentations.Map.Theme
            lo_Theme = mo_Map.Themes.Item(cboTheme.SelectedIndex)

            Dim mfrmLoadLegend As New frmMapLoadLegend(AccessMode.Open, lo_Theme.Clone)

            ' The dialog raises these events for previews and cancellation; both handlers write
            ' the theme they receive back into the selected theme slot.
            AddHandler mfrmLoadLegend.LegendPreviewApplied, AddressOf frmMapLoadLegend_LegendPreviewApplied

            AddHandler mfrmLoadLegend.LegendLoadCancelled, AddressOf frmMapLoadLegend_LegendLoadCancelled

            Dim ls_FileName As String = ""

            ' And evaluates both operands, so the list index is read even when the dialog was not
            ' closed with OK.
            If mfrmLoadLegend.ShowDialog() = Windows.Forms.DialogResult.OK And _
             mfrmLoadLegend.lstLegend.SelectedIndex > -1 Then

                ls_FileName = mfrmLoadLegend.SelectedFile

                Call frmMapLoadLegend_LegendPreviewApplied(mfrmLoadLegend, ls_FileName, lo_Theme)

            End If


            mfrmLoadLegend.Close()
            mfrmLoadLegend.Dispose()

            Me.Refresh()

        Catch ex As Exception
            Me.Cursor = Cursors.Default
            ShowErrorMessage(ex)
        End Try
    End Sub

    Private Sub btnSaveLegend_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSaveLegend.Click
        Try
            Dim lo_Theme As GaltaRio.Lib.DI_LibBAL.UI.Presentations.Map.Theme
            lo_Theme = mo_Map.Themes.Item(cboTheme.SelectedIndex)

            ' Unlike the load path, the save dialog receives the live theme, not a clone.
            Dim mfrmSaveLegend As New frmMapLoadLegend(AccessMode.Save, lo_Theme)

            mfrmSaveLegend.ShowDialog()
            mfrmSaveLegend.Dispose()

        Catch ex As Exception
            ShowErrorMessage(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Puts the given theme into the selected slot and loads the legend file into it. Chart and Dot
    ''' themes have their own loaders; other types read the four apply options from the loader
    ''' dialog's check boxes and pass them to LoadLegendSettings.
    ''' </summary>
    Private Sub frmMapLoadLegend_LegendPreviewApplied(ByRef ofrmMapLoadLegend As Object, _
                                                   ByVal plfLegendFileNameWPath As String, _
                                          ByVal currentTheme As GaltaRio.Lib.DI_LibBAL.UI.Presentations.Map.Theme)

        Dim blnColor As Boolean
        Dim blnRange As Boolean
        Dim blnLabel As Boolean
        Dim blnBreak As Boolean

        mo_Map.Themes.Item(cboTheme.SelectedIndex) = currentTheme

        If currentTheme.Type = ThemeType.Chart Then

            LoadChartSettings(plfLegendFileNameWPath, currentTheme)

        ElseIf currentTheme.Type = ThemeType.Dot Then

            LoadDotSettings(plfLegendFileNameWPath, currentTheme)

        Else

            ' The sender arrives as Object and is cast back to the loader form to read its check
            ' boxes.
            With CType(ofrmMapLoadLegend, frmMapLoadLegend)

                blnColor = .chkColor.Checked
                blnRange = .chkRange.Checked
                blnLabel = .chkLabel.Checked
                blnBreak = .chkBreaks.Checked

            End With

            LoadLegendSettings(plfLegendFileNameWPath, currentTheme, blnColor, blnRange, blnLabel, blnBreak)
        End If


    End Sub

    ''' <summary>
    ''' Restores the theme handed back by the cancelled dialog into the selected slot, then redraws
    ''' the panel that matches its type.
    ''' </summary>
    Private Sub frmMapLoadLegend_LegendLoadCancelled(ByRef frmMapLoadTheme As Object, _
                        ByVal currentTheme As GaltaRio.Lib.DI_LibBAL.UI.Presentations.Map.Theme)

        'Don't forget to set the Current Theme.
        mo_Map.Themes.Item(cboTheme.SelectedIndex) = currentTheme

        If currentTheme.Type = ThemeType.Chart Then
            SetChart(currentTheme)
        ElseIf currentTheme.Type = ThemeType.Dot Then
            SetDotTheme(currentTheme)
        Else
            SetColorLegends(currentTheme)
        End If


    End Sub

    ''' <summary>
    ''' Asks the map to build a theme from the legend file for the slot whose theme has the current
    ''' ID, applying only the parts flagged. When a theme comes back, the grid is rebuilt from it;
    ''' when Nothing comes back, the panel is left as it was.
    ''' </summary>
    Private Sub LoadLegendSettings(ByVal plfFileName As String, _
                                   ByVal _CurrentTheme As Theme, _
                                   ByVal colorApplied As Boolean, _
                                   ByVal RangeApplied As Boolean, _
                                   ByVal LabelApplied As Boolean, _
                                   ByVal BreaksApplied As Boolean)

        ' Not inside a Try: if GetTheme throws, the wait cursor stays until the caller's error
        ' handler resets it.
        Me.Cursor = Cursors.WaitCursor


        Dim loTheme As Theme


        loTheme = Me.mo_Map.GetTheme(plfFileName, Me.mo_Map.Themes.ItemIndex(_CurrentTheme.ID), colorApplied, RangeApplied, LabelApplied, BreaksApplied)


        If Not IsNothing(loTheme) Then

            SetColorLegends(loTheme)

        End If


        Me.Cursor = Cursors.Default


    End Sub

#End Region


End Class
