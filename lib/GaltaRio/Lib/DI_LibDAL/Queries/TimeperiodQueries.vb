Namespace GaltaRio.Lib.DI_LibDAL.Queries

    ''' <summary>
    ''' SQL for time periods.
    ''' </summary>
    Public Class TimeperiodQueries

        Private moQueries As DIQueries

        Friend Sub New(ByVal queries As DIQueries)
            moQueries = queries
        End Sub

        ''' <summary>
        ''' Time periods: TimePeriod_NId, TimePeriod, StartDate, EndDate. NId filters on
        ''' TimePeriod_NId, Name on TimePeriod. orderBy is a column list such as
        ''' "TimePeriod DESC".
        ''' </summary>
        Public Function GetTimePeriod(ByVal filterType As FilterFieldType, ByVal filterText As String, Optional ByVal orderBy As String = "TimePeriod") As String
            Dim sSQL As String = "SELECT T.TimePeriod_NId, T.TimePeriod, T.StartDate, T.EndDate FROM " & moQueries.TableName("TimePeriod") & " T"
            Select Case filterType
                Case FilterFieldType.NId
                    sSQL &= " WHERE " & SqlText.InFilter("T.TimePeriod_NId", filterText)
                Case FilterFieldType.Name
                    sSQL &= " WHERE " & SqlText.InFilter("T.TimePeriod", filterText)
            End Select
            If SqlText.OrderBy(orderBy).Length > 0 Then sSQL &= " ORDER BY " & SqlText.OrderBy(orderBy)
            Return sSQL
        End Function

    End Class

End Namespace
