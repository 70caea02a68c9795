Imports System.Data.Common
Imports System.IO
Imports System.Text.RegularExpressions
Imports GaltaRio.Lib.DI_LibDAL.Queries
Imports Mono.Data.Sqlite
Imports Npgsql
Imports NpgsqlTypes

Namespace GaltaRio.Lib.DI_LibDAL.Connection

    ''' <summary>
    ''' An open database of the program's schema. An MS Access database (.mdb) is here an SQLite
    ''' file, opened through Mono.Data.Sqlite; a server database (the SQL Server types) is here a
    ''' PostgreSQL database of the same schema, opened through Npgsql. INTEGER columns come back as
    ''' Int32, as the program reads them, unless a value needs 64 bits. The placeholders that the
    ''' query builders put into SQL text are bound as command parameters.
    ''' </summary>
    Public Class DIConnection
        Implements IDisposable

#Region " Variables "

        Private Const DATASETS_TABLE As String = "DB_Available_Databases"
        Private Const LANGUAGE_TABLE As String = "Language"

        Private moConnectionDetails As DIConnectionDetails
        Private moDatabase As DbConnection
        ' One command at a time: the data view reads in the background on the same connection.
        Private ReadOnly moLock As New Object

#End Region

#Region " New / Dispose "

        Shared Sub New()
            SqliteFunction.RegisterFunction(GetType(LikeFunction))
        End Sub

        Public Sub New(ByVal serverType As DIServerType, ByVal serverName As String, ByVal portNo As String, ByVal dbName As String, ByVal userName As String, ByVal password As String)
            Me.New(New DIConnectionDetails(serverType, serverName, portNo, dbName, userName, password))
        End Sub

        Public Sub New(ByVal connectionDetails As DIConnectionDetails)
            moConnectionDetails = New DIConnectionDetails(connectionDetails.ServerType, connectionDetails.ServerName, connectionDetails.PortNo, connectionDetails.DbName, connectionDetails.UserName, connectionDetails.Password)

            Select Case moConnectionDetails.ServerType
                Case DIServerType.MSAccess
                    OpenSqlite(moConnectionDetails.DbName)
                Case Else
                    OpenServer(moConnectionDetails)
            End Select
        End Sub

        Private Sub OpenSqlite(ByVal dbPath As String)
            Dim sPath As String = dbPath
            If Path.DirectorySeparatorChar = "/"c Then sPath = sPath.Replace("\"c, "/"c)
            If Not File.Exists(sPath) Then Throw New FileNotFoundException("Database not found.", dbPath)

            Dim oBuilder As New SqliteConnectionStringBuilder()
            oBuilder.DataSource = sPath
            oBuilder.Version = 3
            oBuilder.Add("FailIfMissing", True)
            moDatabase = New SqliteConnection(oBuilder.ConnectionString)
            moDatabase.Open()
        End Sub

        ''' <summary>
        ''' Server name, port (the default one when empty), database name, user and password.
        ''' </summary>
        Private Sub OpenServer(ByVal connectionDetails As DIConnectionDetails)
            Dim oBuilder As New NpgsqlConnectionStringBuilder()
            oBuilder.Host = connectionDetails.ServerName
            If Not String.IsNullOrEmpty(connectionDetails.PortNo) Then oBuilder.Port = CInt(connectionDetails.PortNo)
            oBuilder.Database = connectionDetails.DbName
            oBuilder.Username = connectionDetails.UserName
            If Not String.IsNullOrEmpty(connectionDetails.Password) Then oBuilder.Password = connectionDetails.Password
            moDatabase = New NpgsqlConnection(oBuilder.ConnectionString)
            moDatabase.Open()
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            SyncLock moLock
                If moDatabase IsNot Nothing Then
                    moDatabase.Dispose()
                    moDatabase = Nothing
                End If
            End SyncLock
        End Sub

#End Region

#Region " Properties "

        Public ReadOnly Property ConnectionStringParameters() As DIConnectionDetails
            Get
                Return moConnectionDetails
            End Get
        End Property

#End Region

