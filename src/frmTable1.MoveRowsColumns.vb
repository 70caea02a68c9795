' Moves table fields between the available, rows and columns ListViews of the table form, keeping
' TablePresentation.Fields in step with what each list shows. Drag-drop, double-click and the row
' remove button all funnel into the MoveItemsTo helpers, which read the form-level lstSource to
' learn which list the items came from. Those helpers check metadata fields with ValidMetadataMove
' and call MetadataMove so that metadata fields follow their parent field when it leaves a list.
' Each move looks up the field by its tag in Fields.All, adds it to the target collection, appends
' a ListViewItem copying text and tag, then removes the source item.
Option Explicit On 

Imports XPCommonControls
Imports GaltaRio.UC.DI_UCMessageBoxControl
Imports GaltaRio.UC.DI_UCPageSetup
Imports GaltaRio.UC.DI_UCRTLControl
Imports GaltaRio.Lib.DI_LibBAL.UI.Presentations.Table
Imports GaltaRio.Lib.DI_LibBAL.UI.Presentations.Common.TableGraph
Imports Field = GaltaRio.Lib.DI_LibBAL.UI.Presentations.Common.TableGraph.Field

Partial Public Class frmTable1
    Inherits UC.DI_UCRTLControl.RTLForm


#Region "Constants"

#End Region

#Region " Variables "

#End Region

#Region " Control Constructors "

#End Region

#Region " General methods "

    Private Sub cmbRowsList_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbRowsList.SelectedIndexChanged

        ' The selected value is stored as a string before AddAggreagateField and SetTopOnSort run,
        ' so both see the new aggregate field ID.
        TablePresentation.AggregateFieldID = cmbRowsList.SelectedValue.ToString

        AddAggreagateField()
        SetTopOnSort()
    End Sub

#End Region

