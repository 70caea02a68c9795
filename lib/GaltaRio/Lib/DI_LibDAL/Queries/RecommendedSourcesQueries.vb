Namespace GaltaRio.Lib.DI_LibDAL.Queries

    ''' <summary>
    ''' SQL for the sources of data and their rank (IC_IUS_Order 1 is the recommended source).
    ''' </summary>
    Public Class RecommendedSourcesQueries

        Private moQueries As DIQueries

        Friend Sub New(ByVal queries As DIQueries)
            moQueries = queries
        End Sub

        ''' <summary>
        ''' Data of the IUS, time periods, areas and sources (an empty list does not filter) with
        ''' its source: Data_NId, IUSNId, TimePeriod_NId, Area_NId, Source_NId,
        ''' Indicator_Name, Unit_Name, Subgroup_Val, IC_Name, IC_NId, the Global flags,
        ''' IC_IUS_Order and IC_IUS_Label.
        ''' </summary>
        Public Function GetForRecommendedSourceEntries(ByVal iusNIds As String, ByVal timePeriodNIds As String, ByVal areaNIds As String, ByVal sourceNIds As String) As String
            Dim sSQL As String = "SELECT D.Data_NId, D.IUSNId, D.TimePeriod_NId, D.Area_NId, D.Source_NId, I.Indicator_Name, U.Unit_Name, S.Subgroup_Val, C.IC_Name, C.IC_NId," _
                & " I.Indicator_Global, U.Unit_Global, S.Subgroup_Val_Global, C.IC_Global, CI.IC_IUS_Order, CI.IC_IUS_Label" _
                & " FROM ((" & moQueries.DataIUSFrom().Substring(" FROM ".Length) & ")" _
                & " INNER JOIN " & moQueries.LanguageTableName("Indicator_Classifications") & " C ON C.IC_NId = D.Source_NId)" _
                & " LEFT JOIN " & moQueries.TableName("Indicator_Classifications_IUS") & " CI ON CI.IUSNId = D.IUSNId AND CI.IC_NId = D.Source_NId" _
                & " WHERE 1 = 1"
            If SqlText.SplitList(iusNIds).Count > 0 Then sSQL &= " AND " & SqlText.InFilter("D.IUSNId", iusNIds)
            If SqlText.SplitList(timePeriodNIds).Count > 0 Then sSQL &= " AND " & SqlText.InFilter("D.TimePeriod_NId", timePeriodNIds)
            If SqlText.SplitList(areaNIds).Count > 0 Then sSQL &= " AND " & SqlText.InFilter("D.Area_NId", areaNIds)
            If SqlText.SplitList(sourceNIds).Count > 0 Then sSQL &= " AND " & SqlText.InFilter("D.Source_NId", sourceNIds)
            Return sSQL & " ORDER BY I.Indicator_Name, U.Unit_Name, S.Subgroup_Val_Order, CI.IC_IUS_Order"
        End Function

    End Class

End Namespace
