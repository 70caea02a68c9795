Namespace GaltaRio.Lib.DI_LibDAL.Queries

    ''' <summary>
    ''' SQL for indicators.
    ''' </summary>
    Public Class IndicatorQueries

        Private moQueries As DIQueries

        Friend Sub New(ByVal queries As DIQueries)
            moQueries = queries
        End Sub

        ''' <summary>
        ''' Indicators: Indicator_NId, Indicator_Name, Indicator_GId, Indicator_Global; Heavy adds
        ''' Indicator_Info. NId filters on Indicator_NId, Name on Indicator_Name (patterns),
        ''' IndicatorGid on Indicator_GId.
        ''' </summary>
        Public Function GetIndicator(ByVal filterType As FilterFieldType, ByVal filterText As String, ByVal selectionType As FieldSelection) As String
            ' Heavy adds Indicator_Info; every other selection returns these four columns.
            Dim sSQL As String = "SELECT I.Indicator_NId, I.Indicator_Name, I.Indicator_GId, I.Indicator_Global"
            If selectionType = FieldSelection.Heavy Then sSQL &= ", I.Indicator_Info"
            sSQL &= " FROM " & moQueries.LanguageTableName("Indicator") & " I"
            ' NId and Indicator both filter on Indicator_NId, and All shares the value of NId, so
            ' it filters too; None and AreaId add no WHERE and return every indicator.
            Select Case filterType
                Case FilterFieldType.NId, FilterFieldType.Indicator
                    ' An empty list becomes IN (NULL), which matches no rows rather than all of
                    ' them.
                    sSQL &= " WHERE " & SqlText.InFilter("I.Indicator_NId", filterText)
                Case FilterFieldType.Name
                    ' Each list item becomes one LIKE pattern joined with OR; an empty list gives
                    ' 1 = 0 and no rows.
                    sSQL &= " WHERE " & SqlText.LikeFilter("I.Indicator_Name", filterText)
                Case FilterFieldType.IndicatorGid
                    sSQL &= " WHERE " & SqlText.InFilter("I.Indicator_GId", filterText)
            End Select
            Return sSQL & " ORDER BY I.Indicator_Name"
        End Function

    End Class

End Namespace
