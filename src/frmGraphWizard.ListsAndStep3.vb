' Manages the graph wizard's field lists and its third step. Items move between the Available,
' Rows and Columns list views by button, by drag and drop, or downward by SortDown, and each move
' is repeated in the Fields collections of GraphPresentation.TablePresentation so the lists and
' the presentation stay matched. lstSource is shared state: the button handler or ItemDrag must
' set it before MoveItems runs, and MoveItems removes accepted items from it. Items tagged MD_ may
' only join a list that holds their parent field, and RemoveMetadatas returns them to Available
' when that parent leaves. InitiateStep3 then decides whether to build a new workbook, copy the
' cached one or keep the open one, and loads it into Excel or the spreadsheet control under the
' en-US culture.
Imports GaltaRio.Lib.DI_LibDAL.UserAccess
Imports GaltaRio.Lib.DI_LibBAL.UI.UserPreference
Imports GaltaRio.Lib.DI_LibBAL.UI.Presentations.Common
Imports GaltaRio.Lib.DI_LibBAL.UI.Presentations.Table
Imports GaltaRio.Lib.DI_LibBAL.UI.Presentations.Graph ' Graph Presentation

Imports GaltaRio.Lib.DI_LibBAL.Utility
Imports GaltaRio.Lib.DI_LibExcel
Imports GaltaRio.UC.DI_UCMessageBoxControl
Imports GaltaRio.UC.DI_UCRTLControl
Imports GaltaRio.UC.DI_UCXPControl

Imports System.Threading
Imports System.Globalization
Imports System.IO
Imports Microsoft.Office.Interop
Imports System.Xml

