Namespace GaltaRio.Lib.DI_LibDAL.Queries

    ''' <summary>
    ''' SQL for subgroup values.
    ''' </summary>
    Public Class SubgroupQueries

        Private moQueries As DIQueries

        Friend Sub New(ByVal queries As DIQueries)
            moQueries = queries
        End Sub

        ''' <summary>
        ''' Subgroup values: Subgroup_Val_NId, Subgroup_Val, Subgroup_Val_GId,
        ''' Subgroup_Val_Global, Subgroup_Val_Order. NId (and None with a list) filters on
        ''' Subgroup_Val_NId, Name on Subgroup_Val (patterns).
        ''' </summary>
        Public Function GetSubgroupVals(ByVal filterType As FilterFieldType, ByVal filterText As String) As String
            Dim sSQL As String = "SELECT S.Subgroup_Val_NId, S.Subgroup_Val, S.Subgroup_Val_GId, S.Subgroup_Val_Global, S.Subgroup_Val_Order FROM " & moQueries.LanguageTableName("Subgroup_Vals") & " S"
            Select Case filterType
                Case FilterFieldType.NId
                    sSQL &= " WHERE " & SqlText.InFilter("S.Subgroup_Val_NId", filterText)
                Case FilterFieldType.None
                    If SqlText.SplitList(filterText).Count > 0 Then sSQL &= " WHERE " & SqlText.InFilter("S.Subgroup_Val_NId", filterText)
                Case FilterFieldType.Name
                    sSQL &= " WHERE " & SqlText.LikeFilter("S.Subgroup_Val", filterText)
            End Select
            Return sSQL & " ORDER BY S.Subgroup_Val_Order, S.Subgroup_Val"
        End Function

    End Class

End Namespace