#Region " Execute "

        Public Function ExecuteReader(ByVal sql As String) As IDataReader
            Return ExecuteDataTable(sql).CreateDataReader()
        End Function

        Public Function ExecuteNonQuery(ByVal sql As String) As Integer
            SyncLock moLock
                Using oCommand As DbCommand = CreateCommand(sql)
                    Return oCommand.ExecuteNonQuery()
                End Using
            End SyncLock
        End Function

        ''' <summary>
        ''' Reads the whole result. Column types follow the values: Int64 becomes Int32 when every
        ''' value fits, mixed numbers become Double, other mixtures Object. Repeated column names
        ''' get a number, as a data adapter names them. Column names are spelled as in the SQL text
        ''' (PostgreSQL gives them in lower case).
        ''' </summary>
        Public Function ExecuteDataTable(ByVal sql As String) As DataTable
            Dim dtResult As New DataTable()
            Dim oRows As New List(Of Object())
            Dim oTypes() As Type

            SyncLock moLock
                Using oCommand As DbCommand = CreateCommand(sql)
                    Using oReader As DbDataReader = oCommand.ExecuteReader()
                        ReDim oTypes(oReader.FieldCount - 1)
                        For i As Integer = 0 To oReader.FieldCount - 1
                            Dim sColumn As String = oReader.GetName(i)
                            If TypeOf oReader Is NpgsqlDataReader Then
                                Dim oSpelling As Match = Regex.Match(sql, "\b" & Regex.Escape(sColumn) & "\b", RegexOptions.IgnoreCase)
                                If oSpelling.Success Then sColumn = oSpelling.Value
                            End If
                            Dim sName As String = sColumn
                            Dim iNo As Integer = 1
                            While dtResult.Columns.Contains(sName)
                                sName = sColumn & iNo.ToString()
                                iNo += 1
                            End While
                            dtResult.Columns.Add(sName)
                            oTypes(i) = oReader.GetFieldType(i)
                        Next
                        While oReader.Read()
                            Dim oValues(oReader.FieldCount - 1) As Object
                            oReader.GetValues(oValues)
                            oRows.Add(oValues)
                        End While
                    End Using
                End Using
            End SyncLock

            For i As Integer = 0 To dtResult.Columns.Count - 1
                dtResult.Columns(i).DataType = GetColumnType(oRows, i, oTypes(i))
            Next
            dtResult.BeginLoadData()
            For Each oValues As Object() In oRows
                For i As Integer = 0 To oValues.Length - 1
                    If Not IsDBNull(oValues(i)) AndAlso oValues(i) IsNot Nothing AndAlso dtResult.Columns(i).DataType IsNot GetType(Object) Then
                        oValues(i) = Convert.ChangeType(oValues(i), dtResult.Columns(i).DataType, Globalization.CultureInfo.InvariantCulture)
                    End If
                Next
                dtResult.Rows.Add(oValues)
            Next
            dtResult.EndLoadData()
            dtResult.AcceptChanges()
            Return dtResult
        End Function

        Private Shared Function GetColumnType(ByVal rows As List(Of Object()), ByVal column As Integer, ByVal readerType As Type) As Type
            Dim oType As Type = Nothing
            Dim bFitsInt32 As Boolean = True
            For Each oValues As Object() In rows
                Dim oValue As Object = oValues(column)
                If IsDBNull(oValue) OrElse oValue Is Nothing Then Continue For
                Dim oValueType As Type = oValue.GetType()
                If TypeOf oValue Is Long AndAlso (CLng(oValue) > Integer.MaxValue OrElse CLng(oValue) < Integer.MinValue) Then bFitsInt32 = False
                If oType Is Nothing Then
                    oType = oValueType
                ElseIf oType IsNot oValueType Then
                    If IsNumber(oType) AndAlso IsNumber(oValueType) Then
                        oType = GetType(Double)
                    Else
                        Return GetType(Object)
                    End If
                End If
            Next
            If oType Is Nothing Then oType = If(readerType, GetType(Object))
            If oType Is GetType(Long) AndAlso bFitsInt32 Then oType = GetType(Integer)
            Return oType
        End Function

        Private Shared Function IsNumber(ByVal valueType As Type) As Boolean
            Return valueType Is GetType(Long) OrElse valueType Is GetType(Integer) OrElse valueType Is GetType(Short) OrElse valueType Is GetType(Double) OrElse valueType Is GetType(Single) OrElse valueType Is GetType(Decimal)
        End Function

        ''' <summary>
        ''' A command for the text with its placeholders bound. On PostgreSQL a text value is sent
        ''' untyped, so that the server types it from its place as it types a quoted literal, and
        ''' "LIKE @dal1" with the program's wildcards becomes the matching regular expression.
        ''' </summary>
        Private Function CreateCommand(ByVal sql As String) As DbCommand
            If moDatabase Is Nothing Then Throw New ObjectDisposedException(Me.GetType().Name)
            Dim oCommand As DbCommand = moDatabase.CreateCommand()
            For Each oValue As KeyValuePair(Of String, Object) In SqlText.Parameters(sql)
                Dim oParameter As DbParameter = oCommand.CreateParameter()
                oParameter.ParameterName = oValue.Key
                oParameter.Value = oValue.Value
                If TypeOf oParameter Is NpgsqlParameter AndAlso TypeOf oValue.Value Is String Then
                    CType(oParameter, NpgsqlParameter).NpgsqlDbType = NpgsqlDbType.Unknown
                    Dim sLike As String = Regex.Replace(sql, "\bLIKE(\s+" & oValue.Key & "\b)", "~*$1", RegexOptions.IgnoreCase)
                    If sLike <> sql Then
                        sql = sLike
                        oParameter.Value = LikeFunction.ToRegexPattern(CStr(oValue.Value))
                    End If
                End If
                oCommand.Parameters.Add(oParameter)
            Next
            oCommand.CommandText = sql
            Return oCommand
        End Function

#End Region

#Region " Datasets and languages "

        ''' <summary>
        ''' The datasets of this database: AvlDB_NId, AvlDB_Name, AvlDB_Prefix (without the
        ''' trailing underscore) and AvlDB_Default.
        ''' </summary>
        Public Function DIDataSets() As DataTable
            Return ExecuteDataTable("SELECT AvlDB_NId, AvlDB_Name, AvlDB_Prefix, AvlDB_Default FROM " & DATASETS_TABLE & " ORDER BY AvlDB_NId")
        End Function

        ''' <summary>
        ''' Prefix of the default dataset (of the first one when none is flagged), with its
        ''' trailing underscore, e.g. "UT_".
        ''' </summary>
        Public Function DIDataSetDefault() As String
            Dim dtDatasets As DataTable = DIDataSets()
            Dim oRows() As DataRow = dtDatasets.Select("AvlDB_Default <> 0")
            If oRows.Length = 0 Then oRows = dtDatasets.Select()
            If oRows.Length = 0 Then Return String.Empty
            Return oRows(0)("AvlDB_Prefix").ToString() & "_"
        End Function

        ''' <summary>
        ''' Languages of a dataset: Language_NId, Language_Name, Language_Code (e.g. "en"),
        ''' Language_Default.
        ''' </summary>
        Public Function DILanguages(ByVal datasetPrefix As String) As DataTable
            Return ExecuteDataTable("SELECT Language_NId, Language_Name, Language_Code, Language_Default FROM " & GetTablePrefix(datasetPrefix) & LANGUAGE_TABLE & " ORDER BY Language_NId")
        End Function

        ''' <summary>
        ''' The dataset's default language as the table suffix the queries use, e.g. "_en".
        ''' </summary>
        Public Function DILanguageCodeDefault(ByVal datasetPrefix As String) As String
            Dim dtLanguages As DataTable = DILanguages(datasetPrefix)
            Dim oRows() As DataRow = dtLanguages.Select("Language_Default <> 0")
            If oRows.Length = 0 Then oRows = dtLanguages.Select()
            If oRows.Length = 0 Then Return String.Empty
            Return "_" & oRows(0)("Language_Code").ToString()
        End Function

        ''' <summary>
        ''' Names the dataset after the database file it now lives in.
        ''' </summary>
        Public Sub InsertNewDBFileName(ByVal datasetPrefix As String, ByVal fileName As String)
            ExecuteNonQuery("UPDATE " & DATASETS_TABLE & " SET AvlDB_Name = " & SqlText.Value(fileName) & " WHERE AvlDB_Prefix = " & SqlText.Value(GetTablePrefix(datasetPrefix).TrimEnd("_"c)))
        End Sub

        ''' <summary>
        ''' "UT" and "UT_" both give "UT_". Only letters, digits and underscores are kept, as the
        ''' prefix becomes part of table names.
        ''' </summary>
        Private Shared Function GetTablePrefix(ByVal datasetPrefix As String) As String
            Dim sPrefix As New Text.StringBuilder()
            For Each chValue As Char In CStr(datasetPrefix)
                If Char.IsLetterOrDigit(chValue) OrElse chValue = "_"c Then sPrefix.Append(chValue)
            Next
            Return sPrefix.ToString().TrimEnd("_"c) & "_"
        End Function

#End Region

    End Class

End Namespace
