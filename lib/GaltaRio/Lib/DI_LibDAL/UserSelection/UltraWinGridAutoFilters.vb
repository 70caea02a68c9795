Namespace GaltaRio.Lib.DI_LibDAL.UserSelection

    ''' <summary>
    ''' A filter the user set on one column of the data grid: a row filter expression such as
    ''' "Area_Name = 'North' OR Area_Name = 'South'".
    ''' </summary>
    <Serializable()> _
    Public Class UltraWinGridAutoFilter

        Public Sub New()
        End Sub

        Public Sub New(ByVal columnKey As String, ByVal filterString As String)
            Me.ColumnKey = columnKey
            Me.FilterString = filterString
        End Sub

        Public Property ColumnKey As String = String.Empty
        Public Property FilterString As String = String.Empty

    End Class

    ''' <summary>
    ''' The grid column filters, one per column key.
    ''' </summary>
    <Serializable()> _
    Public Class UltraWinGridAutoFilters

        ''' <summary>
        ''' The filters, as the XML file holds them.
        ''' </summary>
        Public Property Filters As New List(Of UltraWinGridAutoFilter)

        Public ReadOnly Property Count() As Integer
            Get
                Return Filters.Count
            End Get
        End Property

        ''' <summary>
        ''' The filter of a column, or Nothing.
        ''' </summary>
        Default Public ReadOnly Property Item(ByVal columnKey As String) As UltraWinGridAutoFilter
            Get
                For Each oFilter As UltraWinGridAutoFilter In Filters
                    If String.Compare(oFilter.ColumnKey, columnKey, True) = 0 Then Return oFilter
                Next
                Return Nothing
            End Get
        End Property

        Public Sub Add(ByVal columnKey As String, ByVal filterString As String)
            Dim oExisting As UltraWinGridAutoFilter = Item(columnKey)
            If oExisting IsNot Nothing Then Filters.Remove(oExisting)
            Filters.Add(New UltraWinGridAutoFilter(columnKey, filterString))
        End Sub

        Public Sub Remove(ByVal filter As UltraWinGridAutoFilter)
            Filters.Remove(filter)
        End Sub

        Public Sub Clear()
            Filters.Clear()
        End Sub

    End Class

End Namespace
