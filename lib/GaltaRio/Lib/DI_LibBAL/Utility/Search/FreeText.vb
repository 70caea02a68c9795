Imports System.Text.RegularExpressions
Imports GaltaRio.Lib.DI_LibDAL.Connection
Imports GaltaRio.Lib.DI_LibDAL.Queries

Namespace GaltaRio.Lib.DI_LibBAL.Utility.Search

    ''' <summary>
    ''' Keyword search over the names of the open database's indicators, areas, time periods and
    ''' sources. Each word of the text is compared with the words of every name; in each of the
    ''' four lists the names that contain the most search words are found, e.g. "literacy rate
    ''' India 2005" finds the indicators named with both "literacy" and "rate", the area India and
    ''' the period 2005. The results are comma-separated NId lists.
    ''' </summary>
    Public Class FreeText

        ''' <summary>
        ''' Where a search box sits: the home page or a selection page.
        ''' </summary>
        Public Enum SearchType
            Home = 0
            Search = 1
        End Enum

        Private Const MIN_WORD_LENGTH As Integer = 3

        Private moConnection As DIConnection
        Private moQueries As DIQueries

        Private msIndicatorNIds As String = String.Empty
        Private msAreaNIds As String = String.Empty
        Private msTimePeriodNIds As String = String.Empty
        Private msSourceNIds As String = String.Empty

        Public Sub New(ByVal dbConnection As DIConnection, ByVal dbQueries As DIQueries)
            moConnection = dbConnection
            moQueries = dbQueries
        End Sub

#Region " Results "

        Public ReadOnly Property IndicatorNIds() As String
            Get
                Return msIndicatorNIds
            End Get
        End Property

        Public ReadOnly Property AreaNIds() As String
            Get
                Return msAreaNIds
            End Get
        End Property

        Public ReadOnly Property TimePeriodNIds() As String
            Get
                Return msTimePeriodNIds
            End Get
        End Property

        Public ReadOnly Property SourceNIds() As String
            Get
                Return msSourceNIds
            End Get
        End Property

#End Region

        ''' <summary>
        ''' Searches the text and fills the four NId lists; True when anything was found.
        ''' </summary>
        Public Function Search(ByVal searchText As String) As Boolean
            msIndicatorNIds = String.Empty
            msAreaNIds = String.Empty
            msTimePeriodNIds = String.Empty
            msSourceNIds = String.Empty

            Dim sWords As List(Of String) = GetWords(searchText, True)
            If sWords.Count = 0 OrElse moConnection Is Nothing OrElse moQueries Is Nothing Then Return False

            msIndicatorNIds = FindBest(moConnection.ExecuteDataTable(moQueries.Indicators.GetIndicator(FilterFieldType.None, String.Empty, FieldSelection.Minimum)), "Indicator_NId", "Indicator_Name", sWords)
            msAreaNIds = FindBest(moConnection.ExecuteDataTable(moQueries.Area.GetArea(FilterFieldType.None, String.Empty)), "Area_NId", "Area_Name", sWords)
            msTimePeriodNIds = FindBest(moConnection.ExecuteDataTable(moQueries.Timeperiod.GetTimePeriod(FilterFieldType.None, String.Empty)), "TimePeriod_NId", "TimePeriod", sWords)
            msSourceNIds = FindBest(moConnection.ExecuteDataTable(moQueries.IndicatorClassification.GetIC(FilterFieldType.None, String.Empty, ICType.Source, FieldSelection.Minimum)), "IC_NId", "IC_Name", sWords)

            Return msIndicatorNIds.Length > 0 OrElse msAreaNIds.Length > 0 OrElse msTimePeriodNIds.Length > 0 OrElse msSourceNIds.Length > 0
        End Function

        ''' <summary>
        ''' NIds of the rows whose name holds the most search words (at least one).
        ''' </summary>
        Private Shared Function FindBest(ByVal table As DataTable, ByVal nidColumn As String, ByVal nameColumn As String, ByVal searchWords As List(Of String)) As String
            Dim iBest As Integer = 0
            Dim sNIds As New List(Of String)
            If table Is Nothing Then Return String.Empty
            For Each oRow As DataRow In table.Rows
                Dim sNameWords As List(Of String) = GetWords(oRow(nameColumn).ToString(), False)
                Dim iScore As Integer = 0
                For Each sWord As String In searchWords
                    If sNameWords.Contains(sWord) Then iScore += 1
                Next
                If iScore > 0 AndAlso iScore >= iBest Then
                    If iScore > iBest Then
                        sNIds.Clear()
                        iBest = iScore
                    End If
                    Dim sNId As String = oRow(nidColumn).ToString()
                    If Not sNIds.Contains(sNId) Then sNIds.Add(sNId)
                End If
            Next
            Return String.Join(",", sNIds.ToArray())
        End Function

        ''' <summary>
        ''' Lower-case words of a text. Search words shorter than three letters are dropped unless
        ''' they are numbers.
        ''' </summary>
        Private Shared Function GetWords(ByVal text As String, ByVal searchWords As Boolean) As List(Of String)
            Dim sWords As New List(Of String)
            If String.IsNullOrEmpty(text) Then Return sWords
            For Each oMatch As Match In Regex.Matches(text.ToLowerInvariant(), "[\p{L}\p{N}]+")
                Dim sWord As String = oMatch.Value
                If searchWords AndAlso sWord.Length < MIN_WORD_LENGTH AndAlso Not Char.IsDigit(sWord(0)) Then Continue For
                If Not sWords.Contains(sWord) Then sWords.Add(sWord)
            Next
            Return sWords
        End Function

    End Class

End Namespace
