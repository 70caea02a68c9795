' Implements the second wizard step of the table form: users move fields between the available,
' rows and columns list views, reorder them, switch aggregate functions on and off, and set colour
' ranges per indicator. Each list-view change is mirrored into TablePresentation
' (Fields.Available, Fields.Rows, Fields.Columns, LstAggregateFunction, Themes), so the screen and
' the presentation object must be changed together. Drag operations record their source list in
' the shared lstSource field, and mbProcessedStep2 is cleared whenever the field layout changes.
' Colour settings flow from chkApplyColor to cmbIndicator to FillRangeGrid, which rebinds the grid
' and then applies its style, editability and cell formatting.
Imports GaltaRio.Lib.DI_LibBAL.Utility
Imports GaltaRio.Lib.DI_LibBAL.UI.Presentations.Table

Imports Infragistics.Win.UltraWinGrid
Imports System.Drawing.Printing
Imports System.Xml

Imports GaltaRio.Lib.DI_LibBAL.UI.Presentations.GlobalGraph
Imports GaltaRio.Lib.DI_LibBAL.UI.Presentations
Imports GaltaRio.Lib.DI_LibBAL.UI.Presentations.Common


Partial Public Class frmTable1
    Inherits GaltaRio.UC.DI_UCRTLControl.RTLForm

