Namespace GaltaRio.Lib.DI_LibDAL.Queries

    ''' <summary>
    ''' SQL for the icons stored for indicators, units, subgroups, areas and classifications.
    ''' </summary>
    Public Class IconQueries

        Private moQueries As DIQueries

        Friend Sub New(ByVal queries As DIQueries)
            moQueries = queries
        End Sub

        ''' <summary>
        ''' The icons of one element: Icon_NId, Icon_Type, Icon_Dimension, Element_NId,
        ''' Element_Type, Element_Icon (image bytes).
        ''' </summary>
        Public Function GetIcon(ByVal elementNIds As String, ByVal elementType As IconElementType) As String
            Return "SELECT Icon_NId, Icon_Type, Icon_Dimension, Element_NId, Element_Type, Element_Icon FROM " & moQueries.TableName("Icons") & " WHERE " & SqlText.InFilter("Element_NId", elementNIds) & " AND Element_Type = " & SqlText.Value(CInt(elementType)) & " ORDER BY Icon_NId"
        End Function

        ''' <summary>
        ''' One cell: the number of icons.
        ''' </summary>
        Public Function GetRecordCount() As String
            Return "SELECT COUNT(*) FROM " & moQueries.TableName("Icons")
        End Function

    End Class

End Namespace
