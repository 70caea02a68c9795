Imports System.Collections.Specialized
Imports System.Globalization
Imports GaltaRio.Lib.DI_LibDAL.Queries
Imports SpreadsheetGear

Namespace GaltaRio.Lib.DI_LibBAL.UI.Calculates

    ''' <summary>
    ''' The six calculations. Each writes the summary sheet (the selected data per area and the
    ''' result, rounded to the decimals in its decimals cell) and the log sheet (the data used),
    ''' and keeps the data-entry rows of the result.
    ''' </summary>
    Partial Public Class Calculates

#Region "Percent"

        ''' <summary>Per area: 100 x (sum of the numerators) / (sum of the denominators), latest time period of each.</summary>
        Public Sub FillPercentSummaryLog(ByVal subgroupText As String)
            ' Numerator operands come from the first selection table and denominator operands from
            ' the second. Their data rows are fetched once together and then searched per area and
            ' key.
            Dim oNumerators As List(Of String) = OperandKeys(Step1SelectionDataTable)
            Dim oDenominators As List(Of String) = OperandKeys(Step2SelectionDataTable)
            Dim oRows As List(Of DataRow) = OperandRows(oNumerators.Concat(oDenominators))
            Dim oSummary As IWorksheet = Nothing, oLog As IWorksheet = Nothing
            Dim oBook As IWorkbook = OpenLog(oSummary, oLog)
            ' Numerators start at column 3 and are followed by their total, then the denominators
            ' and their total, then the result. With 2 numerators and 2 denominators: numerators
            ' 3-4, total 5, denominators 6-7, total 8, so iDenominator is 6 and iTarget is 9.
            Dim iDenominator As Integer = 3 + oNumerators.Count + 1
            Dim iTarget As Integer = iDenominator + oDenominators.Count + 1

            PutDecimals(oSummary, 7, 2)
            Put(oSummary, 8, 3, Caption("NUMERATOR"))
            Put(oSummary, 8, iDenominator, Caption("DENOMINATOR"))
            Put(oSummary, 8, iTarget, Caption("TARGET"))
            PutRow(oSummary, 11, 1, Caption("AREAID"), Caption("AREANAME"))
            PutOperandCaptions(oSummary, Step1SelectionDataTable, 3)
            PutOperandCaptions(oSummary, Step2SelectionDataTable, iDenominator)
            Put(oSummary, 10, iTarget, DESheetInformation.Indicator)
            Put(oSummary, 11, iTarget, DESheetInformation.Unit)
            PutLogCaptions(oLog, True)

            ' Area rows start at row 13 on the summary and row 11 on the log. The two counters
            ' advance separately because an area takes one summary row but several log rows.
            Dim iRow As Integer = 13, iLogRow As Integer = 11
            For Each oArea As KeyValuePair(Of String, String) In AreasOf(oRows)
                Dim oFirst As DataRow = Nothing
                PutRow(oSummary, iRow, 1, oArea.Key, oArea.Value)
                ' Both calls share iLogRow and oFirst by reference. The denominators' log rows
                ' continue below the numerators', and oFirst ends as the first data row found for
                ' the area, numerators first.
                Dim dNumerator As Double? = PutOperands(oSummary, oLog, oRows, oArea.Key, oNumerators, iRow, 3, Caption("NUMERATOR"), iLogRow, oFirst)
                Dim dDenominator As Double? = PutOperands(oSummary, oLog, oRows, oArea.Key, oDenominators, iRow, iDenominator, Caption("DENOMINATOR"), iLogRow, oFirst)
                Dim dPercent As Double? = Nothing
                ' A result needs both totals and a non-zero denominator; otherwise dPercent stays
                ' Nothing. Example: numerators 10 and 20 with denominators 80 and 40 give 100 x 30
                ' / 120 = 25.
                If dNumerator.HasValue AndAlso dDenominator.HasValue AndAlso dDenominator.Value <> 0 Then dPercent = 100 * dNumerator.Value / dDenominator.Value
                Dim oResult As DERow = AddDERow(oFirst, subgroupText)
                PutResult(oSummary, iRow, iTarget, oResult, dPercent)
                ' The area's result line follows its operand log rows, and adding 2 leaves one
                ' empty log row before the next area.
                PutRow(oLog, iLogRow, 1, oArea.Key, oArea.Value, Caption("PERCENT"), DESheetInformation.Indicator, subgroupText, oResult.TimePeriod, oResult.Value, DESheetInformation.Unit, oResult.Source)
                iRow += 1
                iLogRow += 2
            Next
            CloseLog(oBook, oSummary, oLog, "pnl1_4")
        End Sub

        ''' <summary>Indicator (row 10) and subgroup (row 11) of each operand from a column on, then the total caption.</summary>
        Private Sub PutOperandCaptions(ByVal sheet As IWorksheet, ByVal selection As DataTable, ByVal column As Integer)
            ' Operand i is captioned in column column + i, the column where PutOperands writes the
            ' value of key i. The captions line up only when the keys follow the selection's row
            ' order.
            For i As Integer = 0 To selection.Rows.Count - 1
                Put(sheet, 10, column + i, selection.Rows(i)("Indicator_Name"))
                Put(sheet, 11, column + i, selection.Rows(i)("Subgroup_Val"))
            Next
            ' The total caption goes in the column after the last operand, where PutOperands
            ' writes the total.
            Put(sheet, 11, column + selection.Rows.Count, Caption("TOTAL"))
        End Sub

        ''' <summary>
        ''' The latest value of each operand of an area from a column on, then their total (none
        ''' when no operand has data); each value used is logged.
        ''' </summary>
        Private Function PutOperands(ByVal summary As IWorksheet, ByVal log As IWorksheet, ByVal rows As List(Of DataRow), ByVal areaId As String, ByVal keys As List(Of String), ByVal row As Integer, ByVal column As Integer, ByVal element As String, ByRef logRow As Integer, ByRef first As DataRow) As Double?
            Dim dTotal As Double? = Nothing
            ' The index i fixes the column, so an operand the area lacks leaves its cell empty
            ' instead of shifting later values left.
            For i As Integer = 0 To keys.Count - 1
                Dim oData As DataRow = FirstRow(rows, areaId, keys(i))
                If oData Is Nothing Then Continue For
                Put(summary, row, column + i, Number(oData))
                ' If(dTotal, 0) starts the sum at zero on the first value found. When no key has
                ' data, the total stays Nothing, no total cell is written, and the caller gets no
                ' result for the area.
                dTotal = If(dTotal, 0) + Number(oData)
                ' first is set only while it is still Nothing, so across both calls it keeps the
                ' earliest row found. The area's data-entry row is built from it.
                If first Is Nothing Then first = oData
                ' Each used value gets its own log row tagged with element, and logRow advances so
                ' the caller continues below it.
                PutLogRow(log, logRow, oData, element)
                logRow += 1
            Next
            If dTotal.HasValue Then Put(summary, row, column + keys.Count, dTotal.Value)
            Return dTotal
        End Function

        ''' <summary>
        ''' The captions go on log row 9. withElement inserts the element column after area ID and
        ''' name, shifting the rest right by one to match PutLogRow called with an element.
        ''' </summary>
        Private Sub PutLogCaptions(ByVal log As IWorksheet, ByVal withElement As Boolean)
            Dim oCaptions As New List(Of Object) From {Caption("AREAID"), Caption("AREANAME")}
            If withElement Then oCaptions.Add(Caption("ELEMENT"))
            oCaptions.AddRange({Caption("INDICATOR"), Caption("SUBGROUP"), Caption("TIME"), Caption("DATAVALUE"), Caption("UNIT"), Caption("SOURCECOMMON")})
            PutRow(log, 9, 1, oCaptions.ToArray())
        End Sub

        Private Sub PutLogRow(ByVal log As IWorksheet, ByVal row As Integer, ByVal data As DataRow, Optional ByVal element As String = Nothing)
            Dim oValues As New List(Of Object) From {data("Area_ID"), data("Area_Name")}
            ' Without an element the column is left out, so the row has eight values and matches
            ' PutLogCaptions(log, False).
            If element IsNot Nothing Then oValues.Add(element)
            oValues.AddRange({data("Indicator_Name"), data("Subgroup_Val"), data("TimePeriod"), Number(data), data("Unit_Name"), data("IC_Name")})
            PutRow(log, row, 1, oValues.ToArray())
        End Sub

#End Region

#Region "100 minus"

        ''' <summary>For every value of the indicator (every subgroup and time period): 100 - value.</summary>
        Public Sub Fill100MinusSummaryLog()
            ' Every data row of the selected operands gives its own result; nothing is grouped by
            ' area or time period.
            Dim oRows As List(Of DataRow) = OperandRows(OperandKeys(Step1SelectionDataTable))
            Dim oSummary As IWorksheet = Nothing, oLog As IWorksheet = Nothing
            Dim oBook As IWorkbook = OpenLog(oSummary, oLog)
            Dim oSubgroups As New List(Of String)

            PutDecimals(oSummary, 7, 2)
            ' Summary columns are: 1 area ID, 2 name, 3 value (captioned with the first selected
            ' indicator's name), 4 result, 5 subgroup, 6 time, 7 unit, 8 source. The loop's two
            ' PutRow calls fill columns 1-3 and 5-8, and PutResult fills column 4.
            PutRow(oSummary, 9, 1, Caption("AREAID"), Caption("AREANAME"), Step1SelectionDataTable.Rows(0)("Indicator_Name"), Caption("HUNDREDMINUS"), Caption("SUBGROUP"), Caption("TIME"), Caption("UNIT"), Caption("SOURCECOMMON"))
            PutLogCaptions(oLog, False)
            ' The log has no element column, so its standard captions end at column 8 and the
            ' computed value becomes column 9.
            Put(oLog, 9, 9, Caption("HUNDREDMINUS"))
            ' Summary and log share one row counter from row 11, so each data row has the same row
            ' number in both sheets.
            Dim iRow As Integer = 11
            For Each oData As DataRow In oRows
                PutRow(oSummary, iRow, 1, oData("Area_ID"), oData("Area_Name"), Number(oData))
                PutRow(oSummary, iRow, 5, oData("Subgroup_Val"), oData("TimePeriod"), oData("Unit_Name"), oData("IC_Name"))
                Dim oResult As DERow = AddDERow(oData, oData("Subgroup_Val").ToString())
                ' Example: a value of 35 gives 65.
                PutResult(oSummary, iRow, 4, oResult, 100 - Number(oData))
                PutLogRow(oLog, iRow, oData)
                Put(oLog, iRow, 9, oResult.Value)
                ' Each distinct subgroup NId is kept once, in order of first appearance, for
                ' SetSubgroups after the loop.
                If Not oSubgroups.Contains(oData("Subgroup_Val_NId").ToString()) Then oSubgroups.Add(oData("Subgroup_Val_NId").ToString())
                iRow += 1
            Next
            SetSubgroups(oSubgroups)
            CloseLog(oBook, oSummary, oLog, "pnl2_3")
        End Sub

