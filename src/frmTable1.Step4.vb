' Lets a user arrange the table's column value combinations, pick an indicator classification and
' build the row sort order, keeping each list view in step with TablePresentation. The column
' arrangement rows live in TablePresentation.ColumnArrangementTable, where the second-to-last
' column is a key copied into each lstColVal item's Tag and the last column receives the position
' written by the move and column-click handlers. Choosing a classification moves Indicator_Name
' and indicator metadata fields into the row fields, rebuilds the rows list and makes sure
' Indicator_Name is in the sort selection. The sort step fills an available list from the row
' fields plus Data_Value, and a selected list mirroring Fields.Sort index for index, so add,
' remove and move handlers change both together.
Imports GaltaRio.Lib.DI_LibDAL.Queries
Imports GaltaRio.Lib.DI_LibBAL.UI.Presentations.Table
Imports GaltaRio.Lib.DI_LibBAL.UI.Presentations.Common.TableGraph
Imports GaltaRio.Lib.DI_LibBAL.Utility
Imports GaltaRio.Lib.DI_LibDAL
Imports System.Xml
Imports GaltaRio.UC.DI_UCEventArgs
Imports GaltaRio.UC.DI_UCRTLControl
Imports GaltaRio.Lib.DI_LibBAL.UI.ExtractionFilter

Partial Public Class frmTable1
    Inherits GaltaRio.UC.DI_UCRTLControl.RTLForm

