' Stand-in for the Infragistics UltraGrid data grid, built on a WinForms DataGridView in virtual
' mode. It shows the rows of a bound DataTable (or DataView) in band 0: columns with their
' captions, widths, order and formats; sorting by header click; group-by rows made by dragging a
' header into the group-by box; a filter list in the headers of filterable columns; selection,
' the active row and cell, editing with BeforeCellUpdate and CellDataError; and the row, cell,
' header and alternate-row appearances. A row with child rows (the bound table's first child
' relation, band 1) shows them under itself when its +/- sign is clicked.
Imports System.ComponentModel
Imports System.Globalization

Namespace Infragistics.Win.UltraWinGrid

    Public Class UltraGrid
        Inherits UserControl
        Implements ISupportInitialize

        Public Event InitializeLayout(ByVal sender As Object, ByVal e As InitializeLayoutEventArgs)
        Public Event InitializeRow(ByVal sender As Object, ByVal e As InitializeRowEventArgs)
        Public Event InitializeGroupByRow(ByVal sender As Object, ByVal e As InitializeGroupByRowEventArgs)
        Public Event AfterSortChange(ByVal sender As Object, ByVal e As BandEventArgs)
        Public Event AfterRowFilterChanged(ByVal sender As Object, ByVal e As AfterRowFilterChangedEventArgs)
        Public Event BeforeCellActivate(ByVal sender As Object, ByVal e As CancelableCellEventArgs)
        ''' <summary>Raised by a click on the active cell of a colour column, which has a colour list.</summary>
        Public Event BeforeCellListDropDown(ByVal sender As Object, ByVal e As CancelableCellEventArgs)
        Public Event BeforeCellUpdate(ByVal sender As Object, ByVal e As BeforeCellUpdateEventArgs)
        Public Event CellDataError(ByVal sender As Object, ByVal e As CellDataErrorEventArgs)

        Private Const FILTER_GLYPH_WIDTH As Integer = 16
        Private Const GROUP_INDENT As Integer = 16

        Private WithEvents moView As GridView
        Private WithEvents moGroupBox As FlowLayoutPanel
        Private ReadOnly moLayout As UltraGridLayout
        Private ReadOnly moFilterMenu As New ContextMenuStrip()
        Private moDataSource As Object
        Private moChildRelation As DataRelation

        ' The model: every bound row, the top-level rows after filter, sort and grouping, and the
        ' rows on screen (the view's row i shows moDisplay(i)).
        Private moAllRows As New List(Of UltraGridRow)
        Private moTopRows As New List(Of UltraGridRow)
        Private moDisplay As New List(Of UltraGridRow)
        Private moSelection As New List(Of UltraGridRow)

        Private mbRowsDirty As Boolean
        Private mbDisplayDirty As Boolean
        Private mbColumnsDirty As Boolean
        Private mbViewDirty As Boolean
        Private mbSyncPosted As Boolean
        Private mbSyncing As Boolean
        Private mbValidating As Boolean

        ' The cell being committed from the editor, its converted value and the typed text.
        Private moEditCell As UltraGridCell
        Private msEditText As String
        Private moPushCell As UltraGridCell
        Private moPushValue As Object

        Private moFilterColumn As UltraGridColumn
        Private moEnteredCell As UltraGridCell
        Private moDragColumn As UltraGridColumn
        Private moDragStart As Point
        Private moBoldFont As Font
        Private msGroupBoxState As String

        Public Sub New()
            moLayout = New UltraGridLayout(Me, AddressOf RequestSync)
            moView = New GridView()
            moView.Dock = DockStyle.Fill
            moView.VirtualMode = True
            moView.AllowUserToAddRows = False
            moView.AllowUserToDeleteRows = False
            moView.AllowUserToResizeRows = False
            moView.BorderStyle = System.Windows.Forms.BorderStyle.None
            moView.EditMode = DataGridViewEditMode.EditOnKeystrokeOrF2
            moGroupBox = New FlowLayoutPanel()
            moGroupBox.Dock = DockStyle.Top
            moGroupBox.Height = 28
            moGroupBox.WrapContents = False
            moGroupBox.AllowDrop = True
            Controls.Add(moView)
            Controls.Add(moGroupBox)
            RequestSync()
        End Sub

#Region " Public members "

        Public ReadOnly Property DisplayLayout() As UltraGridLayout
            Get
                Return moLayout
            End Get
        End Property

        ''' <summary>A DataTable, DataView or DataSet (its first table); Nothing clears the grid.</summary>
        Public Property DataSource() As Object
            Get
                Return moDataSource
            End Get
            Set(ByVal value As Object)
                moDataSource = value
                DataBind()
            End Set
        End Property

        Public Sub DataBind()
            Dim band As UltraGridBand = moLayout.Bands(0)
            Dim view As DataView = Nothing
            If TypeOf moDataSource Is DataTable Then
                view = CType(moDataSource, DataTable).DefaultView
            ElseIf TypeOf moDataSource Is DataView Then
                view = CType(moDataSource, DataView)
            ElseIf TypeOf moDataSource Is DataSet AndAlso CType(moDataSource, DataSet).Tables.Count > 0 Then
                view = CType(moDataSource, DataSet).Tables(0).DefaultView
            End If

            band.Bind(If(view Is Nothing, Nothing, view.Table))
            ' Only the bound table's first child relation becomes a band, and only one level deep.
            ' The library's grid shows a band for each child relation and for the relations of
            ' those bands in turn.
            moChildRelation = If(view Is Nothing OrElse view.Table.ChildRelations.Count = 0, Nothing, view.Table.ChildRelations(0))
            moLayout.Bands.BindChild(If(moChildRelation Is Nothing, Nothing, moChildRelation.ChildTable))
            ' The rows are read once, here. Rows later added to or removed from the table appear
            ' only after the next DataBind or DataSource assignment, while the library's grid
            ' follows the data source's list changes as they happen.
            moAllRows = New List(Of UltraGridRow)
            If view IsNot Nothing Then
                For Each rowView As DataRowView In view
                    moAllRows.Add(New UltraGridRow(Me, band, rowView.Row))
                Next
            End If
            moSelection.Clear()
            mbColumnsDirty = True
            BuildRows()

            RaiseEvent InitializeLayout(Me, New InitializeLayoutEventArgs())
            ' InitializeRow is raised only for band 0's rows. The library's grid raises it for the
            ' rows of every band, child rows included.
            For Each row As UltraGridRow In moAllRows
                RaiseEvent InitializeRow(Me, New InitializeRowEventArgs(row))
            Next
            RequestSync()
        End Sub

        ''' <summary>The top-level rows: group-by rows while the grid is grouped.</summary>
        Public ReadOnly Property Rows() As RowsCollection
            Get
                If mbRowsDirty Then BuildRows()
                Return New RowsCollection(moLayout.Bands(0), moTopRows)
            End Get
        End Property

        Public Property ActiveRow() As UltraGridRow
            Get
                EnsureSynced()
                If moView.CurrentCell Is Nothing Then Return Nothing
                Return DisplayRow(moView.CurrentCell.RowIndex)
            End Get
            Set(ByVal value As UltraGridRow)
                EnsureSynced()
                ' Nothing, or a row that is not on screen, leaves the current cell as it is. In
                ' the library's grid, setting Nothing clears the active row.
                Dim index As Integer = moDisplay.IndexOf(value)
                Dim column As DataGridViewColumn = FirstVisibleColumn()
                If index >= 0 AndAlso column IsNot Nothing Then SetCurrentCell(index, column.Index)
            End Set
        End Property

        Public ReadOnly Property ActiveCell() As UltraGridCell
            Get
                EnsureSynced()
                If moView.CurrentCell Is Nothing Then Return Nothing
                Dim row As UltraGridRow = DisplayRow(moView.CurrentCell.RowIndex)
                If row Is Nothing OrElse row.Cells Is Nothing Then Return Nothing
                Return row.Cells(ModelColumn(moView.CurrentCell.ColumnIndex).Index)
            End Get
        End Property

        Public ReadOnly Property Selected() As UltraGridSelected
            Get
                ' A copy taken at the time of the call. It does not follow later selection
                ' changes, and changing it leaves the grid's selection as it is. The library's
                ' Selected collections are live, and adding a row to them selects that row.
                Return New UltraGridSelected(moSelection.ToList())
            End Get
        End Property

        ''' <summary>Themes are WinForms' own here; the value is held only.</summary>
        Public Property SupportThemes() As Boolean = True

        ''' <summary>CommitRow ends the cell edit in progress; False if the edit could not be committed.</summary>
        Public Function PerformAction(ByVal action As UltraGridAction) As Boolean
            ' The action argument is never read, so any value only ends the current cell edit. The
            ' library's grid carries out whichever action is named.
            Return moView.EndEdit()
        End Function

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub

#End Region

#Region " Model "

        ''' <summary>Filters, sorts and groups the bound rows into the top-level rows.</summary>
        Private Sub BuildRows()
            mbRowsDirty = False
            mbDisplayDirty = True
            Dim band As UltraGridBand = moLayout.Bands(0)
            Dim rows As IEnumerable(Of UltraGridRow) = moAllRows.Where(AddressOf PassesFilters)

            ' ExternalSortSingle leaves the order of the rows to the program; groups still form.
            Dim external As Boolean = moLayout.Resolve(Function(o) o.HeaderClickAction, HeaderClickAction.Default) = HeaderClickAction.ExternalSortSingle
            Dim ordered As IOrderedEnumerable(Of UltraGridRow) = Nothing
            For Each column As UltraGridColumn In band.SortedColumns
                If external AndAlso Not column.IsGroupByColumn Then Continue For
                Dim dataColumn As DataColumn = column.DataColumn
                Dim key As Func(Of UltraGridRow, Object) = Function(r) r.DataRow(dataColumn)
                Dim descending As Boolean = column.SortIndicator = SortIndicator.Descending
                If ordered Is Nothing Then
                    ordered = If(descending, rows.OrderByDescending(key, ValueComparer.Instance), rows.OrderBy(key, ValueComparer.Instance))
                Else
                    ordered = If(descending, ordered.ThenByDescending(key, ValueComparer.Instance), ordered.ThenBy(key, ValueComparer.Instance))
                End If
            Next
            If ordered IsNot Nothing Then rows = ordered

            Dim groupColumns As List(Of UltraGridColumn) = band.SortedColumns.Where(Function(c) c.IsGroupByColumn).ToList()
            moTopRows = GroupRows(rows.ToList(), groupColumns, 0)
        End Sub

        Private Function GroupRows(ByVal rows As List(Of UltraGridRow), ByVal groupColumns As List(Of UltraGridColumn), ByVal level As Integer) As List(Of UltraGridRow)
            If level >= groupColumns.Count Then
                For i As Integer = 0 To rows.Count - 1
                    rows(i).SetIndex(i)
                Next
                Return rows
            End If

            Dim column As UltraGridColumn = groupColumns(level)
            Dim expanded As Boolean = moLayout.Resolve(Function(o) o.GroupByRowInitialExpansionState, GroupByRowInitialExpansionState.Default) = GroupByRowInitialExpansionState.Expanded
            Dim groups As New List(Of UltraGridRow)
            Dim first As Integer = 0
            While first < rows.Count
                Dim value As Object = rows(first).DataRow(column.DataColumn)
                Dim last As Integer = first
                While last + 1 < rows.Count AndAlso ValueComparer.Instance.Compare(rows(last + 1).DataRow(column.DataColumn), value) = 0
                    last += 1
                End While
                Dim oGroup As New UltraGridGroupByRow(Me, column, value, level, GroupRows(rows.GetRange(first, last - first + 1), groupColumns, level + 1))
                oGroup.Expanded = expanded
                oGroup.SetIndex(groups.Count)
                groups.Add(oGroup)
                RaiseEvent InitializeGroupByRow(Me, New InitializeGroupByRowEventArgs(oGroup))
                first = last + 1
            End While
            Return groups
        End Function

        Private Function PassesFilters(ByVal row As UltraGridRow) As Boolean
            For Each filter As ColumnFilter In moLayout.Bands(0).ColumnFilters.Values
                If Not filter.Matches(row.DataRow(filter.Column.DataColumn)) Then Return False
            Next
            Return True
        End Function

        Private Sub BuildDisplay()
            mbDisplayDirty = False
            moDisplay = New List(Of UltraGridRow)
            AddDisplayRows(moTopRows)
        End Sub

        Private Sub AddDisplayRows(ByVal rows As IEnumerable(Of UltraGridRow))
            For Each row As UltraGridRow In rows
                moDisplay.Add(row)
                Dim oGroup As UltraGridGroupByRow = TryCast(row, UltraGridGroupByRow)
                If oGroup IsNot Nothing AndAlso oGroup.Expanded Then AddDisplayRows(oGroup.Rows)
                ' All of a row's child rows become one display row that PaintChildBand draws as
                ' text. No child row can be activated, selected or edited on its own, while the
                ' library's child band rows are full grid rows.
                If oGroup Is Nothing AndAlso row.Expanded AndAlso HasChildRows(row) Then moDisplay.Add(New ChildBandRow(Me, moLayout.Bands(1), row.DataRow.GetChildRows(moChildRelation)))
            Next
        End Sub

        Private Function HasChildRows(ByVal row As UltraGridRow) As Boolean
            Return moChildRelation IsNot Nothing AndAlso row.DataRow IsNot Nothing AndAlso row.DataRow.RowState <> DataRowState.Deleted AndAlso row.DataRow.GetChildRows(moChildRelation).Length > 0
        End Function

        ''' <summary>The first cell on screen of a row with child rows holds the row's +/- sign.</summary>
        Private Function IsExpanderCell(ByVal row As UltraGridRow, ByVal columnIndex As Integer) As Boolean
            Return row IsNot Nothing AndAlso moView.Columns(columnIndex) Is FirstVisibleColumn() AndAlso HasChildRows(row)
        End Function

        Private Function DisplayRow(ByVal index As Integer) As UltraGridRow
            If index < 0 OrElse index >= moDisplay.Count Then Return Nothing
            Return moDisplay(index)
        End Function

        Private Function FilterAllowed(ByVal column As UltraGridColumn) As Boolean
            If column.AllowRowFiltering <> DefaultableBoolean.Default Then Return column.AllowRowFiltering = DefaultableBoolean.True
            Return moLayout.Resolve(Function(o) o.AllowRowFiltering, DefaultableBoolean.False) = DefaultableBoolean.True
        End Function

        Friend Sub OnSortChanged(ByVal band As UltraGridBand)
            mbRowsDirty = True
            RequestSync()
            RaiseEvent AfterSortChange(Me, New BandEventArgs())
        End Sub

        ''' <summary>Raises BeforeCellUpdate; False when the handler cancels the change.</summary>
        Friend Function AllowUpdate(ByVal cell As UltraGridCell, ByVal newValue As Object) As Boolean
            Dim e As New BeforeCellUpdateEventArgs(cell, newValue)
            RaiseEvent BeforeCellUpdate(Me, e)
            Return Not e.Cancel
        End Function

        Friend Function EditText(ByVal cell As UltraGridCell) As String
            If cell Is moEditCell Then Return msEditText
            Return Nothing
        End Function

        Friend Function IsEditing(ByVal cell As UltraGridCell) As Boolean
            Return moView.IsCurrentCellInEditMode AndAlso ActiveCell Is cell
        End Function

        Friend Sub ActivateCell(ByVal cell As UltraGridCell)
            EnsureSynced()
            Dim index As Integer = moDisplay.IndexOf(cell.Row)
            If index >= 0 AndAlso GetViewColumn(cell.Column).Visible Then SetCurrentCell(index, GetViewColumn(cell.Column).Index)
        End Sub

        Friend Shared Function ConvertValue(ByVal value As Object, ByVal type As Type) As Object
            If value Is Nothing OrElse IsDBNull(value) Then Return DBNull.Value
            If type Is GetType(Object) OrElse type.IsInstanceOfType(value) Then Return value
            If TypeOf value Is String AndAlso CStr(value).Length = 0 Then Return DBNull.Value
            Return Convert.ChangeType(value, type, CultureInfo.CurrentCulture)
        End Function

        Friend Function HitTestElement(ByVal point As Point) As UIElement
            EnsureSynced()
            Dim hit As DataGridView.HitTestInfo = moView.HitTest(point.X - moView.Left, point.Y - moView.Top)
            Dim column As UltraGridColumn = Nothing
            If hit.ColumnIndex >= 0 Then column = CType(moView.Columns(hit.ColumnIndex).Tag, UltraGridColumn)
            ' Only the column comes with the element: GetContext gives Nothing when asked for a
            ' row or cell. The library's element also gives the row and cell under the point.
            Return New UIElement(Me, column)
        End Function