#Region " Drag Drop Methods "
    ''' <summary>
    ''' Returns True only when the destination list already holds the parent field a metadata field
    ''' depends on: indicator metadata needs "Indicator_Name", area metadata needs "Area_ID" or
    ''' "Area_Name", and source metadata needs "IC_Name". Any other field is always accepted. An
    ''' empty destination therefore rejects every metadata field. Any exception is shown and counts
    ''' as invalid.
    ''' </summary>
    Private Function ValidMetadataMove(ByVal destination As ListView, ByVal field As ListViewItem) As Boolean
        Dim blnValid As Boolean = False
        Try
            If field.Tag.ToString.StartsWith(METADATA_INDICATOR) Then
                For Each lvItem As ListViewItem In destination.Items
                    If lvItem.Tag = "Indicator_Name" Then
                        blnValid = True
                        Exit For
                    End If
                Next
            ElseIf field.Tag.ToString.StartsWith(METADATA_AREA) Then
                For Each lvItem As ListViewItem In destination.Items
                    If lvItem.Tag = "Area_ID" Or lvItem.Tag = "Area_Name" Then
                        blnValid = True
                        Exit For
                    End If
                Next
            ElseIf field.Tag.ToString.StartsWith(METADATA_SOURCE) Then
                For Each lvItem As ListViewItem In destination.Items
                    If lvItem.Tag = "IC_Name" Then
                        blnValid = True
                        Exit For
                    End If
                Next
            Else
                blnValid = True
            End If
            ' Not validating Data values
            ' Not validating Time Period
            ' Not validating Subgroups
        Catch ex As Exception
            ShowErrorMessage(ex)
            blnValid = False
        End Try
        Return blnValid
    End Function

#End Region

#Region " Functions "

#End Region

#Region " ListView Move "


    ''' <summary>
    ''' When the moved field is a parent field, this moves every metadata field of that family from
    ''' source to destination. Indices are gathered as "i,j," in list order. The trailing comma
    ''' yields an empty last entry, which the loop skips. A Nothing destination moves nothing.
    ''' Callers pass Nothing when the source is lstAvl.
    ''' </summary>
    Private Sub MetadataMove(ByRef source As ListView, ByVal field As ListViewItem, ByRef destination As ListView)
        Try

            Dim lvIndexList As String = String.Empty
            If field.Tag.ToString.Equals("Indicator_Name") Then
                For Each lvItem As ListViewItem In source.Items
                    If lvItem.Tag.ToString.StartsWith(METADATA_INDICATOR) Then
                        lvIndexList &= lvItem.Index & ","
                    End If
                Next
            ElseIf field.Tag.ToString.Equals("Area_ID") Or field.Tag.ToString.Equals("Area_Name") Then
                For Each lvItem As ListViewItem In source.Items
                    If lvItem.Tag.ToString.StartsWith(METADATA_AREA) Then
                        lvIndexList &= lvItem.Index & ","
                    End If
                Next
            ElseIf field.Tag.ToString.Equals("IC_Name") Then
                For Each lvItem As ListViewItem In source.Items
                    If lvItem.Tag.ToString.StartsWith(METADATA_SOURCE) Then
                        lvIndexList &= lvItem.Index & ","
                    End If
                Next
            End If

            Dim lvIndexSplit As String() = lvIndexList.Split(",".ToCharArray)
            Dim minus As Integer = 0
            If Not IsNothing(destination) Then
                For iListIndex As Integer = 0 To lvIndexSplit.Length - 1
                    If Not String.IsNullOrEmpty(lvIndexSplit(iListIndex)) Then
                        ' Each earlier removal shifts later items down by one, so the stored index
                        ' is reduced by the count already removed. Example: indices 2 and 5 become
                        ' 2, then 5 - 1 = 4. This works only because the indices were collected in
                        ' ascending order.
                        lvIndexSplit(iListIndex) = CInt(lvIndexSplit(iListIndex)) - minus
                        ' The destination is identified by its control name, which picks the
                        ' TablePresentation.Fields collection that mirrors it.
                        If destination.Name = "lstRows" Then
                            TablePresentation.Fields.Rows.Add(TablePresentation.Fields.All.Item(source.Items(CInt(lvIndexSplit(iListIndex))).Tag))
                        ElseIf destination.Name = "lstColumns" Then
                            TablePresentation.Fields.Columns.Add(TablePresentation.Fields.All.Item(source.Items(CInt(lvIndexSplit(iListIndex))).Tag))
                        ElseIf destination.Name = "lstAvl" Then
                            TablePresentation.Fields.Available.Add(TablePresentation.Fields.All.Item(source.Items(CInt(lvIndexSplit(iListIndex))).Tag))

                        End If
                        destination.Items.Add(source.Items(CInt(lvIndexSplit(iListIndex))).Text).Tag = source.Items(CInt(lvIndexSplit(iListIndex))).Tag
                        source.Items.RemoveAt(lvIndexSplit(iListIndex))
                        minus += 1
                    End If
                Next
            End If
        Catch ex As Exception
            [Global].ShowErrorMessage(ex)
        End Try
    End Sub

    Private Sub lstRows_DragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles lstRows.DragDrop

        ' The payload is read using the first format the data object offers. Drops that are not a
        ' ListView selection are ignored.
        Dim columns As ListView.SelectedListViewItemCollection = TryCast(e.Data.GetData(e.Data.GetFormats()(0), True), System.Windows.Forms.ListView.SelectedListViewItemCollection)
        If IsNothing(columns) Then Exit Sub

        MoveItemsToRows(columns)
    End Sub

    Private Sub lstColumns_DragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles lstColumns.DragDrop
        Dim columns As ListView.SelectedListViewItemCollection = TryCast(e.Data.GetData(e.Data.GetFormats()(0), True), System.Windows.Forms.ListView.SelectedListViewItemCollection)
        If IsNothing(columns) Then Exit Sub

        MoveItemsToColumns(columns)
    End Sub

    Private Sub lstAvl_DragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles lstAvl.DragDrop
        Dim columns As ListView.SelectedListViewItemCollection = TryCast(e.Data.GetData(e.Data.GetFormats()(0), True), System.Windows.Forms.ListView.SelectedListViewItemCollection)
        If IsNothing(columns) Then Exit Sub

        MoveItemsToAvailable(columns)
    End Sub

    ''' <summary>
    ''' lstSource must be set before this runs, because it decides which list loses the items. Items
    ''' whose Index is below zero are no longer in any list, for example after MetadataMove carried
    ''' them away earlier in the loop, and are skipped. itm.Index is read after MetadataMove, so it
    ''' reflects the item's position once its metadata fields have been removed.
    ''' </summary>
    Private Sub MoveItemsToRows(ByVal lstItems As ListView.SelectedListViewItemCollection)
        If lstSource.Name.ToUpper = "lstAvl".ToUpper() Then
            For Each itm As ListViewItem In lstItems
                If itm.Index >= 0 Then
                    If ValidMetadataMove(lstRows, itm) Then
                        ' Coming from lstAvl, the destination is Nothing, so no metadata fields
                        ' are moved.
                        MetadataMove(lstAvl, itm, Nothing)
                        TablePresentation.Fields.Rows.Add(TablePresentation.Fields.All.Item(itm.Tag))
                        lstRows.Items.Add(itm.Text)
                        lstRows.Items(lstRows.Items.Count - 1).Tag = itm.Tag
                        lstAvl.Items.RemoveAt(itm.Index)
                        FillGroubyByList()
                    Else
                        UC.DI_UCMessageBoxControl.MessageBoxControl.ShowMsg(DIMessage.INVALID_METADATA_COMBINATION, UC.DI_UCMessageBoxControl.Msg_IconType.Information, UC.DI_UCMessageBoxControl.Msg_ButtonType.OKOnly)
                        ' From lstAvl, the first invalid metadata field stops the whole drop. From
                        ' lstColumns, later items are still tried.
                        Exit For
                    End If
                End If
            Next
        ElseIf lstSource.Name.ToUpper = "lstColumns".ToUpper() Then
            For Each itm As ListViewItem In lstItems
                If itm.Index >= 0 Then
                    If ValidMetadataMove(lstRows, itm) Then
                        ' Metadata fields that belong to a parent taken out of lstColumns go to
                        ' lstAvl, not to rows.
                        MetadataMove(lstColumns, itm, lstAvl)
                        TablePresentation.Fields.Rows.Add(TablePresentation.Fields.All.Item(itm.Tag))
                        lstRows.Items.Add(itm.Text)
                        lstRows.Items(lstRows.Items.Count - 1).Tag = itm.Tag
                        lstColumns.Items.RemoveAt(itm.Index)
                        FillGroubyByList()
                    Else
                        UC.DI_UCMessageBoxControl.MessageBoxControl.ShowMsg(DIMessage.INVALID_METADATA_COMBINATION, UC.DI_UCMessageBoxControl.Msg_IconType.Information, UC.DI_UCMessageBoxControl.Msg_ButtonType.OKOnly)
                    End If
                End If
            Next
        End If


    End Sub

    ''' <summary>
    ''' No validation is done when returning fields to lstAvl; any field may go there. Metadata
    ''' fields of a removed parent move to lstAvl ahead of it. Only the rows branch refreshes the
    ''' group-by list.
    ''' </summary>
    Private Sub MoveItemsToAvailable(ByVal lstItems As ListView.SelectedListViewItemCollection)
        If lstSource.Name.ToUpper() = "lstRows".ToUpper() Then
            For Each itm As ListViewItem In lstItems
                If itm.Index >= 0 Then
                    MetadataMove(lstRows, itm, lstAvl)
                    TablePresentation.Fields.Available.Add(TablePresentation.Fields.All.Item(itm.Tag))
                    lstAvl.Items.Add(itm.Text)
                    lstAvl.Items(lstAvl.Items.Count - 1).Tag = itm.Tag
                    lstRows.Items.RemoveAt(itm.Index)
                    FillGroubyByList()
                End If
            Next
        ElseIf lstSource.Name.ToUpper() = "lstColumns".ToUpper() Then
            For Each itm As ListViewItem In lstItems
                If itm.Index >= 0 Then
                    MetadataMove(lstColumns, itm, lstAvl)
                    TablePresentation.Fields.Available.Add(TablePresentation.Fields.All.Item(itm.Tag))
                    lstAvl.Items.Add(itm.Text)
                    lstAvl.Items(lstAvl.Items.Count - 1).Tag = itm.Tag
                    lstColumns.Items.RemoveAt(itm.Index)
                End If
            Next

        End If
    End Sub

    Private Sub MoveItemsToColumns(ByVal lstItems As ListView.SelectedListViewItemCollection)
        If lstSource.Name.ToUpper() = "lstRows".ToUpper() Then
            For Each itm As ListViewItem In lstItems
                If itm.Index >= 0 Then
                    ' An "Indicator_Name" field is left where it is, with no message, while
                    ' SelectedIndicatorClassification is True. The empty branch keeps it out of
                    ' the validation and move below.
                    If itm.Tag = "Indicator_Name" AndAlso TablePresentation.SelectedIndicatorClassification = True Then
                    ElseIf ValidMetadataMove(lstColumns, itm) Then
                        MetadataMove(lstRows, itm, lstAvl)
                        TablePresentation.Fields.Columns.Add(TablePresentation.Fields.All.Item(itm.Tag))
                        lstColumns.Items.Add(itm.Text)
                        lstColumns.Items(lstColumns.Items.Count - 1).Tag = itm.Tag
                        lstRows.Items.RemoveAt(itm.Index)
                        FillGroubyByList()
                    Else
                        UC.DI_UCMessageBoxControl.MessageBoxControl.ShowMsg(DIMessage.INVALID_METADATA_COMBINATION, UC.DI_UCMessageBoxControl.Msg_IconType.Information, UC.DI_UCMessageBoxControl.Msg_ButtonType.OKOnly)
                        ' As in MoveItemsToRows, only one branch stops at the first invalid field.
                        ' Here the rows branch stops, while the lstAvl branch keeps going.
                        Exit For
                    End If
                End If
            Next
        ElseIf lstSource.Name.ToUpper() = "lstAvl".ToUpper() Then
            For Each itm As ListViewItem In lstItems
                If itm.Index >= 0 Then
                    If itm.Tag = "Indicator_Name" AndAlso TablePresentation.SelectedIndicatorClassification = True Then
                    ElseIf ValidMetadataMove(lstColumns, itm) Then
                        MetadataMove(lstAvl, itm, Nothing)
                        TablePresentation.Fields.Columns.Add(TablePresentation.Fields.All.Item(itm.Tag))
                        lstColumns.Items.Add(itm.Text)
                        lstColumns.Items(lstColumns.Items.Count - 1).Tag = itm.Tag
                        lstAvl.Items.RemoveAt(itm.Index)
                    Else
                        UC.DI_UCMessageBoxControl.MessageBoxControl.ShowMsg(DIMessage.INVALID_METADATA_COMBINATION, UC.DI_UCMessageBoxControl.Msg_IconType.Information, UC.DI_UCMessageBoxControl.Msg_ButtonType.OKOnly)
                    End If
                End If
            Next
        End If

    End Sub
