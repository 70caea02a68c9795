' Stand-in for the Infragistics UltraGridBand and its column collections: the columns made from
' the bound table, their order on screen, and the sorted and group-by columns.
Namespace Infragistics.Win.UltraWinGrid

    Public Class UltraGridBand

        Private ReadOnly moLayout As UltraGridLayout
        Private ReadOnly moBag As SettingBag
        Private ReadOnly moOverride As UltraGridOverride
        Private ReadOnly moCardSettings As CardSettings
        Private ReadOnly moColumns As New ColumnsCollection()
        Private ReadOnly moSortedColumns As SortedColumnsCollection

        ''' <summary>The row filter of each column, as chosen from its header.</summary>
        Friend ReadOnly ColumnFilters As New Dictionary(Of UltraGridColumn, ColumnFilter)

        Friend Sub New(ByVal layout As UltraGridLayout)
            moLayout = layout
            moBag = New SettingBag(AddressOf layout.OnChanged)
            moOverride = New UltraGridOverride(layout)
            moCardSettings = New CardSettings(AddressOf layout.OnChanged)
            moSortedColumns = New SortedColumnsCollection(Me)
        End Sub

        Friend ReadOnly Property Layout() As UltraGridLayout
            Get
                Return moLayout
            End Get
        End Property

        ''' <summary>Makes the columns for a newly bound table; sorting and filters start afresh.</summary>
        Friend Sub Bind(ByVal table As DataTable)
            moSortedColumns.Clear()
            ColumnFilters.Clear()
            moColumns.Clear()
            If table IsNot Nothing Then
                For Each dc As DataColumn In table.Columns
                    moColumns.Add(New UltraGridColumn(Me, dc))
                Next
            End If
            moLayout.OnChanged()
        End Sub

        Friend Sub OnSortChanged()
            If moLayout.Grid IsNot Nothing Then moLayout.Grid.OnSortChanged(Me)
        End Sub

        Public ReadOnly Property Columns() As ColumnsCollection
            Get
                Return moColumns
            End Get
        End Property

        Public ReadOnly Property SortedColumns() As SortedColumnsCollection
            Get
                Return moSortedColumns
            End Get
        End Property

        Public ReadOnly Property Override() As UltraGridOverride
            Get
                Return moOverride
            End Get
        End Property

        Public ReadOnly Property CardSettings() As CardSettings
            Get
                Return moCardSettings
            End Get
        End Property

        Public Property CardView() As Boolean
            Get
                Return moBag.GetValue("CardView", False)
            End Get
            Set(ByVal value As Boolean)
                moBag.SetValue("CardView", value)
            End Set
        End Property

        Public Property HeaderVisible() As Boolean
            Get
                Return moBag.GetValue("HeaderVisible", False)
            End Get
            Set(ByVal value As Boolean)
                moBag.SetValue("HeaderVisible", value)
            End Set
        End Property

        Public Sub ResetHeaderVisible()
            HeaderVisible = False
        End Sub

    End Class

    Public Class ColumnsCollection
        Implements IEnumerable

        Private ReadOnly moList As New List(Of UltraGridColumn)
        Private ReadOnly moByKey As New Dictionary(Of String, UltraGridColumn)(StringComparer.OrdinalIgnoreCase)

        ''' <summary>All columns, hidden ones too, in their order on screen.</summary>
        Friend ReadOnly Positions As New List(Of UltraGridColumn)

        Friend Sub New()
        End Sub

        Friend Sub Clear()
            moList.Clear()
            moByKey.Clear()
            Positions.Clear()
        End Sub

        ''' <summary>
        ''' Friend here, so columns come only from Bind; the library's ColumnsCollection has public
        ''' Add overloads that make unbound columns.
        ''' </summary>
        Friend Sub Add(ByVal column As UltraGridColumn)
            moList.Add(column)
            moByKey(column.Key) = column
            Positions.Add(column)
        End Sub

        Public ReadOnly Property Count() As Integer
            Get
                Return moList.Count
            End Get
        End Property

        Default Public ReadOnly Property Item(ByVal index As Integer) As UltraGridColumn
            Get
                Return moList(index)
            End Get
        End Property

        Default Public ReadOnly Property Item(ByVal key As String) As UltraGridColumn
            Get
                Dim column As UltraGridColumn = Nothing
                If Not moByKey.TryGetValue(key, column) Then Throw New ArgumentException("Key not found: " & key, "key")
                Return column
            End Get
        End Property

        Public Function Exists(ByVal key As String) As Boolean
            Return key IsNot Nothing AndAlso moByKey.ContainsKey(key)
        End Function

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return moList.GetEnumerator()
        End Function

    End Class

    ''' <summary>The sort columns of a band; group-by columns come first.</summary>
    Public Class SortedColumnsCollection
        Inherits System.Collections.ObjectModel.ReadOnlyCollection(Of UltraGridColumn)

        Private ReadOnly moBand As UltraGridBand

        Friend Sub New(ByVal band As UltraGridBand)
            MyBase.New(New List(Of UltraGridColumn))
            moBand = band
        End Sub

        Public Overloads Sub Add(ByVal key As String, ByVal descending As Boolean, Optional ByVal groupBy As Boolean = False)
            Add(moBand.Columns(key), descending, groupBy)
        End Sub

        Public Overloads Sub Add(ByVal column As UltraGridColumn, ByVal descending As Boolean, Optional ByVal groupBy As Boolean = False)
            Items.Remove(column)
            column.SetSort(If(descending, SortIndicator.Descending, SortIndicator.Ascending), groupBy)
            If groupBy Then
                Items.Insert(Items.Where(Function(c) c.IsGroupByColumn AndAlso c IsNot column).Count(), column)
            Else
                Items.Add(column)
            End If
            moBand.OnSortChanged()
        End Sub

        ''' <summary>Takes a column out of the sort, as ungrouping it from the group-by box does.</summary>
        Friend Sub Remove(ByVal column As UltraGridColumn)
            If Items.Remove(column) Then column.SetSort(SortIndicator.None, False)
            moBand.OnSortChanged()
        End Sub

        ''' <summary>Drops the plain sort columns and keeps the group-by ones.</summary>
        Friend Sub ClearSort()
            For Each column As UltraGridColumn In Items.Where(Function(c) Not c.IsGroupByColumn).ToList()
                Items.Remove(column)
                column.SetSort(SortIndicator.None, False)
            Next
        End Sub

        ''' <summary>
        ''' Friend here, while the library's SortedColumnsCollection.Clear is public; this one
        ''' resets every column's sort indicator, group-by columns included, and does not call
        ''' OnSortChanged, so the grid is not told.
        ''' </summary>
        Friend Sub Clear()
            For Each column As UltraGridColumn In Items
                column.SetSort(SortIndicator.None, False)
            Next
            Items.Clear()
        End Sub

        Friend Sub Forget(ByVal column As UltraGridColumn)
            Items.Remove(column)
        End Sub

    End Class

End Namespace
