Imports System.Globalization
Imports System.Text.RegularExpressions
Imports GaltaRio.Lib.DI_LibBAL.Utility
Imports GaltaRio.Lib.DI_LibDAL.Connection
Imports GaltaRio.Lib.DI_LibDAL.Queries

Namespace GaltaRio.Lib.DI_LibBAL.Converter.Database

    ''' <summary>
    ''' Brings a database into the current format. In the current format each dataset listed in
    ''' DB_Available_Databases (prefix "UT") has a language table (UT_Language) naming the languages
    ''' of its texts, and every text table carries the language code (UT_Indicator_en). A database of
    ''' the older format has no language table and one set of text tables without a code
    ''' (UT_Indicator): converting a file gives those texts the program's interface language. Both
    ''' the conversion of a file and the silent upgrade of an open database then add the tables and
    ''' columns of the current format that the database lacks.
    ''' </summary>
    Public Class DBConverterDecorator

        ''' <summary>
        ''' Raised once with the number of steps of the conversion.
        ''' </summary>
        Public Event ProcessStarted(ByVal maximumValue As Integer)
        ''' <summary>
        ''' Raised after each step with the number of steps done; equal to the maximum at the end.
        ''' </summary>
        Public Event ProcessInfo(ByVal currentValue As Integer)

        Private Const LANGUAGE_TABLE As String = "Language"

        ' The tables of a dataset, after its prefix.
        Private Shared ReadOnly msDatasetTables() As String = { _
            "Language (Language_NId INTEGER PRIMARY KEY, Language_Name TEXT, Language_Code TEXT, Language_Default BOOLEAN)", _
            "Indicator_Unit_Subgroup (IUSNId INTEGER PRIMARY KEY, Indicator_NId INTEGER, Unit_NId INTEGER, Subgroup_Val_NId INTEGER, Min_Value DOUBLE, Max_Value DOUBLE)", _
            "Subgroup_Vals_Subgroup (Subgroup_Val_Subgroup_NId INTEGER PRIMARY KEY, Subgroup_Val_NId INTEGER, Subgroup_NId INTEGER)", _
            "Indicator_Classifications_IUS (IC_IUSNId INTEGER PRIMARY KEY, IC_NId INTEGER, IUSNId INTEGER, RecommendedSource BOOLEAN, IC_IUS_Order INTEGER, IC_IUS_Label TEXT)", _
            "TimePeriod (TimePeriod_NId INTEGER PRIMARY KEY, TimePeriod TEXT, StartDate DATETIME, EndDate DATETIME)", _
            "Area_Map_Layer (Layer_NId INTEGER PRIMARY KEY, Layer_Size INTEGER, Layer_Shp BLOB, Layer_Shx BLOB, Layer_Dbf BLOB, Layer_Type INTEGER, MinX DOUBLE, MinY DOUBLE, MaxX DOUBLE, MaxY DOUBLE, Start_Date DATETIME, End_Date DATETIME, Update_Timestamp DATETIME)", _
            "Area_Map (Area_Map_NId INTEGER PRIMARY KEY, Area_NId INTEGER, Feature_Layer BOOLEAN, Feature_Type_NId INTEGER, Layer_NId INTEGER)", _
            "Data (Data_NId INTEGER PRIMARY KEY, IUSNId INTEGER, TimePeriod_NId INTEGER, Area_NId INTEGER, Data_Value TEXT, Start_Date DATETIME, End_Date DATETIME, Data_Denominator DOUBLE, FootNote_NId INTEGER, Source_NId INTEGER)", _
            "Notes_Profile (Profile_NId INTEGER PRIMARY KEY, Profile_Name TEXT, Profile_EMail TEXT, Profile_Country TEXT, Profile_Org TEXT, Profile_Org_Type TEXT)", _
            "Notes_Data (Notes_Data_NId INTEGER PRIMARY KEY, Notes_NId INTEGER, Data_NId INTEGER)", _
            "Icons (Icon_NId INTEGER PRIMARY KEY, Icon_Type TEXT, Icon_Dimension INTEGER, Element_NId INTEGER, Element_Type INTEGER, Element_Icon BLOB)"}

        ' The text tables of a dataset, between its prefix and the language code.
        Private Shared ReadOnly msLanguageTables() As String = { _
            "Indicator (Indicator_NId INTEGER PRIMARY KEY, Indicator_Name TEXT, Indicator_GId TEXT, Indicator_Info TEXT, Indicator_Global BOOLEAN)", _
            "Unit (Unit_NId INTEGER PRIMARY KEY, Unit_Name TEXT, Unit_GId TEXT, Unit_Global BOOLEAN)", _
            "Subgroup_Type (Subgroup_Type_NId INTEGER PRIMARY KEY, Subgroup_Type_Name TEXT, Subgroup_Type_GId TEXT, Subgroup_Type_Order INTEGER, Subgroup_Type_Global BOOLEAN)", _
            "Subgroup (Subgroup_NId INTEGER PRIMARY KEY, Subgroup_Name TEXT, Subgroup_GId TEXT, Subgroup_Global BOOLEAN, Subgroup_Type INTEGER)", _
            "Subgroup_Vals (Subgroup_Val_NId INTEGER PRIMARY KEY, Subgroup_Val TEXT, Subgroup_Val_GId TEXT, Subgroup_Val_Global BOOLEAN, Subgroup_Val_Order INTEGER)", _
            "Indicator_Classifications (IC_NId INTEGER PRIMARY KEY, IC_Parent_NId INTEGER, IC_GId TEXT, IC_Name TEXT, IC_Global BOOLEAN, IC_Info TEXT, IC_Type INTEGER, IC_Order INTEGER)", _
            "Area (Area_NId INTEGER PRIMARY KEY, Area_Parent_NId INTEGER, Area_ID TEXT, Area_Name TEXT, Area_GId TEXT, Area_Level INTEGER, Area_Global BOOLEAN)", _
            "Area_Level (Level_NId INTEGER PRIMARY KEY, Area_Level INTEGER, Area_Level_Name TEXT)", _
            "Area_Map_Metadata (Metadata_NId INTEGER PRIMARY KEY, Layer_NId INTEGER, Metadata_Text TEXT, Layer_Name TEXT)", _
            "FootNote (FootNote_NId INTEGER PRIMARY KEY, FootNote TEXT, FootNote_GId TEXT)", _
            "Notes_Classification (Classification_NId INTEGER PRIMARY KEY, Classification_Name TEXT)", _
            "Notes (Notes_NId INTEGER PRIMARY KEY, Profile_NId INTEGER, Classification_NId INTEGER, Notes TEXT, Notes_DateTime DATETIME, Notes_Approved BOOLEAN)"}

        Private moConnection As DIConnection
        Private moQueries As DIQueries
        Private msDatabasePath As String = String.Empty
        Private miStep As Integer

        ''' <summary>
        ''' For an open database: the silent upgrade of the dataset and language of the queries.
        ''' </summary>
        Public Sub New(ByVal dbConnection As DIConnection, ByVal dbQueries As DIQueries)
            moConnection = dbConnection
            moQueries = dbQueries
        End Sub

        ''' <summary>
        ''' For a database file (a copy the caller may change): every dataset and language.
        ''' </summary>
        Public Sub New(ByVal databaseFilePath As String)
            msDatabasePath = databaseFilePath
        End Sub

        ''' <summary>
        ''' Converts the database; True when it is in the current format afterwards.
        ''' </summary>
        Public Function DoConversion(ByVal showProgress As Boolean) As Boolean
            Dim oConnection As DIConnection = moConnection
            If oConnection Is Nothing Then oConnection = New DIConnection(DIServerType.MSAccess, String.Empty, String.Empty, msDatabasePath, String.Empty, String.Empty)
            Try
                ' Prefix ("UT_") and language codes ("_en") of each dataset to bring up to date.
                Dim oDatasets As New Dictionary(Of String, List(Of String))
                If moQueries IsNot Nothing Then
                    oDatasets.Add(moQueries.DataPrefix, New List(Of String) From {moQueries.LanguageCode})
                Else
                    For Each oRow As DataRow In oConnection.DIDataSets().Rows
                        Dim sPrefix As String = SqlText.Identifier(CStr(oRow("AvlDB_Prefix"))) & "_"
                        If Not TableExists(oConnection, sPrefix & LANGUAGE_TABLE) Then AddLanguage(oConnection, sPrefix)
                        Dim oLanguages As New List(Of String)
                        For Each oLanguage As DataRow In oConnection.DILanguages(sPrefix).Rows
                            oLanguages.Add("_" & SqlText.Identifier(CStr(oLanguage("Language_Code"))))
                        Next
                        oDatasets.Add(sPrefix, oLanguages)
                    Next
                End If

                Dim iSteps As Integer = 0
                For Each oDataset As KeyValuePair(Of String, List(Of String)) In oDatasets
                    iSteps += msDatasetTables.Length + oDataset.Value.Count * msLanguageTables.Length
                Next
                miStep = 0
                RaiseEvent ProcessStarted(iSteps)
                For Each oDataset As KeyValuePair(Of String, List(Of String)) In oDatasets
                    For Each sTable As String In msDatasetTables
                        UpgradeTable(oConnection, oDataset.Key, sTable, String.Empty)
                    Next
                    For Each sLanguage As String In oDataset.Value
                        For Each sTable As String In msLanguageTables
                            UpgradeTable(oConnection, oDataset.Key, sTable, sLanguage)
                        Next
                    Next
                Next
                Return True
            Finally
                If oConnection IsNot moConnection Then oConnection.Dispose()
            End Try
        End Function