#End Region

#Region " View "

        Friend Sub Repaint()
            moView.Invalidate()
        End Sub

        ''' <summary>Brings the view up to the model on the next turn of the message loop.</summary>
        Friend Sub RequestSync()
            mbViewDirty = True
            If IsHandleCreated AndAlso Not Disposing AndAlso Not mbSyncPosted Then
                mbSyncPosted = True
                BeginInvoke(New MethodInvoker(AddressOf PostedSync))
            End If
        End Sub

        Private Sub PostedSync()
            mbSyncPosted = False
            If Not IsDisposed Then EnsureSynced()
        End Sub

        Private Sub EnsureSynced()
            ' While the view commits an edit it must not be rebuilt; the commit requests it after.
            If mbViewDirty AndAlso Not mbSyncing AndAlso Not mbValidating Then SyncView()
        End Sub

        Private Sub SyncView()
            mbSyncing = True
            Try
                mbViewDirty = False
                If mbRowsDirty Then BuildRows()
                If moView.IsCurrentCellInEditMode Then moView.EndEdit()
                Dim active As UltraGridRow = Nothing
                If moView.CurrentCell IsNot Nothing Then active = DisplayRow(moView.CurrentCell.RowIndex)

                Dim rowSelect As Boolean = moLayout.Resolve(Function(o) o.CellClickAction, CellClickAction.Default) = CellClickAction.RowSelect
                Dim selectionMode As DataGridViewSelectionMode = If(rowSelect, DataGridViewSelectionMode.FullRowSelect, DataGridViewSelectionMode.RowHeaderSelect)
                If moView.SelectionMode <> selectionMode Then moView.SelectionMode = selectionMode
                Dim eSelectType As SelectType = moLayout.Resolve(Function(o) o.SelectTypeRow, SelectType.Default)
                Dim multiSelect As Boolean = eSelectType <> SelectType.None AndAlso eSelectType <> SelectType.Single
                If moView.MultiSelect <> multiSelect Then moView.MultiSelect = multiSelect
                Dim readOnlyView As Boolean = rowSelect OrElse moLayout.Resolve(Function(o) o.AllowUpdate, DefaultableBoolean.Default) = DefaultableBoolean.False
                If moView.ReadOnly <> readOnlyView Then moView.ReadOnly = readOnlyView
                Dim rowHeaders As Boolean = moLayout.Resolve(Function(o) o.RowSelectors, DefaultableBoolean.Default) <> DefaultableBoolean.False
                If moView.RowHeadersVisible <> rowHeaders Then moView.RowHeadersVisible = rowHeaders
                moView.BackgroundColor = FirstColor(BackColor, moLayout.Appearance.BackColor)

                If mbColumnsDirty Then BuildViewColumns()
                SyncColumns()

                If mbDisplayDirty Then
                    BuildDisplay()
                    moView.RowCount = 0
                    If moView.Columns.Count > 0 Then moView.RowCount = moDisplay.Count
                    For i As Integer = 0 To moView.RowCount - 1
                        Dim oChildren As ChildBandRow = TryCast(moDisplay(i), ChildBandRow)
                        If oChildren IsNot Nothing Then moView.Rows(i).Height = (oChildren.DataRows.Length + 1) * moView.RowTemplate.Height
                    Next
                    Dim index As Integer = moDisplay.IndexOf(active)
                    Dim column As DataGridViewColumn = FirstVisibleColumn()
                    If index >= 0 AndAlso column IsNot Nothing Then moView.CurrentCell = moView.Rows(index).Cells(column.Index)
                    moSelection.RemoveAll(Function(r) Not moDisplay.Contains(r))
                    ShowSelection()
                End If

                ExtendLastColumn()
                SyncGroupBox()
                moView.Invalidate()
            Finally
                mbSyncing = False
            End Try
        End Sub

        ''' <summary>
        ''' The view's columns, made in the order of the columns on screen (the view's own
        ''' DisplayIndex does not reorder reliably under Mono); each one's Tag is its column.
        ''' </summary>
        Private Sub BuildViewColumns()
            mbColumnsDirty = False
            mbDisplayDirty = True
            moView.Columns.Clear()
            For Each column As UltraGridColumn In moLayout.Bands(0).Columns.Positions
                Dim viewColumn As DataGridViewColumn
                If column.DataType Is GetType(Boolean) Then
                    viewColumn = New DataGridViewCheckBoxColumn()
                    viewColumn.ValueType = GetType(Boolean)
                Else
                    viewColumn = New DataGridViewTextBoxColumn()
                    viewColumn.ValueType = GetType(String)
                End If
                viewColumn.Name = column.Key
                viewColumn.Tag = column
                viewColumn.SortMode = DataGridViewColumnSortMode.Programmatic
                moView.Columns.Add(viewColumn)
            Next
        End Sub

        Private Sub SyncColumns()
            Dim band As UltraGridBand = moLayout.Bands(0)
            If Not band.Columns.Positions.SequenceEqual(moView.Columns.Cast(Of DataGridViewColumn)().Select(Function(c) CType(c.Tag, UltraGridColumn))) Then BuildViewColumns()
            For Each column As UltraGridColumn In band.Columns.Positions
                Dim viewColumn As DataGridViewColumn = GetViewColumn(column)
                viewColumn.AutoSizeMode = DataGridViewAutoSizeColumnMode.None
                viewColumn.HeaderText = column.Header.Caption
                viewColumn.Visible = Not column.Hidden
                viewColumn.Width = Math.Max(viewColumn.MinimumWidth, Math.Min(column.Width, 65536))
                ' A Color column is read-only in the view and shows only a swatch. The library's
                ' grid edits a Color cell with a colour picker that drops down from the cell.
                viewColumn.ReadOnly = column.CellActivation <> Activation.AllowEdit OrElse column.DataType Is GetType(Color)
                viewColumn.DefaultCellStyle.Alignment = ToAlignment(FirstAlign(column.CellAppearance, band.Override.CellAppearance, moLayout.Override.CellAppearance))
                ' Only TextHAlign is taken from the header appearances. Their colours, image and
                ' Bold never reach the header, while the library's grid paints headers with them.
                viewColumn.HeaderCell.Style.Alignment = ToAlignment(FirstAlign(column.Header.Appearance, band.Override.HeaderAppearance, moLayout.Override.HeaderAppearance))
                Select Case column.SortIndicator
                    Case SortIndicator.Ascending
                        viewColumn.HeaderCell.SortGlyphDirection = SortOrder.Ascending
                    Case SortIndicator.Descending
                        viewColumn.HeaderCell.SortGlyphDirection = SortOrder.Descending
                    Case Else
                        viewColumn.HeaderCell.SortGlyphDirection = SortOrder.None
                End Select
            Next
        End Sub

        ''' <summary>
        ''' ExtendLastColumn: the last column on screen takes the room the others leave, never less
        ''' than its own width (a fill column shrinks to nothing when the others overflow).
        ''' </summary>
        Private Sub ExtendLastColumn()
            Dim visible As List(Of DataGridViewColumn) = moView.Columns.Cast(Of DataGridViewColumn)().Where(Function(c) c.Visible).ToList()
            If visible.Count = 0 OrElse moLayout.AutoFitStyle <> AutoFitStyle.ExtendLastColumn Then Return
            Dim room As Integer = moView.ClientSize.Width - If(moView.RowHeadersVisible, moView.RowHeadersWidth, 0) - visible.Take(visible.Count - 1).Sum(Function(c) c.Width)
            If moView.Controls.OfType(Of VScrollBar)().Any(Function(b) b.Visible) Then room -= SystemInformation.VerticalScrollBarWidth
            visible.Last().Width = Math.Max(visible.Last().Width, room)
        End Sub

        Private Sub SyncGroupBox()
            Dim box As GroupByBox = moLayout.GroupByBox
            moGroupBox.Visible = Not box.Hidden
            moGroupBox.BackColor = FirstColor(SystemColors.ControlDark, box.Appearance.BackColor)
            Dim groupColumns As List(Of UltraGridColumn) = moLayout.Bands(0).SortedColumns.Where(Function(c) c.IsGroupByColumn).ToList()
            Dim state As String = box.Prompt & String.Concat(groupColumns.Select(Function(c) "|" & c.Header.Caption & c.SortIndicator.ToString()))
            If state = msGroupBoxState Then Return
            msGroupBoxState = state
            For Each child As Control In moGroupBox.Controls.Cast(Of Control)().ToList()
                child.Dispose()
            Next
            If groupColumns.Count = 0 Then
                Dim prompt As New Label()
                prompt.AutoSize = True
                prompt.Margin = New Padding(6)
                prompt.Text = box.Prompt
                prompt.ForeColor = FirstColor(SystemColors.ControlText, box.PromptAppearance.ForeColor)
                AddGroupBoxChild(prompt)
            End If
            ' Each grouped column shows as a button; clicking it ungroups the column.
            For Each column As UltraGridColumn In groupColumns
                Dim chip As New Button()
                chip.AutoSize = True
                chip.Text = column.Header.Caption & If(column.SortIndicator = SortIndicator.Descending, " ▼", " ▲")
                chip.Tag = column
                AddHandler chip.Click, AddressOf GroupChip_Click
                AddGroupBoxChild(chip)
            Next
        End Sub

        Private Sub AddGroupBoxChild(ByVal child As Control)
            child.AllowDrop = True
            AddHandler child.DragEnter, AddressOf moGroupBox_DragEnter
            AddHandler child.DragDrop, AddressOf moGroupBox_DragDrop
            moGroupBox.Controls.Add(child)
        End Sub

        Private Sub SetCurrentCell(ByVal rowIndex As Integer, ByVal columnIndex As Integer)
            Dim wasSyncing As Boolean = mbSyncing
            mbSyncing = True
            Try
                moView.CurrentCell = moView.Rows(rowIndex).Cells(columnIndex)
                ShowSelection()
            Finally
                mbSyncing = wasSyncing
            End Try
        End Sub

        Private Function FirstVisibleColumn() As DataGridViewColumn
            Return moView.Columns.Cast(Of DataGridViewColumn)().FirstOrDefault(Function(c) c.Visible)
        End Function

        Private Function GetViewColumn(ByVal column As UltraGridColumn) As DataGridViewColumn
            Return moView.Columns(column.Key)
        End Function

        Private Function ModelColumn(ByVal viewIndex As Integer) As UltraGridColumn
            Return CType(moView.Columns(viewIndex).Tag, UltraGridColumn)
        End Function

        ''' <summary>Shows the selected rows of the model in the view.</summary>
        Private Sub ShowSelection()
            moView.ClearSelection()
            For Each row As UltraGridRow In moSelection
                Dim index As Integer = moDisplay.IndexOf(row)
                If index >= 0 Then moView.Rows(index).Selected = True
            Next
        End Sub

        Private Shared Function FirstColor(ByVal fallback As Color, ByVal ParamArray appearances As Color()) As Color
            For Each c As Color In appearances
                If Not c.IsEmpty AndAlso c.A > 0 Then Return c
            Next
            Return fallback
        End Function

        Private Shared Function FirstAlign(ByVal ParamArray appearances As Appearance()) As HAlign
            For Each a As Appearance In appearances
                If a IsNot Nothing AndAlso a.TextHAlign <> HAlign.Default Then Return a.TextHAlign
            Next
            Return HAlign.Default
        End Function

        Private Shared Function ToAlignment(ByVal align As HAlign) As DataGridViewContentAlignment
            Select Case align
                Case HAlign.Center
                    Return DataGridViewContentAlignment.MiddleCenter
                Case HAlign.Right
                    Return DataGridViewContentAlignment.MiddleRight
                Case Else
                    Return DataGridViewContentAlignment.MiddleLeft
            End Select
        End Function

        ''' <summary>The appearances that style a data cell, the most particular first.</summary>
        Private Function CellAppearances(ByVal row As UltraGridRow, ByVal column As UltraGridColumn, ByVal alternate As Boolean) As List(Of Appearance)
            Dim band As UltraGridBand = moLayout.Bands(0)
            Dim list As New List(Of Appearance)
            Dim cell As UltraGridCell = row.CellIfMade(column.Index)
            If cell IsNot Nothing Then list.Add(cell.AppearanceIfSet)
            list.Add(row.AppearanceIfSet)
            list.Add(column.CellAppearance)
            list.Add(band.Override.CellAppearance)
            list.Add(moLayout.Override.CellAppearance)
            If alternate Then
                list.Add(band.Override.RowAlternateAppearance)
                list.Add(moLayout.Override.RowAlternateAppearance)
            End If
            list.Add(band.Override.RowAppearance)
            list.Add(moLayout.Override.RowAppearance)
            list.RemoveAll(Function(a) a Is Nothing)
            Return list
        End Function

#End Region

#Region " View events "

        Protected Overrides Sub OnHandleCreated(ByVal e As EventArgs)
            MyBase.OnHandleCreated(e)
            If mbViewDirty Then RequestSync()
        End Sub

        Protected Overrides Sub OnBackColorChanged(ByVal e As EventArgs)
            MyBase.OnBackColorChanged(e)
            RequestSync()
        End Sub

        Protected Overrides Sub OnContextMenuChanged(ByVal e As EventArgs)
            MyBase.OnContextMenuChanged(e)
            moView.ContextMenu = ContextMenu
        End Sub

        Private Sub moView_CellValueNeeded(ByVal sender As Object, ByVal e As DataGridViewCellValueEventArgs) Handles moView.CellValueNeeded
            Dim row As UltraGridRow = DisplayRow(e.RowIndex)
            If row Is Nothing OrElse row.DataRow Is Nothing Then Return
            Dim column As UltraGridColumn = CType(moView.Columns(e.ColumnIndex).Tag, UltraGridColumn)
            Dim value As Object = row.ValueOf(column)
            If column.DataType Is GetType(Boolean) Then
                e.Value = If(IsDBNull(value), False, value)
            Else
                e.Value = column.FormatValue(value)
            End If
        End Sub

        Private Sub moView_CellFormatting(ByVal sender As Object, ByVal e As DataGridViewCellFormattingEventArgs) Handles moView.CellFormatting
            Dim row As UltraGridRow = DisplayRow(e.RowIndex)
            If row Is Nothing OrElse row.DataRow Is Nothing OrElse e.ColumnIndex < 0 Then Return
            Dim column As UltraGridColumn = CType(moView.Columns(e.ColumnIndex).Tag, UltraGridColumn)
            Dim appearances As List(Of Appearance) = CellAppearances(row, column, e.RowIndex Mod 2 = 1)
            Dim back As Color = FirstColor(Color.Empty, appearances.Select(Function(a) a.BackColor).ToArray())
            If Not back.IsEmpty Then e.CellStyle.BackColor = back
            Dim fore As Color = FirstColor(Color.Empty, appearances.Select(Function(a) a.ForeColor).ToArray())
            If Not fore.IsEmpty Then e.CellStyle.ForeColor = fore
            Dim align As HAlign = FirstAlign(appearances.ToArray())
            If align <> HAlign.Default Then e.CellStyle.Alignment = ToAlignment(align)
            Dim bold As Appearance = appearances.FirstOrDefault(Function(a) a.FontData.Bold <> DefaultableBoolean.Default)
            If bold IsNot Nothing AndAlso bold.FontData.Bold = DefaultableBoolean.True Then
                If moBoldFont Is Nothing Then moBoldFont = New Font(moView.Font, FontStyle.Bold)
                e.CellStyle.Font = moBoldFont
            End If
            Dim band As UltraGridBand = moLayout.Bands(0)
            ' ActiveRowAppearance colours the view's selection. It therefore shows on every
            ' selected row, and not on an active row that is unselected, while the library applies
            ' it to the active row alone.
            Dim active As Appearance() = {band.Override.ActiveRowAppearance, moLayout.Override.ActiveRowAppearance}
            Dim selectionBack As Color = FirstColor(Color.Empty, active.Select(Function(a) a.BackColor).ToArray())
            If Not selectionBack.IsEmpty Then e.CellStyle.SelectionBackColor = selectionBack
            Dim selectionFore As Color = FirstColor(Color.Empty, active.Select(Function(a) a.ForeColor).ToArray())
            If Not selectionFore.IsEmpty Then e.CellStyle.SelectionForeColor = selectionFore

            ' A colour value shows as a swatch; an image leaves room for itself before the text.
            Dim value As Object = row.ValueOf(column)
            If TypeOf value Is Color Then
                e.CellStyle.BackColor = CType(value, Color)
                e.CellStyle.SelectionBackColor = CType(value, Color)
                e.Value = String.Empty
                e.FormattingApplied = True
            End If
            If IsExpanderCell(row, e.ColumnIndex) Then
                e.CellStyle.Padding = New Padding(GROUP_INDENT, 0, 0, 0)
            ElseIf CellImage(row, column) IsNot Nothing Then
                If FirstImageAlign(row, column) = HAlign.Right Then
                    e.CellStyle.Padding = New Padding(0, 0, 18, 0)
                Else
                    e.CellStyle.Padding = New Padding(18, 0, 0, 0)
                End If
            End If
        End Sub

        Private Function CellImage(ByVal row As UltraGridRow, ByVal column As UltraGridColumn) As Image
            ' Only the cell's own appearance is searched for an image. An Image set on a row, on a
            ' column's CellAppearance or on an override shows on no data cell, while the library's
            ' grid draws it in each cell that appearance covers.
            Dim cell As UltraGridCell = row.CellIfMade(column.Index)
            If cell Is Nothing OrElse cell.AppearanceIfSet Is Nothing Then Return Nothing
            Return cell.AppearanceIfSet.Image
        End Function

        Private Function FirstImageAlign(ByVal row As UltraGridRow, ByVal column As UltraGridColumn) As HAlign
            Return row.CellIfMade(column.Index).AppearanceIfSet.ImageHAlign
        End Function

        Private Sub moView_CellPainting(ByVal sender As Object, ByVal e As DataGridViewCellPaintingEventArgs) Handles moView.CellPainting
            If e.RowIndex = -1 AndAlso e.ColumnIndex >= 0 Then
                PaintFilterGlyph(e)
                Return
            End If
            Dim row As UltraGridRow = DisplayRow(e.RowIndex)
            If row Is Nothing OrElse e.ColumnIndex < 0 Then Return
            Dim oGroup As UltraGridGroupByRow = TryCast(row, UltraGridGroupByRow)
            If oGroup IsNot Nothing Then
                PaintGroupRow(e, oGroup)
                Return
            End If
            If TypeOf row Is ChildBandRow Then
                PaintChildBand(e, CType(row, ChildBandRow))
                Return
            End If
            If IsExpanderCell(row, e.ColumnIndex) Then
                e.Paint(e.ClipBounds, DataGridViewPaintParts.All)
                Dim box As New Rectangle(e.CellBounds.Left + 4, e.CellBounds.Top + (e.CellBounds.Height - 9) \ 2, 8, 8)
                e.Graphics.DrawRectangle(SystemPens.ControlDark, box)
                e.Graphics.DrawLine(SystemPens.ControlText, box.Left + 2, box.Top + 4, box.Right - 2, box.Top + 4)
                If Not row.Expanded Then e.Graphics.DrawLine(SystemPens.ControlText, box.Left + 4, box.Top + 2, box.Left + 4, box.Bottom - 2)
                e.Handled = True
                Return
            End If
            Dim column As UltraGridColumn = CType(moView.Columns(e.ColumnIndex).Tag, UltraGridColumn)
            Dim oImage As Image = CellImage(row, column)
            If oImage Is Nothing Then Return
            e.Paint(e.ClipBounds, DataGridViewPaintParts.All)
            Dim iSize As Integer = Math.Min(16, e.CellBounds.Height - 2)
            ' Right puts the image at the right edge, and every other value, Center included, puts
            ' it at the left edge. The library's grid centres an image whose ImageHAlign is
            ' Center.
            Dim x As Integer = If(FirstImageAlign(row, column) = HAlign.Right, e.CellBounds.Right - iSize - 2, e.CellBounds.Left + 2)
            e.Graphics.DrawImage(oImage, New Rectangle(x, e.CellBounds.Top + (e.CellBounds.Height - iSize) \ 2, iSize, iSize))
            e.Handled = True
        End Sub

        ''' <summary>How far from the header's right edge the filter glyph starts; a sort glyph keeps the edge.</summary>
        Private Shared Function FilterGlyphOffset(ByVal column As UltraGridColumn) As Integer
            If column.SortIndicator = SortIndicator.Ascending OrElse column.SortIndicator = SortIndicator.Descending Then Return 2 * FILTER_GLYPH_WIDTH
            Return FILTER_GLYPH_WIDTH
        End Function

        Private Sub PaintFilterGlyph(ByVal e As DataGridViewCellPaintingEventArgs)
            Dim column As UltraGridColumn = CType(moView.Columns(e.ColumnIndex).Tag, UltraGridColumn)
            If Not FilterAllowed(column) Then Return
            e.Paint(e.ClipBounds, DataGridViewPaintParts.All)
            Dim x As Integer = e.CellBounds.Right - FilterGlyphOffset(column) + 3
            Dim y As Integer = e.CellBounds.Top + e.CellBounds.Height \ 2 - 2
            Dim glyph As Point() = {New Point(x, y), New Point(x + 9, y), New Point(x + 4, y + 5)}
            Dim filtered As Boolean = moLayout.Bands(0).ColumnFilters.ContainsKey(column)
            e.Graphics.FillPolygon(If(filtered, Brushes.RoyalBlue, Brushes.DimGray), glyph)
            e.Handled = True
        End Sub

        Private Sub PaintGroupRow(ByVal e As DataGridViewCellPaintingEventArgs, ByVal oGroup As UltraGridGroupByRow)
            Dim band As UltraGridBand = moLayout.Bands(0)
            Dim appearances As Appearance() = {oGroup.AppearanceIfSet, band.Override.GroupByRowAppearance, moLayout.Override.GroupByRowAppearance}
            appearances = appearances.Where(Function(a) a IsNot Nothing).ToArray()
            Dim selected As Boolean = (e.State And DataGridViewElementStates.Selected) <> 0
            Dim back As Color = If(selected, SystemColors.Highlight, FirstColor(SystemColors.Control, appearances.Select(Function(a) a.BackColor).ToArray()))
            Dim fore As Color = If(selected, SystemColors.HighlightText, FirstColor(SystemColors.ControlText, appearances.Select(Function(a) a.ForeColor).ToArray()))
            Using brush As New SolidBrush(back)
                e.Graphics.FillRectangle(brush, e.CellBounds)
            End Using
            e.Graphics.DrawLine(SystemPens.ControlDark, e.CellBounds.Left, e.CellBounds.Bottom - 1, e.CellBounds.Right, e.CellBounds.Bottom - 1)

            ' The text runs across the whole row; each cell draws the part that falls on it.
            Dim x As Integer = If(moView.RowHeadersVisible, moView.RowHeadersWidth, 0) - moView.HorizontalScrollingOffset + oGroup.Level * GROUP_INDENT + 4
            Dim oImage As Image = appearances.Select(Function(a) a.Image).FirstOrDefault(Function(i) i IsNot Nothing)
            Dim state As System.Drawing.Drawing2D.GraphicsState = e.Graphics.Save()
            e.Graphics.SetClip(e.CellBounds)
            Dim sText As String = If(oGroup.Expanded, "- ", "+ ") & oGroup.Description
            Dim textSize As SizeF = e.Graphics.MeasureString("+ ", moView.Font)
            If oImage IsNot Nothing Then
                e.Graphics.DrawImage(oImage, New Rectangle(x + CInt(textSize.Width), e.CellBounds.Top + (e.CellBounds.Height - 16) \ 2, 16, 16))
                sText = If(oGroup.Expanded, "- ", "+ ") & "     " & oGroup.Description
            End If
            Using brush As New SolidBrush(fore)
                e.Graphics.DrawString(sText, moView.Font, brush, x, e.CellBounds.Top + (e.CellBounds.Height - textSize.Height) / 2)
            End Using
            e.Graphics.Restore(state)
            e.Handled = True
        End Sub

        ''' <summary>
        ''' The child band's header and rows, indented under their row, with band 1's visible
        ''' columns; the text runs across the whole row and each cell draws the part on it.
        ''' </summary>
        Private Sub PaintChildBand(ByVal e As DataGridViewCellPaintingEventArgs, ByVal oChildren As ChildBandRow)
            Dim x As Integer = e.CellBounds.Left - moView.Columns.Cast(Of DataGridViewColumn)().Take(e.ColumnIndex).Where(Function(c) c.Visible).Sum(Function(c) c.Width) + GROUP_INDENT
            Dim iHeight As Integer = moView.RowTemplate.Height
            Dim state As System.Drawing.Drawing2D.GraphicsState = e.Graphics.Save()
            e.Graphics.SetClip(e.CellBounds)
            e.Graphics.FillRectangle(SystemBrushes.Window, e.CellBounds)
            For Each column As UltraGridColumn In oChildren.Band.Columns.Positions.Where(Function(c) Not c.Hidden)
                Dim header As New Rectangle(x, e.CellBounds.Top, column.Width, iHeight)
                e.Graphics.FillRectangle(SystemBrushes.Control, header)
                e.Graphics.DrawRectangle(SystemPens.ControlDark, header)
                Dim flags As TextFormatFlags = TextFormatFlags.SingleLine Or TextFormatFlags.VerticalCenter Or TextFormatFlags.EndEllipsis
                TextRenderer.DrawText(e.Graphics, column.Header.Caption, moView.Font, header, SystemColors.ControlText, flags)
                If column.CellAppearance.TextHAlign = HAlign.Right Then flags = flags Or TextFormatFlags.Right
                For i As Integer = 0 To oChildren.DataRows.Length - 1
                    Dim cell As New Rectangle(x, e.CellBounds.Top + (i + 1) * iHeight, column.Width, iHeight)
                    e.Graphics.DrawRectangle(SystemPens.ControlLight, cell)
                    TextRenderer.DrawText(e.Graphics, column.FormatValue(oChildren.DataRows(i)(column.DataColumn)), moView.Font, cell, SystemColors.ControlText, flags)
                Next
                x += column.Width
            Next
            e.Graphics.Restore(state)
            e.Handled = True
        End Sub

        Private Sub moView_ColumnHeaderMouseClick(ByVal sender As Object, ByVal e As DataGridViewCellMouseEventArgs) Handles moView.ColumnHeaderMouseClick
            If e.ColumnIndex < 0 OrElse e.Button <> MouseButtons.Left Then Return
            Dim column As UltraGridColumn = CType(moView.Columns(e.ColumnIndex).Tag, UltraGridColumn)
            Dim offset As Integer = FilterGlyphOffset(column)
            Dim iWidth As Integer = moView.Columns(e.ColumnIndex).Width
            If FilterAllowed(column) AndAlso e.X >= iWidth - offset AndAlso e.X < iWidth - offset + FILTER_GLYPH_WIDTH Then
                ShowFilterMenu(column, e.ColumnIndex)
            Else
                HeaderClicked(column)
            End If
        End Sub

        Private Sub moView_CellMouseClick(ByVal sender As Object, ByVal e As DataGridViewCellMouseEventArgs) Handles moView.CellMouseClick
            If e.RowIndex < 0 OrElse e.ColumnIndex < 0 OrElse e.Button <> MouseButtons.Left Then Return
            Dim oGroup As UltraGridGroupByRow = TryCast(DisplayRow(e.RowIndex), UltraGridGroupByRow)
            If oGroup IsNot Nothing Then
                oGroup.Expanded = Not oGroup.Expanded
                mbDisplayDirty = True
                RequestSync()
            ElseIf IsExpanderCell(DisplayRow(e.RowIndex), e.ColumnIndex) AndAlso e.X < GROUP_INDENT Then
                DisplayRow(e.RowIndex).Expanded = Not DisplayRow(e.RowIndex).Expanded
                mbDisplayDirty = True
                RequestSync()
            ElseIf ModelColumn(e.ColumnIndex).DataType Is GetType(Color) Then
                ' A click that did not just activate the cell opens its colour list.
                Dim cell As UltraGridCell = DisplayRow(e.RowIndex).Cells(ModelColumn(e.ColumnIndex).Index)
                ' Nothing drops down after the event, and its Cancel is never read. The library's
                ' grid opens the cell's value list unless a handler cancels.
                If cell IsNot moEnteredCell Then RaiseEvent BeforeCellListDropDown(Me, New CancelableCellEventArgs(cell))
            ElseIf Not moView.ReadOnly AndAlso Not moView.Columns(e.ColumnIndex).ReadOnly Then
                moView.BeginEdit(True)
            End If
            moEnteredCell = Nothing
        End Sub

        Private Sub HeaderClicked(ByVal column As UltraGridColumn)
            Dim action As HeaderClickAction = moLayout.Resolve(Function(o) o.HeaderClickAction, HeaderClickAction.SortMulti)
            If action = HeaderClickAction.Select OrElse column.SortIndicator = SortIndicator.Disabled Then Return
            Dim descending As Boolean = column.SortIndicator = SortIndicator.Ascending
            Dim sorted As SortedColumnsCollection = column.Band.SortedColumns
            If column.IsGroupByColumn Then
                sorted.Add(column, descending, True)
                Return
            End If
            ' Ctrl with SortMulti adds the column to the sort; any other click sorts by it alone.
            If action <> HeaderClickAction.SortMulti OrElse (ModifierKeys And Keys.Control) = 0 Then sorted.ClearSort()
            sorted.Add(column, descending)
        End Sub

        Private Sub ShowFilterMenu(ByVal column As UltraGridColumn, ByVal columnIndex As Integer)
            moFilterColumn = column
            moFilterMenu.Items.Clear()
            ' The only entries are (All) and the column's distinct values. The library's filter
            ' list also offers (Custom), (Blanks) and (NonBlanks).
            AddHandler moFilterMenu.Items.Add("(All)").Click, AddressOf FilterItem_Click
            Dim values As IEnumerable(Of Object) = moAllRows.Select(Function(r) r.DataRow(column.DataColumn)).Distinct().OrderBy(Function(v) v, ValueComparer.Instance)
            For Each value As Object In values
                Dim item As ToolStripItem = moFilterMenu.Items.Add(column.FormatValue(value))
                item.Tag = value
                AddHandler item.Click, AddressOf FilterItem_Click
            Next
            Dim header As Rectangle = moView.GetCellDisplayRectangle(columnIndex, -1, False)
            moFilterMenu.Show(moView, New Point(header.Right - FilterGlyphOffset(column), header.Bottom))
        End Sub

        ''' <summary>The first item, (All), clears the column's filter; the others filter on their value.</summary>
        Private Sub FilterItem_Click(ByVal sender As Object, ByVal e As EventArgs)
            Dim column As UltraGridColumn = moFilterColumn
            Dim filter As New ColumnFilter(column)
            Dim item As ToolStripItem = CType(sender, ToolStripItem)
            If moFilterMenu.Items.IndexOf(item) = 0 Then
                column.Band.ColumnFilters.Remove(column)
            Else
                filter.FilterConditions.Add(New FilterCondition(FilterComparisionOperator.Equals, item.Tag))
                column.Band.ColumnFilters(column) = filter
            End If
            mbRowsDirty = True
            RequestSync()
            RaiseEvent AfterRowFilterChanged(Me, New AfterRowFilterChangedEventArgs(filter))
        End Sub

        Private Sub moView_MouseMove(ByVal sender As Object, ByVal e As MouseEventArgs) Handles moView.MouseMove
            If moDragColumn Is Nothing OrElse e.Button <> MouseButtons.Left OrElse moGroupBox.Visible = False Then Return
            If Math.Abs(MousePosition.X - moDragStart.X) < SystemInformation.DragSize.Width AndAlso Math.Abs(MousePosition.Y - moDragStart.Y) < SystemInformation.DragSize.Height Then Return
            Dim column As UltraGridColumn = moDragColumn
            moDragColumn = Nothing
            ' Dragging a header can only put its column into the group-by box: columns are never
            ' reordered by dragging, which the library's grid allows.
            moView.DoDragDrop(column, DragDropEffects.Move)
        End Sub

        Private Sub moGroupBox_DragEnter(ByVal sender As Object, ByVal e As DragEventArgs) Handles moGroupBox.DragEnter
            If e.Data.GetDataPresent(GetType(UltraGridColumn)) Then e.Effect = DragDropEffects.Move
        End Sub

        Private Sub moGroupBox_DragDrop(ByVal sender As Object, ByVal e As DragEventArgs) Handles moGroupBox.DragDrop
            Dim column As UltraGridColumn = CType(e.Data.GetData(GetType(UltraGridColumn)), UltraGridColumn)
            If column IsNot Nothing AndAlso column.Band Is moLayout.Bands(0) AndAlso Not column.IsGroupByColumn Then
                column.Band.SortedColumns.Add(column, False, True)
            End If
        End Sub

        ''' <summary>
        ''' Here a click on a group-by box button removes that grouping. In the library's group-by
        ''' box, such a click reverses the column's sort, and the column is ungrouped by dragging it
        ''' out.
        ''' </summary>
        Private Sub GroupChip_Click(ByVal sender As Object, ByVal e As EventArgs)
            Dim column As UltraGridColumn = CType(CType(sender, Control).Tag, UltraGridColumn)
            column.Band.SortedColumns.Remove(column)
        End Sub

        Private Sub moView_CellEnter(ByVal sender As Object, ByVal e As DataGridViewCellEventArgs) Handles moView.CellEnter
            If mbSyncing Then Return
            Dim row As UltraGridRow = DisplayRow(e.RowIndex)
            If row Is Nothing OrElse row.Cells Is Nothing Then Return
            Dim cell As UltraGridCell = row.Cells(ModelColumn(e.ColumnIndex).Index)
            moEnteredCell = cell
            ' Raised after the view has moved its current cell, so a handler may open a dialog.
            If IsHandleCreated Then BeginInvoke(New MethodInvoker(Sub() OnBeforeCellActivate(cell)))
        End Sub

        Private Sub OnBeforeCellActivate(ByVal cell As UltraGridCell)
            If IsDisposed Then Return
            ' Cancel is never read, because the cell is already active when this runs. The library
            ' raises the event before activation, and a cancel leaves the cell inactive.
            RaiseEvent BeforeCellActivate(Me, New CancelableCellEventArgs(cell))
        End Sub

        Private Sub moView_SelectionChanged(ByVal sender As Object, ByVal e As EventArgs) Handles moView.SelectionChanged
            If mbSyncing Then Return
            moSelection = moView.SelectedRows.Cast(Of DataGridViewRow)().OrderBy(Function(r) r.Index) _
                .Select(Function(r) DisplayRow(r.Index)).Where(Function(r) r IsNot Nothing AndAlso r.Cells IsNot Nothing).ToList()
        End Sub

        Private Sub moView_CellValidating(ByVal sender As Object, ByVal e As DataGridViewCellValidatingEventArgs) Handles moView.CellValidating
            If mbSyncing OrElse Not moView.IsCurrentCellInEditMode Then Return
            Dim row As UltraGridRow = DisplayRow(e.RowIndex)
            If row Is Nothing OrElse row.Cells Is Nothing Then Return
            Dim cell As UltraGridCell = row.Cells(ModelColumn(e.ColumnIndex).Index)
            Dim sTyped As String = Convert.ToString(e.FormattedValue)
            If TypeOf e.FormattedValue Is String AndAlso sTyped = cell.Text Then Return
            If TypeOf e.FormattedValue Is Boolean AndAlso e.FormattedValue.Equals(cell.Value) Then Return

            mbValidating = True
            Try
                Dim newValue As Object
                Try
                    newValue = ConvertValue(e.FormattedValue, cell.Column.DataType)
                Catch ex As Exception When TypeOf ex Is FormatException OrElse TypeOf ex Is InvalidCastException OrElse TypeOf ex Is OverflowException
                    Dim args As New CellDataErrorEventArgs()
                    RaiseEvent CellDataError(Me, args)
                    If args.RaiseErrorEvent Then MessageBox.Show(ex.Message)
                    If args.RestoreOriginalValue Then moView.CancelEdit() Else e.Cancel = True
                    Return
                End Try

                moEditCell = cell
                msEditText = sTyped
                Dim allowed As Boolean
                Try
                    allowed = AllowUpdate(cell, newValue)
                Finally
                    moEditCell = Nothing
                    msEditText = Nothing
                End Try
                If allowed Then
                    moPushCell = cell
                    moPushValue = newValue
                Else
                    moView.CancelEdit()
                End If
            Finally
                mbValidating = False
                If mbViewDirty Then RequestSync()
            End Try
        End Sub

        Private Sub moView_CellValuePushed(ByVal sender As Object, ByVal e As DataGridViewCellValueEventArgs) Handles moView.CellValuePushed
            If moPushCell Is Nothing Then Return
            Dim cell As UltraGridCell = moPushCell
            moPushCell = Nothing
            cell.StoreValue(moPushValue)
        End Sub

        Private Sub moView_SizeChanged(ByVal sender As Object, ByVal e As EventArgs) Handles moView.SizeChanged
            RequestSync()
        End Sub

        Private Sub moView_ColumnWidthChanged(ByVal sender As Object, ByVal e As DataGridViewColumnEventArgs) Handles moView.ColumnWidthChanged
            If mbSyncing Then Return
            CType(e.Column.Tag, UltraGridColumn).SetWidthFromView(e.Column.Width)
        End Sub

        ' The view's mouse and key events are the grid's own, in the grid's coordinates.
        Private Sub moView_MouseDown(ByVal sender As Object, ByVal e As MouseEventArgs) Handles moView.MouseDown
            ' A press on a header may start dragging the column into the group-by box.
            moDragColumn = Nothing
            Dim hit As DataGridView.HitTestInfo = moView.HitTest(e.X, e.Y)
            If hit.Type = DataGridViewHitTestType.ColumnHeader AndAlso hit.ColumnIndex >= 0 AndAlso e.Button = MouseButtons.Left Then
                moDragColumn = CType(moView.Columns(hit.ColumnIndex).Tag, UltraGridColumn)
                moDragStart = MousePosition
            End If
            OnMouseDown(New MouseEventArgs(e.Button, e.Clicks, e.X + moView.Left, e.Y + moView.Top, e.Delta))
        End Sub

        Private Sub moView_MouseUp(ByVal sender As Object, ByVal e As MouseEventArgs) Handles moView.MouseUp
            moDragColumn = Nothing
            OnMouseUp(New MouseEventArgs(e.Button, e.Clicks, e.X + moView.Left, e.Y + moView.Top, e.Delta))
        End Sub

        Private Sub moView_Click(ByVal sender As Object, ByVal e As EventArgs) Handles moView.Click
            OnClick(e)
        End Sub

        Private Sub moView_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles moView.KeyDown
            OnKeyDown(e)
        End Sub

        Private Sub moView_KeyUp(ByVal sender As Object, ByVal e As KeyEventArgs) Handles moView.KeyUp
            OnKeyUp(e)
        End Sub

