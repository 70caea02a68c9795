' Stand-in for the Infragistics row filter of a column: the conditions chosen from the column
' header's filter list, which the grid stand-in applies to its rows and hands to the program in
' AfterRowFilterChanged.
Namespace Infragistics.Win.UltraWinGrid

    Public Class ColumnFilter

        Private ReadOnly moColumn As UltraGridColumn
        Private ReadOnly moConditions As New FilterConditionsCollection()

        Friend Sub New(ByVal column As UltraGridColumn)
            moColumn = column
        End Sub

        Public ReadOnly Property Column() As UltraGridColumn
            Get
                Return moColumn
            End Get
        End Property

        Public ReadOnly Property FilterConditions() As FilterConditionsCollection
            Get
                Return moConditions
            End Get
        End Property

        Public Property LogicalOperator() As FilterLogicalOperator = FilterLogicalOperator.And

        Friend Function Matches(ByVal value As Object) As Boolean
            If moConditions.Count = 0 Then Return True
            Dim results As IEnumerable(Of Boolean) = moConditions.Select(Function(c) c.Matches(value))
            If LogicalOperator = FilterLogicalOperator.Or Then Return results.Any(Function(b) b)
            Return results.All(Function(b) b)
        End Function

    End Class

    ''' <summary>
    ''' A plain collection. It lacks the library's Add(operator, compareValue) overload, and
    ''' FilterCondition's Friend constructor leaves code outside this assembly no way to make a
    ''' condition.
    ''' </summary>
    Public Class FilterConditionsCollection
        Inherits System.Collections.ObjectModel.Collection(Of FilterCondition)
    End Class

    Public Class FilterCondition

        Private ReadOnly meOperator As FilterComparisionOperator
        Private ReadOnly moCompareValue As Object

        Friend Sub New(ByVal comparisionOperator As FilterComparisionOperator, ByVal compareValue As Object)
            meOperator = comparisionOperator
            moCompareValue = compareValue
        End Sub

        Public ReadOnly Property ComparisionOperator() As FilterComparisionOperator
            Get
                Return meOperator
            End Get
        End Property

        Public ReadOnly Property CompareValue() As Object
            Get
                Return moCompareValue
            End Get
        End Property

        ''' <summary>The header's filter list makes Equals conditions only.</summary>
        Friend Function Matches(ByVal value As Object) As Boolean
            ' The operator is never read, so every condition matches by equality alone. The
            ' library applies the condition's ComparisionOperator, such as LessThan or Contains.
            Return ValueComparer.Instance.Compare(value, moCompareValue) = 0
        End Function

    End Class

    ''' <summary>Orders cell values: empty first, then by the values' own order, else by their text.</summary>
    Friend NotInheritable Class ValueComparer
        Implements IComparer(Of Object)

        Public Shared ReadOnly Instance As New ValueComparer()

        Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements IComparer(Of Object).Compare
            Dim xEmpty As Boolean = x Is Nothing OrElse IsDBNull(x)
            Dim yEmpty As Boolean = y Is Nothing OrElse IsDBNull(y)
            If xEmpty OrElse yEmpty Then Return If(xEmpty, 0, 1) - If(yEmpty, 0, 1)
            If x.GetType() Is y.GetType() AndAlso TypeOf x Is IComparable Then Return CType(x, IComparable).CompareTo(y)
            Return String.Compare(x.ToString(), y.ToString(), StringComparison.CurrentCulture)
        End Function

    End Class

End Namespace