#End Region

#Region " Set UI for selected Table Type "

#End Region

#Region " Set UI Values "

#End Region

    Private Sub lstRows_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstRows.DoubleClick
        If lstRows.Items.Count > 0 Then

            ' The field is looked up by its tag, so the order of lstRows does not matter.
            ' Metadata fields that belong to it move to lstAvl first.
            Dim itm As ListViewItem = lstRows.SelectedItems(0)
            MetadataMove(lstRows, itm, lstAvl)
            TablePresentation.Fields.Available.Add(TablePresentation.Fields.All.Item(itm.Tag))
            lstRows.Items.RemoveAt(itm.Index)

            Try
                FillGroubyByList()
            Catch ex As Exception
                ShowErrorMessage(ex)
            End Try

            lstAvl.Items.Add(TablePresentation.Fields.Available.Item(TablePresentation.Fields.Available.Count - 1).Caption)
            lstAvl.Items.Item(lstAvl.Items.Count - 1).Tag = TablePresentation.Fields.Available.Item(TablePresentation.Fields.Available.Count - 1).FieldID

        End If
    End Sub

    ''' <summary>
    ''' Unlike the rows handler, this does not call MetadataMove, so metadata fields stay in
    ''' lstColumns. It also does not refresh the group-by list.
    ''' </summary>
    Private Sub lstColumns_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstColumns.DoubleClick
        If lstColumns.Items.Count > 0 Then
            ' The field is looked up by its tag, so the order of lstColumns does not matter.
            TablePresentation.Fields.Available.Add(TablePresentation.Fields.All.Item(lstColumns.SelectedItems(0).Tag))
            lstColumns.Items.RemoveAt(lstColumns.SelectedItems(0).Index)

            lstAvl.Items.Add(TablePresentation.Fields.Available.Item(TablePresentation.Fields.Available.Count - 1).Caption)
            lstAvl.Items.Item(lstAvl.Items.Count - 1).Tag = TablePresentation.Fields.Available.Item(TablePresentation.Fields.Available.Count - 1).FieldID


        End If
    End Sub

    ''' <summary>
    ''' One handler paints four splitters, casting the sender to Control so the shared bar gradient
    ''' applies to whichever splitter raised the event.
    ''' </summary>
    Private Sub spltAvlCol_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles spltAvlCol.Paint, spltTopBottom.Paint, spltRowPreview.Paint, sptTemplateLst.Paint
        [Global].SetControlGradientEffect(DirectCast(sender, System.Windows.Forms.Control), [Global].GRAD_EffectFor.BARS, e)
    End Sub

#Region "Column Sort"
    ''' <summary>
    ''' All three field lists share one sort routine, which is given the clicked column index.
    ''' </summary>
    Private Sub lists_ColumnClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ColumnClickEventArgs) _
        Handles lstAvl.ColumnClick, lstRows.ColumnClick, lstColumns.ColumnClick
        Dim listView As ListView = CType(sender, ListView)
        [Global].ApplyColumnSort(listView, e.Column)

    End Sub
#End Region

    Private Sub btnRowRemove_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRowRemove.Click

        ' lstSource is set first so MoveItemsToAvailable takes its lstRows branch.
        lstSource = lstRows
        Dim columns As ListView.SelectedListViewItemCollection = lstSource.SelectedItems
        ' DoDragDrop returns only when the drag operation ends, so any drop handler has already
        ' run. MoveItemsToAvailable then moves whatever is still selected in lstRows.
        lstSource.DoDragDrop(columns, DragDropEffects.All)
        MoveItemsToAvailable(lstRows.SelectedItems)
        ' mbProcessedStep2 is cleared after the rows change.
        mbProcessedStep2 = False

    End Sub

End Class
