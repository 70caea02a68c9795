Imports System.Globalization
Imports System.Threading
Imports GaltaRio.Lib.DI_LibBAL.Utility
Imports GaltaRio.Lib.DI_LibDAL.Connection
Imports GaltaRio.Lib.DI_LibDAL.Queries
Imports GaltaRio.Lib.DI_LibDAL.UserSelection

Namespace GaltaRio.Lib.DI_LibBAL.UI.DataViewPage

    ''' <summary>
    ''' The data of the user's selection, page by page, with its filters, sort and the lookup
    ''' tables the data page and the presentations read.
    ''' The rows of the selection are read from the database a page at a time (the first page
    ''' at once, the others by GenerateAllPages or in the background); filters and sort work on
    ''' all of them in memory once every page is read.
    ''' </summary>
    Partial Public Class DIDataView

#Region " Variables "

        Private Const DATA_TABLE As String = "Data"
        Private Const FOOTNOTE As String = "FootNote"
        Private Const NOTES As String = "Notes"
        Private Const DEFAULT_SORT As String = "Indicator_Name ASC,Unit_Name ASC,Subgroup_Val ASC,Area_ID ASC,TimePeriod ASC,IC_Name ASC"
        ''' <summary>A data value is a number when it reads as one in this culture (the database keeps "12.5").</summary>
        Private Shared ReadOnly NumberCulture As CultureInfo = CultureInfo.InvariantCulture

        Private moUserPreference As UserPreference.UserPreference
        Private moConnection As DIConnection
        Private moQueries As DIQueries
        Private msMaskFolder As String
        Private msCommentDataNIds As String
        Private mbCancelBackground As Boolean

        ' moData: the rows of the selection read so far, in the order of the sort at New.
        ' moMain: the rows the filters leave, in sort order; built once every row is read.
        Private ReadOnly moLock As New Object
        Private moData As DataTable
        Private moMain As DataTable
        Private miSelectionCount As Integer
        Private miPageSize As Integer
        Private msWhere As String
        Private msOrderBy As String
        Private moSubgroupInfo As DataTable
        Private moSubgroupDimensions As DataTable
        Private moLookups As Dictionary(Of String, DataTable)
        Private miRun As Integer
        Private mbSinglePageReported As Boolean

        ''' <summary>
        ''' Raised by the background fetch after each page; raised once as (1, 1) by GetPageData
        ''' when the whole selection fits on one page.
        ''' </summary>
        Public Event PagingProgress(ByVal PageExecuted As Integer, ByVal TotalPages As Integer)

#End Region

#Region " New "

        ''' <param name="maskFolder">folder of the metadata mask files</param>
        ''' <param name="commentDataNIds">when not empty, only these Data_NIds (comma list, "-1" for none)</param>
        Public Sub New(ByVal userPreference As UserPreference.UserPreference, ByVal connection As DIConnection, ByVal queries As DIQueries, ByVal maskFolder As String, ByVal commentDataNIds As String)
            moUserPreference = userPreference
            moConnection = connection
            moQueries = queries
            msMaskFolder = maskFolder
            msCommentDataNIds = commentDataNIds

            miPageSize = If(userPreference.General.PageSize > 0, userPreference.General.PageSize, 1000)
            BuildSelectionFilter()
            miSelectionCount = CInt(moConnection.ExecuteDataTable("SELECT COUNT(*) AS RecordCount" & FromClause() & msWhere).Rows(0)(0))
            LoadSubgroupInfo()
            LoadClassifications()
            LoadMetadata()
            moData = CreateDataTable()

            ' The database orders the pages only by the columns it has; filters need every row.
            Dim bSortInDatabase As Boolean = True
            msOrderBy = GetSqlOrderBy(bSortInDatabase)
            If Not bSortInDatabase OrElse Filters.FilterExists(True) Then
                GenerateAllPages()
            Else
                FetchNextPage()
            End If
        End Sub

#End Region

#Region " Counts "

        Public ReadOnly Property PageCount() As Integer
            Get
                Return CInt(Math.Ceiling(RecordCount / miPageSize))
            End Get
        End Property

        ''' <summary>The rows of the data view, deleted rows included.</summary>
        Public ReadOnly Property RecordCount() As Integer
            Get
                SyncLock moLock
                    If moMain IsNot Nothing Then Return moMain.Rows.Count
                    Return miSelectionCount
                End SyncLock
            End Get
        End Property

        ''' <summary>The rows of the data view that are not deleted.</summary>
        Public ReadOnly Property PresentationRecordCount() As Integer
            Get
                If DeletedDataNIds.Count = 0 Then Return RecordCount
                Return GetPresentationRows().Count
            End Get
        End Property

        ''' <summary>"Selected (120)", or "Selected (118 of 120)" when rows are deleted.</summary>
        Public Function GetRecordCountCaption() As String
            Dim iRecords As Integer = RecordCount
            Dim iShown As Integer = PresentationRecordCount
            If iShown = iRecords Then Return DILanguage.GetLanguageString("SELECTED") & " (" & iRecords & ")"
            Return DILanguage.GetLanguageString("SELECTED") & " (" & iShown & " " & DILanguage.GetLanguageString("OF") & " " & iRecords & ")"
        End Function

#End Region

#Region " Pages "

        ''' <summary>
        ''' A page of General.PageSize rows (the last page when pageNo is beyond it), with the
        ''' Selected column cleared on deleted rows. The footnote text is not a page column.
        ''' </summary>
        Public Function GetPageData(ByVal pageNo As Integer) As DataView
            Dim dtPage As DataTable
            SyncLock moLock
                Dim oRows As List(Of DataRow) = GetPageRows(pageNo)
                dtPage = moData.Clone()
                dtPage.TableName = DATA_TABLE
                dtPage.Columns.Remove(FOOTNOTE)
                Dim oDeleted As HashSet(Of String) = DeletedDataNIds
                dtPage.BeginLoadData()
                For Each oRow As DataRow In oRows
                    Dim oNewRow As DataRow = dtPage.NewRow()
                    For Each oColumn As DataColumn In dtPage.Columns
                        oNewRow(oColumn.Ordinal) = oRow(oColumn.ColumnName)
                    Next
                    oNewRow("Selected") = Not oDeleted.Contains(oRow("Data_NId").ToString())
                    dtPage.Rows.Add(oNewRow)
                Next
                dtPage.EndLoadData()
                dtPage.AcceptChanges()
            End SyncLock

            If Not mbSinglePageReported AndAlso moMain IsNot Nothing AndAlso FetchPageCount() <= 1 Then
                mbSinglePageReported = True
                RaiseEvent PagingProgress(1, 1)
            End If
            Return dtPage.DefaultView
        End Function

        ''' <summary>
        ''' The Data_NIds of a page, each followed by a comma.
        ''' </summary>
        Public Function GetPageDataNIds(ByVal pageNo As Integer) As String
            Dim sNIds As New Text.StringBuilder()
            SyncLock moLock
                For Each oRow As DataRow In GetPageRows(pageNo)
                    sNIds.Append(oRow("Data_NId").ToString()).Append(","c)
                Next
            End SyncLock
            Return sNIds.ToString()
        End Function

        ''' <summary>Reads every page not read yet, then applies the filters and the sort.</summary>
        Public Sub GenerateAllPages()
            SyncLock moLock
                While moData.Rows.Count < miSelectionCount
                    If FetchNextPage() = 0 Then Exit While
                End While
                If moMain Is Nothing Then BuildMainData()
            End SyncLock
        End Sub

        ''' <summary>Applies the selection's data view filters again, on all rows.</summary>
        Public Sub ApplyFilters()
            SyncLock moLock
                moMain = Nothing
                moLookups = Nothing
                GenerateAllPages()
            End SyncLock
        End Sub

        ''' <summary>Orders all rows by DataView.SortFields.</summary>
        Public Sub ApplySort()
            GenerateAllPages()
            SyncLock moLock
                moMain.DefaultView.Sort = UpdateSortFields()
                moMain = moMain.DefaultView.ToTable(DATA_TABLE)
            End SyncLock
        End Sub

        ''' <summary>
        ''' DataView.SortFields as a DataView sort ("Area_Name DESC, Data_NId ASC"): only columns
        ''' of the data, the default order when none is set, Data_NId last.
        ''' </summary>
        Public Function UpdateSortFields() As String
            Dim sParts As New List(Of String)
            For Each sField As String In GetSortFields()
                Dim sWords() As String = sField.Split(" "c)
                If moData.Columns.Contains(sWords(0)) Then sParts.Add(sWords(0) & If(sWords(sWords.Length - 1).ToUpperInvariant() = "DESC", " DESC", " ASC"))
            Next
            sParts.Add("Data_NId ASC")
            Return String.Join(", ", sParts.ToArray())
        End Function

        ''' <summary>
        ''' Fetches the remaining pages on a background thread, raising PagingProgress on the
        ''' caller's thread (its synchronization context) after each page; the last report comes
        ''' once the filters and sort are applied to all rows.
        ''' </summary>
        Public Sub RunBackgroundProcess()
            Dim iRun As Integer = Interlocked.Increment(miRun)
            Dim oContext As SynchronizationContext = SynchronizationContext.Current
            mbCancelBackground = False
            Dim oThread As New Thread(Sub() FetchInBackground(iRun, oContext))
            oThread.IsBackground = True
            oThread.Start()
        End Sub

        ''' <summary>
        ''' Stops the background fetch, if one runs.
        ''' </summary>
        Public Sub CancelBackgroundProcess()
            mbCancelBackground = True
        End Sub

        ''' <summary>Sets the column captions again from the language file.</summary>
        Public Sub ApplyLanguageSettings()
            SyncLock moLock
                SetCaptions(moData)
                If moMain IsNot Nothing Then SetCaptions(moMain)
            End SyncLock
        End Sub

#End Region

#Region " Data "

        ''' <summary>All rows of the data view (the filters applied), in sort order.</summary>
        Public ReadOnly Property MainDataTable() As DataTable
            Get
                GenerateAllPages()
                Return moMain
            End Get
        End Property

        ''' <summary>
        ''' The rows not deleted, for the presentations: every column of the data view (the
        ''' footnote text too) and Notes, the approved comments of each value joined by "; ",
        ''' in sort order.
        ''' </summary>
        Public Function GetPresentationData() As DataView
            Dim dtData As DataTable
            Dim oNotes As Dictionary(Of Integer, String) = GetApprovedNotes()
            SyncLock moLock
                dtData = moData.Clone()
                If Not dtData.Columns.Contains(NOTES) Then
                    Dim sCaption As String = DILanguage.GetLanguageString("COMMENTS")
                    dtData.Columns.Add(NOTES, GetType(String)).Caption = If(String.IsNullOrEmpty(sCaption), "Comments", sCaption)
                End If
                dtData.BeginLoadData()
                For Each oRow As DataRow In GetPresentationRows()
                    dtData.ImportRow(oRow)
                    Dim oNew As DataRow = dtData.Rows(dtData.Rows.Count - 1)
                    Dim sNote As String = Nothing
                    If Not IsDBNull(oRow("Data_NId")) AndAlso oNotes.TryGetValue(CInt(oRow("Data_NId")), sNote) Then oNew(NOTES) = sNote
                Next
                dtData.EndLoadData()
                dtData.AcceptChanges()
            End SyncLock
            Return dtData.DefaultView
        End Function

        ''' <summary>Per Data_NId, its approved comments (oldest first) joined by "; ".</summary>
        Private Function GetApprovedNotes() As Dictionary(Of Integer, String)
            Dim oNotes As New Dictionary(Of Integer, String)
            Dim dtNotes As DataTable
            Try
                dtNotes = moConnection.ExecuteDataTable("SELECT ND.Data_NId, N.Notes FROM " & moQueries.TableName("Notes_Data") & " ND" _
                    & " INNER JOIN " & moQueries.LanguageTableName("Notes") & " N ON N.Notes_NId = ND.Notes_NId" _
                    & " WHERE N.Notes_Approved = " & SqlText.Value(True) & " ORDER BY ND.Data_NId, N.Notes_DateTime, N.Notes_NId")
            Catch ex As Exception
                ' A database without the comment tables has no comments.
                Return oNotes
            End Try
            For Each oRow As DataRow In dtNotes.Rows
                If IsDBNull(oRow("Data_NId")) OrElse IsDBNull(oRow("Notes")) Then Continue For
                Dim iDataNId As Integer = CInt(oRow("Data_NId"))
                Dim sNote As String = CStr(oRow("Notes"))
                If oNotes.ContainsKey(iDataNId) Then oNotes(iDataNId) &= "; " & sNote Else oNotes.Add(iDataNId, sNote)
            Next
            Return oNotes
        End Function

        ''' <summary>Data_NId of every row of the selection.</summary>
        Public ReadOnly Property AllDataNIDs() As DataTable
            Get
                GenerateAllPages()
                SyncLock moLock
                    Return moData.DefaultView.ToTable("Comments", False, "Data_NId")
                End SyncLock
            End Get
        End Property

        ''' <summary>Data_NId of every row of the data view (the filters applied).</summary>
        Public ReadOnly Property FilteredDataNIds() As DataTable
            Get
                Return MainDataTable.DefaultView.ToTable("Comments", False, "Data_NId")
            End Get
        End Property

        ''' <summary>The IUS of the data view, as a comma list.</summary>
        Public ReadOnly Property IUSNIds() As String
            Get
                Return DistinctList("IUSNId")
            End Get
        End Property

        Public ReadOnly Property TimePeriodNIds() As String
            Get
                Return DistinctList("TimePeriod_NId")
            End Get
        End Property

        Public ReadOnly Property AreaNIds() As String
            Get
                Return DistinctList("Area_NId")
            End Get
        End Property

        ''' <summary>
        ''' Per IUS of the rows not deleted: Count, Minimum, Maximum, Mean, StandardDeviation and
        ''' Variance of the numeric values (sample deviation), with its data rows (TimePeriod,
        ''' Area_Name, Data_Value, IC_Name) as the child table of the relation "Data".
        ''' </summary>
        Public Function GetStatsTable() As DataTable
            Dim oPresentation As DataView = GetPresentationData()
            Dim dtData As DataTable = oPresentation.ToTable("Data", False, "IUSNId", "TimePeriod", "Area_Name", "Data_Value", "IC_Name", "NumericData")
            Dim dtStats As DataTable = oPresentation.ToTable("Statistics", True, "IUSNId", "Indicator_Name", "Indicator_Global", "Unit_Name", "Unit_Global", "Subgroup_Val", "Subgroup_Val_Global")
            dtStats.Columns.Add("Count", GetType(Integer))
            For Each sName As String In New String() {"Minimum", "Maximum", "Mean", "StandardDeviation", "Variance"}
                dtStats.Columns.Add(sName, GetType(Double))
            Next
            For Each oStats As DataRow In dtStats.Rows
                Dim oValues As New List(Of Double)
                For Each oRow As DataRow In dtData.Select("IUSNId = " & oStats("IUSNId").ToString() & " AND NumericData IS NOT NULL")
                    oValues.Add(CDbl(oRow("NumericData")))
                Next
                oStats("Count") = oValues.Count
                If oValues.Count = 0 Then Continue For
                Dim dMean As Double = oValues.Average()
                oStats("Minimum") = oValues.Min()
                oStats("Maximum") = oValues.Max()
                oStats("Mean") = dMean
                If oValues.Count > 1 Then
                    Dim dVariance As Double = oValues.Sum(Function(d) (d - dMean) * (d - dMean)) / (oValues.Count - 1)
                    oStats("Variance") = dVariance
                    oStats("StandardDeviation") = Math.Sqrt(dVariance)
                End If
            Next
            dtData.Columns.Remove("NumericData")
            Dim oSet As New DataSet()
            oSet.Tables.Add(dtStats)
            oSet.Tables.Add(dtData)
            oSet.Relations.Add("Data", dtStats.Columns("IUSNId"), dtData.Columns("IUSNId"))
            SetCaptions(dtStats)
            SetCaptions(dtData)
            Return dtStats
        End Function

#End Region

#Region " Lookup tables "

        ''' <summary>
        ''' One row per subgroup type of the selection's subgroups: the names of its four data
        ''' columns, NId, Name (the subgroup's name, captioned with the type's name), GId and
        ''' Global.
        ''' </summary>
        Public ReadOnly Property SubgroupInfo() As DataTable
            Get
                Return moSubgroupInfo
            End Get
        End Property

        ''' <summary>IUSNId and, per classification column of DataView.ICFields, the IC_NId shown in it.</summary>
        Public ReadOnly Property IUSICNIdInfo() As DataTable
            Get
                Return Lookup("IUSICNIdInfo")
            End Get
        End Property

        ''' <summary>The IUS and their sources, ticked unless deleted ('IUSNId_IC_NId' entries).</summary>
        Public ReadOnly Property IUSSource() As DataTable
            Get
                Return Lookup("IUSSource")
            End Get
        End Property

        Public ReadOnly Property IUSIndicator() As DataTable
            Get
                Return Lookup("IUSIndicator")
            End Get
        End Property

        Public ReadOnly Property IUSUnit() As DataTable
            Get
                Return Lookup("IUSUnit")
            End Get
        End Property

        Public ReadOnly Property IUSSubgroupVal() As DataTable
            Get
                Return Lookup("IUSSubgroupVal")
            End Get
        End Property

        ''' <summary>The units per indicator, ticked unless deleted ('Indicator_NId_Unit_NId' entries).</summary>
        Public ReadOnly Property IndicatorUnit() As DataTable
            Get
                Return Lookup("IndicatorUnit")
            End Get
        End Property

        ''' <summary>The units, ticked unless deleted (Unit_NId entries).</summary>
        Public ReadOnly Property Units() As DataTable
            Get
                Return Lookup("Units")
            End Get
        End Property

        Public ReadOnly Property IndicatorSubgroupVal() As DataTable
            Get
                Return Lookup("IndicatorSubgroupVal")
            End Get
        End Property

        Public ReadOnly Property SubgroupVals() As DataTable
            Get
                Return Lookup("SubgroupVals")
            End Get
        End Property

        ''' <summary>Indicator_NId and the indicator metadata (MD_IND_) columns, per indicator of the data view.</summary>
        Public ReadOnly Property MetadataIndicator() As DataTable
            Get
                Return MetadataTable("IND")
            End Get
        End Property

        ''' <summary>Area_NId and the area metadata (MD_AREA_) columns, per area of the data view.</summary>
        Public ReadOnly Property MetadataArea() As DataTable
            Get
                Return MetadataTable("AREA")
            End Get
        End Property

        ''' <summary>IC_NId and the source metadata (MD_SRC_) columns, per source of the data view.</summary>
        Public ReadOnly Property MetadataSource() As DataTable
            Get
                Return MetadataTable("SRC")
            End Get
        End Property

        ''' <summary>
        ''' The deleted units in the other form ("'Indicator_NId_Unit_NId'" pairs or plain
        ''' Unit_NIds), for when the by-indicator switch flips; ShowUnitByIndicator still tells
        ''' the form they are in. A unit counts as deleted when all its pairs are. The ticks of
        ''' the table of the other form follow.
        ''' </summary>
        Public Function GetTransformedDeletedUnitNIDs(ByVal userSelection As DI_LibDAL.UserSelection.UserSelection) As String
            With userSelection.DataViewFilters
                Return TransformDeleted(.DeletedUnitNIds, .ShowUnitByIndicator, IndicatorUnit, Units, "Unit_NId")
            End With
        End Function

        Public Function GetTransformedDeletedSubgroupValNIDs(ByVal userSelection As DI_LibDAL.UserSelection.UserSelection) As String
            With userSelection.DataViewFilters
                Return TransformDeleted(.DeletedSubgroupNIds, .ShowSubgroupByIndicator, IndicatorSubgroupVal, SubgroupVals, "Subgroup_Val_NId")
            End With
        End Function

#End Region

#Region " Reading "

        Private ReadOnly Property Filters() As DataViewFilters
            Get
                Return moUserPreference.UserSelection.DataViewFilters
            End Get
        End Property

        ''' <summary>Name, type and SQL of each column read from the database.</summary>
        Private Shared ReadOnly ColumnSql As Object(,) = { _
            {"Data_NId", GetType(Integer), "D.Data_NId"}, {"IUSNId", GetType(Integer), "D.IUSNId"}, _
            {"Data_Value", GetType(String), "D.Data_Value"}, {"Data_Denominator", GetType(Double), "D.Data_Denominator"}, _
            {"FootNote_NId", GetType(Integer), "D.FootNote_NId"}, {FOOTNOTE, GetType(String), "F.FootNote"}, _
            {"IC_IUS_Order", GetType(Integer), "CI.IC_IUS_Order"}, {"IC_IUS_Label", GetType(String), "CI.IC_IUS_Label"}, _
            {"Indicator_NId", GetType(Integer), "IUS.Indicator_NId"}, {"Indicator_GId", GetType(String), "I.Indicator_GId"}, _
            {"Indicator_Name", GetType(String), "I.Indicator_Name"}, {"Indicator_Global", GetType(Boolean), "I.Indicator_Global"}, _
            {"Unit_NId", GetType(Integer), "IUS.Unit_NId"}, {"Unit_GId", GetType(String), "U.Unit_GId"}, _
            {"Unit_Name", GetType(String), "U.Unit_Name"}, {"Unit_Global", GetType(Boolean), "U.Unit_Global"}, _
            {"Subgroup_Val_NId", GetType(Integer), "IUS.Subgroup_Val_NId"}, {"Subgroup_Val_GId", GetType(String), "S.Subgroup_Val_GId"}, _
            {"Subgroup_Val", GetType(String), "S.Subgroup_Val"}, {"Subgroup_Val_Global", GetType(Boolean), "S.Subgroup_Val_Global"}, _
            {"TimePeriod_NId", GetType(Integer), "D.TimePeriod_NId"}, {"TimePeriod", GetType(String), "T.TimePeriod"}, _
            {"TimePeriodStartDate", GetType(DateTime), "T.StartDate"}, {"TimePeriodEndDate", GetType(DateTime), "T.EndDate"}, _
            {"Area_NId", GetType(Integer), "D.Area_NId"}, {"Area_Parent_NId", GetType(Integer), "A.Area_Parent_NId"}, _
            {"Area_ID", GetType(String), "A.Area_ID"}, {"Area_Name", GetType(String), "A.Area_Name"}, _
            {"Area_Global", GetType(Boolean), "A.Area_Global"}, {"Area_Level", GetType(Integer), "A.Area_Level"}, _
            {"IC_NId", GetType(Integer), "D.Source_NId"}, {"IC_Name", GetType(String), "C.IC_Name"}, {"IC_Global", GetType(Boolean), "C.IC_Global"}}

        ''' <summary>True for the file database (SQLite); a server connection is PostgreSQL.</summary>
        Private Function IsFileDatabase() As Boolean
            Return moConnection.ConnectionStringParameters Is Nothing OrElse moConnection.ConnectionStringParameters.ServerType = DIServerType.MSAccess
        End Function

        ''' <summary>Data_Value read as a number (the rule DataType and NumericData follow).</summary>
        Private Function SqlIsNumber() As String
            If IsFileDatabase() Then Return "(D.Data_Value GLOB '*[0-9]*' AND NOT D.Data_Value GLOB '*[^0-9.eE+-]*')"
            Return "(TRIM(D.Data_Value) ~ '^[-+]?[0-9]*\.?[0-9]+([eE][-+]?[0-9]+)?$')"
        End Function

        ''' <summary>A text expression ordered without regard to case.</summary>
        Private Function SqlCaseBlind(ByVal expression As String) As String
            If IsFileDatabase() Then Return expression & " COLLATE NOCASE"
            Return "LOWER(" & expression & ")"
        End Function

        ''' <summary>The expression the database orders a data view column by; Nothing when the column is not in the database.</summary>
        Private Function SortSql(ByVal column As String) As String
            Select Case column.ToLowerInvariant()
                Case "timeperiod" : Return SqlCaseBlind("T.TimePeriod")
                Case "timeperiodstartdate" : Return "T.StartDate"
                Case "timeperiodenddate" : Return "T.EndDate"
                Case "area_id" : Return SqlCaseBlind("A.Area_ID")
                Case "area_name" : Return SqlCaseBlind("A.Area_Name")
                Case "area_level" : Return "A.Area_Level"
                Case "indicator_name" : Return SqlCaseBlind("I.Indicator_Name")
                Case "unit_name" : Return SqlCaseBlind("U.Unit_Name")
                Case "subgroup_val" : Return SqlCaseBlind("S.Subgroup_Val")
                Case "ic_name" : Return SqlCaseBlind("C.IC_Name")
                Case "ic_ius_order" : Return "CI.IC_IUS_Order"
                Case "data_value" : Return SqlCaseBlind("D.Data_Value")
                Case "data_nid" : Return "D.Data_NId"
                Case "datatype" : Return "(CASE WHEN " & SqlIsNumber() & " THEN 1 ELSE 0 END)"
                Case "numericdata"
                    Return "(CASE WHEN " & SqlIsNumber() & " THEN CAST(D.Data_Value AS " & If(IsFileDatabase(), "REAL", "DOUBLE PRECISION") & ") END)"
                Case "textualdata" : Return SqlCaseBlind("(CASE WHEN " & SqlIsNumber() & " THEN NULL ELSE D.Data_Value END)")
            End Select
            Return Nothing
        End Function

        Private Function FromClause() As String
            Return " FROM ((((((" & moQueries.DataIUSFrom().Substring(" FROM ".Length) & ")" _
                & " INNER JOIN " & moQueries.TableName("TimePeriod") & " T ON T.TimePeriod_NId = D.TimePeriod_NId)" _
                & " INNER JOIN " & moQueries.LanguageTableName("Area") & " A ON A.Area_NId = D.Area_NId)" _
                & " LEFT JOIN " & moQueries.LanguageTableName("Indicator_Classifications") & " C ON C.IC_NId = D.Source_NId)" _
                & " LEFT JOIN " & moQueries.TableName("Indicator_Classifications_IUS") & " CI ON CI.IUSNId = D.IUSNId AND CI.IC_NId = D.Source_NId)" _
                & " LEFT JOIN " & moQueries.LanguageTableName("FootNote") & " F ON F.FootNote_NId = D.FootNote_NId)"
        End Function

        ''' <summary>
        ''' The WHERE clause of the selection (indicators, or IUS when ShowIUS; time periods;
        ''' areas; sources; the comment rows), the values as placeholders; an empty list does
        ''' not filter.
        ''' </summary>
        Private Sub BuildSelectionFilter()
            Dim oConditions As New List(Of String)
            With moUserPreference.UserSelection
                AddInFilter(oConditions, If(.ShowIUS, "IUS.IUSNId", "IUS.Indicator_NId"), .IndicatorNIds)
                AddInFilter(oConditions, "D.TimePeriod_NId", .TimePeriodNIds)
                AddInFilter(oConditions, "D.Area_NId", .AreaNIds)
                AddInFilter(oConditions, "D.Source_NId", .SourceNIds)
            End With
            AddInFilter(oConditions, "D.Data_NId", msCommentDataNIds)
            msWhere = If(oConditions.Count = 0, String.Empty, " WHERE " & String.Join(" AND ", oConditions.ToArray()))
        End Sub

        Private Shared Sub AddInFilter(ByVal conditions As List(Of String), ByVal column As String, ByVal list As String)
            If ListItems(list).Count > 0 Then conditions.Add(SqlText.InFilter(column, list))
        End Sub

        ''' <summary>The items of a comma list, without blanks and quotes.</summary>
        Private Shared Function ListItems(ByVal list As String) As List(Of String)
            Dim oItems As New List(Of String)
            For Each sItem As String In DICommon.SplitString(list, ",")
                sItem = sItem.Trim().Trim("'"c)
                If sItem.Length > 0 Then oItems.Add(sItem)
            Next
            Return oItems
        End Function

        ''' <summary>The sort fields ("Col ASC"), the default order when none is set.</summary>
        Private Function GetSortFields() As List(Of String)
            Dim sFields As String = moUserPreference.DataView.SortFields
            If String.IsNullOrEmpty(sFields) OrElse sFields.Trim().Length = 0 Then sFields = DEFAULT_SORT
            Dim oFields As New List(Of String)
            For Each sField As String In sFields.Split(","c)
                If sField.Trim().Length > 0 Then oFields.Add(sField.Trim())
            Next
            Return oFields
        End Function

        ''' <summary>The ORDER BY of the pages; sortable is False when a sort column is not in the database.</summary>
        Private Function GetSqlOrderBy(ByRef sortable As Boolean) As String
            Dim sParts As New List(Of String)
            For Each sField As String In GetSortFields()
                Dim sWords() As String = sField.Split(" "c)
                Dim sExpression As String = SortSql(sWords(0))
                If sExpression IsNot Nothing Then
                    sParts.Add(sExpression & If(sWords(sWords.Length - 1).ToUpperInvariant() = "DESC", " DESC", " ASC"))
                Else
                    sortable = False
                End If
            Next
            sParts.Add("D.Data_NId ASC")
            Return " ORDER BY " & String.Join(", ", sParts.ToArray())
        End Function

        Private Function CreateDataTable() As DataTable
            Dim dtData As New DataTable(DATA_TABLE)
            ' Data_NId first: the grid's handlers read a row's first cell as its Data_NId.
            For i As Integer = 0 To ColumnSql.GetUpperBound(0)
                dtData.Columns.Add(CStr(ColumnSql(i, 0)), CType(ColumnSql(i, 1), Type))
            Next
            dtData.Columns.Add("Selected", GetType(Boolean))
            dtData.Columns.Add("DataType", GetType(Integer))
            dtData.Columns.Add("NumericData", GetType(Double))
            dtData.Columns.Add("TextualData", GetType(String))
            dtData.Columns.Add("IUSNId_IC_NId", GetType(String))
            dtData.Columns.Add("Indicator_NId_Unit_NId", GetType(String))
            dtData.Columns.Add("Indicator_NId_Subgroup_Val_NId", GetType(String))
            For Each oInfo As DataRow In moSubgroupInfo.Rows
                dtData.Columns.Add(CStr(oInfo("NId")), GetType(Integer))
                dtData.Columns.Add(CStr(oInfo("Name")), GetType(String)).Caption = CStr(oInfo("Caption"))
                dtData.Columns.Add(CStr(oInfo("GId")), GetType(String))
                dtData.Columns.Add(CStr(oInfo("Global")), GetType(Boolean))
            Next
            AddExtraColumns(dtData)
            SetCaptions(dtData)
            Return dtData
        End Function

        ''' <summary>Captions of the shown columns, from the language file (the column name where it has none).</summary>
        Private Shared Sub SetCaptions(ByVal data As DataTable)
            Dim sKeys(,) As String = {{"TimePeriod", "TIMEPERIOD"}, {"Area_ID", "AREAID"}, {"Area_Name", "AREANAME"}, {"Indicator_Name", "INDICATOR"}, _
                {"Data_Value", "DATAVALUE"}, {"Unit_Name", "UNIT"}, {"Subgroup_Val", "SUBGROUP"}, {"IC_Name", "SOURCE"}, _
                {"Data_Denominator", "DENOMINATOR"}, {FOOTNOTE, "FOOTNOTES"}, {"TimePeriodStartDate", "STARTDATE"}, {"TimePeriodEndDate", "ENDDATE"}, _
                {"IC_IUS_Order", "RANK"}, {"IC_IUS_Label", "LABEL"}, {"Count", "COUNT"}, {"Minimum", "MIN"}, {"Maximum", "MAX"}, {"Mean", "MEAN"}, _
                {"StandardDeviation", "STANDARD_DEVIATION"}, {"Variance", "VARIANCE"}}
            For i As Integer = 0 To sKeys.GetUpperBound(0)
                Dim sCaption As String = DILanguage.GetLanguageString(sKeys(i, 1))
                If data.Columns.Contains(sKeys(i, 0)) Then data.Columns(sKeys(i, 0)).Caption = If(String.IsNullOrEmpty(sCaption), sKeys(i, 0), sCaption)
            Next
        End Sub

        ''' <summary>
        ''' The subgroup types of the selection's subgroup values and, per value, the subgroup of
        ''' each type it is made of.
        ''' </summary>
        Private Sub LoadSubgroupInfo()
            Dim sSQL As String = "SELECT SVS.Subgroup_Val_NId, SG.Subgroup_NId, SG.Subgroup_Name, SG.Subgroup_GId, SG.Subgroup_Global, ST.Subgroup_Type_NId, ST.Subgroup_Type_Name" _
                & " FROM ((" & moQueries.TableName("Subgroup_Vals_Subgroup") & " SVS" _
                & " INNER JOIN " & moQueries.LanguageTableName("Subgroup") & " SG ON SG.Subgroup_NId = SVS.Subgroup_NId)" _
                & " INNER JOIN " & moQueries.LanguageTableName("Subgroup_Type") & " ST ON ST.Subgroup_Type_NId = SG.Subgroup_Type)" _
                & " WHERE SVS.Subgroup_Val_NId IN (SELECT DISTINCT IUS.Subgroup_Val_NId" & FromClause() & msWhere & ")" _
                & " ORDER BY ST.Subgroup_Type_Order, ST.Subgroup_Type_NId"
            moSubgroupDimensions = moConnection.ExecuteDataTable(sSQL)
            moSubgroupInfo = New DataTable("SubgroupInfo")
            For Each sName As String In New String() {"NId", "Name", "GId", "Global", "Caption", "Subgroup_Type_NId"}
                moSubgroupInfo.Columns.Add(sName)
            Next
            For Each oRow As DataRow In moSubgroupDimensions.Rows
                Dim sType As String = oRow("Subgroup_Type_NId").ToString()
                If moSubgroupInfo.Select("Subgroup_Type_NId = '" & sType & "'").Length > 0 Then Continue For
                moSubgroupInfo.Rows.Add("Subgroup_Type_" & sType & "_NId", "Subgroup_Type_" & sType, "Subgroup_Type_" & sType & "_GId", "Subgroup_Type_" & sType & "_Global", oRow("Subgroup_Type_Name").ToString(), sType)
            Next
        End Sub

        ''' <summary>Reads the next page of the selection into moData; the number of rows read.</summary>
        Private Function FetchNextPage() As Integer
            SyncLock moLock
                Dim sColumns As New List(Of String)
                For i As Integer = 0 To ColumnSql.GetUpperBound(0)
                    sColumns.Add(CStr(ColumnSql(i, 2)) & " AS " & CStr(ColumnSql(i, 0)))
                Next
                Dim dtPage As DataTable = moConnection.ExecuteDataTable("SELECT " & String.Join(", ", sColumns.ToArray()) & FromClause() & msWhere & msOrderBy & " LIMIT " & SqlText.Value(miPageSize) & " OFFSET " & SqlText.Value(moData.Rows.Count))

                moData.BeginLoadData()
                For Each oRow As DataRow In dtPage.Rows
                    Dim oNewRow As DataRow = moData.NewRow()
                    For Each oColumn As DataColumn In dtPage.Columns
                        oNewRow(oColumn.ColumnName) = ColumnValue(oRow(oColumn), moData.Columns(oColumn.ColumnName).DataType)
                    Next
                    FillComputedColumns(oNewRow)
                    moData.Rows.Add(oNewRow)
                Next
                moData.EndLoadData()
                moData.AcceptChanges()
                Return dtPage.Rows.Count
            End SyncLock
        End Function

        Private Shared Function ColumnValue(ByVal value As Object, ByVal dataType As Type) As Object
            If IsDBNull(value) OrElse value Is Nothing Then Return If(dataType Is GetType(Boolean), CObj(False), DBNull.Value)
            If dataType Is GetType(Boolean) Then Return CBool(value)
            Return Convert.ChangeType(value, dataType, CultureInfo.InvariantCulture)
        End Function

        ''' <summary>Selected, the value typing, the key columns and the subgroup type columns.</summary>
        Private Sub FillComputedColumns(ByVal row As DataRow)
            Dim dValue As Double
            Dim sValue As String = If(IsDBNull(row("Data_Value")), String.Empty, CStr(row("Data_Value")))
            row("Selected") = True
            If Double.TryParse(sValue.Trim(), NumberStyles.Float, NumberCulture, dValue) Then
                row("DataType") = 1
                row("NumericData") = dValue
            Else
                row("DataType") = 0
                row("TextualData") = sValue
            End If
            row("IUSNId_IC_NId") = row("IUSNId").ToString() & "_" & row("IC_NId").ToString()
            row("Indicator_NId_Unit_NId") = row("Indicator_NId").ToString() & "_" & row("Unit_NId").ToString()
            row("Indicator_NId_Subgroup_Val_NId") = row("Indicator_NId").ToString() & "_" & row("Subgroup_Val_NId").ToString()
            For Each oInfo As DataRow In moSubgroupInfo.Rows
                row(CStr(oInfo("Global"))) = False
                For Each oDimension As DataRow In moSubgroupDimensions.Select("Subgroup_Val_NId = " & row("Subgroup_Val_NId").ToString() & " AND Subgroup_Type_NId = " & CStr(oInfo("Subgroup_Type_NId")))
                    row(CStr(oInfo("NId"))) = oDimension("Subgroup_NId")
                    row(CStr(oInfo("Name"))) = oDimension("Subgroup_Name")
                    row(CStr(oInfo("GId"))) = oDimension("Subgroup_GId")
                    row(CStr(oInfo("Global"))) = ColumnValue(oDimension("Subgroup_Global"), GetType(Boolean))
                Next
            Next
            FillExtraColumns(row)
        End Sub

        ''' <summary>The number of pages the selection is read in.</summary>
        Private Function FetchPageCount() As Integer
            Return CInt(Math.Ceiling(miSelectionCount / miPageSize))
        End Function

        Private Sub FetchInBackground(ByVal run As Integer, ByVal context As SynchronizationContext)
            Dim iTotal As Integer = Math.Max(FetchPageCount(), 1)
            Try
                Dim bDone As Boolean = False
                While Not bDone
                    SyncLock moLock
                        If run <> miRun OrElse mbCancelBackground Then Exit Sub
                        If moData.Rows.Count < miSelectionCount AndAlso moData.Rows.Count > 0 Then ReportProgress(run, context, CInt(Math.Ceiling(moData.Rows.Count / miPageSize)), iTotal)
                        If moData.Rows.Count >= miSelectionCount OrElse FetchNextPage() = 0 Then
                            If moMain Is Nothing Then BuildMainData()
                            bDone = True
                        End If
                    End SyncLock
                End While
                ReportProgress(run, context, iTotal, iTotal)
            Catch ex As Exception
                ' A database closed or changed under the fetch ends it; the data view is replaced then.
            End Try
        End Sub

        Private Sub ReportProgress(ByVal run As Integer, ByVal context As SynchronizationContext, ByVal page As Integer, ByVal total As Integer)
            Dim oReport As SendOrPostCallback = Sub(state As Object)
                                                    If run = miRun AndAlso Not mbCancelBackground Then RaiseEvent PagingProgress(page, total)
                                                End Sub
            If context Is Nothing Then oReport(Nothing) Else context.Post(oReport, Nothing)
        End Sub

#End Region

#Region " Filters "

        ''' <summary>Rows of moData the filters leave, into moMain in sort order.</summary>
        Private Sub BuildMainData()
            Dim oRows As New List(Of DataRow)
            With Filters
                Dim oDeletions(,) As Object = {{If(.ShowSourceByIUS, "IUSNId_IC_NId", "IC_NId"), ListItems(.DeletedSourceNIds)}, _
                    {If(.ShowUnitByIndicator, "Indicator_NId_Unit_NId", "Unit_NId"), ListItems(.DeletedUnitNIds)}, _
                    {If(.ShowSubgroupByIndicator, "Indicator_NId_Subgroup_Val_NId", "Subgroup_Val_NId"), ListItems(.DeletedSubgroupNIds)}, _
                    {If(.ShowRecommendedSourceByRank, "IC_IUS_Order", "IC_IUS_Label"), ListItems(.DeletedRanks)}}
                For Each oRow As DataRow In moData.Rows
                    If PassesDeletions(oRow, oDeletions) AndAlso PassesValueFilter(.DataValueFilter, oRow) Then oRows.Add(oRow)
                Next
            End With
            oRows = ApplyIndicatorFilters(oRows)
            If Filters.MostRecentData Then oRows = MostRecentRows(oRows)

            Dim dtMain As DataTable = moData.Clone()
            For Each oRow As DataRow In oRows
                dtMain.ImportRow(oRow)
            Next
            Dim sAutoFilters As New List(Of String)
            For Each oFilter As UltraWinGridAutoFilter In Filters.UltraWinGridAutoFilters.Filters
                If Not String.IsNullOrEmpty(oFilter.FilterString) Then sAutoFilters.Add("(" & oFilter.FilterString & ")")
            Next
            moMain = New DataView(dtMain, String.Join(" AND ", sAutoFilters.ToArray()), UpdateSortFields(), DataViewRowState.CurrentRows).ToTable(DATA_TABLE)
        End Sub

        ''' <summary>
        ''' Sources, units, subgroups and recommended-source ranks or labels the user removed:
        ''' per deletion, the column compared and the removed values.
        ''' </summary>
        Private Shared Function PassesDeletions(ByVal row As DataRow, ByVal deletions(,) As Object) As Boolean
            For i As Integer = 0 To deletions.GetUpperBound(0)
                If CType(deletions(i, 1), List(Of String)).Contains(row(CStr(deletions(i, 0))).ToString()) Then Return False
            Next
            Return True
        End Function

        ''' <summary>A numeric value within the condition; any value passes when there is none.</summary>
        Private Shared Function PassesValueFilter(ByVal filter As DataValueFilter, ByVal row As DataRow) As Boolean
            If filter Is Nothing OrElse filter.OpertorType = OpertorType.None Then Return True
            If IsDBNull(row("NumericData")) Then Return False
            Dim dValue As Double = CDbl(row("NumericData"))
            Select Case filter.OpertorType
                Case OpertorType.Between
                    Return dValue >= filter.FromDataValue AndAlso dValue <= filter.ToDataValue
                Case OpertorType.GreaterThan
                    Return dValue > filter.FromDataValue
                Case OpertorType.LessThan
                    Return dValue < filter.ToDataValue
                Case OpertorType.EqualTo
                    Return dValue = filter.FromDataValue
                Case OpertorType.GreaterThenEqualTo
                    Return dValue >= filter.FromDataValue
                Case OpertorType.SmallerThenEqualTo
                    Return dValue <= filter.ToDataValue
            End Select
            Return True
        End Function

        ''' <summary>
        ''' The conditions per indicator (per IUS when ShowIUS) apply to that indicator's rows.
        ''' With IncludeArea the rows of the other indicators are kept only in the areas where a
        ''' row of a filtered indicator met its condition.
        ''' </summary>
        Private Function ApplyIndicatorFilters(ByVal rows As List(Of DataRow)) As List(Of DataRow)
            Dim oFilters As IndicatorDataValueFilters = Filters.IndicatorDataValueFilters
            Dim oConditions As New Dictionary(Of String, DataValueFilter)
            For Each oFilter As DataValueFilter In oFilters.Filters
                If oFilter.OpertorType <> OpertorType.None Then oConditions(oFilter.IndicatorNId.ToString()) = oFilter
            Next
            If oConditions.Count = 0 Then Return rows

            Dim sKey As String = If(oFilters.ShowIUS, "IUSNId", "Indicator_NId")
            Dim oKept As New List(Of DataRow)
            Dim oAreas As New HashSet(Of String)
            Dim oOthers As New List(Of DataRow)
            For Each oRow As DataRow In rows
                Dim oCondition As DataValueFilter = Nothing
                If Not oConditions.TryGetValue(oRow(sKey).ToString(), oCondition) Then
                    oOthers.Add(oRow)
                ElseIf PassesValueFilter(oCondition, oRow) Then
                    oKept.Add(oRow)
                    oAreas.Add(oRow("Area_NId").ToString())
                End If
            Next
            For Each oRow As DataRow In oOthers
                If Not oFilters.IncludeArea OrElse oAreas.Contains(oRow("Area_NId").ToString()) Then oKept.Add(oRow)
            Next
            Return oKept
        End Function

        ''' <summary>Per IUS and area, the rows of the latest time period (by end date, then name).</summary>
        Private Shared Function MostRecentRows(ByVal rows As List(Of DataRow)) As List(Of DataRow)
            Dim oLatest As New Dictionary(Of String, DataRow)
            For Each oRow As DataRow In rows
                Dim sKey As String = oRow("IUSNId").ToString() & "_" & oRow("Area_NId").ToString()
                If Not oLatest.ContainsKey(sKey) OrElse ComparePeriods(oRow, oLatest(sKey)) > 0 Then oLatest(sKey) = oRow
            Next
            Return rows.Where(Function(r) ComparePeriods(r, oLatest(r("IUSNId").ToString() & "_" & r("Area_NId").ToString())) = 0).ToList()
        End Function

        Private Shared Function ComparePeriods(ByVal row1 As DataRow, ByVal row2 As DataRow) As Integer
            Dim iResult As Integer = Comparer.Default.Compare(If(IsDBNull(row1("TimePeriodEndDate")), Nothing, row1("TimePeriodEndDate")), If(IsDBNull(row2("TimePeriodEndDate")), Nothing, row2("TimePeriodEndDate")))
            If iResult <> 0 Then Return iResult
            Return String.CompareOrdinal(row1("TimePeriod").ToString(), row2("TimePeriod").ToString())
        End Function

        Private ReadOnly Property DeletedDataNIds() As HashSet(Of String)
            Get
                Return New HashSet(Of String)(ListItems(Filters.DeletedDataNIds))
            End Get
        End Property

        ''' <summary>The rows of a page: of moMain once built, else of the rows read so far (reading up to the page).</summary>
        Private Function GetPageRows(ByVal pageNo As Integer) As List(Of DataRow)
            Dim iPage As Integer = Math.Max(1, Math.Min(pageNo, PageCount))
            Dim dtRows As DataTable = moMain
            If dtRows Is Nothing Then
                While moData.Rows.Count < Math.Min(iPage * miPageSize, miSelectionCount)
                    If FetchNextPage() = 0 Then Exit While
                End While
                If moData.Rows.Count >= miSelectionCount Then BuildMainData()
                dtRows = If(moMain, moData)
            End If
            Dim oRows As New List(Of DataRow)
            For i As Integer = (iPage - 1) * miPageSize To Math.Min(iPage * miPageSize, dtRows.Rows.Count) - 1
                oRows.Add(dtRows.Rows(i))
            Next
            Return oRows
        End Function

        Private Function GetPresentationRows() As List(Of DataRow)
            Dim oDeleted As HashSet(Of String) = DeletedDataNIds
            Return MainDataTable.Rows.Cast(Of DataRow)().Where(Function(r) Not oDeleted.Contains(r("Data_NId").ToString())).ToList()
        End Function

        Private Function DistinctList(ByVal column As String) As String
            Dim sValues As New List(Of String)
            For Each oRow As DataRow In MainDataTable.DefaultView.ToTable(True, column).Rows
                sValues.Add(oRow(0).ToString())
            Next
            Return String.Join(",", sValues.ToArray())
        End Function

#End Region

#Region " Lookups "

        ''' <summary>A lookup table of all rows of the selection, built once every row is read; its ticks persist.</summary>
        Private Function Lookup(ByVal name As String) As DataTable
            GenerateAllPages()
            SyncLock moLock
                If moLookups Is Nothing Then BuildLookups()
                Return moLookups(name)
            End SyncLock
        End Function

        Private Sub BuildLookups()
            moLookups = New Dictionary(Of String, DataTable)
            With Filters
                moLookups("IUSSource") = DistinctRows("IUSSource", "Indicator_Name, Unit_Name, Subgroup_Val, IC_IUS_Order, IC_Name", "IUSNId_IC_NId", If(.ShowSourceByIUS, .DeletedSourceNIds, String.Empty), _
                    "IUSNId", "IC_NId", "IC_IUS_Order", "IC_IUS_Label", "Indicator_Name", "Indicator_Global", "Unit_Name", "Unit_Global", "Subgroup_Val", "Subgroup_Val_Global", "IC_Name", "IC_Global", "IUSNId_IC_NId")
                moLookups("IUSSource").Columns.Add("RecommendedSource", GetType(Boolean), "ISNULL(IC_IUS_Order, 0) = 1")
                moLookups("IUSIndicator") = DistinctRows("IUSIndicator", "Indicator_Name", Nothing, Nothing, "Indicator_NId", "Indicator_Name", "Indicator_GId", "Indicator_Global")
                moLookups("IUSUnit") = DistinctRows("IUSUnit", "Unit_Name", Nothing, Nothing, "Unit_NId", "Unit_Name", "Unit_GId", "Unit_Global")
                moLookups("IUSSubgroupVal") = DistinctRows("IUSSubgroupVal", "Subgroup_Val", Nothing, Nothing, "Subgroup_Val_NId", "Subgroup_Val", "Subgroup_Val_GId", "Subgroup_Val_Global")
                moLookups("IndicatorUnit") = DistinctRows("IndicatorUnit", "Indicator_Name, Unit_Name", "Indicator_NId_Unit_NId", If(.ShowUnitByIndicator, .DeletedUnitNIds, String.Empty), _
                    "Indicator_NId", "Indicator_Name", "Indicator_Global", "Unit_NId", "Unit_Name", "Unit_Global", "Indicator_NId_Unit_NId")
                moLookups("Units") = DistinctRows("Units", "Unit_Name", "Unit_NId", If(.ShowUnitByIndicator, String.Empty, .DeletedUnitNIds), "Unit_NId", "Unit_Name", "Unit_Global", "Unit_GId")
                moLookups("IndicatorSubgroupVal") = DistinctRows("IndicatorSubgroupVal", "Indicator_Name, Subgroup_Val", "Indicator_NId_Subgroup_Val_NId", If(.ShowSubgroupByIndicator, .DeletedSubgroupNIds, String.Empty), _
                    "Indicator_NId", "Indicator_Name", "Indicator_Global", "Subgroup_Val_NId", "Subgroup_Val", "Subgroup_Val_Global", "Indicator_NId_Subgroup_Val_NId")
                moLookups("SubgroupVals") = DistinctRows("SubgroupVals", "Subgroup_Val", "Subgroup_Val_NId", If(.ShowSubgroupByIndicator, String.Empty, .DeletedSubgroupNIds), "Subgroup_Val_NId", "Subgroup_Val", "Subgroup_Val_Global", "Subgroup_Val_GId")
            End With
            moLookups("IUSICNIdInfo") = BuildIUSICNIdInfo()
        End Sub

        ''' <summary>
        ''' The distinct rows of some columns of the selection; with a key column, a Selected
        ''' column first, ticked unless the key is in the deleted list. A key made of two NIds
        ''' is left out of the result (the filter dialog shows every column it does not hide).
        ''' </summary>
        Private Function DistinctRows(ByVal name As String, ByVal sort As String, ByVal keyColumn As String, ByVal deleted As String, ByVal ParamArray columns() As String) As DataTable
            Dim oView As New DataView(moData, String.Empty, sort, DataViewRowState.CurrentRows)
            Dim dtRows As DataTable = oView.ToTable(name, True, columns)
            If keyColumn Is Nothing Then Return dtRows
            Dim oDeleted As List(Of String) = ListItems(deleted)
            dtRows.Columns.Add("Selected", GetType(Boolean)).SetOrdinal(0)
            For Each oRow As DataRow In dtRows.Rows
                oRow("Selected") = Not oDeleted.Contains(oRow(keyColumn).ToString())
            Next
            If keyColumn.Contains("_NId_") OrElse keyColumn = "IUSNId_IC_NId" Then dtRows.Columns.Remove(keyColumn)
            dtRows.AcceptChanges()
            Return dtRows
        End Function

        ''' <summary>
        ''' byIndicator tells the form of deleted: "'Indicator_NId_X'" pairs, turned into the X
        ''' NIds whose pairs are all deleted; or X NIds, turned into all their pairs.
        ''' </summary>
        Private Shared Function TransformDeleted(ByVal deleted As String, ByVal byIndicator As Boolean, ByVal pairs As DataTable, ByVal items As DataTable, ByVal itemColumn As String) As String
            Dim oDeleted As List(Of String) = ListItems(deleted)
            Dim sResult As New List(Of String)
            If byIndicator Then
                For Each oItem As DataRow In items.Rows
                    Dim sNId As String = oItem(itemColumn).ToString()
                    Dim bAll As Boolean = pairs.Select(itemColumn & " = " & sNId).All(Function(p) oDeleted.Contains(p("Indicator_NId").ToString() & "_" & sNId))
                    oItem("Selected") = Not bAll
                    If bAll Then sResult.Add(sNId)
                Next
            Else
                For Each oPair As DataRow In pairs.Rows
                    Dim sPair As String = oPair("Indicator_NId").ToString() & "_" & oPair(itemColumn).ToString()
                    oPair("Selected") = Not oDeleted.Contains(oPair(itemColumn).ToString())
                    If Not CBool(oPair("Selected")) Then sResult.Add("'" & sPair & "'")
                Next
            End If
            Return String.Join(",", sResult.ToArray())
        End Function

#End Region

    End Class

End Namespace
