Imports System.IO
Imports System.Text
Imports GaltaRio.Lib.DI_LibBAL.Utility
Imports NPOI.HSSF.UserModel
Imports NPOI.SS.UserModel
Imports NPOI.SS.Util
Imports GaltaRio.Lib.DI_LibDAL.Connection
Imports GaltaRio.Lib.DI_LibDAL.Queries

Namespace GaltaRio.Lib.DI_LibBAL.Export

    ''' <summary>
    ''' ExportDataView handles the CSV, HTML and XLS values; PDF output goes through
    ''' ExportDataViewToPDF instead, which takes the fonts, logo and source name that a PDF page
    ''' needs.
    ''' </summary>
    Public Enum DIExportOutputType
        CSV = 0
        HTML = 1
        PDF = 2
        XLS = 3
    End Enum

    ''' <summary>
    ''' Writes data view rows to files, and selected data to a new database.
    ''' </summary>
    Public Class DIExport

        ''' <summary>
        ''' These are the names of the columns that AddFootNoteInDataTable and
        ''' AddSectorClassInDataTable add to a table. ExportDataEntrySpreadsheet looks for the same
        ''' names, so the columns only reach the workbook when one of those methods ran first.
        ''' </summary>
        Private Const FOOTNOTE_COLUMN As String = "FootNote"
        Private Const SECTOR_COLUMN As String = "Sector"

        ''' <summary>
        ''' Writes the visible columns of the rows as a CSV, HTML or XLS file. In HTML and XLS the rows of global
        ''' indicators or areas (Indicator_Global / Area_Global columns) are shown in the global
        ''' colour, and the text runs right to left when rtl is set.
        ''' </summary>
        Public Shared Sub ExportDataView(ByVal dataView As DataView, ByVal rtl As Boolean, ByVal headerText As Object, ByVal footerText As Object, ByVal globalColor As Color, ByVal outputType As DIExportOutputType, ByVal outputFilePath As String)
            ' Each writer picks its columns through GetExportColumns, so the key, GId, flag and
            ' hidden columns are left out of every format in the same way.
            Select Case outputType
                Case DIExportOutputType.CSV
                    WriteCsv(dataView, outputFilePath)
                Case DIExportOutputType.HTML
                    WriteHtml(dataView, rtl, globalColor, outputFilePath)
                Case DIExportOutputType.XLS
                    WriteXls(dataView, rtl, globalColor, outputFilePath)
            End Select
        End Sub

        ''' <summary>
        ''' Writes the visible columns as a table in a PDF file, on landscape A4 pages: the logo
        ''' (when the file exists) and the source name above the table, the column captions in
        ''' titleFont, the rows in bodyFont, the global rows in the global colour.
        ''' </summary>
        Public Shared Sub ExportDataViewToPDF(ByVal dataView As DataView, ByVal rtl As Boolean, ByVal logoFilePath As String, ByVal sourceName As String, ByVal titleFont As Font, ByVal bodyFont As Font, ByVal globalColor As Color, ByVal outputFilePath As String)
            Dim oColumns As List(Of DataColumn) = GetExportColumns(dataView)
            ' With rtl set, the column order is reversed before the rows are built, so the first
            ' column ends up at the right edge of the table. The captions and the cells stay
            ' aligned because both are taken from the same reversed list.
            If rtl Then oColumns.Reverse()
            Dim oRows As New List(Of String())
            Dim oGlobal As New List(Of Boolean)
            ' oRows and oGlobal are parallel lists: index n of oGlobal tells whether row n of
            ' oRows is drawn in the global colour.
            For Each oRow As DataRowView In dataView
                oRows.Add(oColumns.Select(Function(c) oRow(c.ColumnName).ToString()).ToArray())
                oGlobal.Add(IsGlobal(oRow, "Indicator_Global") OrElse IsGlobal(oRow, "Area_Global"))
            Next
            Dim oLogo As Bitmap = Nothing
            ' Without a path, or when the file is missing, oLogo stays Nothing and is passed on as
            ' Nothing.
            If Not String.IsNullOrEmpty(logoFilePath) AndAlso File.Exists(logoFilePath) Then oLogo = New Bitmap(logoFilePath)
            Dim oPdf As New PdfTableWriter(titleFont, bodyFont, globalColor)
            oPdf.Write(outputFilePath, oLogo, sourceName, oColumns.Select(Function(c) c.Caption).ToArray(), oRows, oGlobal)
        End Sub

        ''' <summary>
        ''' A data entry workbook (.xls): the rows' indicator, unit, subgroup, time period, area,
        ''' value, source and denominator, with the footnote and sector columns when the table
        ''' has them; on one sheet, or one sheet per indicator with its indicator and unit above.
        ''' </summary>
        Public Sub ExportDataEntrySpreadsheet(ByVal singleSheet As Boolean, ByVal dataView As DataView, ByVal includeFootnotes As Boolean, ByVal template As Object, ByVal outputFilePath As String, ByVal languageFilePath As String)
            Dim oLanguage As Xml.XmlDocument = DILanguage.ReadLanguageFile(languageFilePath)
            ' sColumns and sKeys are parallel: the caption at index n of sKeys heads the data
            ' column at index n of sColumns. Every Add and RemoveRange below therefore touches
            ' both lists together.
            Dim sColumns As New List(Of String)(New String() {"Indicator_Name", "Unit_Name", "Subgroup_Val", "TimePeriod", "Area_ID", "Area_Name", "Data_Value", "IC_Name", "Data_Denominator"})
            Dim sKeys As New List(Of String)(New String() {"INDICATOR", "UNIT", "SUBGROUP", "TIMEPERIOD", "AREAID", "AREANAME", "DATAVALUE", "SOURCE", "DENOMINATOR"})
            ' The footnote column needs both the flag and the column. The sector column below
            ' needs only the column.
            If includeFootnotes AndAlso dataView.Table.Columns.Contains(FOOTNOTE_COLUMN) Then
                sColumns.Add(FOOTNOTE_COLUMN)
                sKeys.Add("FOOTNOTES")
            End If
            If dataView.Table.Columns.Contains(SECTOR_COLUMN) Then
                sColumns.Add(SECTOR_COLUMN)
                sKeys.Add("SECTOR")
            End If
            ' With one sheet per indicator, the indicator and unit move from the columns to the
            ' two lines above the table. That is why the first two entries, which are the
            ' indicator and the unit, are dropped from both lists.
            If Not singleSheet Then
                sColumns.RemoveRange(0, 2)
                sKeys.RemoveRange(0, 2)
            End If

            Dim oBook As New HSSFWorkbook()
            Dim oBold As ICellStyle = BoldStyle(oBook)
            ' In single-sheet mode every row gets the key "Data" and falls into one group.
            ' Otherwise there is one group, and so one sheet, per indicator name.
            For Each oGroup As IGrouping(Of String, DataRowView) In dataView.Cast(Of DataRowView)().GroupBy(Function(r) If(singleSheet, "Data", r("Indicator_Name").ToString()))
                ' Indicator names can hold characters that Excel refuses, or repeat after
                ' trimming, so SheetName cleans and numbers them.
                Dim oSheet As ISheet = oBook.CreateSheet(SheetName(oBook, oGroup.Key))
                Dim iRow As Integer = 0
                If Not singleSheet Then
                    SetRow(oSheet.CreateRow(0), New Object() {LanguageText(oLanguage, "INDICATOR"), oGroup.Key}, oBold)
                    ' The unit shown above the table is taken from the group's first row.
                    SetRow(oSheet.CreateRow(1), New Object() {LanguageText(oLanguage, "UNIT"), oGroup.First()("Unit_Name")}, oBold)
                    ' Per-indicator layout: row 0 holds the indicator, row 1 the unit, row 2 stays
                    ' empty and row 3 holds the captions, so the data starts at row 4. On a single
                    ' sheet the captions are in row 0 and the data starts at row 1.
                    iRow = 3
                End If
                ' LanguageText falls back to the key itself, so a key missing from the language
                ' file shows up as, for example, "SOURCE".
                SetRow(oSheet.CreateRow(iRow), sKeys.Select(Function(k) CObj(LanguageText(oLanguage, k))).ToArray(), oBold)
                For Each oRow As DataRowView In oGroup
                    iRow += 1
                    SetRow(oSheet.CreateRow(iRow), sColumns.Select(Function(c) oRow(c)).ToArray(), Nothing)
                Next
                For i As Integer = 0 To sColumns.Count - 1
                    oSheet.AutoSizeColumn(i)
                Next
            Next
            ' A view with no rows yields no groups; an empty "Data" sheet is added so the file
            ' still holds a sheet.
            If oBook.NumberOfSheets = 0 Then oBook.CreateSheet("Data")
            Using oStream As New FileStream(outputFilePath, FileMode.Create, FileAccess.Write)
                oBook.Write(oStream)
            End Using
        End Sub

        ''' <summary>Fills the FootNote column (added when missing) with the footnote of each row's Data_NId.</summary>
        Public Shared Sub AddFootNoteInDataTable(ByVal dataTable As DataTable, ByVal dbConnection As DIConnection, ByVal dbQueries As DIQueries)
            ' The column is added before the empty check, so callers always get a FootNote column,
            ' even for a table with no rows.
            If Not dataTable.Columns.Contains(FOOTNOTE_COLUMN) Then dataTable.Columns.Add(FOOTNOTE_COLUMN, GetType(String))
            If dataTable.Rows.Count = 0 Then Exit Sub
            ' One query covers every row: all Data_NIds are joined into a single comma list, for
            ' example "12,15,20".
            Dim sNIds As String = String.Join(",", dataTable.Rows.Cast(Of DataRow)().Select(Function(r) r("Data_NId").ToString()).ToArray())
            Dim oFootnotes As New Dictionary(Of String, String)
            For Each oRow As DataRow In dbConnection.ExecuteDataTable(dbQueries.Footnote.GetFootnoteFromDataNId(sNIds)).Rows
                ' The footnotes are keyed by the Data_NId text, so the rows can be matched without
                ' type conversion. If a Data_NId comes back twice, the later footnote wins.
                oFootnotes(oRow("Data_NId").ToString()) = oRow("FootNote").ToString()
            Next
            For Each oRow As DataRow In dataTable.Rows
                Dim sFootnote As String = Nothing
                ' A row with no footnote gets an empty string rather than DBNull.
                oRow(FOOTNOTE_COLUMN) = If(oFootnotes.TryGetValue(oRow("Data_NId").ToString(), sFootnote), sFootnote, String.Empty)
            Next
        End Sub

        ''' <summary>Adds the Sector column: the sector classifications of each row's indicator.</summary>
        Public Shared Sub AddSectorClassInDataTable(ByVal dataTable As DataTable, ByVal dbConnection As DIConnection, ByVal dbQueries As DIQueries)
            If Not dataTable.Columns.Contains(SECTOR_COLUMN) Then dataTable.Columns.Add(SECTOR_COLUMN, GetType(String))
            If dataTable.Rows.Count = 0 Then Exit Sub
            ' ToTable(True, ...) keeps each indicator once, so the IN filter lists distinct
            ' Indicator_NIds, taken from the rows of the table's DefaultView.
            Dim sIndicators As String = String.Join(",", dataTable.DefaultView.ToTable(True, "Indicator_NId").Rows.Cast(Of DataRow)().Select(Function(r) r(0).ToString()).ToArray())
            Dim oSectors As New Dictionary(Of String, List(Of String))
            ' The query links classification, IUS and indicator, keeping only the classifications
            ' of the sector type. IC_Name comes from the language table of the query's language.
            ' Ordering by name makes each indicator's list alphabetical.
            Dim sSQL As String = "SELECT DISTINCT IUS.Indicator_NId, C.IC_Name FROM ((" & dbQueries.TableName("Indicator_Classifications_IUS") & " CI" _
                & " INNER JOIN " & dbQueries.TableName("Indicator_Unit_Subgroup") & " IUS ON IUS.IUSNId = CI.IUSNId)" _
                & " INNER JOIN " & dbQueries.LanguageTableName("Indicator_Classifications") & " C ON C.IC_NId = CI.IC_NId)" _
                & " WHERE C.IC_Type = " & SqlText.Value(CInt(ICType.Sector)) & " AND " & SqlText.InFilter("IUS.Indicator_NId", sIndicators) & " ORDER BY C.IC_Name"
            For Each oRow As DataRow In dbConnection.ExecuteDataTable(sSQL).Rows
                Dim sIndicator As String = oRow("Indicator_NId").ToString()
                If Not oSectors.ContainsKey(sIndicator) Then oSectors(sIndicator) = New List(Of String)
                ' The same name can come back once per IUS of the indicator, so duplicates are
                ' skipped. For example, indicator 5 under Health twice and Education once gives
                ' "Education, Health".
                If Not oSectors(sIndicator).Contains(oRow("IC_Name").ToString()) Then oSectors(sIndicator).Add(oRow("IC_Name").ToString())
            Next
            For Each oRow As DataRow In dataTable.Rows
                Dim oNames As List(Of String) = Nothing
                ' Rows whose indicator has no sector keep the column's current value.
                If oSectors.TryGetValue(oRow("Indicator_NId").ToString(), oNames) Then oRow(SECTOR_COLUMN) = String.Join(", ", oNames.ToArray())
            Next
        End Sub

        ''' <summary>
        ''' A copy of the database (an Access file, here the program's SQLite file; from a server
        ''' connection a new file of the dataset) holding the data of the user's selection (its
        ''' filters applied, deleted rows left out). Without maintainTemplate the IUS, indicators,
        ''' units, subgroup values, time periods and footnotes that no kept data uses go too. The
        ''' dataset takes the new file's name.
        ''' </summary>
        Public Shared Sub ExportDatabase(ByVal userSelection As DI_LibDAL.UserSelection.UserSelection, ByVal dbConnection As DIConnection, ByVal dbQueries As DIQueries, ByVal maintainTemplate As Boolean, ByVal destinationDatabasePath As String, ByVal tempFolderPath As String)
            Dim oPreference As New UI.UserPreference.UserPreference()
            oPreference.UserSelection = userSelection
            ' The kept rows are those that the data view page would present for this selection, so
            ' its filters decide what the new database holds.
            Dim oKept As DataView = New UI.DataViewPage.DIDataView(oPreference, dbConnection, dbQueries, String.Empty, String.Empty).GetPresentationData()
            Dim oNIds As List(Of String) = oKept.Cast(Of DataRowView)().Select(Function(r) r("Data_NId").ToString()).ToList()

            ' An Access connection already has a file, and the whole file is copied over any
            ' existing destination. The pruning below then removes what is not kept. A server
            ' dataset is first rebuilt as a file by CopyServerDataset.
            If dbConnection.ConnectionStringParameters.ServerType = DIServerType.MSAccess Then
                File.Copy(dbConnection.ConnectionStringParameters.DbName, destinationDatabasePath, True)
            Else
                CopyServerDataset(dbConnection, dbQueries, oNIds, destinationDatabasePath)
            End If
            Using oDestination As New DIConnection(DIServerType.MSAccess, String.Empty, String.Empty, destinationDatabasePath, String.Empty, String.Empty)
                ' The kept ids go into a temporary table, so each DELETE below needs only one NOT
                ' IN subquery instead of a long literal list.
                oDestination.ExecuteNonQuery("CREATE TEMP TABLE KeptData (Data_NId INTEGER PRIMARY KEY)")
                ' The ids are inserted in batches of 500 to keep each statement short. For
                ' example, 1,234 ids give batches starting at 0, 500 and 1000, holding 500, 500
                ' and 234 ids. Each batch selects from the Data table, so an id appears once and
                ' only if it exists there.
                For i As Integer = 0 To oNIds.Count - 1 Step 500
                    oDestination.ExecuteNonQuery("INSERT INTO KeptData SELECT Data_NId FROM " & dbQueries.TableName("Data") & " WHERE " & SqlText.InFilter("Data_NId", String.Join(",", oNIds.Skip(i).Take(500).ToArray())))
                Next
                oDestination.ExecuteNonQuery("DELETE FROM " & dbQueries.TableName("Data") & " WHERE Data_NId NOT IN (SELECT Data_NId FROM KeptData)")
                ' Notes links of the removed data go too. This has to follow the list of kept ids,
                ' not the pruned IUS.
                oDestination.ExecuteNonQuery("DELETE FROM " & dbQueries.TableName("Notes_Data") & " WHERE Data_NId NOT IN (SELECT Data_NId FROM KeptData)")
                ' RemoveUnusedTemplate reads the Data table, so it must run after the unkept data
                ' has been deleted.
                If Not maintainTemplate Then RemoveUnusedTemplate(oDestination, dbQueries)
                oDestination.InsertNewDBFileName(dbQueries.DataPrefix, Path.GetFileName(destinationDatabasePath))
            End Using
        End Sub

        ''' <summary>
        ''' A server database has no file to copy: a new database file gets the dataset's entry in
        ''' DB_Available_Databases, the dataset's tables in each of its languages (as the converter
        ''' makes them) and their rows from the server; of the data, only the rows kept.
        ''' </summary>
        Private Shared Sub CopyServerDataset(ByVal source As DIConnection, ByVal queries As DIQueries, ByVal keptDataNIds As List(Of String), ByVal destinationDatabasePath As String)
            ' A zero-byte file is opened by SQLite as a new, empty database.
            File.WriteAllBytes(destinationDatabasePath, New Byte() {})
            Dim sPrefix As String = queries.DataPrefix
            Using oDestination As New DIConnection(DIServerType.MSAccess, String.Empty, String.Empty, destinationDatabasePath, String.Empty, String.Empty)
                oDestination.ExecuteNonQuery("CREATE TABLE DB_Available_Databases (AvlDB_NId INTEGER PRIMARY KEY, AvlDB_Name TEXT, AvlDB_Prefix TEXT, AvlDB_Default BOOLEAN)")
                ' Running the converter once per source language, with that language's queries,
                ' creates the dataset tables and the text tables with that language's suffix. The
                ' same table layout as in a converted file results.
                For Each oLanguage As DataRow In source.DILanguages(sPrefix).Rows
                    Dim oQueries As New DIQueries(sPrefix, "_" & SqlText.Identifier(oLanguage("Language_Code").ToString()))
                    Call New Converter.Database.DBConverterDecorator(oDestination, oQueries).DoConversion(False)
                Next
                ' All copying runs in one transaction: a failure rolls back and rethrows, leaving
                ' the new file with its tables but no rows.
                oDestination.ExecuteNonQuery("BEGIN")
                Try
                    ' The dataset's entry is stored without the trailing underscore of the prefix,
                    ' so "UT_" is matched as "UT".
                    CopyRows(source, oDestination, "DB_Available_Databases", " WHERE AvlDB_Prefix = " & SqlText.Value(sPrefix.TrimEnd("_"c)))
                    ' The table list comes from the destination, so only the tables that the
                    ' converter created are filled. A source table outside the format is not
                    ' copied.
                    For Each oTable As DataRow In oDestination.ExecuteDataTable("SELECT name FROM sqlite_master WHERE type = 'table' ORDER BY name").Rows
                        Dim sTable As String = oTable("name").ToString()
                        If String.Equals(sTable, "DB_Available_Databases", StringComparison.OrdinalIgnoreCase) Then Continue For
                        If String.Equals(sTable, queries.TableName("Data"), StringComparison.OrdinalIgnoreCase) Then
                            ' Only the kept data rows are copied, in the same batches of 500 ids.
                            ' The later pruning in ExportDatabase then works on data that is
                            ' already reduced.
                            For i As Integer = 0 To keptDataNIds.Count - 1 Step 500
                                CopyRows(source, oDestination, sTable, " WHERE " & SqlText.InFilter("Data_NId", String.Join(",", keptDataNIds.Skip(i).Take(500).ToArray())))
                            Next
                        Else
                            CopyRows(source, oDestination, sTable, String.Empty)
                        End If
                    Next
                    oDestination.ExecuteNonQuery("COMMIT")
                Catch
                    oDestination.ExecuteNonQuery("ROLLBACK")
                    Throw
                End Try
            End Using
        End Sub

        ''' <summary>The rows of a table (the destination's columns) from one database into the same table of another.</summary>
        Private Shared Sub CopyRows(ByVal source As DIConnection, ByVal destination As DIConnection, ByVal table As String, ByVal where As String)
            ' The destination decides the column list: LIMIT 0 returns only the schema. The SELECT
            ' below asks the source for exactly those columns, in the same order, so the values
            ' can be matched by index.
            Dim sColumns As List(Of String) = destination.ExecuteDataTable("SELECT * FROM " & table & " LIMIT 0").Columns.Cast(Of DataColumn)().Select(Function(c) c.ColumnName).ToList()
            Dim dtRows As DataTable
            Try
                dtRows = source.ExecuteDataTable("SELECT " & String.Join(", ", sColumns.ToArray()) & " FROM " & table & where)
            Catch ex As Exception
                ' A table or column the source database lacks stays empty.
                Exit Sub
            End Try
            For Each oRow As DataRow In dtRows.Rows
                Dim sValues As New List(Of String)
                For i As Integer = 0 To sColumns.Count - 1
                    ' Each value becomes an SQL literal through SqlText.Value, and each row
                    ' becomes its own INSERT.
                    sValues.Add(SqlText.Value(oRow(i)))
                Next
                destination.ExecuteNonQuery("INSERT INTO " & table & " (" & String.Join(", ", sColumns.ToArray()) & ") VALUES (" & String.Join(", ", sValues.ToArray()) & ")")
            Next
        End Sub

        ''' <summary>The template rows that no kept data uses, in every language of the dataset.</summary>
        Private Shared Sub RemoveUnusedTemplate(ByVal connection As DIConnection, ByVal queries As DIQueries)
            Dim sData As String = queries.TableName("Data")
            Dim sIUS As String = queries.TableName("Indicator_Unit_Subgroup")
            ' The order matters here: IUS rows are pruned first by the kept data. The later
            ' statements prune against the reduced IUS table, so an indicator, unit or subgroup
            ' value used only by removed IUS rows goes too.
            connection.ExecuteNonQuery("DELETE FROM " & sIUS & " WHERE IUSNId NOT IN (SELECT IUSNId FROM " & sData & ")")
            connection.ExecuteNonQuery("DELETE FROM " & queries.TableName("Indicator_Classifications_IUS") & " WHERE IUSNId NOT IN (SELECT IUSNId FROM " & sIUS & ")")
            ' Time periods and footnotes are pruned against the data itself, since the data rows
            ' refer to them directly.
            connection.ExecuteNonQuery("DELETE FROM " & queries.TableName("TimePeriod") & " WHERE TimePeriod_NId NOT IN (SELECT TimePeriod_NId FROM " & sData & ")")
            connection.ExecuteNonQuery("DELETE FROM " & queries.TableName("Subgroup_Vals_Subgroup") & " WHERE Subgroup_Val_NId NOT IN (SELECT Subgroup_Val_NId FROM " & sIUS & ")")
            ' The text tables exist once per language, so each language's copy is pruned by the
            ' same rules.
            For Each oLanguage As DataRow In connection.DILanguages(queries.DataPrefix).Rows
                Dim sSuffix As String = "_" & SqlText.Identifier(oLanguage("Language_Code").ToString())
                connection.ExecuteNonQuery("DELETE FROM " & queries.TableName("Indicator" & sSuffix) & " WHERE Indicator_NId NOT IN (SELECT Indicator_NId FROM " & sIUS & ")")
                connection.ExecuteNonQuery("DELETE FROM " & queries.TableName("Unit" & sSuffix) & " WHERE Unit_NId NOT IN (SELECT Unit_NId FROM " & sIUS & ")")
                connection.ExecuteNonQuery("DELETE FROM " & queries.TableName("Subgroup_Vals" & sSuffix) & " WHERE Subgroup_Val_NId NOT IN (SELECT Subgroup_Val_NId FROM " & sIUS & ")")
                connection.ExecuteNonQuery("DELETE FROM " & queries.TableName("FootNote" & sSuffix) & " WHERE FootNote_NId NOT IN (SELECT FootNote_NId FROM " & sData & ")")
            Next
        End Sub