#Region "STEP3 ----> CREATE OR EDIT COLUMN ARRANGEMENT"
    ''' <summary>
    ''' Rebuilds lstColVal from scratch, one column per field column and one item per arrangement
    ''' row, in ascending Order of the default view; Clear removes both items and columns.
    ''' </summary>
    Private Sub FillColumnArrangementList()
        lstColVal.Clear()

        For i As Integer = 0 To TablePresentation.Fields.Columns.Count - 1
            ' Width is split evenly, e.g. a 300-pixel list with 3 field columns gives each column
            ' 100 pixels.
            lstColVal.Columns.Add(TablePresentation.Fields.Columns(i).Caption, CInt(lstColVal.Width / TablePresentation.Fields.Columns.Count), HorizontalAlignment.Left)
        Next

        Dim TotalIndex As Integer = 0
        Dim dvColumnArrangement As DataView = TablePresentation.ColumnArrangementTable.DefaultView
        dvColumnArrangement.Sort = "Order"

        For Each dr As DataRowView In dvColumnArrangement
            ' An empty first cell marks a total combination, shown with the localized TOTAL
            ' caption instead of a blank.
            If String.IsNullOrEmpty(dr(0).ToString) Then
                Dim lvi As ListViewItem = lstColVal.Items.Add(DILanguage.GetLanguageString("TOTAL"))
                ' The key from the second-to-last column is kept as the Tag so the move handlers
                ' can find this row again with DataTable.Select.
                lvi.Tag = dr(TablePresentation.ColumnArrangementTable.Columns.Count - 2)
            Else
                Dim lvi As ListViewItem = lstColVal.Items.Add(dr(0).ToString)
                lvi.Tag = dr(TablePresentation.ColumnArrangementTable.Columns.Count - 2)
            End If

            ' Index 0 is the item text, so sub-items start at field column 1 and read each cell by
            ' that column's FieldID, showing TOTAL for empty cells.
            For i As Integer = 1 To TablePresentation.Fields.Columns.Count - 1
                If String.IsNullOrEmpty(dr(TablePresentation.Fields.Columns(i).FieldID)) Then
                    lstColVal.Items(TotalIndex).SubItems.Add(DILanguage.GetLanguageString("TOTAL"))
                Else
                    lstColVal.Items(TotalIndex).SubItems.Add(dr(TablePresentation.Fields.Columns(i).FieldID))
                End If
            Next

            ' TotalIndex tracks the index of the item just added, so sub-items go to the row
            ' currently being read.
            TotalIndex = TotalIndex + 1
        Next
    End Sub

    Private Sub UpdateColumnArrangement()
        FillColumnArrangementList()
    End Sub

    ''' <summary>
    ''' Acts only when the chosen classification differs from SelectedICType; reselecting the same
    ''' one only rebuilds the classification tree.
    ''' </summary>
    Private Sub lstClassi_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstClassi.SelectedIndexChanged
        Try
            If lstClassi.SelectedItems.Count > 0 AndAlso (SelectedICType <> lstClassi.SelectedItems(0).Tag) Then
                Dim iCountColumns As Integer = lstColumns.Items.Count - 1
                ' Indicator_Name is among the column fields here, so it and any indicator metadata
                ' fields are moved from the columns to the rows.
                If Not (TablePresentation.Fields.Columns(TablePresentation.Fields.All("Indicator_Name").FieldID) Is Nothing) Then
                    For k As Integer = 0 To iCountColumns
                        If lstColumns.Items(k).Tag = "Indicator_Name" Then
                            ' For Indicator_Name the matching lstColVal column is removed as well,
                            ' keeping that view aligned with lstColumns.
                            Me.lstColVal.Columns.RemoveAt(k)
                            TablePresentation.Fields.Rows.Add(TablePresentation.Fields.All("Indicator_Name"))
                            lstColumns.Items.RemoveAt(k)
                            lstRows.Items.Add(TablePresentation.Fields.Rows(TablePresentation.Fields.Rows.Count - 1).Caption()).Tag = TablePresentation.Fields.Rows(TablePresentation.Fields.Rows.Count - 1).FieldID
                            ' Indicator_Name is moved to the top of the row fields, then the rows
                            ' list is rebuilt from the collection so it shows the new order.
                            TablePresentation.Fields.Rows.MoveToTop(TablePresentation.Fields.All("Indicator_Name"))
                            lstRows.Items.Clear()
                            FillRowsList()
                            AddIndicatorinSortSelection()
                            ' After a removal the next item slides into index k, so both the bound
                            ' and k are stepped back to re-examine that slot.
                            iCountColumns -= 1
                            k = k - 1
                        ElseIf lstColumns.Items(k).Tag.ToString.StartsWith(METADATA_INDICATOR) Then
                            TablePresentation.Fields.Rows.Add(TablePresentation.Fields.All(lstColumns.Items(k).Tag.ToString))
                            lstColumns.Items.RemoveAt(k)
                            lstRows.Items.Add(TablePresentation.Fields.Rows(TablePresentation.Fields.Rows.Count - 1).Caption()).Tag = TablePresentation.Fields.Rows(TablePresentation.Fields.Rows.Count - 1).FieldID
                            iCountColumns -= 1
                            k = k - 1
                        End If
                        ' The For bound is fixed when the loop starts, so this exit stops it once
                        ' k reaches the shrinking last index.
                        If k = iCountColumns Then Exit For
                    Next
                Else
                    ' Indicator_Name is not a column here, so it is taken from the available list
                    ' into the rows instead, if it is there.
                    For m As Integer = 0 To lstAvl.Items.Count - 1
                        If lstAvl.Items(m).Tag = "Indicator_Name" Then
                            lstAvl.Items.RemoveAt(m)
                            TablePresentation.Fields.Rows.Add(TablePresentation.Fields.All("Indicator_Name"))
                            lstRows.Items.Add(TablePresentation.Fields.Rows(TablePresentation.Fields.Rows.Count - 1).Caption()).Tag = TablePresentation.Fields.Rows(TablePresentation.Fields.Rows.Count - 1).FieldID
                            TablePresentation.Fields.Rows.MoveToTop(TablePresentation.Fields.All("Indicator_Name"))
                            lstRows.Items.Clear()
                            FillRowsList()
                            AddIndicatorinSortSelection()
                            Exit For
                        End If
                    Next
                End If
                AddIndicatorinSortSelection()
                If lstClassi.SelectedItems.Count > 0 Then
                    ' The classification is stored before the group-by list and the tree are
                    ' rebuilt, and SelectedICType is updated last so the next change is compared
                    ' against it.
                    TablePresentation.IndicatorClassification = CType(lstClassi.SelectedItems(0).Tag, ICType)
                    FillGroubyByList()
                    If lstClassi.SelectedItems.Count > 0 Then
                        TablePresentation.GetIndicatorClassification(CType(lstClassi.SelectedItems(0).Tag, ICType))
                        SelectedICType = CType(lstClassi.SelectedItems(0).Tag, GaltaRio.Lib.DI_LibDAL.Queries.ICType)
                        IntializeICTree()
                    End If
                End If
            ElseIf lstClassi.SelectedItems.Count > 0 Then
                IntializeICTree()
            End If
        Catch ex As Exception
            ShowErrorMessage(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Ensures Indicator_Name is in both Fields.Sort and lstRowsSortSel, adding only what is
    ''' missing so repeated calls do not duplicate it.
    ''' </summary>
    Private Sub AddIndicatorinSortSelection()
        If Not (IsNothing(TablePresentation.Fields.Sort(TablePresentation.Fields.All("Indicator_Name").FieldID))) Then

            Dim itemIndex As Integer = 0
            For itemIndex = 0 To lstRowsSortSel.Items.Count - 1
                If lstRowsSortSel.Items(itemIndex).Tag = TablePresentation.Fields.All("Indicator_Name").FieldID Then
                    Exit For
                End If
            Next

            ' When no tag matched, the For loop leaves itemIndex one past the last index, e.g. 3
            ' for a 3-item list, which triggers the add.
            If itemIndex >= lstRowsSortSel.Items.Count Then
                FillSelectedList(TablePresentation.Fields.All("Indicator_Name"))
            End If
        Else
            TablePresentation.Fields.Sort.Add(TablePresentation.Fields.All("Indicator_Name"))
            FillSelectedList(TablePresentation.Fields.All("Indicator_Name"))
        End If
    End Sub

    Private Sub btnColUp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnColUp.Click
        ' Turning off automatic sorting keeps the manual insert positions below from being
        ' reordered.
        lstColVal.Sorting = SortOrder.None
        Dim selIndex As Integer = 0
        For Each item As ListViewItem In lstColVal.SelectedItems
            selIndex = item.Index
            If selIndex > 0 Then
                Dim foundrow(0) As DataRow

                ' The filter compares the key column with the item's Tag as text, so the Tag must
                ' be a value the Select expression can parse.
                foundrow = TablePresentation.ColumnArrangementTable.Select(TablePresentation.ColumnArrangementTable.Columns(TablePresentation.ColumnArrangementTable.Columns.Count() - 2).ColumnName() & " = " & lstColVal.Items(selIndex).Tag & " ")

                If foundrow.Length > 0 Then
                    ' The selected row takes position selIndex - 1 and its upper neighbour takes
                    ' selIndex, swapping them; e.g. moving item 2 gives it 1 and the old item 1
                    ' gets 2.
                    foundrow(0)(TablePresentation.ColumnArrangementTable.Columns.Count() - 1) = selIndex - 1
                End If
                foundrow = TablePresentation.ColumnArrangementTable.Select(TablePresentation.ColumnArrangementTable.Columns(TablePresentation.ColumnArrangementTable.Columns.Count() - 2).ColumnName() & " = " & lstColVal.Items(selIndex - 1).Tag & " ")

                If foundrow.Length > 0 Then
                    foundrow(0)(TablePresentation.ColumnArrangementTable.Columns.Count() - 1) = selIndex
                End If

                ' A clone is inserted one place higher, which pushes the original down to selIndex
                ' + 1, where it is then removed.
                lstColVal.Items.Insert(selIndex - 1, lstColVal.Items(selIndex).Clone()).Selected = True
                lstColVal.Items.RemoveAt(selIndex + 1)
            End If
        Next
        TablePresentation.ColumnArrangementTable.AcceptChanges()
    End Sub

    ''' <summary>
    ''' Mirror of the move-up handler: the selected row takes selIndex + 1 and the row below takes
    ''' selIndex.
    ''' </summary>
    Private Sub btnColDown_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btncoldown.Click
        Dim selIndex As Integer = 0
        For Each item As ListViewItem In lstColVal.SelectedItems
            selIndex = item.Index
            If selIndex < TablePresentation.ColumnArrangementTable.Rows.Count() - 1 Then
                Dim foundrow(0) As DataRow
                foundrow = TablePresentation.ColumnArrangementTable.Select(TablePresentation.ColumnArrangementTable.Columns(TablePresentation.ColumnArrangementTable.Columns.Count() - 2).ColumnName() & " = " & lstColVal.Items(selIndex).Tag & " ")

                If foundrow.Length > 0 Then
                    foundrow(0)(TablePresentation.ColumnArrangementTable.Columns.Count() - 1) = selIndex + 1
                End If
                foundrow = TablePresentation.ColumnArrangementTable.Select(TablePresentation.ColumnArrangementTable.Columns(TablePresentation.ColumnArrangementTable.Columns.Count() - 2).ColumnName() & " = " & lstColVal.Items(selIndex + 1).Tag & " ")
                If foundrow.Length > 0 Then
                    foundrow(0)(TablePresentation.ColumnArrangementTable.Columns.Count() - 1) = selIndex
                End If

                ' Inserting at selIndex + 2 puts the clone after the next item while the original
                ' still holds selIndex; removing the original then leaves the clone at selIndex +
                ' 1, e.g. 1 moves to 2.
                lstColVal.Items.Insert(selIndex + 2, lstColVal.Items(selIndex).Clone()).Selected = True
                lstColVal.Items.RemoveAt(selIndex)
            End If
        Next
    End Sub

    Private Sub chkICArrang_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkICArrang.CheckedChanged
        ' When classification arrangement was off, selecting the first classification item drives
        ' the classification handler before the flag is stored.
        If Not TablePresentation.SelectedIndicatorClassification Then
            lstClassi.Items(0).Selected = True
        End If
        TablePresentation.SelectedIndicatorClassification = Me.chkICArrang.Checked
        pnlICLists.Enabled = chkICArrang.Checked
        cmbClassificationLevel.Enabled = chkICArrang.Checked
        Dim xDoc As XmlDocument = GetLanguageFile()
    End Sub

    Private Sub chkColArrang_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkColArrang.CheckedChanged
        TablePresentation.SelectedColumnArrangement = chkColArrang.Checked
    End Sub

    ''' <summary>
    ''' After ApplyColumnSort reorders the view, each item's new position is written back into its
    ''' row's last column so the arrangement keeps that order.
    ''' </summary>
    Private Sub lstColVal_ColumnClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ColumnClickEventArgs) Handles lstColVal.ColumnClick
        ApplyColumnSort(sender, e.Column)
        For i As Integer = 0 To lstColVal.Items.Count - 1
            Dim foundrow(0) As DataRow
            foundrow = TablePresentation.ColumnArrangementTable.Select(TablePresentation.ColumnArrangementTable.Columns(TablePresentation.ColumnArrangementTable.Columns.Count() - 2).ColumnName() & " = " & lstColVal.Items(i).Tag & " ")

            If foundrow.Length > 0 Then
                foundrow(0)(TablePresentation.ColumnArrangementTable.Columns.Count() - 1) = i
            End If
        Next
    End Sub

    ''' <summary>
    ''' Available sort fields are the row fields whose FieldID does not start with METADATA or ICs,
    ''' plus Data_Value; the selected list is rebuilt from Fields.Sort in its order.
    ''' </summary>
    Private Sub InitiateStep4()
        lstRowsSortAvl.Items.Clear()
        lstRowsSortSel.Items.Clear()
        For i As Integer = 0 To TablePresentation.Fields.Rows.Count() - 1
            If Not TablePresentation.Fields.Rows(i).FieldID.StartsWith(METADATA) And Not TablePresentation.Fields.Rows(i).FieldID.StartsWith(ICs) Then
                FillAvailableList(TablePresentation.Fields.Rows(i))
            End If
        Next
        FillAvailableList(TablePresentation.Fields.All("Data_Value"))
        For m As Integer = 0 To TablePresentation.Fields.Sort.Count - 1
            FillSelectedList(TablePresentation.Fields.Sort(m))
        Next
    End Sub

    Private Sub UpdateSortOrder()
        InitiateStep4()
    End Sub