#End Region

#Region "Composite index"

        ''' <summary>
        ''' Per area: each indicator scaled to 0..1 between its lowest and highest value (reversed
        ''' when high is not good; a missing value counts as the indicator's mean), the weighted mean
        ''' of these is the score, and the scores are scaled between minimum and maximum.
        ''' </summary>
        Public Sub FillCompositeIndexSummaryLog(ByVal weights As DataTable, ByVal minimum As Decimal, ByVal maximum As Decimal, ByVal showSubgroup As Boolean, ByVal subgroupText As String)
            ' There is one key per selected indicator, and the i-th key is paired by position with
            ' the i-th row of weights.
            Dim oKeys As List(Of String) = OperandKeys(Step1SelectionDataTable)
            Dim oRows As List(Of DataRow) = OperandRows(oKeys)
            Dim oAreas As List(Of KeyValuePair(Of String, String)) = AreasOf(oRows)
            Dim iCount As Integer = oKeys.Count
            ' dValues and bMissing are indexed (area, indicator). dScores accumulates each area's
            ' weighted indices, and oFirst keeps each area's first data row for its data-entry
            ' row.
            Dim dValues(oAreas.Count - 1, iCount - 1) As Double
            Dim bMissing(oAreas.Count - 1, iCount - 1) As Boolean
            Dim oFirst(oAreas.Count - 1) As DataRow
            Dim dScores(oAreas.Count - 1) As Double
            Dim dWeightTotal As Double = 0
            Dim oSummary As IWorksheet = Nothing, oLog As IWorksheet = Nothing
            Dim oBook As IWorkbook = OpenLog(oSummary, oLog)

            PutRow(oSummary, 7, 1, Caption("SCALE_MIN"), CDbl(minimum))
            PutRow(oSummary, 8, 1, Caption("SCALE_MAX"), CDbl(maximum))
            PutDecimals(oSummary, 7, 5)
            Put(oSummary, 10, 1, Caption("PERCENT_WEIGHT"))
            Put(oSummary, 11, 1, Caption("HIGHISGOOD"))
            Put(oSummary, 14, 1, "Area Name")
            ' Indicator i takes two columns: value at 2 + 2i and index at 3 + 2i. The score,
            ' composite index and area ID follow the last index column. With 3 indicators those
            ' are columns 8, 9 and 10.
            PutRow(oSummary, 14, 2 * iCount + 2, "Score", "Composite Index", "Area Id")
            PutLogCaptions(oLog, False)

            For i As Integer = 0 To iCount - 1
                Dim iColumn As Integer = 2 + 2 * i
                ' A missing weight counts as 0, so the indicator still shows but adds nothing to
                ' the scores. A missing HighIsGood counts as False.
                Dim dWeight As Double = If(IsDBNull(weights.Rows(i)("Weight")), 0, CDbl(weights.Rows(i)("Weight")))
                Dim bHighIsGood As Boolean = Not IsDBNull(weights.Rows(i)("HighIsGood")) AndAlso CBool(weights.Rows(i)("HighIsGood"))
                dWeightTotal += dWeight
                PutRow(oSummary, 10, iColumn, dWeight)
                Put(oSummary, 11, iColumn, bHighIsGood)
                PutRow(oSummary, 14, iColumn, weights.Rows(i)("Indicator"), Caption("INDEX"))

                ' The values, a missing one taken as the mean of the others.
                Dim dSum As Double = 0, iFound As Integer = 0
                For a As Integer = 0 To oAreas.Count - 1
                    Dim oData As DataRow = FirstRow(oRows, oAreas(a).Key, oKeys(i))
                    ' Recorded per cell so the next pass knows which values to replace by the mean
                    ' and which cells to grey out.
                    bMissing(a, i) = oData Is Nothing
                    If oData Is Nothing Then Continue For
                    dValues(a, i) = Number(oData)
                    dSum += dValues(a, i)
                    iFound += 1
                    If oFirst(a) Is Nothing Then oFirst(a) = oData
                Next
                Dim dMin As Double = Double.MaxValue, dMax As Double = Double.MinValue
                For a As Integer = 0 To oAreas.Count - 1
                    ' The mean covers only the areas that have the indicator (dSum / iFound). The
                    ' lowest and highest values are taken after the filling.
                    If bMissing(a, i) Then dValues(a, i) = dSum / iFound
                    dMin = Math.Min(dMin, dValues(a, i))
                    dMax = Math.Max(dMax, dValues(a, i))
                Next
                For a As Integer = 0 To oAreas.Count - 1
                    Dim dIndex As Double = 1
                    ' When high is good the index is (value - min) / (max - min); otherwise (value
                    ' - max) / (min - max), the reverse. With min 10, max 50 and value 20 that is
                    ' 0.25, or 0.75 reversed. When all areas have the same value, each gets 1.
                    If dMax <> dMin Then dIndex = If(bHighIsGood, (dValues(a, i) - dMin) / (dMax - dMin), (dValues(a, i) - dMax) / (dMin - dMax))
                    dScores(a) += dIndex * dWeight
                    PutRow(oSummary, 16 + a, iColumn, dValues(a, i), dIndex)
                    If bMissing(a, i) Then
                        ' SpreadsheetGear's Cells is zero-based, so this is row 16 + a, column
                        ' iColumn counted from 1, the value cell if Put counts from 1. A filled-in
                        ' mean shows bold and grey.
                        oSummary.Cells(15 + a, iColumn - 1).Font.Bold = True
                        oSummary.Cells(15 + a, iColumn - 1).Font.Color = Color.Gray
                    End If
                Next
            Next

            Dim dMinScore As Double = Double.MaxValue, dMaxScore As Double = Double.MinValue
            For a As Integer = 0 To oAreas.Count - 1
                ' Dividing by the total weight turns the weighted sum into a weighted mean.
                ' Weights 2 and 1 with indices 1 and 0.4 give (2 + 0.4) / 3 = 0.8.
                dScores(a) /= dWeightTotal
                dMinScore = Math.Min(dMinScore, dScores(a))
                dMaxScore = Math.Max(dMaxScore, dScores(a))
            Next
            Dim iLogRow As Integer = 11
            For a As Integer = 0 To oAreas.Count - 1
                Dim dComposite As Double = CDbl(maximum)
                ' Scores are rescaled linearly from the lowest and highest score to minimum and
                ' maximum. With minimum 0, maximum 100 and scores 0.2, 0.5, 0.8, the middle area
                ' gets 0.3 / 0.6 x 100 = 50. When all scores are equal, every area gets maximum.
                If dMaxScore <> dMinScore Then dComposite = CDbl(minimum) + (dScores(a) - dMinScore) / (dMaxScore - dMinScore) * CDbl(maximum - minimum)
                Put(oSummary, 16 + a, 1, oAreas(a).Value)
                Put(oSummary, 16 + a, 2 * iCount + 2, dScores(a))
                PutResult(oSummary, 16 + a, 2 * iCount + 3, AddDERow(oFirst(a), subgroupText), dComposite)
                Put(oSummary, 16 + a, 2 * iCount + 4, oAreas(a).Key)
                ' Per area only the values that exist are logged, not the filled-in means. The
                ' increment after this loop leaves a blank row between areas.
                For Each sKey As String In oKeys
                    Dim oData As DataRow = FirstRow(oRows, oAreas(a).Key, sKey)
                    If oData Is Nothing Then Continue For
                    PutLogRow(oLog, iLogRow, oData)
                    iLogRow += 1
                Next
                iLogRow += 1
            Next
            CloseLog(oBook, oSummary, oLog, "pnl3_4")
        End Sub

#End Region

#Region "Subtotal"

        ''' <summary>
        ''' The values of the deepest area level summed up the area tree, per subgroup: an area's
        ''' own value replaces the sum of its children. Every area of a checked level gives a row.
        ''' </summary>
        Public Sub FillSubtotalSummaryLog(ByVal userPreference As Global.GaltaRio.Lib.DI_LibBAL.UI.UserPreference.UserPreference, ByVal lastAreaLevel As Integer, ByVal areaLevels As DataTable)
            ' Only the first selected indicator is subtotalled. Its rows for all areas, subgroups
            ' and time periods feed every sum.
            Dim sIndicator As String = Step1SelectionDataTable.Rows(0)("Indicator_NId").ToString()
            Dim oRows As List(Of DataRow) = OperandRows({sIndicator})
            Dim oSubgroupNIds As New List(Of String)
            Dim oSubgroupNames As New List(Of String)
            Dim dvSubgroups As DataView = DBConnection.ExecuteDataTable(DBQueries.Calculates.Indicator_Subgroup_Selected(True, userPreference.UserSelection, userPreference.Database.SelectedConnectionDetail.ServerType)).DefaultView
            For Each oSubgroup As DataRowView In dvSubgroups
                ' oSubgroupNIds and oSubgroupNames are parallel lists: index j of each is the same
                ' subgroup, and j fixes summary column 3 + j.
                If oSubgroup("Indicator_NId").ToString() = sIndicator AndAlso Not oSubgroupNIds.Contains(oSubgroup("Subgroup_Val_NId").ToString()) Then
                    oSubgroupNIds.Add(oSubgroup("Subgroup_Val_NId").ToString())
                    oSubgroupNames.Add(oSubgroup("Subgroup_Val").ToString())
                End If
            Next
            ' Every area in the database, keyed by NId, used to walk from an area to its parent's
            ' row.
            Dim oAreaRows As New Dictionary(Of String, DataRow)
            For Each oArea As DataRow In DBConnection.ExecuteDataTable(DBQueries.Area.GetArea(FilterFieldType.None, "")).Rows
                oAreaRows(oArea("Area_NId").ToString()) = oArea
            Next

            ' The deepest level's values added to their parents (all time periods), then the
            ' parents' own values in their place.
            Dim sTimePeriod As String = String.Empty, sSource As String = String.Empty
            Dim oTotals As New Dictionary(Of String, Dictionary(Of String, Double))
            Dim oCurrent As New List(Of String)
            ' Rows are visited in descending string order of time period. After the loop,
            ' sTimePeriod and sSource hold the last row visited: the lowest time period string
            ' among deepest-level rows.
            For Each oData As DataRow In oRows.OrderByDescending(Function(r) r("TimePeriod").ToString())
                If CInt(oData("Area_Level")) <> lastAreaLevel Then Continue For
                Dim sParent As String = oAreaRows(oData("Area_NId").ToString())("Area_Parent_NId").ToString()
                ' Each deepest-level value is added to its parent's total, not its own. CInt
                ' rounds first, with halves going to the even neighbour, so 2.5 adds 2 and 3.5
                ' adds 4.
                AddTotal(oTotals, oCurrent, sParent, oSubgroupNIds)(oData("Subgroup_Val_NId").ToString()) += CInt(Number(oData))
                sTimePeriod = oData("TimePeriod").ToString()
                sSource = oData("IC_Name").ToString()
            Next
            ' A parent with its own value in a subgroup keeps that value instead of the children's
            ' sum. Parents with data but no children also join oCurrent here.
            ReplaceByData(oRows, lastAreaLevel - 1, oTotals, oCurrent, oSubgroupNIds)

            Dim oSummary As IWorksheet = Nothing, oLog As IWorksheet = Nothing
            Dim oBook As IWorkbook = OpenLog(oSummary, oLog)
            Put(oSummary, 9, 3, DESheetInformation.Indicator)
            oSummary.Cells(8, 2).Font.Bold = True
            PutRow(oSummary, 10, 1, Caption("AREAID"), Caption("AREANAME"))
            PutRow(oSummary, 10, 3, oSubgroupNames.ToArray())
            Dim iRow As Integer = 12
            ' Walks from the level above the deepest up to level 1. oCurrent holds the areas of
            ' the level being written.
            For iLevel As Integer = lastAreaLevel - 1 To 1 Step -1
                ' A level gives summary rows only when areaLevels has a checked row for it;
                ' unchecked levels are still summed and passed upward.
                Dim bChecked As Boolean = areaLevels.Select("Area_Level = '" & iLevel & "' AND Checked = True").Length > 0
                Dim oParents As New List(Of String)
                For Each sArea As String In oCurrent
                    ' Skips NIds that have no area row, such as a parent NId that names no area.
                    If Not oAreaRows.ContainsKey(sArea) Then Continue For
                    Dim oArea As DataRow = oAreaRows(sArea)
                    ' Getting the parent's totals also adds the parent to oParents, which becomes
                    ' oCurrent for the next higher level.
                    Dim oParentTotals As Dictionary(Of String, Double) = AddTotal(oTotals, oParents, oArea("Area_Parent_NId").ToString(), oSubgroupNIds)
                    If bChecked Then PutRow(oSummary, iRow, 1, oArea("Area_ID"), oArea("Area_Name"))
                    For j As Integer = 0 To oSubgroupNIds.Count - 1
                        Dim dTotal As Double = oTotals(sArea)(oSubgroupNIds(j))
                        ' The child's total goes to the parent whether or not this level is shown,
                        ' so a checked level above an unchecked one still gets full sums.
                        oParentTotals(oSubgroupNIds(j)) += dTotal
                        If Not bChecked Then Continue For
                        ' The data-entry row is built directly because a total has no single data
                        ' row. All totals share the time period and source taken from the deepest
                        ' level.
                        Dim oResult As New DERow With {.TimePeriod = sTimePeriod, .AreaId = oArea("Area_ID").ToString(), .AreaName = oArea("Area_Name").ToString(), .Value = dTotal, .Written = dTotal, .Subgroup = oSubgroupNames(j), .Source = sSource, .SummaryRow = iRow, .SummaryColumn = 3 + j}
                        moDERows.Add(oResult)
                        Put(oSummary, iRow, 3 + j, dTotal)
                    Next
                    If bChecked Then iRow += 1
                Next
                ' Once all children of the next level are added, that level's stored values
                ' overwrite the sums, as for the first level above.
                ReplaceByData(oRows, iLevel - 1, oTotals, oParents, oSubgroupNIds)
                oCurrent = oParents
            Next

            PutLogCaptions(oLog, False)
            Dim iLogRow As Integer = 11
            ' The log lists every row of the indicator at all levels, one per row from row 11.
            For Each oData As DataRow In oRows
                PutLogRow(oLog, iLogRow, oData)
                iLogRow += 1
            Next
            SetSubgroups(oSubgroupNIds)
            CloseLog(oBook, oSummary, oLog, "pnl4_3")
        End Sub

        ''' <summary>The totals of an area, added with zeros (and to the list of areas) when new.</summary>
        Private Shared Function AddTotal(ByVal totals As Dictionary(Of String, Dictionary(Of String, Double)), ByVal areas As List(Of String), ByVal area As String, ByVal subgroups As List(Of String)) As Dictionary(Of String, Double)
            ' A new area gets 0 for every subgroup and is appended to areas. A known area is
            ' appended only if this list lacks it, so each list holds an area once.
            If Not totals.ContainsKey(area) Then
                totals(area) = subgroups.ToDictionary(Function(s) s, Function(s) 0.0)
                areas.Add(area)
            ElseIf Not areas.Contains(area) Then
                areas.Add(area)
            End If
            ' The inner dictionary itself is returned, so callers add to or set its entries in
            ' place.
            Return totals(area)
        End Function

        ''' <summary>The values stored for areas of a level replace their totals.</summary>
        Private Shared Sub ReplaceByData(ByVal rows As List(Of DataRow), ByVal level As Integer, ByVal totals As Dictionary(Of String, Dictionary(Of String, Double)), ByVal areas As List(Of String), ByVal subgroups As List(Of String))
            ' Each assignment overwrites the previous one in descending time-period order. The
            ' value kept per area and subgroup is the one with the lowest time period string,
            ' rounded by CInt.
            For Each oData As DataRow In rows.OrderByDescending(Function(r) r("TimePeriod").ToString())
                If CInt(oData("Area_Level")) <> level Then Continue For
                AddTotal(totals, areas, oData("Area_NId").ToString(), subgroups)(oData("Subgroup_Val_NId").ToString()) = CInt(Number(oData))
            Next
        End Sub

#End Region

#Region "Transform unit"

        ''' <summary>Every value of the indicator times the conversion factor of its unit.</summary>
        Public Sub FillTransformUnitSummaryLog(ByVal targetUnit As String, ByVal conversion As DataTable)
            ' Sorted by area ID, then unit name, so each area's values in different units sit
            ' together.
            Dim oRows As List(Of DataRow) = OperandRows(OperandKeys(Step1SelectionDataTable)).OrderBy(Function(r) r("Area_ID").ToString()).ThenBy(Function(r) r("Unit_Name").ToString()).ToList()
            Dim oFactors As New Dictionary(Of String, Double)
            For Each oFactor As DataRow In conversion.Rows
                ' A missing factor is taken as 0, so those values convert to 0.
                oFactors(oFactor("Unit_NId").ToString()) = If(IsDBNull(oFactor("Factor")), 0, CDbl(oFactor("Factor")))
            Next
            Dim oSummary As IWorksheet = Nothing, oLog As IWorksheet = Nothing
            Dim oBook As IWorkbook = OpenLog(oSummary, oLog)
            Dim oSubgroups As New List(Of String)

            PutDecimals(oSummary, 7, 2)
            Put(oSummary, 8, 3, Step1SelectionDataTable.Rows(0)("Indicator_Name"))
            oSummary.Cells(7, 2).Font.Bold = True
            ' Summary columns are: 1 area ID, 2 name, 3 unit, 4 value, 5 factor, 6 result
            ' captioned with the target unit, 7 subgroup, 8 time, 9 source. Example: 2.5 with
            ' factor 1000 gives 2500.
            PutRow(oSummary, 9, 1, Caption("AREAID"), Caption("AREANAME"), Caption("UNIT"), Caption("DATAVALUE"), Caption("CONVERSION_FACTOR"), targetUnit, Caption("SUBGROUP"), Caption("TIME"), Caption("SOURCECOMMON"))
            PutLogCaptions(oLog, False)
            Dim iRow As Integer = 11
            For Each oData As DataRow In oRows
                ' Every unit in the data needs a row in conversion; the dictionary indexer throws
                ' KeyNotFoundException for an unknown unit NId.
                Dim dFactor As Double = oFactors(oData("Unit_NId").ToString())
                PutRow(oSummary, iRow, 1, oData("Area_ID"), oData("Area_Name"), oData("Unit_Name"), Number(oData), dFactor)
                PutRow(oSummary, iRow, 7, oData("Subgroup_Val"), oData("TimePeriod"), oData("IC_Name"))
                PutResult(oSummary, iRow, 6, AddDERow(oData, oData("Subgroup_Val").ToString()), Number(oData) * dFactor)
                PutLogRow(oLog, iRow, oData)
                If Not oSubgroups.Contains(oData("Subgroup_Val_NId").ToString()) Then oSubgroups.Add(oData("Subgroup_Val_NId").ToString())
                iRow += 1
            Next
            SetSubgroups(oSubgroups)
            CloseLog(oBook, oSummary, oLog, "pnl5_4")
        End Sub

#End Region

#Region "User defined formula"

        ''' <summary>
        ''' Per area: the formula with each letter standing for the latest value of its operand
        ''' (0 when the area has none); a formula that cannot be computed (a division by zero)
        ''' gives no value.
        ''' </summary>
        Public Sub FillUserDefinedFormulaSummaryLog(ByVal fullFormula As String, ByVal formula As String, ByVal showSubgroup As Boolean, ByVal subgroupText As String, ByVal operandIndexes As ArrayList, ByVal identifierChars As StringCollection)
            Dim oKeys As New List(Of String)
            Dim oLetters As New List(Of Char)
            ' The k-th selected NId pairs with selection row operandIndexes(k). The first
            ' character of that row's label is the letter standing for it in the formula.
            For k As Integer = 0 To SelectedNids.Count - 1
                Dim oOperand As DataRow = Step1SelectionDataTable.Rows(CInt(operandIndexes(k)))
                ' Without subgroups only the part before the first underscore is kept, so "12_5"
                ' gives the key "12".
                oKeys.Add(If(showSubgroup, SelectedNids(k).ToString(), SelectedNids(k).ToString().Split("_"c)(0)))
                oLetters.Add(oOperand("Label").ToString()(0))
            Next
            Dim oRows As List(Of DataRow) = OperandRows(oKeys)
            Dim oSummary As IWorksheet = Nothing, oLog As IWorksheet = Nothing
            Dim oBook As IWorkbook = OpenLog(oSummary, oLog)

            PutDecimals(oSummary, 7, 2)
            PutRow(oSummary, 10, 1, Caption("AREAID"), Caption("AREANAME"))
            For k As Integer = 0 To oKeys.Count - 1
                Dim oOperand As DataRow = Step1SelectionDataTable.Rows(CInt(operandIndexes(k)))
                Put(oSummary, 9, 3 + k, oOperand("Indicator_Name"))
                Put(oSummary, 10, 3 + k, oOperand("Subgroup_Val"))
            Next
            Put(oSummary, 10, 3 + oKeys.Count, fullFormula)
            PutLogCaptions(oLog, False)

            ' Summary rows (from 12) and log rows (from 11) advance separately. Each area's log
            ' rows are followed by one empty row.
            Dim iRow As Integer = 12, iLogRow As Integer = 11
            For Each oArea As KeyValuePair(Of String, String) In AreasOf(oRows)
                Dim oValues As New Dictionary(Of Char, Double)
                Dim oFirst As DataRow = Nothing
                PutRow(oSummary, iRow, 1, oArea.Key, oArea.Value)
                For k As Integer = 0 To oKeys.Count - 1
                    Dim oData As DataRow = FirstRow(oRows, oArea.Key, oKeys(k))
                    ' Every letter gets a value before the lookup, 0 when the area lacks the
                    ' operand, so Evaluate finds all letters. Such an operand shows no cell and no
                    ' log row.
                    oValues(oLetters(k)) = 0
                    If oData Is Nothing Then Continue For
                    oValues(oLetters(k)) = Number(oData)
                    Put(oSummary, iRow, 3 + k, Number(oData))
                    If oFirst Is Nothing Then oFirst = oData
                    PutLogRow(oLog, iLogRow, oData)
                    iLogRow += 1
                Next
                ' Evaluate returns Nothing for a formula it cannot compute, and that Nothing is
                ' passed to PutResult as the area's value.
                PutResult(oSummary, iRow, 3 + oKeys.Count, AddDERow(oFirst, subgroupText), Evaluate(formula, oValues))
                iRow += 1
                iLogRow += 1
            Next
            CloseLog(oBook, oSummary, oLog, "pnl6_3")
        End Sub

        ''' <summary>
        ''' The value of a formula of + - * / ( ), numbers (in the current culture) and the
        ''' operands' letters; Nothing when it cannot be computed.
        ''' </summary>
        Friend Shared Function Evaluate(ByVal formula As String, ByVal values As Dictionary(Of Char, Double)) As Double?
            ' Spaces are removed, then the Read functions parse by recursive descent, sharing
            ' position by reference. ReadSum handles + and -, ReadProduct handles * and / at
            ' higher precedence, and ReadFactor reads a sign, parentheses, letter or number.
            ' "A+B*2" with A = 1 and B = 3 gives 7.
            Dim sText As String = formula.Replace(" ", "")
            Dim iPosition As Integer = 0
            Try
                Dim dResult As Double = ReadSum(sText, iPosition, values)
                ' Unread text means the formula did not parse as a whole; for example "AB" stops
                ' after A. NaN and infinite results also give Nothing.
                If iPosition < sText.Length OrElse Double.IsNaN(dResult) OrElse Double.IsInfinity(dResult) Then Return Nothing
                Return dResult
            Catch ex As Exception When TypeOf ex Is FormatException OrElse TypeOf ex Is DivideByZeroException OrElse TypeOf ex Is KeyNotFoundException OrElse TypeOf ex Is IndexOutOfRangeException
                Return Nothing
            End Try
        End Function

        Private Shared Function ReadSum(ByVal text As String, ByRef position As Integer, ByVal values As Dictionary(Of Char, Double)) As Double
            Dim dValue As Double = ReadProduct(text, position, values)
            ' Terms are combined left to right, so "8-3-2" is (8 - 3) - 2 = 3.
            Do While position < text.Length AndAlso (text(position) = "+"c OrElse text(position) = "-"c)
                position += 1
                If text(position - 1) = "+"c Then dValue += ReadProduct(text, position, values) Else dValue -= ReadProduct(text, position, values)
            Loop
            Return dValue
        End Function

        Private Shared Function ReadProduct(ByVal text As String, ByRef position As Integer, ByVal values As Dictionary(Of Char, Double)) As Double
            Dim dValue As Double = ReadFactor(text, position, values)
            Do While position < text.Length AndAlso (text(position) = "*"c OrElse text(position) = "/"c)
                position += 1
                If text(position - 1) = "*"c Then
                    dValue *= ReadFactor(text, position, values)
                Else
                    Dim dDivisor As Double = ReadFactor(text, position, values)
                    ' Double division by zero gives infinity or NaN without an exception. The
                    ' explicit throw makes "A/0" yield Nothing through Evaluate's catch.
                    If dDivisor = 0 Then Throw New DivideByZeroException()
                    dValue /= dDivisor
                End If
            Loop
            Return dValue
        End Function

        Private Shared Function ReadFactor(ByVal text As String, ByRef position As Integer, ByVal values As Dictionary(Of Char, Double)) As Double
            ' At the end of the text this indexing throws IndexOutOfRangeException, which Evaluate
            ' catches.
            Dim chFirst As Char = text(position)
            If chFirst = "-"c Then
                position += 1
                ' A leading minus negates the next factor and can repeat, so "--A" is A and "-A*B"
                ' is (-A) * B.
                Return -ReadFactor(text, position, values)
            ElseIf chFirst = "("c Then
                position += 1
                Dim dValue As Double = ReadSum(text, position, values)
                ' The character after the inner sum must be ")". "(A]" throws FormatException, and
                ' "(A" reads past the end.
                If text(position) <> ")"c Then Throw New FormatException()
                position += 1
                Return dValue
            ElseIf values.ContainsKey(chFirst) Then
                position += 1
                Return values(chFirst)
            End If
            Dim iStart As Integer = position
            Dim sSeparator As String = CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator
            ' Digits and the characters of the current culture's decimal separator are taken, so
            ' "1.5" reads as one number only where "." is that separator.
            Do While position < text.Length AndAlso (Char.IsDigit(text(position)) OrElse sSeparator.IndexOf(text(position)) >= 0)
                position += 1
            Loop
            ' AllowDecimalPoint permits no sign, thousands separator or exponent. Empty text, such
            ' as from an unknown letter, throws FormatException, and Evaluate then returns
            ' Nothing.
            Return Double.Parse(text.Substring(iStart, position - iStart), NumberStyles.AllowDecimalPoint, CultureInfo.CurrentCulture)
        End Function

#End Region

    End Class

End Namespace
