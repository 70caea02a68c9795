Namespace GaltaRio.Lib.DI_LibDAL.UserSelection

    ''' <summary>
    ''' Data value conditions per indicator, or per IUS when ShowIUS is set.
    ''' </summary>
    <Serializable()> _
    Public Class IndicatorDataValueFilters

        Public Property ShowIUS As Boolean = True
        Public Property IncludeArea As Boolean

        ''' <summary>
        ''' The conditions, as the XML file holds them.
        ''' </summary>
        Public Property Filters As New List(Of DataValueFilter)

        Public ReadOnly Property Count() As Integer
            Get
                Return Filters.Count
            End Get
        End Property

        Default Public ReadOnly Property Item(ByVal index As Integer) As DataValueFilter
            Get
                Return Filters(index)
            End Get
        End Property

        ''' <param name="indicatorNId">Indicator_NId, or IUSNId when ShowIUS is set.</param>
        ''' <param name="indicatorName">not kept</param>
        Public Sub Add(ByVal indicatorNId As Integer, ByVal indicatorName As String, ByVal operatorType As OpertorType, ByVal fromDataValue As Double, ByVal toDataValue As Double)
            Dim oFilter As New DataValueFilter()
            oFilter.IndicatorNId = indicatorNId
            oFilter.OpertorType = operatorType
            oFilter.FromDataValue = fromDataValue
            oFilter.ToDataValue = toDataValue
            Filters.Add(oFilter)
        End Sub

        Public Sub Clear()
            Filters.Clear()
        End Sub

    End Class

End Namespace