#End Region

    ' Fill Available Control of Set Sort Order
#Region "STEP4----> Set Sort order"
    ''' <summary>
    ''' The available list shows the default OrderType value and a fixed image index, not the
    ''' field's own sort type.
    ''' </summary>
    Private Sub FillAvailableList(ByVal AvailableField As Field)
        Dim item As ListViewItem
        Dim type As OrderType
        lstRowsSortAvl.SmallImageList = goFrmMain.imgLst_16x16
        item = New ListViewItem
        item.Tag = AvailableField.FieldID
        item.Text = AvailableField.Caption
        item.SubItems.Add(type.ToString)
        item.ImageIndex = 8
        lstRowsSortAvl.Items.Add(item)
    End Sub

    Private Sub FillSelectedList(ByVal SelectedField As Field)
        lstRowsSortSel.SmallImageList = goFrmMain.imgLst_16x16
        Dim type As OrderType
        Dim item As New ListViewItem
        item.Tag = SelectedField.FieldID
        item.Text = SelectedField.Caption
        type = SelectedField.SortType
        item.SubItems.Add(type.ToString)

        ' Any sort type other than Ascending gets the descending icon.
        item.ImageIndex = IIf(type = OrderType.Ascending, Icons_16x16.IMG_IDX_SORT_ASC, Icons_16x16.IMG_IDX_SORT_DESC)

        lstRowsSortSel.Items.Add(item)
    End Sub

    ''' <summary>
    ''' Also runs on double-click; a field already in the selected list, matched by caption text
    ''' rather than tag, is skipped, so two fields sharing a caption add only once.
    ''' </summary>
    Private Sub btnRowSortSel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnRowSortSel.Click, lstRowsSortAvl.DoubleClick
        Dim f As Boolean = False
        For Each lvi As ListViewItem In lstRowsSortAvl.SelectedItems
            For Each lvi2 As ListViewItem In lstRowsSortSel.Items
                If lvi.Text = lvi2.Text Then
                    f = True
                End If
            Next
            If Not f Then
                TablePresentation.Fields.Sort.Add(TablePresentation.Fields.All.Item(lvi.Tag))
                FillSelectedList(TablePresentation.Fields.All.Item(lvi.Tag))
            End If
            ' The flag is reset per available item so one match does not block the ones after it.
            f = False
        Next
    End Sub

    ''' <summary>
    ''' Same caption check as the single add, applied to every available item.
    ''' </summary>
    Private Sub btnRowSortSelAll_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnRowSortSelAll.Click
        Dim f As Boolean
        For Each lvi As ListViewItem In lstRowsSortAvl.Items
            For Each lvi2 As ListViewItem In lstRowsSortSel.Items
                If lvi.Text = lvi2.Text Then
                    f = True
                End If
            Next
            If Not f Then
                FillSelectedList(TablePresentation.Fields.All.Item(lvi.Tag))
                TablePresentation.Fields.Sort.Add(TablePresentation.Fields.All.Item(lvi.Tag))
            End If
            f = False
        Next
    End Sub

    Private Sub btnRowSortRemove_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnRowSortRemove.Click, lstRowsSortSel.DoubleClick
        For Each lvi As ListViewItem In lstRowsSortSel.SelectedItems
            ' Sort entries are removed by list index, which relies on Fields.Sort holding the same
            ' order as lstRowsSortSel.
            TablePresentation.Fields.Sort.RemoveAt(lvi.Index)
            lstRowsSortSel.Items.RemoveAt(lvi.Index)
        Next
    End Sub

    Private Sub btnRowSortRemoveAll_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnRowSortRemoveAll.Click
        lstRowsSortSel.Items.Clear()
        TablePresentation.Fields.Sort.Clear()
    End Sub

    ''' <summary>
    ''' Moves each selected sort field up one place in the list by insert-clone-and-remove, then
    ''' asks Fields.Sort to make the same move so both stay aligned.
    ''' </summary>
    Private Sub btnRowsSortSelMoveUp_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnRowsSortSelMoveUp.Click
        Dim selIndex As Integer = 0
        For Each item As ListViewItem In lstRowsSortSel.SelectedItems
            selIndex = item.Index
            If selIndex > 0 Then
                lstRowsSortSel.Items.Insert(selIndex - 1, lstRowsSortSel.Items(selIndex).Clone()).Selected = True
                lstRowsSortSel.Items.RemoveAt(selIndex + 1)
                TablePresentation.Fields.Sort.MoveUp(selIndex, TablePresentation.Fields.All.Item(item.Tag))
            End If
        Next
    End Sub
#End Region

End Class
