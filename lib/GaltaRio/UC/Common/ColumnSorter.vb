Namespace GaltaRio.UC.Common

    ''' <summary>Sorts ListView items by the text of one column.</summary>
    Public Class ColumnSorter
        Implements IComparer

        Private meOrder As SortOrder
        Private miColumn As Integer

        Public Sub New(ByVal order As SortOrder, ByVal column As Integer)
            meOrder = order
            miColumn = column
        End Sub

        ''' <summary>
        ''' Both texts are compared as numbers only when both parse in the current culture. So "9"
        ''' sorts before "10", while "9" against "abc" falls back to a case-insensitive culture
        ''' string comparison.
        ''' </summary>
        Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements IComparer.Compare
            Dim sX As String = CellText(CType(x, ListViewItem))
            Dim sY As String = CellText(CType(y, ListViewItem))
            Dim iResult As Integer
            Dim dX, dY As Double
            If Double.TryParse(sX, dX) AndAlso Double.TryParse(sY, dY) Then
                iResult = dX.CompareTo(dY)
            Else
                iResult = String.Compare(sX, sY, StringComparison.CurrentCultureIgnoreCase)
            End If
            ' Negating the result reverses every comparison, so descending order needs no second
            ' code path.
            If meOrder = SortOrder.Descending Then iResult = -iResult
            Return iResult
        End Function

        Private Function CellText(ByVal item As ListViewItem) As String
            ' A row with fewer sub-items than the column reads as empty text. Empty text never
            ' parses as a number, so it sorts as a string.
            If miColumn < item.SubItems.Count Then Return item.SubItems(miColumn).Text
            Return String.Empty
        End Function

    End Class

End Namespace
