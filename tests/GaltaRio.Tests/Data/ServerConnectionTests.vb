Imports GaltaRio.Lib.DI_LibDAL.Connection
Imports GaltaRio.Lib.DI_LibDAL.Queries
Imports Xunit

Namespace Data

    ''' <summary>
    ''' A saved server connection (A-J4, server tab) opens the sample database loaded into PostgreSQL;
    ''' test.sh starts the server and sets PGHOST, PGPORT, PGDATABASE and PGUSER.
    ''' </summary>
    Public Class ServerConnectionTests

        <Fact>
        Public Sub ServerConnectionGivesWhatTheSampleFileGives()
            ' Host, port, database and user come from the environment and the password is empty.
            ' The server type passed is SqlServerExpress.
            Dim oDetails As New DIConnectionDetails(DIServerType.SqlServerExpress, Environment.GetEnvironmentVariable("PGHOST"), Environment.GetEnvironmentVariable("PGPORT"), Environment.GetEnvironmentVariable("PGDATABASE"), Environment.GetEnvironmentVariable("PGUSER"), "")
            Using oServer As New DIConnection(oDetails), oFile As New DIConnection(DIServerType.MSAccess, "", "", QueryParameterTests.SampleDatabase, "", "")
                ' The dataset prefix and language suffix the server finds by default must be the
                ' ones the DIQueries below are built with.
                Assert.Equal("UT_", oServer.DIDataSetDefault())
                Assert.Equal("_en", oServer.DILanguageCodeDefault("UT_"))
                Dim oQueries As New DIQueries("UT_", "_en")
                ' There are three builder queries: names with wildcard and bracket filters, map
                ' layers by levels 1 to 3, and checked data notes. Each query's text is sent
                ' unchanged to both connections.
                For Each sSQL As String In {oQueries.Indicators.GetIndicator(FilterFieldType.Name, "'*rate','[*]'", FieldSelection.Heavy), _
                                            oQueries.Area.GetAreaMapLayer(Global.GaltaRio.Lib.DI_LibDAL.Queries.Area.Select.MapFilterFieldType.Area_Level, "1,2,3", FieldSelection.Heavy), _
                                            oQueries.Notes.GetNotes_Data("", "", CheckedStatus.Checked)}
                    ' The results are compared as text, so the column names, their .NET types and
                    ' every value must match between the file and the server.
                    Assert.Equal(Text(oFile.ExecuteDataTable(sSQL)), Text(oServer.ExecuteDataTable(sSQL)))
                Next
            End Using
        End Sub

        ''' <summary>
        ''' The header lists each column's name and type, then every row's values follow, each after
        ''' a "|".
        ''' </summary>
        Private Shared Function Text(ByVal table As DataTable) As String
            Dim sText As New Text.StringBuilder()
            For Each oColumn As DataColumn In table.Columns
                sText.Append(oColumn.ColumnName).Append(" ").Append(oColumn.DataType.Name).Append(";")
            Next
            For Each oRow As DataRow In table.Rows
                For Each oValue As Object In oRow.ItemArray
                    ' Byte arrays go in as Base64 and the other values in the invariant culture,
                    ' so the current culture cannot make equal numbers or dates differ.
                    sText.Append("|").Append(If(TypeOf oValue Is Byte(), Convert.ToBase64String(CType(oValue, Byte())), Convert.ToString(oValue, Globalization.CultureInfo.InvariantCulture)))
                Next
            Next
            Return sText.ToString()
        End Function

    End Class

End Namespace
