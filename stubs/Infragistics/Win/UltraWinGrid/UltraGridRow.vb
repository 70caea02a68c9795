' Stand-in for the Infragistics grid rows and cells: UltraGridRow (a row of the bound table),
' UltraGridGroupByRow (a group of rows sharing a group-by column value), the child band's rows
' under an expanded row, their collections, the cells, and the grid's selected rows.
Namespace Infragistics.Win.UltraWinGrid

    Public Class UltraGridRow

        Private ReadOnly moGrid As UltraGrid
        Private ReadOnly moBand As UltraGridBand
        Private ReadOnly moDataRow As DataRow
        Private moCells As CellsCollection
        Private moBag As SettingBag
        Private miIndex As Integer

        Friend Sub New(ByVal grid As UltraGrid, ByVal band As UltraGridBand, ByVal dataRow As DataRow)
            moGrid = grid
            moBand = band
            moDataRow = dataRow
        End Sub

        Friend ReadOnly Property Grid() As UltraGrid
            Get
                Return moGrid
            End Get
        End Property

        Friend ReadOnly Property Band() As UltraGridBand
            Get
                Return moBand
            End Get
        End Property

        ''' <summary>The row's item in its table's default view.</summary>
        Public ReadOnly Property ListObject() As Object
            Get
                ' ListObject searches the table's DefaultView, not whatever list the grid is bound
                ' to, so it gives Nothing when that view filters the row out; the library returns
                ' the row's item from the grid's own data source.
                Return moDataRow.Table.DefaultView.Cast(Of DataRowView)().FirstOrDefault(Function(v) v.Row Is moDataRow)
            End Get
        End Property

        Friend ReadOnly Property DataRow() As DataRow
            Get
                Return moDataRow
            End Get
        End Property

        ''' <summary>The row's value in a column; empty once the table row is deleted.</summary>
        Friend Function ValueOf(ByVal column As UltraGridColumn) As Object
            If moDataRow.RowState = DataRowState.Deleted OrElse moDataRow.RowState = DataRowState.Detached Then Return DBNull.Value
            Return moDataRow(column.DataColumn)
        End Function

        Friend Sub SetIndex(ByVal index As Integer)
            miIndex = index
        End Sub

        ''' <summary>The row's place in the rows collection that holds it.</summary>
        Public ReadOnly Property Index() As Integer
            Get
                Return miIndex
            End Get
        End Property

        Public Property Tag() As Object

        ''' <summary>A group-by row's rows, or a row's child rows, are shown.</summary>
        Friend Property Expanded() As Boolean

        ''' <summary>Nothing for a group-by row, which has no cells.</summary>
        Public ReadOnly Property Cells() As CellsCollection
            Get
                If moDataRow Is Nothing Then Return Nothing
                If moCells Is Nothing Then moCells = New CellsCollection(Me)
                Return moCells
            End Get
        End Property

        Public Property Appearance() As Appearance
            Get
                Return Bag.GetAppearance("Appearance")
            End Get
            Set(ByVal value As Appearance)
                Bag.SetAppearance("Appearance", value)
            End Set
        End Property

        ''' <summary>The row's appearance if one was given, without making one.</summary>
        Friend ReadOnly Property AppearanceIfSet() As Appearance
            Get
                If moBag Is Nothing Then Return Nothing
                Return moBag.GetAppearance("Appearance")
            End Get
        End Property

        ''' <summary>The cell of a column if it was used, without making it.</summary>
        Friend Function CellIfMade(ByVal columnIndex As Integer) As UltraGridCell
            If moCells Is Nothing Then Return Nothing
            Return moCells.IfMade(columnIndex)
        End Function

        Private ReadOnly Property Bag() As SettingBag
            Get
                If moBag Is Nothing Then moBag = New SettingBag(AddressOf Repaint)
                Return moBag
            End Get
        End Property

        Friend Sub Repaint()
            If moGrid IsNot Nothing Then moGrid.Repaint()
        End Sub

    End Class

    Public Class UltraGridGroupByRow
        Inherits UltraGridRow

        Private ReadOnly moColumn As UltraGridColumn
        Private ReadOnly moValue As Object
        Private ReadOnly miLevel As Integer
        Private moRows As RowsCollection

        Friend Sub New(ByVal grid As UltraGrid, ByVal column As UltraGridColumn, ByVal value As Object, ByVal level As Integer, ByVal rows As List(Of UltraGridRow))
            MyBase.New(grid, column.Band, Nothing)
            moColumn = column
            moValue = value
            miLevel = level
            moRows = New RowsCollection(column.Band, rows)
        End Sub

        Public ReadOnly Property Column() As UltraGridColumn
            Get
                Return moColumn
            End Get
        End Property

        Public ReadOnly Property Value() As Object
            Get
                Return moValue
            End Get
        End Property

        Friend ReadOnly Property Rows() As RowsCollection
            Get
                Return moRows
            End Get
        End Property

        Friend ReadOnly Property Level() As Integer
            Get
                Return miLevel
            End Get
        End Property

        Friend ReadOnly Property Description() As String
            Get
                Return moColumn.Header.Caption & ": " & moColumn.FormatValue(moValue) & " (" & moRows.Count & " items)"
            End Get
        End Property

    End Class

    ''' <summary>The child band's rows of an expanded row, shown together as one tall row of the grid.</summary>
    Friend Class ChildBandRow
        Inherits UltraGridRow

        Friend ReadOnly DataRows As DataRow()

        Friend Sub New(ByVal grid As UltraGrid, ByVal band As UltraGridBand, ByVal dataRows As DataRow())
            MyBase.New(grid, band, Nothing)
            Me.DataRows = dataRows
        End Sub

    End Class

    Public Class RowsCollection
        Inherits System.Collections.ObjectModel.ReadOnlyCollection(Of UltraGridRow)

        Private ReadOnly moBand As UltraGridBand

        Friend Sub New(ByVal band As UltraGridBand, ByVal rows As IList(Of UltraGridRow))
            MyBase.New(rows)
            moBand = band
        End Sub

        Public ReadOnly Property Band() As UltraGridBand
            Get
                Return moBand
            End Get
        End Property

    End Class

    Public Class CellsCollection

        Private ReadOnly moRow As UltraGridRow
        Private ReadOnly moCells As UltraGridCell()

        Friend Sub New(ByVal row As UltraGridRow)
            moRow = row
            moCells = New UltraGridCell(row.DataRow.Table.Columns.Count - 1) {}
        End Sub

        Default Public ReadOnly Property Item(ByVal index As Integer) As UltraGridCell
            Get
                If moCells(index) Is Nothing Then moCells(index) = New UltraGridCell(moRow, moRow.Band.Columns(index))
                Return moCells(index)
            End Get
        End Property

        Default Public ReadOnly Property Item(ByVal key As String) As UltraGridCell
            Get
                Return Item(moRow.Band.Columns(key).Index)
            End Get
        End Property

        Friend Function IfMade(ByVal index As Integer) As UltraGridCell
            If index < 0 OrElse index >= moCells.Length Then Return Nothing
            Return moCells(index)
        End Function

    End Class

    Public Class UltraGridCell

        Private ReadOnly moRow As UltraGridRow
        Private ReadOnly moColumn As UltraGridColumn
        Private moBag As SettingBag

        Friend Sub New(ByVal row As UltraGridRow, ByVal column As UltraGridColumn)
            moRow = row
            moColumn = column
        End Sub

        Public ReadOnly Property Row() As UltraGridRow
            Get
                Return moRow
            End Get
        End Property

        Public ReadOnly Property Column() As UltraGridColumn
            Get
                Return moColumn
            End Get
        End Property

        ''' <summary>Setting it raises the grid's BeforeCellUpdate, which may cancel the change.</summary>
        Public Property Value() As Object
            Get
                Return moRow.ValueOf(moColumn)
            End Get
            Set(ByVal value As Object)
                If moRow.Grid IsNot Nothing AndAlso Not moRow.Grid.AllowUpdate(Me, value) Then Return
                StoreValue(value)
            End Set
        End Property

        Friend Sub StoreValue(ByVal value As Object)
            moRow.DataRow(moColumn.DataColumn) = UltraGrid.ConvertValue(value, moColumn.DataType)
            moRow.Repaint()
        End Sub

        ''' <summary>The text on screen: the text being typed while the cell is edited.</summary>
        Public ReadOnly Property Text() As String
            Get
                If moRow.Grid IsNot Nothing Then
                    Dim editText As String = moRow.Grid.EditText(Me)
                    If editText IsNot Nothing Then Return editText
                End If
                Return moColumn.FormatValue(Value)
            End Get
        End Property

        Public Property Appearance() As Appearance
            Get
                If moBag Is Nothing Then moBag = New SettingBag(AddressOf moRow.Repaint)
                Return moBag.GetAppearance("Appearance")
            End Get
            Set(ByVal value As Appearance)
                If moBag Is Nothing Then moBag = New SettingBag(AddressOf moRow.Repaint)
                moBag.SetAppearance("Appearance", value)
            End Set
        End Property

        Friend ReadOnly Property AppearanceIfSet() As Appearance
            Get
                If moBag Is Nothing Then Return Nothing
                Return moBag.GetAppearance("Appearance")
            End Get
        End Property

        Public ReadOnly Property IsInEditMode() As Boolean
            Get
                Return moRow.Grid IsNot Nothing AndAlso moRow.Grid.IsEditing(Me)
            End Get
        End Property

        Public Sub Activate()
            If moRow.Grid IsNot Nothing Then moRow.Grid.ActivateCell(Me)
        End Sub

    End Class

    Public Class UltraGridSelected

        Private ReadOnly moRows As SelectedRowsCollection

        Friend Sub New(ByVal rows As IList(Of UltraGridRow))
            moRows = New SelectedRowsCollection(rows)
        End Sub

        Public ReadOnly Property Rows() As SelectedRowsCollection
            Get
                Return moRows
            End Get
        End Property

    End Class

    ''' <summary>
    ''' Read-only here, fixed when the grid builds it, while the library's selected-rows collection
    ''' can be changed through members such as Add and Clear.
    ''' </summary>
    Public Class SelectedRowsCollection
        Inherits System.Collections.ObjectModel.ReadOnlyCollection(Of UltraGridRow)

        Friend Sub New(ByVal rows As IList(Of UltraGridRow))
            MyBase.New(rows)
        End Sub

    End Class

End Namespace