#End Region

        ''' <summary>The DataGridView, drawn double-buffered.</summary>
        Private Class GridView
            Inherits DataGridView

            ' Mono's DataGridView (its field first_col_index) shows whole columns from the one that
            ' holds the scroll bar's value, so at the bar's end the last columns stay cut off.
            Private Shared ReadOnly FirstColumnField As Reflection.FieldInfo = GetType(DataGridView).GetField("first_col_index", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)

            Public Sub New()
                DoubleBuffered = True
                AddHandler HorizontalScrollBar.Scroll, AddressOf HorizontalScrollBar_Scroll
            End Sub

            ''' <summary>At the bar's end the first column shown is the first from which all the rest fit.</summary>
            Private Sub HorizontalScrollBar_Scroll(ByVal sender As Object, ByVal e As ScrollEventArgs)
                If FirstColumnField Is Nothing OrElse e.NewValue < HorizontalScrollBar.Maximum - HorizontalScrollBar.LargeChange Then Return
                Dim room As Integer = ClientSize.Width - If(RowHeadersVisible, RowHeadersWidth, 0) - If(VerticalScrollBar.Visible, VerticalScrollBar.Width, 0)
                Dim first As Integer = Columns.Count
                While first > 0 AndAlso (Not Columns(first - 1).Visible OrElse Columns(first - 1).Width <= room)
                    first -= 1
                    If Columns(first).Visible Then room -= Columns(first).Width
                End While
                FirstColumnField.SetValue(Me, first)
                Invalidate()
            End Sub

        End Class

    End Class

End Namespace
