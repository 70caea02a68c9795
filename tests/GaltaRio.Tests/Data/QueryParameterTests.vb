Imports System.IO
Imports GaltaRio.Lib.DI_LibDAL.Connection
Imports GaltaRio.Lib.DI_LibDAL.Queries
Imports Xunit

Namespace Data

    ''' <summary>The query builders (DIQueries) hand the callers' values to DIConnection as command parameters, on the sample database.</summary>
    Public Class QueryParameterTests

        ''' <summary>
        ''' The path is resolved from the test binaries three folders up to bin/Adaptation.
        ''' ServerConnectionTests reads it too.
        ''' </summary>
        Friend Shared ReadOnly SampleDatabase As String = Path.GetFullPath(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "..", "..", "..", "bin", "Adaptation", "Data", "Sample.mdb"))

        <Fact>
        Public Sub QuoteOrSqlInAValueIsFoundAsData()
            Using oConnection As New DIConnection(DIServerType.MSAccess, "", "", SampleDatabase, "", "")
                Dim oQueries As New DIQueries("UT_", "_fr")
                ' The filter value carries SQL quotes and a * wildcard. The built SQL holds none
                ' of its text, yet the query still finds indicator NId 5.
                Dim sSQL As String = oQueries.Indicators.GetIndicator(FilterFieldType.Name, "'Taux d''alphab*'", FieldSelection.Minimum)
                Assert.DoesNotContain("Taux", sSQL)
                Assert.Equal(5, oConnection.ExecuteDataTable(sSQL).Rows(0)("Indicator_NId"))
                ' SQL in an NId value matches nothing, instead of widening the WHERE to all rows.
                Assert.Empty(oConnection.ExecuteDataTable(oQueries.Indicators.GetIndicator(FilterFieldType.NId, "1) OR (1=1", FieldSelection.Minimum)).Rows)
                Assert.Empty(oConnection.ExecuteDataTable(oQueries.Area.GetArea(FilterFieldType.AreaId, "'x'' OR ''a''=''a'")).Rows)
            End Using
        End Sub

        <Fact>
        Public Sub EachListItemIsOneValueAndGivenSqlStillRuns()
            Using oConnection As New DIConnection(DIServerType.MSAccess, "", "", SampleDatabase, "", "")
                Dim oQueries As New DIQueries("UT_", "_en")
                ' "1,'2',3," yields three areas: each item, quoted or not, counts as one value,
                ' and the trailing comma adds none.
                Assert.Equal(3, oConnection.ExecuteDataTable(oQueries.Area.GetArea(FilterFieldType.NId, "1,'2',3,")).Rows.Count)
                Assert.Equal("GAL_Country", oConnection.ExecuteDataTable(oQueries.Area.GetAreaMapLayer(Global.GaltaRio.Lib.DI_LibDAL.Queries.Area.Select.MapFilterFieldType.Area_NId, "1", FieldSelection.Light)).Rows(0)("Layer_Name"))
                ' SQL written by hand, with no builder values, still runs through
                ' ExecuteDataTable.
                Assert.Equal(3, oConnection.ExecuteDataTable("SELECT Area_Level FROM UT_Area_Level_en WHERE Area_Level_Name <> 'x'").Rows.Count)
            End Using
        End Sub

    End Class

End Namespace