#Region " Writers "

        ''' <summary>
        ''' Columns written: every column except the key columns (names ending in NId or GId) and
        ''' the flag columns (ending in _Global).
        ''' </summary>
        Private Shared Function GetExportColumns(ByVal dataView As DataView) As List(Of DataColumn)
            Dim oColumns As New List(Of DataColumn)
            For Each oColumn As DataColumn In dataView.Table.Columns
                Dim sName As String = oColumn.ColumnName
                ' The suffix checks ignore case, so "Data_NId", "Area_GId" and "Indicator_Global"
                ' are all dropped. So is any column mapped as hidden. The order follows the
                ' table's columns.
                If sName.EndsWith("NId", StringComparison.OrdinalIgnoreCase) OrElse sName.EndsWith("GId", StringComparison.OrdinalIgnoreCase) OrElse _
                   sName.EndsWith("_Global", StringComparison.OrdinalIgnoreCase) OrElse oColumn.ColumnMapping = MappingType.Hidden Then
                    Continue For
                End If
                oColumns.Add(oColumn)
            Next
            Return oColumns
        End Function

        ''' <summary>The rows as an Excel 97 workbook: captions in bold, numbers as numbers, global rows in the global colour.</summary>
        Private Shared Sub WriteXls(ByVal dataView As DataView, ByVal rtl As Boolean, ByVal globalColor As Color, ByVal outputFilePath As String)
            Dim oColumns As List(Of DataColumn) = GetExportColumns(dataView)
            Dim oBook As New HSSFWorkbook()
            Dim oSheet As ISheet = oBook.CreateSheet("Data")
            ' Right to left is set on the sheet itself; unlike the PDF, the column order is kept.
            oSheet.IsRightToLeft = rtl
            Dim oGlobalStyle As ICellStyle = oBook.CreateCellStyle()
            Dim oGlobalFont As IFont = oBook.CreateFont()
            ' .xls stores font colours as palette indexes, so the global colour becomes the
            ' nearest colour found in the workbook's palette.
            oGlobalFont.Color = oBook.GetCustomPalette().FindSimilarColor(globalColor.R, globalColor.G, globalColor.B).Indexed
            oGlobalStyle.SetFont(oGlobalFont)
            SetRow(oSheet.CreateRow(0), oColumns.Select(Function(c) CObj(c.Caption)).ToArray(), BoldStyle(oBook))
            ' Row 0 holds the captions, so the data rows start at 1. Rows that are not global get
            ' no style at all.
            Dim iRow As Integer = 0
            For Each oRow As DataRowView In dataView
                iRow += 1
                Dim bGlobal As Boolean = IsGlobal(oRow, "Indicator_Global") OrElse IsGlobal(oRow, "Area_Global")
                SetRow(oSheet.CreateRow(iRow), oColumns.Select(Function(c) oRow(c.ColumnName)).ToArray(), If(bGlobal, oGlobalStyle, Nothing))
            Next
            For i As Integer = 0 To oColumns.Count - 1
                oSheet.AutoSizeColumn(i)
            Next
            Using oStream As New FileStream(outputFilePath, FileMode.Create, FileAccess.Write)
                oBook.Write(oStream)
            End Using
        End Sub

        ''' <summary>
        ''' A new style and font are made per call. The data entry export creates one and shares it
        ''' across all its sheets.
        ''' </summary>
        Private Shared Function BoldStyle(ByVal book As HSSFWorkbook) As ICellStyle
            Dim oStyle As ICellStyle = book.CreateCellStyle()
            Dim oFont As IFont = book.CreateFont()
            oFont.Boldweight = CShort(FontBoldWeight.Bold)
            oStyle.SetFont(oFont)
            Return oStyle
        End Function

        ''' <summary>One cell per value: numbers (and texts that read as numbers) as numbers, the rest as text.</summary>
        Private Shared Sub SetRow(ByVal row As IRow, ByVal values As Object(), ByVal style As ICellStyle)
            For i As Integer = 0 To values.Length - 1
                Dim oCell As ICell = row.CreateCell(i)
                Dim dValue As Double
                If IsDBNull(values(i)) OrElse values(i) Is Nothing Then
                    oCell.SetCellValue(String.Empty)
                ElseIf TypeOf values(i) Is Double OrElse TypeOf values(i) Is Integer OrElse (TypeOf values(i) Is String AndAlso Double.TryParse(CStr(values(i)), Globalization.NumberStyles.Float, Globalization.CultureInfo.InvariantCulture, dValue)) Then
                    oCell.SetCellValue(Convert.ToDouble(values(i), Globalization.CultureInfo.InvariantCulture))
                Else
                    oCell.SetCellValue(values(i).ToString())
                End If
                If style IsNot Nothing Then oCell.CellStyle = style
            Next
        End Sub

        ''' <summary>A sheet name Excel takes: without []:*?/\, at most 31 characters, not used before.</summary>
        Private Shared Function SheetName(ByVal book As HSSFWorkbook, ByVal name As String) As String
            ' CreateSafeSheetName removes the characters Excel forbids and cuts the name to 31
            ' characters. The loop then adds a number until the name is free.
            Dim sName As String = WorkbookUtil.CreateSafeSheetName(name)
            Dim sUnique As String = sName
            Dim iNo As Integer = 1
            While book.GetSheetIndex(sUnique) >= 0
                iNo += 1
                ' The base is cut to 27 characters, so " (2)" through " (9)" still fit within 31.
                ' For example, a second "Births" sheet becomes "Births (2)", and a third becomes
                ' "Births (3)".
                sUnique = sName.Substring(0, Math.Min(sName.Length, 27)) & " (" & iNo.ToString() & ")"
            End While
            Return sUnique
        End Function

        Private Shared Function LanguageText(ByVal language As Xml.XmlDocument, ByVal key As String) As String
            Dim sText As String = DILanguage.GetLanguageString(language, key)
            Return If(String.IsNullOrEmpty(sText), key, sText)
        End Function

        Private Shared Sub WriteCsv(ByVal dataView As DataView, ByVal outputFilePath As String)
            Dim oColumns As List(Of DataColumn) = GetExportColumns(dataView)
            ' The UTF-8 byte order mark (True) lets spreadsheet programs detect the encoding of
            ' non-Latin captions and values.
            Using oWriter As New StreamWriter(outputFilePath, False, New UTF8Encoding(True))
                Dim sCells As New List(Of String)
                For Each oColumn As DataColumn In oColumns
                    sCells.Add(CsvCell(oColumn.Caption))
                Next
                oWriter.WriteLine(String.Join(",", sCells.ToArray()))
                For Each oRow As DataRowView In dataView
                    sCells.Clear()
                    For Each oColumn As DataColumn In oColumns
                        sCells.Add(CsvCell(oRow(oColumn.ColumnName).ToString()))
                    Next
                    oWriter.WriteLine(String.Join(",", sCells.ToArray()))
                Next
            End Using
        End Sub

        Private Shared Function CsvCell(ByVal text As String) As String
            ' A cell is quoted only when it holds a comma, a quote or a line break; inner quotes
            ' are doubled. For example, a"b,c is written as "a""b,c".
            If text.IndexOfAny(New Char() {","c, """"c, ControlChars.Cr, ControlChars.Lf}) >= 0 Then
                Return """" & text.Replace("""", """""") & """"
            End If
            Return text
        End Function

        Private Shared Sub WriteHtml(ByVal dataView As DataView, ByVal rtl As Boolean, ByVal globalColor As Color, ByVal outputFilePath As String)
            Dim oColumns As List(Of DataColumn) = GetExportColumns(dataView)
            ' ColorTranslator turns the colour into an HTML name or #RRGGBB value.
            Dim sGlobalColor As String = ColorTranslator.ToHtml(globalColor)
            ' This is checked once per file, so tables without either flag column skip the per-row
            ' test.
            Dim bHasGlobal As Boolean = dataView.Table.Columns.Contains("Indicator_Global") OrElse dataView.Table.Columns.Contains("Area_Global")
            ' No byte order mark is written here; the meta charset element declares the encoding
            ' instead.
            Using oWriter As New StreamWriter(outputFilePath, False, New UTF8Encoding(False))
                oWriter.WriteLine("<!DOCTYPE html>")
                ' The page title is the output file name without its extension, HTML-encoded like
                ' every other text.
                oWriter.WriteLine("<html" & If(rtl, " dir=""rtl""", "") & "><head><meta charset=""utf-8""><title>" & HtmlText(Path.GetFileNameWithoutExtension(outputFilePath)) & "</title></head><body>")
                oWriter.WriteLine("<table border=""1"" cellspacing=""0"" cellpadding=""3"">")
                oWriter.Write("<tr>")
                For Each oColumn As DataColumn In oColumns
                    oWriter.Write("<th>" & HtmlText(oColumn.Caption) & "</th>")
                Next
                oWriter.WriteLine("</tr>")
                For Each oRow As DataRowView In dataView
                    If bHasGlobal AndAlso (IsGlobal(oRow, "Indicator_Global") OrElse IsGlobal(oRow, "Area_Global")) Then
                        oWriter.Write("<tr style=""color:" & sGlobalColor & """>")
                    Else
                        oWriter.Write("<tr>")
                    End If
                    For Each oColumn As DataColumn In oColumns
                        oWriter.Write("<td>" & HtmlText(oRow(oColumn.ColumnName).ToString()) & "</td>")
                    Next
                    oWriter.WriteLine("</tr>")
                Next
                oWriter.WriteLine("</table></body></html>")
            End Using
        End Sub

        Private Shared Function IsGlobal(ByVal row As DataRowView, ByVal columnName As String) As Boolean
            If Not row.DataView.Table.Columns.Contains(columnName) OrElse IsDBNull(row(columnName)) Then Return False
            Dim bValue As Boolean
            ' AndAlso binds tighter than OrElse: a value counts as global when it parses as True,
            ' or when its text is exactly "1". "True" and "1" pass, while "0", "False" and a
            ' missing or DBNull column do not.
            Return Boolean.TryParse(row(columnName).ToString(), bValue) AndAlso bValue OrElse row(columnName).ToString() = "1"
        End Function

        Private Shared Function HtmlText(ByVal text As String) As String
            ' Encoding <, >, & and quotes keeps cell text from being read as markup.
            Return System.Net.WebUtility.HtmlEncode(text)
        End Function

#End Region

    End Class

End Namespace