Partial Public Class frmGraphWizard
    Inherits GaltaRio.UC.DI_UCRTLControl.RTLForm

    ''' <summary>
    ''' Compared with GraphPresentation in InitiateStep3 to decide whether the workbook must be
    ''' rebuilt; while it is Nothing, a new workbook is generated on every call that is not skipped
    ''' by AvoidGraphGeneration.
    ''' </summary>
    Private TempGraphPresentation As GraphPresentation
    ''' <summary>
    ''' The list that items leave. The move buttons set it to lstAvl and ItemDrag sets it to the
    ''' list where the drag began; MoveItems reads it and removes accepted items from it.
    ''' </summary>
    Private lstSource As ListView
    ''' <summary>
    ''' Set by InitiateStep3 when the workbook must be regenerated, and reset to False once loading
    ''' succeeds.
    ''' </summary>
    Private LoadNewExcel As Boolean
    ''' <summary>
    ''' Graph.xls in this folder is copied into Temp\Graph when no presentation is open and a
    ''' rebuild is not needed.
    ''' </summary>
    Friend msFldrCache As String = Path.Combine(gsFldrStock, "Temp\Cache")

    Friend Const GRAPH_CACHE As String = "Graph.xls"
    ''' <summary>
    ''' When True, InitiateStep3 only brings the spreadsheet control to the front.
    ''' </summary>
    Private AvoidGraphGeneration As Boolean
    ''' <summary>
    ''' Gates both the template copy and the presentation generation in GenerateExcelFile.
    ''' </summary>
    Private IsGenerateNewExcelFile As Boolean = True
    ''' <summary>
    ''' Name of the workbook inside Temp\Graph. It is set to an empty string after a failure, and
    ''' InitiateStep3 then skips loading.
    ''' </summary>
    Private _ExcelFileName As String

    ''' <summary>
    ''' Moves each selected item one slot down and repeats the move in the Rows or Columns field
    ''' collection chosen by the list's name; the last item stays in place. Example: with A, B, C
    ''' and B selected, a clone of B is inserted at index 3, giving A, B, C, B', and index 1 is
    ''' removed, leaving A, C, B' with B' selected.
    ''' </summary>
    Private Sub SortDown(ByVal lst As ListView)
        Dim lstItem As ListViewItem
        Dim iIndex As Integer
        ' The selection is copied first because the inserts and removals below change
        ' SelectedItems while the loop runs.
        Dim arrSelected(lst.SelectedItems.Count - 1) As ListViewItem
        lst.SelectedItems.CopyTo(arrSelected, 0)
        ' Items are handled from the bottom up, so a block of adjacent items moves together.
        For iSel As Integer = arrSelected.Length - 1 To 0 Step -1
            lstItem = arrSelected(iSel)

            iIndex = lst.Items.IndexOf(lstItem)
            If iIndex < lst.Items.Count - 1 Then
                ' The insert goes in before the removal so that iIndex still points at the
                ' original item when RemoveAt runs.
                lst.Items.Insert(iIndex + 2, CType(lst.Items(iIndex).Clone, ListViewItem)).Selected = True
                lst.Items.RemoveAt(iIndex)
                If lst.Name.ToUpper = "lstRows".ToUpper Then
                    ' The field is found by the item's Tag, so each Tag must be a key of the
                    ' collection. Lists other than Rows and Columns change only on screen.
                    GraphPresentation.TablePresentation.Fields.Rows.MoveDown(iIndex, GraphPresentation.TablePresentation.Fields.Rows.Item(lstItem.Tag))
                ElseIf lst.Name.ToUpper = "lstColumns".ToUpper Then
                    GraphPresentation.TablePresentation.Fields.Columns.MoveDown(iIndex, GraphPresentation.TablePresentation.Fields.Columns.Item(lstItem.Tag))
                End If
            End If
        Next
        iIndex = Nothing
        lstItem = Nothing
    End Sub

    ''' <summary>
    ''' Rebuilds the single header column of each list view from the language file, with its width
    ''' taken as a fraction of a panel width; a 200-pixel panel gives a 160-pixel column at 0.8.
    ''' </summary>
    Private Sub FormatListView()
        Dim xmlLangDoc As XmlDocument
        xmlLangDoc = GetLanguageFile()

        lstAvl.Columns.Clear()
        lstAvl.Columns.Add(GetLngStringValue(xmlLangDoc, "AVAILABLE"), CInt(pnlAvl.Width * 0.8), HorizontalAlignment.Left)

        lstRows.Columns.Clear()
        lstRows.Columns.Add(GetLngStringValue(xmlLangDoc, "ROWS"), CInt(pnlRows.Width * 0.8), HorizontalAlignment.Left)

        lstColumns.Columns.Clear()
        lstColumns.Columns.Add(GetLngStringValue(xmlLangDoc, "COLUMNS"), CInt(pnlRows.Width * 0.8), HorizontalAlignment.Left)

        lstPreview.Columns.Clear()
        lstPreview.Columns.Add(GetLngStringValue(xmlLangDoc, "PREVIEW"), CInt(pnlPreview.Width * 0.98), HorizontalAlignment.Left)

        xmlLangDoc = Nothing
    End Sub

    ''' <summary>
    ''' The source is always lstAvl, and the clicked button's name chooses Rows or Columns. Nothing
    ''' moves when no item is selected or the name matches neither button.
    ''' </summary>
    Private Sub btnStep1MoveToRows_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnStep1MoveToRows.Click, btnStep1MoveToColumn.Click
        Dim lstTarget As ListView
        lstSource = lstAvl
        If Not IsNothing(sender) Then
            lstTarget = Nothing
            If DirectCast(sender, GaltaRio.UC.DI_UCXPControl.DI5_HoverGradientButton).Name.ToLower = btnStep1MoveToRows.Name.ToLower Then
                lstTarget = lstRows
            ElseIf DirectCast(sender, GaltaRio.UC.DI_UCXPControl.DI5_HoverGradientButton).Name.ToLower = btnStep1MoveToColumn.Name.ToLower Then
                lstTarget = lstColumns
            End If
            If lstAvl.SelectedItems.Count > 0 AndAlso Not IsNothing(lstTarget) Then
                MoveItems(lstAvl.SelectedItems, lstTarget)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Reads the payload from the first format the data object offers, which is expected to be the
    ''' collection ItemDrag passed to DoDragDrop. Other data, or a drop when no source list is set,
    ''' is ignored.
    ''' </summary>
    Private Sub Item_DragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles lstAvl.DragDrop, lstColumns.DragDrop, lstRows.DragDrop
        Dim dragdropItems As ListView.SelectedListViewItemCollection
        dragdropItems = TryCast(e.Data.GetData(e.Data.GetFormats()(0), True), ListView.SelectedListViewItemCollection)
        If dragdropItems Is Nothing OrElse lstSource Is Nothing Then Exit Sub

        Dim lstTarget As ListView
        lstTarget = DirectCast(sender, ListView)
        MoveItems(dragdropItems, lstTarget)
    End Sub

    ''' <summary>
    ''' Copies items into the target list and its field collection, then removes the accepted ones
    ''' from lstSource. A drop on the list the items came from does nothing. mbRegenrateGraph is set
    ''' whether or not an error occurs.
    ''' </summary>
    Private Sub MoveItems(ByVal lstItems As ListView.SelectedListViewItemCollection, ByVal lstTarget As ListView)
        Dim lstItem As ListViewItem
        Dim SourceTags As String = ""
        Dim IsDelete As Boolean = True

        If lstTarget.Name.ToUpper = lstSource.Name.ToUpper Then
        Else
            Try
                If lstSource Is lstRows OrElse lstSource Is lstColumns Then
                    ' This runs before anything moves, so dependent MD_ items go back to Available
                    ' based on the source list's current selection.
                    RemoveMetadatas(CType(lstSource, GaltaRio.UC.DI_UCRTLControl.RTLListView))
                End If
                For Each lstItem In lstItems
                    If lstItem.Tag Is Nothing Then
                        lstTarget.Items.Add(lstItem.Text).Tag = lstItem.Tag
                    Else
                        ' An MD_ item dropped on Rows or Columns is accepted only if the target
                        ' already holds its parent: MD_IND_ needs indicator_name, MD_SRC_ needs
                        ' ic_name, and MD_AREA_ needs area_name or area_id. Moves back to
                        ' Available are not checked.
                        If lstItem.Tag.ToString.ToUpper.StartsWith("MD_") And lstTarget.Name <> lstAvl.Name Then
                            Dim Idx As Integer
                            Dim Found As Boolean = False
                            For Idx = 0 To lstTarget.Items.Count - 1
                                If lstItem.Tag.ToString.ToUpper.StartsWith("MD_IND_") Then
                                    If lstTarget.Items(Idx).Tag.ToLower = "indicator_name" Then
                                        Found = True
                                        Exit For
                                    End If
                                End If
                                If lstItem.Tag.ToString.ToUpper.StartsWith("MD_SRC_") Then
                                    If lstTarget.Items(Idx).Tag.ToLower = "ic_name" Then
                                        Found = True
                                        Exit For
                                    End If
                                End If
                                If lstItem.Tag.ToString.ToUpper.StartsWith("MD_AREA_") Then
                                    If lstTarget.Items(Idx).Tag.ToLower = "area_name" Or lstTarget.Items(Idx).Tag.ToLower = "area_id" Then
                                        Found = True
                                        Exit For
                                    End If
                                End If
                            Next
                            If Not Found Then
                                ' Each rejected item's position in lstItems is recorded, so
                                ' rejecting items 0 and 2 gives "0,2,". A message is shown for
                                ' every rejected item.
                                SourceTags += lstItems.IndexOf(lstItem) & ","
                                MessageBoxControl.ShowMsg(DIMessage.Graph_MetadataSameTypeDragDropAllowedOnly, Msg_IconType.MsgIcon_Information, Msg_ButtonType.btnOK)
                                IsDelete = False
                            Else
                                lstTarget.Items.Add(lstItem.Text).Tag = lstItem.Tag
                            End If
                        Else
                            lstTarget.Items.Add(lstItem.Text).Tag = lstItem.Tag
                        End If
                    End If
                    ' The field is taken from Fields.All by Tag and added to the collection named
                    ' by the target list. Errors here are swallowed so the remaining items still
                    ' move.
                    Try
                        If IsDelete Then
                            If lstTarget.Name.ToUpper = "lstRows".ToUpper Then
                                GraphPresentation.TablePresentation.Fields.Rows.Add(GraphPresentation.TablePresentation.Fields.All(lstItem.Tag.ToString))
                            ElseIf lstTarget.Name.ToUpper = "lstColumns".ToUpper Then
                                GraphPresentation.TablePresentation.Fields.Columns.Add(GraphPresentation.TablePresentation.Fields.All(lstItem.Tag.ToString))
                            ElseIf lstTarget.Name.ToUpper = "lstAvl".ToUpper Then
                                GraphPresentation.TablePresentation.Fields.Available.Add(GraphPresentation.TablePresentation.Fields.All(lstItem.Tag.ToString))
                            End If
                        End If
                    Catch ex As Exception
                    End Try
                    ' The flag is reset so that one rejected item does not block the items after
                    ' it.
                    IsDelete = True
                Next

                ' The trailing comma leaves an empty last element, so the inner loop stops at
                ' Length - 2. For example, "0,2," splits into "0", "2" and "", and only indexes 0
                ' and 1 are checked. With no rejections, "" gives a one-element array, the loop
                ' runs zero times and every item is removed.
                Dim arrDelIndex() As String = SourceTags.Split(",")
                Dim j As Integer = 0
                Dim IsExists As Boolean = True
                For Each lstItem In lstItems

                    For i As Integer = 0 To arrDelIndex.Length - 2
                        If j = arrDelIndex(i) Then
                            IsExists = False
                        End If
                    Next
                    If IsExists Then
                        lstSource.Items.Remove(lstItem)
                    End If
                    IsExists = True
                    j = j + 1
                Next
                ' Marks the graph for regeneration after the lists change.
                mbRegenrateGraph = True
            Catch ex As Exception
                mbRegenrateGraph = True
                ShowErrorMessage(ex)
            End Try

        End If
    End Sub

    ''' <summary>
    ''' For text data, a KeyState of exactly 1 gives Copy and any other key state gives Move; all
    ''' other data allows every effect.
    ''' </summary>
    Private Sub Item_DragEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles lstAvl.DragEnter, lstColumns.DragEnter, lstRows.DragEnter
        If e.Data.GetDataPresent(System.Windows.Forms.DataFormats.Text) Then
            If e.KeyState = 1 Then
                e.Effect = DragDropEffects.Copy
            Else
                e.Effect = DragDropEffects.Move
            End If
        Else
            e.Effect = DragDropEffects.All
        End If

    End Sub

    Private Sub lstColumns_DragLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstColumns.DragLeave, lstRows.DragLeave
        ' Metadata items are returned to Available by MoveItems when a drop completes.
    End Sub

    ''' <summary>
    ''' lstSource is recorded before the drag starts. DoDragDrop runs until the drop completes, so
    ''' the drop handlers see this list.
    ''' </summary>
    Private Sub ItemDrag(ByVal sender As Object, ByVal e As System.Windows.Forms.ItemDragEventArgs) Handles lstAvl.ItemDrag, lstColumns.ItemDrag, lstRows.ItemDrag
        lstSource = DirectCast(sender, System.Windows.Forms.ListView)
        lstSource.DoDragDrop(lstSource.SelectedItems, DragDropEffects.All)
    End Sub

    ''' <summary>
    ''' When a parent field leaves Rows or Columns, its MD_ items move from that list to lstAvl and
    ''' Fields.Available. indicator_name releases MD_IND_ items and ic_name releases MD_SRC_ items.
    ''' MD_AREA_ items are released only if every area_name or area_id field in the list is among
    ''' those moving. Example: if the list holds both area fields and only area_name is selected,
    ''' area_id stays and the MD_AREA_ items stay.
    ''' </summary>
    Private Sub RemoveMetadatas(ByVal sourceList As GaltaRio.UC.DI_UCRTLControl.RTLListView)
        Try
            Dim bIndicatorType, bIcType, bAreaType As Boolean
            Dim AreaTypeSelectedItems As String = ""
            bIndicatorType = False
            bIcType = False
            bAreaType = False

            ' Every selected item is checked, so each parent type being dragged out is handled.
            ' Area tags are all collected.
            For iCtr As Integer = 0 To sourceList.SelectedItems.Count - 1
                If sourceList.SelectedItems(iCtr).Tag.ToString.ToLower = "indicator_name" Then
                    bIndicatorType = True
                ElseIf sourceList.SelectedItems(iCtr).Tag.ToString.ToLower = "ic_name" Then
                    bIcType = True
                ElseIf sourceList.SelectedItems(iCtr).Tag.ToString.ToLower = "area_name" Or sourceList.SelectedItems(iCtr).Tag.ToString.ToLower = "area_id" Then
                    bAreaType = True
                    ' Wrapping each tag in commas makes Contains match whole tags, such as
                    ' ",area_name,".
                    AreaTypeSelectedItems += "," & sourceList.SelectedItems(iCtr).Tag.ToString.ToLower & ","
                End If
            Next
            If bIndicatorType = True Then
                ' A snapshot array is used because items are removed from the list inside the
                ' loop.
                For Each lstItem As ListViewItem In sourceList.Items.Cast(Of ListViewItem)().ToArray()
                    If Not (lstItem.Tag Is Nothing) Then
                        If (lstItem.Tag.ToString.ToUpper.StartsWith("MD_IND_")) Then
                            lstAvl.Items.Add(lstItem.Text).Tag = lstItem.Tag
                            sourceList.Items.Remove(lstItem)
                            GraphPresentation.TablePresentation.Fields.Available.Add(GraphPresentation.TablePresentation.Fields.All(lstItem.Tag.ToString))
                        End If
                    End If
                Next
            End If
            If bIcType = True Then
                For Each lstItem As ListViewItem In sourceList.Items.Cast(Of ListViewItem)().ToArray()
                    If Not (lstItem.Tag Is Nothing) Then
                        If (lstItem.Tag.ToString.ToUpper.StartsWith("MD_SRC_")) Then
                            lstAvl.Items.Add(lstItem.Text).Tag = lstItem.Tag
                            sourceList.Items.Remove(lstItem)
                            GraphPresentation.TablePresentation.Fields.Available.Add(GraphPresentation.TablePresentation.Fields.All(lstItem.Tag.ToString))
                        End If
                    End If
                Next
            End If
            If bAreaType = True Then
                Dim bAreaOnly As Boolean = True
                ' This pass only reads, so it walks the live collection directly.
                For Each lstItem As ListViewItem In sourceList.Items
                    If Not (lstItem.Tag Is Nothing) Then
                        If lstItem.Tag.ToString.ToLower = "area_name" Or lstItem.Tag.ToString.ToLower = "area_id" Then
                            If Not AreaTypeSelectedItems.Contains(lstItem.Tag.ToString.ToLower) Then
                                bAreaOnly = False
                            End If
                        End If
                    End If
                Next
                If bAreaOnly = True Then
                    For Each lstItem As ListViewItem In sourceList.Items.Cast(Of ListViewItem)().ToArray()
                        If Not (lstItem.Tag Is Nothing) Then
                            If (lstItem.Tag.ToString.ToUpper.StartsWith("MD_AREA_")) Then
                                lstAvl.Items.Add(lstItem.Text).Tag = lstItem.Tag
                                sourceList.Items.Remove(lstItem)
                                GraphPresentation.TablePresentation.Fields.Available.Add(GraphPresentation.TablePresentation.Fields.All(lstItem.Tag.ToString))
                            End If
                        End If
                    Next
                End If
            End If
        Catch ex As Exception
            ' Items moved before an error stay moved.
            ShowErrorMessage(ex)
        End Try
    End Sub

    ''' <summary>
    ''' The listed characters fall through the empty Case branches to e.Handled = True and are
    ''' blocked; any other key exits early and reaches the text box.
    ''' </summary>
    Private Sub txtFileName_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtFileName.KeyPress
        Select Case e.KeyChar
            Case Global.Microsoft.VisualBasic.ChrW(91), Global.Microsoft.VisualBasic.ChrW(93), Global.Microsoft.VisualBasic.ChrW(46)
            Case Global.Microsoft.VisualBasic.ChrW(92), Global.Microsoft.VisualBasic.ChrW(47), Global.Microsoft.VisualBasic.ChrW(42)
            Case Global.Microsoft.VisualBasic.ChrW(34), Global.Microsoft.VisualBasic.ChrW(63), Global.Microsoft.VisualBasic.ChrW(124)
            Case Global.Microsoft.VisualBasic.ChrW(60), Global.Microsoft.VisualBasic.ChrW(62), Global.Microsoft.VisualBasic.ChrW(58), Global.Microsoft.VisualBasic.ChrW(35)
            Case Else
                Exit Sub
        End Select
        e.Handled = True
    End Sub

    ''' <summary>
    ''' Chooses one of three paths: generate a new workbook when LoadNewExcel is set, copy the
    ''' cached Graph.xls, or generate when there is no cache. It then loads the result once per
    ''' change.
    ''' </summary>
    Private Sub InitiateStep3()

        moSpreadsheet.BringToFront()
        If Not (AvoidGraphGeneration) Then
            If Not Directory.Exists(gsFldrStock) Then
                Directory.CreateDirectory(gsFldrStock)
            End If
            ' When a temp presentation exists and either a presentation is open or no cache file
            ' exists, a three-object comparison decides whether to rebuild. Otherwise a
            ' non-Nothing temp presentation leaves LoadNewExcel at its previous value.
            If Not IsNothing(TempGraphPresentation) AndAlso (gbPresentationOpen = True Or Not File.Exists(Path.Combine(msFldrCache, GRAPH_CACHE))) Then
                GraphPresentation.GraphObjectComparison = GaltaRio.Lib.DI_LibBAL.UI.Presentations.Graph.GraphPresentation.ObjectComparison.ThreeObjectComparison
                LoadNewExcel = Not (GraphPresentation.Equals(TempGraphPresentation))
            ElseIf IsNothing(TempGraphPresentation) Then
                LoadNewExcel = True
            End If
            If Not Directory.Exists(Path.Combine(gsFldrStock, "Temp\Graph\")) Then
                Directory.CreateDirectory(Path.Combine(gsFldrStock, "Temp\Graph\"))
            End If
            If LoadNewExcel Then
                GenerateNewExcelFile()
            ElseIf gbPresentationOpen = False And LoadNewExcel = False Then

                ' The cache path is taken only when nothing is open and no rebuild is needed. Old
                ' files in Temp\Graph are cleared, ignoring failures, and the cache is copied in
                ' under the same name.
                If File.Exists(Path.Combine(msFldrCache, GRAPH_CACHE)) Then
                    Try
                        Try
                            DeleteDirectoryFiles(Path.Combine(gsFldrStock, "Temp\Graph\"))
                        Catch ex As Exception
                        End Try
                        File.Copy(Path.Combine(msFldrCache, GRAPH_CACHE), Path.Combine(gsFldrStock, "Temp\Graph\Graph.xls"), True)
                        _ExcelFileName = GRAPH_CACHE
                    Catch ex As Exception
                        _ExcelFileName = ""
                        ShowErrorMessage(ex)
                    End Try
                Else
                    ' Without a cache, Temp\Graph is cleared only in Excel mode before a new
                    ' workbook is generated.
                    If _DbUserPreference.General.ShowExcel = True Then
                        DeleteDirectoryFiles(Path.Combine(gsFldrStock, "Temp\Graph\"))
                    End If
                    GenerateNewExcelFile()
                End If
            End If
            If Not (String.IsNullOrEmpty(_ExcelFileName)) Then
                ' The en-US culture is used for the workbook work, and Finally restores the
                ' original culture even on error or return.
                Dim oThreadCurrent As Thread = Thread.CurrentThread
                Dim oCultureInfo As CultureInfo = oThreadCurrent.CurrentCulture
                Try
                    oThreadCurrent.CurrentCulture = New CultureInfo("en-US")

                    ' When a presentation is open in Excel mode, nothing has changed and Excel
                    ' already has a workbook, the open workbook is kept and nothing is reloaded.
                    If gbPresentationOpen = True AndAlso goUserPreference.General.ShowExcel = True AndAlso LoadNewExcel = False AndAlso goExcel.ExcelApp.Workbooks.Count > 0 Then

                    ElseIf _DbUserPreference.General.ShowExcel Then

                        ' In Excel mode the spreadsheet control is hidden and Excel shows the
                        ' workbook; otherwise the file is loaded into the control.
                        moSpreadsheet.Visible = False

                        LoadExcel()

                    Else
                        moSpreadsheet.Visible = True
                        LoadSpreadsheetGear(_ExcelFileName)
                    End If
                    LoadNewExcel = False
                    ' After the first successful load, later calls compare presentations instead
                    ' of copying the cache.
                    gbPresentationOpen = True
                Catch ex As Exception
                    ' Returning here skips mbProcessedStep3, so the step stays unprocessed.
                    pnlExcel.BringToFront()
                    ShowErrorMessage(ex)
                    Return
                Finally
                    oThreadCurrent.CurrentCulture = oCultureInfo
                End Try
                mbProcessedStep3 = True
                pnlExcel.BringToFront()
            End If
        End If

    End Sub

    ''' <summary>
    ''' Deletes only the files, not subfolders, and does nothing if the folder is missing; a failed
    ''' delete throws to the caller.
    ''' </summary>
    Private Sub DeleteDirectoryFiles(ByVal directoryPath As String)
        If Directory.Exists(directoryPath) Then
            Dim lstfiles As String() = Directory.GetFiles(directoryPath)
            For Iter As Integer = 0 To lstfiles.Length - 1
                File.Delete(lstfiles(Iter))
            Next
        End If
    End Sub

    ''' <summary>
    ''' Runs only in Excel mode. Excel is attached to the main form's panel, any open workbook is
    ''' closed, the template is copied under a time-based name and saved, and GeneratePresentation
    ''' then writes the graph into that copy.
    ''' </summary>
    Private Sub GenerateExcelFile()
        If _DbUserPreference.General.ShowExcel Then
            Dim oCurrentThread As Thread = Thread.CurrentThread
            Dim oCultureInfo As CultureInfo = oCurrentThread.CurrentCulture

            oCurrentThread.CurrentCulture = New CultureInfo("en-US")

            Try

                goExcel.SetParent(goFrmMain.pnlExcelParent.Handle.ToInt32())

                If IsGenerateNewExcelFile Then
                    If Not IsNothing(goExcel) AndAlso Not (IsNothing(goExcel.ExcelApp)) Then
                        goExcel.CloseWorkbook()
                    End If
                    ' The time parts are joined without padding, so two calls in the same second
                    ' produce the same name, and the copy below overwrites the earlier file.
                    _ExcelFileName = Date.Now.Year.ToString & Date.Now.Month.ToString & Date.Now.Day & Date.Now.TimeOfDay.Hours.ToString & Date.Now.TimeOfDay.Minutes.ToString & Date.Now.TimeOfDay.Seconds.ToString & ".xls"
                    System.IO.File.Copy(Path.Combine(gsFldrGraphTemplate, "GraphExcelTemplate.xls"), System.IO.Path.Combine(System.IO.Path.Combine(gsFldrStock, "Temp\Graph\"), _ExcelFileName), True)
                    clsExcel.SaveTemplate(goExcel, gsFldrGraphTemplate, Path.Combine(Path.Combine(gsFldrStock, "Temp\Graph\"), _ExcelFileName))
                    goExcel.CloseWorkbook()
                End If
            Catch ex As Exception
                _ExcelFileName = ""
                ShowErrorMessage(ex)
                ' Finally still restores the culture, and both generation and focus are skipped.
                Return
            Finally
                oCurrentThread.CurrentCulture = oCultureInfo
            End Try

            If IsGenerateNewExcelFile Then
                ' The presentation is written into the copied template, and the returned name is
                ' used afterwards. This is skipped when the copy above fails.
                _ExcelFileName = GraphPresentation.TablePresentation.GeneratePresentation(Path.Combine(gsFldrStock, "Temp\Graph\"), _ExcelFileName)
            End If
            ' Runs whenever Excel mode is on and the earlier steps did not fail, including when no
            ' new file was generated.
            SetFocusOnGraphSeet()
        End If

    End Sub


End Class
