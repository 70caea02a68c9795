Namespace GaltaRio.Lib.DI_LibDAL.Queries

    ''' <summary>
    ''' SQL for units.
    ''' </summary>
    Public Class UnitQueries

        Private moQueries As DIQueries

        Friend Sub New(ByVal queries As DIQueries)
            moQueries = queries
        End Sub

        ''' <summary>
        ''' Units: Unit_NId, Unit_Name, Unit_GId, Unit_Global. NId filters on Unit_NId, Name on
        ''' Unit_Name (patterns).
        ''' </summary>
        Public Function GetUnit(ByVal filterType As FilterFieldType, ByVal filterText As String) As String
            Dim sSQL As String = "SELECT U.Unit_NId, U.Unit_Name, U.Unit_GId, U.Unit_Global FROM " & moQueries.LanguageTableName("Unit") & " U"
            Select Case filterType
                Case FilterFieldType.NId
                    sSQL &= " WHERE " & SqlText.InFilter("U.Unit_NId", filterText)
                Case FilterFieldType.Name
                    sSQL &= " WHERE " & SqlText.LikeFilter("U.Unit_Name", filterText)
            End Select
            Return sSQL & " ORDER BY U.Unit_Name"
        End Function

    End Class

End Namespace