#Region " Private "

        ''' <summary>
        ''' The older format: the texts of the dataset become those of the interface language, which
        ''' becomes the dataset's only (default) language.
        ''' </summary>
        Private Shared Sub AddLanguage(ByVal connection As DIConnection, ByVal prefix As String)
            Dim sCode As String = SqlText.Identifier(DILanguage.GetLanguageCode(DILanguage.LanguageFilePath))
            If sCode.Length = 0 Then Throw New InvalidOperationException("No interface language is open.")
            Dim sName As String = sCode
            Try
                sName = CultureInfo.GetCultureInfo(sCode).NativeName
            Catch ex As ArgumentException
            End Try
            For Each sTable As String In msLanguageTables
                Dim sOldTable As String = prefix & TableName(sTable)
                If TableExists(connection, sOldTable) AndAlso Not TableExists(connection, sOldTable & "_" & sCode) Then
                    connection.ExecuteNonQuery("ALTER TABLE " & sOldTable & " RENAME TO " & sOldTable & "_" & sCode)
                End If
            Next
            CreateTable(connection, prefix & msDatasetTables(0))
            connection.ExecuteNonQuery("INSERT INTO " & prefix & LANGUAGE_TABLE & " (Language_NId, Language_Name, Language_Code, Language_Default) VALUES (1, " & SqlText.Value(sName) & ", " & SqlText.Value(sCode) & ", " & SqlText.Value(True) & ")")
        End Sub

        ''' <summary>Creates the table, or adds the columns it lacks.</summary>
        Private Sub UpgradeTable(ByVal connection As DIConnection, ByVal prefix As String, ByVal definition As String, ByVal languageCode As String)
            Dim sTable As String = prefix & TableName(definition) & languageCode
            Dim dtTable As DataTable = ReadColumns(connection, sTable)
            If dtTable Is Nothing Then
                CreateTable(connection, sTable & definition.Substring(definition.IndexOf(" "c)))
            Else
                For Each sColumn As String In ColumnDefinitions(definition)
                    If Not dtTable.Columns.Contains(sColumn.Split(" "c)(0)) Then
                        connection.ExecuteNonQuery("ALTER TABLE " & sTable & " ADD COLUMN " & ServerTypes(connection, sColumn))
                    End If
                Next
            End If
            miStep += 1
            RaiseEvent ProcessInfo(miStep)
        End Sub

        Private Shared Sub CreateTable(ByVal connection As DIConnection, ByVal definition As String)
            connection.ExecuteNonQuery("CREATE TABLE " & ServerTypes(connection, definition))
        End Sub

        Private Shared Function TableName(ByVal definition As String) As String
            Return definition.Substring(0, definition.IndexOf(" "c))
        End Function

        Private Shared Function ColumnDefinitions(ByVal definition As String) As String()
            Dim sColumns As String = definition.Substring(definition.IndexOf("("c) + 1).TrimEnd(")"c)
            Return Regex.Split(sColumns, ",\s*")
        End Function

        ''' <summary>The column types of the definitions as PostgreSQL names them on a server.</summary>
        Private Shared Function ServerTypes(ByVal connection As DIConnection, ByVal definition As String) As String
            If connection.ConnectionStringParameters.ServerType = DIServerType.MSAccess Then Return definition
            Return Regex.Replace(Regex.Replace(Regex.Replace(definition, "\bDOUBLE\b", "DOUBLE PRECISION"), "\bDATETIME\b", "TIMESTAMP"), "\bBLOB\b", "BYTEA")
        End Function

        Private Shared Function TableExists(ByVal connection As DIConnection, ByVal table As String) As Boolean
            Return ReadColumns(connection, table) IsNot Nothing
        End Function

        ''' <summary>The columns of a table (no rows), or Nothing when the table does not exist.</summary>
        Private Shared Function ReadColumns(ByVal connection As DIConnection, ByVal table As String) As DataTable
            Try
                Return connection.ExecuteDataTable("SELECT * FROM " & table & " WHERE 1 = 0")
            Catch ex As Data.Common.DbException
                Return Nothing
            End Try
        End Function

#End Region

    End Class

End Namespace
