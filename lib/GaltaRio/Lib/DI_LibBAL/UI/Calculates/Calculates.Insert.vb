Imports System.Globalization
Imports GaltaRio.Lib.DI_LibDAL.Connection
Imports GaltaRio.Lib.DI_LibDAL.Queries
Imports SpreadsheetGear

Namespace GaltaRio.Lib.DI_LibBAL.UI.Calculates

    ''' <summary>
    ''' Writes the indicator of a data-entry sheet into a database: its classification, indicator,
    ''' unit, subgroups, IUS, time periods and data. Rows that already stand there (by GId, by name
    ''' for time periods and sources, by their keys for links and data) are reused.
    ''' </summary>
    Partial Public Class Calculates

        ''' <summary>
        ''' IC_Type value for source rows in Indicator_Classifications. A source is matched by its
        ''' name together with this type.
        ''' </summary>
        Private Const SOURCE_TYPE As Integer = 4

        ''' <summary>Inserts the data-entry sheet's records into the database of the connection (its default dataset).</summary>
        Public Sub InsertNewRecords(ByVal desFile As String, ByVal dbConnection As DIConnection)
            ' Only the first worksheet is read, and Text addresses its cells with 1-based rows and
            ' columns.
            Dim oSheet As IWorksheet = Factory.GetWorkbook(desFile).Worksheets(0)
            Dim sPrefix As String = dbConnection.DIDataSetDefault()
            ' oQueries names tables for the default language. oLanguages holds one DIQueries per
            ' language of the dataset, for tables kept once per language.
            Dim oQueries As New DIQueries(sPrefix, dbConnection.DILanguageCodeDefault(sPrefix))
            Dim oLanguages As New List(Of DIQueries)
            For Each oLanguage As DataRow In dbConnection.DILanguages(sPrefix).Rows
                oLanguages.Add(New DIQueries(sPrefix, "_" & oLanguage("Language_Code").ToString()))
            Next

            ' The classification: the sector, then each class below the one before.
            Dim iIC As Integer = EnsureIC(dbConnection, oLanguages, Text(oSheet, 3, 2), Text(oSheet, 3, 12), -1, SelectedClassificationIndex)
            ' Row 4 lists class names in B and their GUIDs in L, both split on "{}". Each class
            ' becomes a child of the one before, so iIC ends at the deepest class. A name with no
            ' GUID at its position gets a new one, and an empty name is skipped without breaking
            ' the chain.
            Dim sClassGUIDs() As String = Split(Text(oSheet, 4, 12), "{}")
            Dim sClassNames() As String = Split(Text(oSheet, 4, 2), "{}")
            For i As Integer = 0 To sClassNames.Length - 1
                If sClassNames(i).Length > 0 Then iIC = EnsureIC(dbConnection, oLanguages, sClassNames(i), If(i < sClassGUIDs.Length, sClassGUIDs(i), ""), iIC, SelectedClassificationIndex)
            Next
            ' The indicator (row 5) and unit (row 7) are found by the GUID in column L. If that
            ' cell is empty, GId returns a new GUID, so a new row is inserted.
            Dim iIndicator As Integer = EnsureRow(dbConnection, oLanguages, "Indicator", "Indicator_NId", Keys("Indicator_GId", GId(oSheet, 5)), Keys("Indicator_Name", Text(oSheet, 5, 2), "Indicator_Global", False))
            Dim iUnit As Integer = EnsureRow(dbConnection, oLanguages, "Unit", "Unit_NId", Keys("Unit_GId", GId(oSheet, 7)), Keys("Unit_Name", Text(oSheet, 7, 2), "Unit_Global", False))

            Dim iRow As Integer = 11
            ' Data rows start at row 11 and end at the first row whose columns A and B are both
            ' empty.
            Do While Text(oSheet, iRow, 1).Length > 0 OrElse Text(oSheet, iRow, 2).Length > 0
                Dim sValue As String = Text(oSheet, iRow, 4)
                Dim dtArea As DataTable = dbConnection.ExecuteDataTable("SELECT Area_NId FROM " & oQueries.LanguageTableName("Area") & " WHERE Area_ID = " & SqlText.Value(Text(oSheet, iRow, 2)))
                ' A row is skipped when its value in D is empty or its area ID in B matches no
                ' area of the default language.
                If sValue.Length > 0 AndAlso dtArea.Rows.Count > 0 Then
                    Dim iSubgroup As Integer = EnsureRow(dbConnection, oLanguages, "Subgroup_Vals", "Subgroup_Val_NId", Keys("Subgroup_Val_GId", GId(oSheet, iRow)), Keys("Subgroup_Val", Text(oSheet, iRow, 5), "Subgroup_Val_Global", False))
                    ' Link tables have a single copy, so languages is Nothing here. The IUS is
                    ' keyed by its three NIds.
                    Dim iIUS As Integer = EnsureRow(dbConnection, Nothing, oQueries.TableName("Indicator_Unit_Subgroup"), "IUSNId", Keys("Indicator_NId", iIndicator, "Unit_NId", iUnit, "Subgroup_Val_NId", iSubgroup), Keys())
                    EnsureRow(dbConnection, Nothing, oQueries.TableName("Indicator_Classifications_IUS"), "IC_IUSNId", Keys("IC_NId", iIC, "IUSNId", iIUS), Keys("RecommendedSource", False))
                    Dim iTimePeriod As Integer = EnsureRow(dbConnection, Nothing, oQueries.TableName("TimePeriod"), "TimePeriod_NId", Keys("TimePeriod", Text(oSheet, iRow, 1)), Keys())
                    ' A source from column F is matched by name and type. The fresh GUID is stored
                    ' only when the source is new.
                    Dim iSource As Integer = EnsureRow(dbConnection, oLanguages, "Indicator_Classifications", "IC_NId", Keys("IC_Name", Text(oSheet, iRow, 6), "IC_Type", SOURCE_TYPE), Keys("IC_Parent_NId", -1, "IC_GId", Guid.NewGuid().ToString(), "IC_Global", False))
                    EnsureRow(dbConnection, Nothing, oQueries.TableName("Indicator_Classifications_IUS"), "IC_IUSNId", Keys("IC_NId", iSource, "IUSNId", iIUS), Keys("RecommendedSource", False))
                    Dim iData As Integer = EnsureRow(dbConnection, Nothing, oQueries.TableName("Data"), "Data_NId", Keys("IUSNId", iIUS, "TimePeriod_NId", iTimePeriod, "Area_NId", CInt(dtArea.Rows(0)(0)), "Source_NId", iSource), Keys("Data_Value", sValue))
                    ' EnsureRow writes Data_Value only when it inserts, so this update gives an
                    ' existing data point the sheet's value.
                    dbConnection.ExecuteNonQuery("UPDATE " & oQueries.TableName("Data") & " SET Data_Value = " & SqlText.Value(sValue) & " WHERE Data_NId = " & SqlText.Value(iData))
                End If
                iRow += 1
            Loop
        End Sub

        ''' <summary>A cell's text (1-based address); numbers in the invariant culture.</summary>
        Private Shared Function Text(ByVal sheet As IWorksheet, ByVal row As Integer, ByVal column As Integer) As String
            ' Cells is 0-based, so Text(sheet, 3, 2) reads Cells(2, 1), which is B3.
            Dim oValue As Object = sheet.Cells(row - 1, column - 1).Value
            If oValue Is Nothing Then Return String.Empty
            Return Convert.ToString(oValue, CultureInfo.InvariantCulture).Trim()
        End Function

        ''' <summary>The GUID in column L of a row, a new one when it is empty.</summary>
        Private Shared Function GId(ByVal sheet As IWorksheet, ByVal row As Integer) As String
            Dim sGId As String = Text(sheet, row, 12)
            Return If(sGId.Length > 0, sGId, Guid.NewGuid().ToString())
        End Function

        ''' <summary>
        ''' Arguments are name, value pairs: Keys("A", 1, "B", 2) gives two entries. A trailing
        ''' unpaired argument is dropped, and a repeated name throws in Dictionary.Add.
        ''' </summary>
        Private Shared Function Keys(ByVal ParamArray namesAndValues() As Object) As Dictionary(Of String, Object)
            Dim oKeys As New Dictionary(Of String, Object)
            For i As Integer = 0 To namesAndValues.Length - 2 Step 2
                oKeys.Add(CStr(namesAndValues(i)), namesAndValues(i + 1))
            Next
            Return oKeys
        End Function

        Private Function EnsureIC(ByVal dbConnection As DIConnection, ByVal languages As List(Of DIQueries), ByVal name As String, ByVal gid As String, ByVal parentNId As Integer, ByVal icType As Integer) As Integer
            ' Classifications are keyed by GUID and type, so an empty GUID here always leads to a
            ' new row.
            If gid.Length = 0 Then gid = Guid.NewGuid().ToString()
            Return EnsureRow(dbConnection, languages, "Indicator_Classifications", "IC_NId", Keys("IC_GId", gid, "IC_Type", icType), Keys("IC_Name", name, "IC_Parent_NId", parentNId, "IC_Global", False))
        End Function

        ''' <summary>
        ''' The NId of the row holding the key values; when there is none, a row of the key and other
        ''' values is added with the next NId. With languages, table is the name of a text table and
        ''' the row goes into the table of every language, under the same NId.
        ''' </summary>
        Private Shared Function EnsureRow(ByVal dbConnection As DIConnection, ByVal languages As List(Of DIQueries), ByVal table As String, ByVal nidColumn As String, ByVal keyValues As Dictionary(Of String, Object), ByVal otherValues As Dictionary(Of String, Object)) As Integer
            Dim oTables As New List(Of String)
            If languages Is Nothing Then
                oTables.Add(table)
            Else
                oTables.AddRange(languages.Select(Function(q) q.LanguageTableName(table)))
            End If
            ' Each key becomes "column = literal", with SqlText.Value rendering the value, and the
            ' parts are joined with AND.
            Dim sWhere As String = String.Join(" AND ", keyValues.Select(Function(k) k.Key & " = " & SqlText.Value(k.Value)))
            ' The lookup and the next NId use only the first table. A new row is then written to
            ' every table under that same NId.
            Dim dtFound As DataTable = dbConnection.ExecuteDataTable("SELECT " & nidColumn & " FROM " & oTables(0) & " WHERE " & sWhere)
            If dtFound.Rows.Count > 0 Then Return CInt(dtFound.Rows(0)(0))

            Dim oLast As Object = dbConnection.ExecuteDataTable("SELECT MAX(" & nidColumn & ") FROM " & oTables(0)).Rows(0)(0)
            ' The new NId is one past the largest: MAX 41 gives 42. On an empty table MAX is
            ' DBNull, which gives 1.
            Dim iNId As Integer = If(IsDBNull(oLast), 0, CInt(oLast)) + 1
            Dim oValues As New Dictionary(Of String, Object) From {{nidColumn, iNId}}
            ' Key values go in first and other values after them, so if a column name is repeated,
            ' the other value wins.
            For Each oValue As KeyValuePair(Of String, Object) In keyValues.Concat(otherValues)
                oValues(oValue.Key) = oValue.Value
            Next
            For Each sTable As String In oTables
                dbConnection.ExecuteNonQuery("INSERT INTO " & sTable & " (" & String.Join(", ", oValues.Keys) & ") VALUES (" & String.Join(", ", oValues.Values.Select(Function(v) SqlText.Value(v))) & ")")
            Next
            Return iNId
        End Function

    End Class

End Namespace