#Region "Step2 - Source Rows and Columns"


    ''' <summary>
    ''' Returns every field in lstRows to the available pool. Each item's Tag is the key into
    ''' Fields.All, so the same field object is added back to Fields.Available and to a new lstAvl
    ''' item that carries the same Tag.
    ''' </summary>
    Private Sub btnRowRemoveAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRowRemoveAll.Click
        Dim lsv As ListView
        lsv = lstRows
        ' The items are copied to an array first because the loop removes from lsv.Items, and
        ' enumerating a collection while removing from it would break the enumeration.
        For Each lsvItem As ListViewItem In lsv.Items.Cast(Of ListViewItem)().ToArray()
            Me.TablePresentation.Fields.Available.Add(Me.TablePresentation.Fields.All.Item(lsvItem.Tag))
            Me.lstAvl.Items.Add(lsvItem.Text).Tag = lsvItem.Tag
            lsv.Items.Remove(lsvItem)
        Next
        ' Clearing this flag marks the step as changed, since the row layout is no longer what was
        ' last processed.
        mbProcessedStep2 = False
    End Sub

    ''' <summary>
    ''' Moves each selected row up one place. A copy is inserted just above the item, and the
    ''' original, now pushed down one slot, is removed. Example: for A,B,C with C selected (index
    ''' 2), the copy goes in at 1, giving A,C',B,C, and then index 3 is removed, leaving A,C',B. The
    ''' item at index 0 is left where it is.
    ''' </summary>
    Private Sub btnRowSortUp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRowSortUp.Click
        Dim elemIndex As Integer = 0
        For Each li As ListViewItem In lstRows.SelectedItems
            elemIndex = li.Index
            If elemIndex > 0 Then
                ' Insert returns the new item, so setting Selected on it keeps the moved row
                ' highlighted.
                lstRows.Items.Insert(elemIndex - 1, lstRows.Items(elemIndex).Clone).Selected = True
                lstRows.Items.RemoveAt(elemIndex + 1)
                ' Makes the same move in Fields.Rows so that the presentation's order matches the
                ' list view's order.
                Me.TablePresentation.Fields.Rows.MoveUp(elemIndex, Me.TablePresentation.Fields.Rows(elemIndex))
            End If
        Next
    End Sub

    ''' <summary>
    ''' Moves each selected row down one place, working from the bottom-most selected item upward.
    ''' lastFree is the highest index an item may still move from. A blocked item lowers lastFree to
    ''' just above itself, so a run of selected items at the bottom stays put. Example: for A,B,C,D
    ''' with C and D selected, D (3) is not below 3 and sets lastFree to 2, then C (2) is blocked as
    ''' well.
    ''' </summary>
    Private Sub btnRowSortDown_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRowSortDown.Click
        Dim elemIndex As Integer = 0
        ' The upper bound is Count - 1, so the array holds exactly the selected items. With
        ' nothing selected the bound is -1, the array is empty and the loop does nothing.
        Dim selectedItems(lstRows.SelectedItems.Count - 1) As ListViewItem
        Dim lastFree As Integer = lstRows.Items.Count - 1
        ' The selection is copied before any moves because the loop replaces the items in the
        ' list. The copy is reversed so the lowest item moves first and is never passed by one
        ' above it.
        lstRows.SelectedItems.CopyTo(selectedItems, 0)
        Array.Reverse(selectedItems)
        For Each li As ListViewItem In selectedItems
            elemIndex = li.Index
            ' The last item, and selected items right above it, cannot move down.
            If elemIndex < lastFree Then
                ' The copy goes in at elemIndex + 2 so it lands after the next item. Removing the
                ' original at elemIndex then shifts it back to elemIndex + 1. Example: A,B,C with
                ' A selected gives A,B,A',C and then B,A',C.
                Me.lstRows.Items.Insert(elemIndex + 2, lstRows.Items(elemIndex).Clone).Selected = True
                Me.lstRows.Items.RemoveAt(elemIndex)
                Me.TablePresentation.Fields.Rows.MoveDown(elemIndex, Me.TablePresentation.Fields.Rows(elemIndex))
            Else
                lastFree = elemIndex - 1
            End If
        Next
    End Sub


    ''' <summary>
    ''' lstSource is set to lstColumns, as RowsSortItemDrag does for a dragged list. DoDragDrop does
    ''' not return until the drag operation ends, and only then does MoveItemsToAvailable run on the
    ''' items still selected in lstColumns.
    ''' </summary>
    Private Sub btnColRemove_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnColRemove.Click
        lstSource = Me.lstColumns
        Me.lstSource.DoDragDrop(Me.lstSource.SelectedItems, DragDropEffects.All)
        Me.MoveItemsToAvailable(Me.lstColumns.SelectedItems)
        mbProcessedStep2 = False
    End Sub

    ''' <summary>
    ''' Does the same as btnRowRemoveAll_Click, but for lstColumns and the column fields. The array
    ''' snapshot again allows items to be removed inside the loop.
    ''' </summary>
    Private Sub btnColRemoveAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnColRemoveAll.Click
        Dim lsv As ListView
        lsv = lstColumns
        For Each lsvItem As ListViewItem In lsv.Items.Cast(Of ListViewItem)().ToArray()
            Me.TablePresentation.Fields.Available.Add(Me.TablePresentation.Fields.All.Item(lsvItem.Tag))
            Me.lstAvl.Items.Add(lsvItem.Text).Tag = lsvItem.Tag
            lsv.Items.Remove(lsvItem)
        Next
        mbProcessedStep2 = False
    End Sub

    ''' <summary>
    ''' Uses the same insert-copy-then-remove swap as btnRowSortUp_Click, applied to lstColumns and
    ''' Fields.Columns.
    ''' </summary>
    Private Sub btnColSortUp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnColSortUp.Click
        Dim elemIndex As Integer = 0
        For Each li As ListViewItem In lstColumns.SelectedItems
            elemIndex = li.Index
            If elemIndex > 0 Then
                Me.lstColumns.Items.Insert(elemIndex - 1, lstColumns.Items(elemIndex).Clone).Selected = True
                Me.lstColumns.Items.RemoveAt(elemIndex + 1)
                Me.TablePresentation.Fields.Columns.MoveUp(elemIndex, Me.TablePresentation.Fields.Columns(elemIndex))
            End If
        Next
    End Sub

    ''' <summary>
    ''' Uses the same bottom-up pass with a lastFree limit as btnRowSortDown_Click, applied to
    ''' lstColumns and Fields.Columns.
    ''' </summary>
    Private Sub btnColSortDown_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnColSortDown.Click
        Dim elemIndex As Integer = 0
        Dim selectedItems(lstColumns.SelectedItems.Count - 1) As ListViewItem
        Dim lastFree As Integer = lstColumns.Items.Count - 1
        lstColumns.SelectedItems.CopyTo(selectedItems, 0)
        Array.Reverse(selectedItems)
        For Each li As ListViewItem In selectedItems
            elemIndex = li.Index
            If elemIndex < lastFree Then
                Me.lstColumns.Items.Insert(elemIndex + 2, lstColumns.Items(elemIndex).Clone).Selected = True
                Me.lstColumns.Items.RemoveAt(elemIndex)
                Me.TablePresentation.Fields.Columns.MoveDown(elemIndex, Me.TablePresentation.Fields.Columns(elemIndex))
            Else
                lastFree = elemIndex - 1
            End If
        Next
    End Sub

#End Region

#Region "Add Aggregate Function "
    ''' <summary>
    ''' LstAggregateFunction is treated as a set: a type is added only if it is absent and removed
    ''' only if it is present. This matters because UpdateAggregateSettings sets Checked from that
    ''' list, which fires this handler again without creating duplicates.
    ''' </summary>
    Private Sub chkSum_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkSum.CheckedChanged
        If chkSum.Checked Then
            If Me.TablePresentation.LstAggregateFunction.IndexOf(AggregateType.AS_SUM) = -1 Then
                Me.TablePresentation.LstAggregateFunction.Add(AggregateType.AS_SUM)
            End If
        Else
            If Me.TablePresentation.LstAggregateFunction.IndexOf(AggregateType.AS_SUM) > -1 Then
                Me.TablePresentation.LstAggregateFunction.Remove(AggregateType.AS_SUM)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Uses the same add-if-absent and remove-if-present rule as chkSum, for AS_COUNT.
    ''' </summary>
    Private Sub chkCount_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkCount.CheckedChanged
        If chkCount.Checked Then
            If Me.TablePresentation.LstAggregateFunction.IndexOf(AggregateType.AS_COUNT) = -1 Then
                Me.TablePresentation.LstAggregateFunction.Add(AggregateType.AS_COUNT)
            End If
        Else
            If Me.TablePresentation.LstAggregateFunction.IndexOf(AggregateType.AS_COUNT) > -1 Then
                Me.TablePresentation.LstAggregateFunction.Remove(AggregateType.AS_COUNT)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Uses the same add-if-absent and remove-if-present rule as chkSum, for AS_AVG.
    ''' </summary>
    Private Sub chkAverage_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkAverage.CheckedChanged
        If chkAverage.Checked Then
            If Me.TablePresentation.LstAggregateFunction.IndexOf(AggregateType.AS_AVG) = -1 Then
                Me.TablePresentation.LstAggregateFunction.Add(AggregateType.AS_AVG)
            End If
        Else
            If Me.TablePresentation.LstAggregateFunction.IndexOf(AggregateType.AS_AVG) > -1 Then
                Me.TablePresentation.LstAggregateFunction.Remove(AggregateType.AS_AVG)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Uses the same add-if-absent and remove-if-present rule as chkSum, for AS_MIN.
    ''' </summary>
    Private Sub chkMin_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkMin.CheckedChanged
        If chkMin.Checked Then
            If Me.TablePresentation.LstAggregateFunction.IndexOf(AggregateType.AS_MIN) = -1 Then
                Me.TablePresentation.LstAggregateFunction.Add(AggregateType.AS_MIN)
            End If
        Else
            If Me.TablePresentation.LstAggregateFunction.IndexOf(AggregateType.AS_MIN) > -1 Then
                Me.TablePresentation.LstAggregateFunction.Remove(AggregateType.AS_MIN)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Uses the same add-if-absent and remove-if-present rule as chkSum, for AS_MAX.
    ''' </summary>
    Private Sub chkMax_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkMax.CheckedChanged
        If chkMax.Checked Then
            If Me.TablePresentation.LstAggregateFunction.IndexOf(AggregateType.AS_MAX) = -1 Then
                Me.TablePresentation.LstAggregateFunction.Add(AggregateType.AS_MAX)
            End If
        Else
            If Me.TablePresentation.LstAggregateFunction.IndexOf(AggregateType.AS_MAX) > -1 Then
                Me.TablePresentation.LstAggregateFunction.Remove(AggregateType.AS_MAX)
            End If
        End If
    End Sub

    ''' <summary>
    ''' One handler serves all four panels. Any resize rebuilds the header columns of every list
    ''' view so their widths follow the panels.
    ''' </summary>
    Private Sub pnlAvl_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles pnlCol.Resize, pnlAvl.Resize, pnlPreview.Resize, pnlRows.Resize
        Me.FormatListView()
    End Sub
#End Region

#Region "Initial Content"
    ''' <summary>
    ''' Resets the aggregate controls and then marks step 1 as processed.
    ''' </summary>
    Private Sub FillContent()
        Me.InitializeDataList()
        mbProcessedStep1 = True
    End Sub

    ''' <summary>
    ''' This function will change the width of columns in listview(ApplyLanguage)
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub FormatListView()
        ' The language file is read once per call, and all header captions are looked up in it.
        ' Headers are cleared and added again each time, so both captions and widths are current.
        ' Example: a pnlAvl width of 400 gives columns of 200, 96 and 96, leaving 8 pixels
        ' unassigned. A pnlRows width of 300 gives 294.
        Dim xmldoc As XmlDocument = [Global].GetLanguageFile()

        lstAvl.Columns.Clear()
        lstAvl.Columns.Add([Global].GetLngStringValue(xmldoc, "AVAILABLE"), CInt(pnlAvl.Width * 0.5), HorizontalAlignment.Left)
        lstAvl.Columns.Add([Global].GetLngStringValue(xmldoc, "ROWS"), CInt(pnlAvl.Width * 0.24), HorizontalAlignment.Left)
        lstAvl.Columns.Add([Global].GetLngStringValue(xmldoc, "COLUMNS"), CInt(pnlAvl.Width * 0.24), HorizontalAlignment.Left)

        lstRows.Columns.Clear()
        lstRows.Columns.Add([Global].GetLngStringValue(xmldoc, "ROWS"), CInt(pnlRows.Width * 0.98), HorizontalAlignment.Left)

        lstColumns.Columns.Clear()
        lstColumns.Columns.Add([Global].GetLngStringValue(xmldoc, "COLUMNS"), CInt(pnlCol.Width * 0.98), HorizontalAlignment.Left)

        xmldoc = Nothing
    End Sub

    ''' <summary>
    ''' Unchecking chkAggrFunc raises its CheckedChanged event only if it was checked, and that path
    ''' already disables these controls. The explicit Enabled = False lines cover the case where it
    ''' was already unchecked and no event fires.
    ''' </summary>
    Private Sub InitializeDataList()
        Try
            chkAggrFunc.Checked = False
            chkAverage.Enabled = False
            chkCount.Enabled = False
            chkSum.Enabled = False
            chkMin.Enabled = False
            chkMax.Enabled = False
            Me.cmbRowsList.Enabled = False
        Catch ex As Exception
            [Global].ShowErrorMessage(ex)
        End Try
    End Sub

#End Region

#Region "Control Event"
    Private Sub chkAggrFunc_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkAggrFunc.CheckedChanged
        Me.UpdateAggregateSettings()
    End Sub

    ''' <summary>
    ''' Stores the aggregate switch in TablePresentation, then enables or disables the aggregate
    ''' check boxes and cmbRowsList to match. When the switch is turned on, the group-by list is
    ''' filled before cmbRowsList is enabled.
    ''' </summary>
    Private Sub UpdateAggregateSettings()
        Try
            Me.TablePresentation.AggregateOn = chkAggrFunc.Checked
            If chkAggrFunc.Checked Then
                Me.TablePresentation.AggregateOn = True
                ' Update RowsFieldgroupedOn Dropdown list
                Me.FillGroubyByList()
                chkSum.Enabled = True
                chkAverage.Enabled = True
                chkCount.Enabled = True
                chkMin.Enabled = True
                chkMax.Enabled = True
                Me.cmbRowsList.Enabled = True
            Else
                Me.TablePresentation.AggregateOn = False
                chkSum.Enabled = False
                chkAverage.Enabled = False
                chkCount.Enabled = False
                chkMin.Enabled = False
                chkMax.Enabled = False
                Me.cmbRowsList.Enabled = False
            End If
            ' Ticks the box for each aggregate type already stored. Setting Checked raises the
            ' matching chk*_CheckedChanged handler, which finds the type present and leaves the
            ' list unchanged. Boxes are only ticked here, never cleared.
            For i As Integer = 0 To Me.TablePresentation.LstAggregateFunction.Count - 1
                Select Case Me.TablePresentation.LstAggregateFunction.Item(i)
                    Case AggregateType.AS_SUM
                        chkSum.Checked = True
                    Case AggregateType.AS_COUNT
                        chkCount.Checked = True
                    Case AggregateType.AS_AVG
                        chkAverage.Checked = True
                    Case AggregateType.AS_MIN
                        chkMin.Checked = True
                    Case AggregateType.AS_MAX
                        chkMax.Checked = True
                End Select
            Next

        Catch ex As Exception
            [Global].ShowErrorMessage(ex)
        End Try
    End Sub

    ''' <summary>
    ''' A single handler serves both move buttons. The sender's name is compared in lower case to
    ''' choose between rows and columns. The sender must be a DI5_HoverGradientButton, or the
    ''' DirectCast throws. Nothing happens if the sender is Nothing or no available item is
    ''' selected.
    ''' </summary>
    Private Sub btnStep1MoveToRows_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnStep1MoveToRows.Click, btnStep1MoveToColumn.Click
        lstSource = lstAvl
        If Not IsNothing(sender) Then
            ' Move to RowsFields
            If lstAvl.SelectedItems.Count > 0 Then
                If DirectCast(sender, GaltaRio.UC.DI_UCXPControl.DI5_HoverGradientButton).Name.ToLower = btnStep1MoveToRows.Name.ToLower Then
                    Me.MoveItemsToRows(Me.lstAvl.SelectedItems)

                ElseIf DirectCast(sender, GaltaRio.UC.DI_UCXPControl.DI5_HoverGradientButton).Name.ToLower = btnStep1MoveToColumn.Name.ToLower Then
                    Me.MoveItemsToColumns(Me.lstAvl.SelectedItems)
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' For text data, a KeyState of 1 (left mouse button only, no modifier keys) selects Copy, and
    ''' any other state selects Move. Other data, such as the SelectedItems collection passed by
    ''' RowsSortItemDrag, is accepted with every effect.
    ''' </summary>
    Private Sub RowsSortItem_DragEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles lstAvl.DragEnter, lstRows.DragEnter, lstColumns.DragEnter
        If e.Data.GetDataPresent(DataFormats.Text) Then
            If e.KeyState = 1 Then
                e.Effect = DragDropEffects.Copy
            Else
                e.Effect = DragDropEffects.Move
            End If
        Else
            e.Effect = DragDropEffects.All
        End If
    End Sub

    ''' <summary>
    ''' Starting a drag from any of the three lists records that list in lstSource. The drag data is
    ''' the list's SelectedItems collection.
    ''' </summary>
    Private Sub RowsSortItemDrag(ByVal sender As Object, ByVal e As System.Windows.Forms.ItemDragEventArgs) Handles lstAvl.ItemDrag, lstRows.ItemDrag, lstColumns.ItemDrag
        lstSource = DirectCast(sender, ListView)
        Me.lstSource.DoDragDrop(Me.lstSource.SelectedItems, DragDropEffects.All)
    End Sub

#End Region

    ''' <summary>
    ''' Loads the stored AddColor into chkApplyColor inside a suspended layout. Setting Checked
    ''' fires the handler only if the value changes, so the handler is also called directly when
    ''' pnlBottom is visible. That way the colour panel is filled even when the value stays the
    ''' same.
    ''' </summary>
    Private Sub InitiateStep2()
        pnlStep2.SuspendLayout()
        Me.chkApplyColor.Checked = Me.TablePresentation.AddColor
        If Me.pnlBottom.Visible Then
            Me.chkApplyColor_CheckedChanged(Nothing, Nothing)
        End If
        pnlStep2.ResumeLayout()
        mbProcessedStep2 = True
    End Sub

#Region "Modify Range Settings"
    ''' <summary>
    ''' Writes the check state to AddColor. When checked, it rebuilds the break-type and
    ''' high-is-good combos from the language file, sets the default colour theme, and binds the
    ''' indicators. When unchecked, it clears those inputs. The position of each cmbBreaks entry is
    ''' what btnApplyRangeSettings_Click casts to BreakTypes and what MakeColumnEditable switches
    ''' on.
    ''' </summary>
    Private Sub chkApplyColor_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkApplyColor.CheckedChanged

        Me.TablePresentation.AddColor = Me.chkApplyColor.Checked

        If Me.chkApplyColor.Checked Then
            btnSmooth.Visible = True
            ' mbProcessing stays True from here until the end of the handler, where it is reset to
            ' False.
            mbProcessing = True
            Me.cmbBreaks.Items.Clear()
            Me.cmbHighGood.Items.Clear()
            Dim v_objXMLLanguage As XmlDocument = [Global].GetLanguageFile()

            Me.cmbBreaks.Items.Add([Global].GetLngStringValue(v_objXMLLanguage, BreakTypes.EqualRange.ToString))
            Me.cmbBreaks.Items.Add([Global].GetLngStringValue(v_objXMLLanguage, BreakTypes.EqualDistChart.ToString))
            Me.cmbBreaks.Items.Add([Global].GetLngStringValue(v_objXMLLanguage, BreakTypes.DefinePattern.ToString))
            Me.cmbBreaks.Items.Add([Global].GetLngStringValue(v_objXMLLanguage, BreakTypes.DefineRange.ToString))

            Me.cmbHighGood.Items.Add([Global].GetLngStringValue(v_objXMLLanguage, "YES"))
            Me.cmbHighGood.Items.Add([Global].GetLngStringValue(v_objXMLLanguage, "NO"))

            ' Indexes 0 through 3 of DefaultLegendColors are read as HTML colour strings, so that
            ' list needs at least four entries.
            Dim vaColorList() As Color = New Color() {ColorTranslator.FromHtml(_DbUserPreference.Mapping.DefaultLegendColors(0)), ColorTranslator.FromHtml(_DbUserPreference.Mapping.DefaultLegendColors(1)), ColorTranslator.FromHtml(_DbUserPreference.Mapping.DefaultLegendColors(2)), ColorTranslator.FromHtml(_DbUserPreference.Mapping.DefaultLegendColors(3))}

            Try
                Me.TablePresentation.SetColorTheme(vaColorList)
            Catch ex As Exception
                [Global].ShowErrorMessage(ex)
            End Try

            ' ValueMember and DisplayMember are set before DataSource so the binding uses them at
            ' once. From here on, the selected position in cmbIndicator is the index into Themes
            ' and into GetLegendDataTable.
            Me.cmbIndicator.ValueMember = "Indicator_NId"
            Me.cmbIndicator.DisplayMember = "Indicator_Name"
            Me.cmbIndicator.DataSource = Me.TablePresentation.DistinctIndicator
            If Me.cmbIndicator.Items.Count > 0 Then
                Me.cmbIndicator.SelectedIndex = 0
                Me.FillRangeGrid()
                Me.FormatCells()
            End If
        Else
            btnSmooth.Visible = False
        End If

        Me.pnlApplyColor.Enabled = Me.chkApplyColor.Checked

        ' IsGenerateNewPresentation is False while chkThemeApplyColor is synced and the inputs are
        ' cleared, and it is set back to True at the end.
        Me.IsGenerateNewPresentation = False
        chkThemeApplyColor.Checked = chkApplyColor.Checked
        ' Clear
        If Not Me.pnlApplyColor.Enabled Then
            ' With colour off, the grid and indicator binding are dropped and the inputs go back
            ' to their defaults: 0 decimals, 4 breaks and no break type or high-is-good choice.
            Me.dgrange.DataSource = Nothing
            Me.cmbIndicator.DataSource = Nothing
            Me.txtMinimum.Text = String.Empty
            Me.txtMaximum.Text = String.Empty
            Me.nudDecimal.Value = 0
            Me.nudBreaks.Value = 4
            Me.cmbBreaks.SelectedIndex = -1
            Me.cmbHighGood.SelectedIndex = -1
        End If
        Me.IsGenerateNewPresentation = True
        mbProcessing = False
    End Sub

    ''' <summary>
    ''' Checks the inputs in order: minimum is numeric, maximum is numeric, and minimum is not above
    ''' maximum. Each check uses the current culture. The first failure shows message ID1313,
    ''' focuses the box and leaves the theme unchanged. The grid is made visible before any check
    ''' runs.
    ''' </summary>
    Private Sub btnApplyRangeSettings_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnApplyRangeSettings.Click
        ' Validation
        Me.dgrange.Visible = True
        If Not GaltaRio.Lib.DI_LibBAL.Utility.DICommon.IsNumeric(Me.txtMinimum.Text, Threading.Thread.CurrentThread.CurrentCulture) Then
            UC.DI_UCMessageBoxControl.MessageBoxControl.ShowMsg(GaltaRio.UC.DI_UCMessageBoxControl.DIMessage.ID1313, UC.DI_UCMessageBoxControl.Msg_IconType.Critical, _
                                                UC.DI_UCMessageBoxControl.Msg_ButtonType.OKOnly, True)
            Me.txtMinimum.Focus()
            Exit Sub
        End If
        If Not GaltaRio.Lib.DI_LibBAL.Utility.DICommon.IsNumeric(Me.txtMaximum.Text, Threading.Thread.CurrentThread.CurrentCulture) Then
            UC.DI_UCMessageBoxControl.MessageBoxControl.ShowMsg(GaltaRio.UC.DI_UCMessageBoxControl.DIMessage.ID1313, UC.DI_UCMessageBoxControl.Msg_IconType.Critical, _
                                                UC.DI_UCMessageBoxControl.Msg_ButtonType.OKOnly, True)
            Me.txtMaximum.Focus()
            Exit Sub
        End If
        ' Example: a minimum of 10 and a maximum of 5 show a warning, and the minimum text is
        ' fully selected so it can be retyped.
        If CType(Me.txtMinimum.Text, Single) > CType(Me.txtMaximum.Text, Single) Then
            UC.DI_UCMessageBoxControl.MessageBoxControl.ShowMsg(GaltaRio.UC.DI_UCMessageBoxControl.DIMessage.ID1313, UC.DI_UCMessageBoxControl.Msg_IconType.Warning, _
                                                UC.DI_UCMessageBoxControl.Msg_ButtonType.OKOnly, True)
            Me.txtMinimum.SelectionStart = 0 : Me.txtMinimum.SelectionLength = Me.txtMinimum.Text.Length : Me.txtMinimum.Focus() ' Focus Empty Box
            Exit Sub
        End If

        ' Set User Setting
        If Me.TablePresentation.Themes.Item(Me.cmbIndicator.SelectedIndex).BreakCount <> Me.nudBreaks.Value Then
            Me.TablePresentation.Themes.Item(Me.cmbIndicator.SelectedIndex).BreakCount = CInt(Me.nudBreaks.Value)
        End If
        ' If any step below throws, the method ends without a message. Theme fields written before
        ' the failure stay changed.
        Try
            ' The combo position is cast straight to BreakTypes, so the order of the cmbBreaks
            ' entries must match that enum.
            Me.TablePresentation.Themes.Item(Me.cmbIndicator.SelectedIndex).BreakType = CType(Me.cmbBreaks.SelectedIndex, BreakTypes)

            Me.TablePresentation.Themes.Item(Me.cmbIndicator.SelectedIndex).Minimum = CType(Me.txtMinimum.Text, Double)
            Me.TablePresentation.Themes.Item(Me.cmbIndicator.SelectedIndex).Maximum = CType(Me.txtMaximum.Text, Double)
            Me.TablePresentation.Themes.Item(Me.cmbIndicator.SelectedIndex).Decimal = CInt(Me.nudDecimal.Value)
            ' The theme keeps the Minimum and Maximum exactly as typed. Only the text boxes are
            ' refilled, through the two rounding helpers, using the stored Decimal count.
            Me.txtMaximum.Text = GaltaRio.Lib.DI_LibBAL.Utility.DICommon.RoundDecimalValueAwayFromZero(Me.TablePresentation.Themes.Item(Me.cmbIndicator.SelectedIndex).Maximum.ToString, Me.TablePresentation.Themes.Item(Me.cmbIndicator.SelectedIndex).Decimal)
            Me.txtMinimum.Text = GaltaRio.Lib.DI_LibBAL.Utility.DICommon.RoundDecimalValueTowardsZero(Me.TablePresentation.Themes.Item(Me.cmbIndicator.SelectedIndex).Minimum.ToString, Me.TablePresentation.Themes.Item(Me.cmbIndicator.SelectedIndex).Decimal)

            ' Only the first entry, added as YES, gives True. NO or no selection (-1) gives False.
            Me.TablePresentation.Themes.Item(Me.cmbIndicator.SelectedIndex).HighIsGood = CType(IIf(Me.cmbHighGood.SelectedIndex = 0, True, False), Boolean)
            Me.FillRangeGrid()
            Me.FormatCells()
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Smooths the selected indicator's range colours in the theme, then rebinds and reformats the
    ''' grid so the new colours show.
    ''' </summary>
    Private Sub btnSmooth_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSmooth.Click
        Me.TablePresentation.Themes.Item(Me.cmbIndicator.SelectedIndex).SmoothRangeColor()
        Me.FillRangeGrid()
        Me.FormatCells()
    End Sub

    ''' <summary>
    ''' Sets the editability of grid columns 2 and 3 from the break-type position. Position 2
    ''' unlocks column 3 only, position 3 unlocks both, and positions 0 and 1 lock both. Any other
    ''' value, such as -1, leaves the current activation unchanged.
    ''' </summary>
    Private Sub MakeColumnEditable()
        Select Case Me.cmbBreaks.SelectedIndex
            Case 2
                dgrange.DisplayLayout.Bands(0).Columns(2).CellActivation = Activation.Disabled
                dgrange.DisplayLayout.Bands(0).Columns(3).CellActivation = Activation.AllowEdit
            Case 3
                dgrange.DisplayLayout.Bands(0).Columns(2).CellActivation = Activation.AllowEdit
                dgrange.DisplayLayout.Bands(0).Columns(3).CellActivation = Activation.AllowEdit
            Case 0
                dgrange.DisplayLayout.Bands(0).Columns(2).CellActivation = Activation.Disabled
                dgrange.DisplayLayout.Bands(0).Columns(3).CellActivation = Activation.Disabled
            Case 1
                dgrange.DisplayLayout.Bands(0).Columns(2).CellActivation = Activation.Disabled
                dgrange.DisplayLayout.Bands(0).Columns(3).CellActivation = Activation.Disabled
        End Select

    End Sub

    ''' <summary>
    ''' Copies the chosen indicator's theme into the controls and then rebuilds the grid.
    ''' NumericUpDown throws if BreakCount or Decimal falls outside the control's Minimum to Maximum
    ''' range. A SelectedIndex of -1, as when the binding is cleared, is ignored.
    ''' </summary>
    Private Sub cmbIndicator_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbIndicator.SelectedIndexChanged
        If Me.cmbIndicator.SelectedIndex <> -1 Then
            Me.nudBreaks.Value = CType(Me.TablePresentation.Themes.Item(Me.cmbIndicator.SelectedIndex).BreakCount, Decimal)
            Me.cmbBreaks.SelectedIndex = CType(Me.TablePresentation.Themes.Item(Me.cmbIndicator.SelectedIndex).BreakType, Integer)
            Me.txtMaximum.Text = GaltaRio.Lib.DI_LibBAL.Utility.DICommon.RoundDecimalValueAwayFromZero(Me.TablePresentation.Themes.Item(Me.cmbIndicator.SelectedIndex).Maximum.ToString, Me.TablePresentation.Themes.Item(Me.cmbIndicator.SelectedIndex).Decimal)
            Me.txtMinimum.Text = GaltaRio.Lib.DI_LibBAL.Utility.DICommon.RoundDecimalValueTowardsZero(Me.TablePresentation.Themes.Item(Me.cmbIndicator.SelectedIndex).Minimum.ToString, Me.TablePresentation.Themes.Item(Me.cmbIndicator.SelectedIndex).Decimal)
            Me.nudDecimal.Value = CType(Me.TablePresentation.Themes.Item(Me.cmbIndicator.SelectedIndex).Decimal, Decimal)

            ' A HighIsGood of True selects position 0 (YES), and False selects position 1 (NO).
            Me.cmbHighGood.SelectedIndex = IIf(Me.TablePresentation.Themes.Item(Me.cmbIndicator.SelectedIndex).HighIsGood, 0, 1)

            Me.FillRangeGrid()
            Me.FormatCells()
        End If
    End Sub

    ''' <summary>
    ''' Setting DataSource to Nothing first forces a full rebind, even when the returned table is
    ''' equivalent to the one already shown. Style and editability are then applied to the new
    ''' columns. Errors are shown to the user instead of being thrown.
    ''' </summary>
    Private Sub FillRangeGrid()
        Try
            Me.dgrange.DataSource = Nothing
            Me.dgrange.DataSource = Me.TablePresentation.GetLegendDataTable(Me.cmbIndicator.SelectedIndex)
            Me.ApplyRangeGridStyle()
            Me.MakeColumnEditable()
            FormatCells()
        Catch ex As Exception
            [Global].ShowErrorMessage(ex)
        End Try
    End Sub

#End Region


End Class
