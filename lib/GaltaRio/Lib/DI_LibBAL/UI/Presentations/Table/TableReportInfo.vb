Imports GaltaRio.Lib.DI_LibBAL.UI.Presentations.Common
Imports GaltaRio.Lib.DI_LibDAL.Connection
Imports GaltaRio.Lib.DI_LibDAL.Queries
Imports GaltaRio.Lib.DI_LibDAL.UserSelection

Namespace GaltaRio.Lib.DI_LibBAL.UI.Presentations.Table

    ''' <summary>The report layout kept with a table presentation saved as a standard report.</summary>
    Public Class TableReportInfo

        Public Property ReportFileName As String = String.Empty
        Public Property ReportCategory As String = String.Empty
        Public Property ReportDescription As String = String.Empty
        Public Property AreaSelection As New AreaSelection()
        Public Property TimePeriodSelection As New TimePeriodSelection()
        Public Property SourceSelection As New SourceSelection()
        Public Property LevelFormat As New AreaLevelFormats()

    End Class

    ''' <summary>The areas of a report: a primary level and the levels below it whose data is included.</summary>
    Public Class AreaSelection

        Public Property PrimaryAreaLevel As String = String.Empty

        ''' <summary>Comma list of the included area levels.</summary>
        Public Property SecondryAreaLevels As String = String.Empty

        ''' <summary>
        ''' Sets the selection's areas to the given ones and the areas below them (at any depth)
        ''' that stand at the included levels (comma list).
        ''' </summary>
        Public Sub GetSubNationals(ByVal dbConnection As DIConnection, ByVal dbQueries As DIQueries, ByVal userSelection As UserSelection, ByVal areaNIds As String, ByVal areaLevels As String)
            Dim oAreas As New List(Of String)
            For Each sNId As String In areaNIds.Split(","c)
                If sNId.Trim().Length > 0 Then oAreas.Add(sNId.Trim())
            Next
            If oAreas.Count = 0 OrElse areaLevels.Replace(",", String.Empty).Trim().Length = 0 Then Exit Sub
            Dim oParents As New Dictionary(Of String, String)
            For Each oArea As DataRow In dbConnection.ExecuteDataTable(dbQueries.Area.GetArea(FilterFieldType.None, String.Empty)).Rows
                oParents(oArea("Area_NId").ToString()) = oArea("Area_Parent_NId").ToString()
            Next
            Dim oSelected As New HashSet(Of String)(oAreas)
            For Each oArea As DataRow In dbConnection.ExecuteDataTable(dbQueries.Area.GetAreaByAreaLevel(areaLevels)).Rows
                Dim sNId As String = oArea("Area_NId").ToString()
                If oSelected.Contains(sNId) Then Continue For
                ' Up the parents until a selected area (or the root) is met.
                Dim sParent As String = sNId
                For iDepth As Integer = 0 To oParents.Count
                    If Not oParents.TryGetValue(sParent, sParent) OrElse oSelected.Contains(sParent) Then Exit For
                Next
                If oSelected.Contains(sParent) Then oAreas.Add(sNId)
            Next
            userSelection.AreaNIds = String.Join(",", oAreas.ToArray())
        End Sub

    End Class

    ''' <summary>The time periods of a report: the most recent data, or a From..To range, less the excluded periods.</summary>
    Public Class TimePeriodSelection

        Public Property MRD As Boolean = True
        Public Property FromTimePeriod As String = String.Empty
        Public Property ToTimePeriod As String = String.Empty
        Public Property IsToMRD As Boolean

        ''' <summary>Comma list of time periods left out.</summary>
        Public Property ExcludeTimePeriods As String = String.Empty

        ''' <summary>
        ''' The NIds (comma list) of the database's periods from FromTimePeriod to ToTimePeriod, in
        ''' period order (to the latest when IsToMRD or no end is set); "-1" when the range holds
        ''' none; "" when the report has no range.
        ''' </summary>
        Public Function UpdateTimePeriods(ByVal dbConnection As DIConnection, ByVal dbQueries As DIQueries, ByVal userSelection As UserSelection) As String
            If String.IsNullOrEmpty(FromTimePeriod) Then Return String.Empty
            Dim oPeriods As DataRowCollection = dbConnection.ExecuteDataTable(dbQueries.Timeperiod.GetTimePeriod(FilterFieldType.None, String.Empty)).Rows
            Dim iFrom As Integer = -1, iTo As Integer = oPeriods.Count - 1
            For i As Integer = 0 To oPeriods.Count - 1
                If oPeriods(i)("TimePeriod").ToString() = FromTimePeriod Then iFrom = i
                If Not IsToMRD AndAlso Not String.IsNullOrEmpty(ToTimePeriod) AndAlso oPeriods(i)("TimePeriod").ToString() = ToTimePeriod Then iTo = i
            Next
            If iFrom < 0 Then Return "-1"
            Dim oNIds As New List(Of String)
            For i As Integer = iFrom To iTo
                oNIds.Add(oPeriods(i)("TimePeriod_NId").ToString())
            Next
            Return If(oNIds.Count = 0, "-1", String.Join(",", oNIds.ToArray()))
        End Function

        ''' <summary>
        ''' Takes the excluded periods out of the selection's periods (all the database's when it
        ''' names none): NIds and period names; "-1" when none is left (or none was: "-1"). With
        ''' MRD the selection's data keep each area's most recent period only.
        ''' </summary>
        Public Sub ExcludeTimePeriodsFromUserSelection(ByVal dbConnection As DIConnection, ByVal dbQueries As DIQueries, ByVal userSelection As UserSelection)
            userSelection.DataViewFilters.MostRecentData = MRD
            If String.IsNullOrEmpty(ExcludeTimePeriods) OrElse userSelection.TimePeriodNIds.Trim() = "-1" Then Exit Sub
            Dim oExcluded As New List(Of String)(ExcludeTimePeriods.Split(","c))
            Dim bSelected As Boolean = userSelection.TimePeriodNIds.Replace(",", String.Empty).Trim().Length > 0
            Dim oNIds As New List(Of String), oNames As New List(Of String)
            For Each oPeriod As DataRow In dbConnection.ExecuteDataTable(dbQueries.Timeperiod.GetTimePeriod(If(bSelected, FilterFieldType.NId, FilterFieldType.None), userSelection.TimePeriodNIds)).Rows
                If oExcluded.Contains(oPeriod("TimePeriod").ToString()) Then Continue For
                oNIds.Add(oPeriod("TimePeriod_NId").ToString())
                oNames.Add(oPeriod("TimePeriod").ToString())
            Next
            userSelection.TimePeriodNIds = If(oNIds.Count = 0, "-1", String.Join(",", oNIds.ToArray()))
            userSelection.TimePeriods = String.Join(Global.GaltaRio.Lib.DI_LibDAL.UserSelection.UserSelection.LIST_SEPARATOR, oNames.ToArray())
        End Sub

    End Class

    Public Class SourceSelection

        Public Property UseRecommendedSources As Boolean = True

    End Class

End Namespace
