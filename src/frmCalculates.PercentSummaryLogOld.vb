' Builds an Excel percentage report for a form that embeds Excel. It opens a working copy of a log
' workbook, then fills the first sheet with a per-area grid of the selected numerator and
' denominator values and fills the second sheet with a row-by-row log of every value used. The
' data comes from the shared DataView mdvPresentationData, whose RowFilter and Sort are changed in
' place as the work proceeds. Percentages are computed twice: in code for the log sheet, and as
' live Excel formulas (totals and target) on the summary sheet. The method also fills msDataArray
' with one row per area.
Imports GaltaRio.Lib.DI_LibBAL.Utility
Imports System.Data.OleDb
Imports System.IO
Imports GaltaRio.Lib.DI_LibBAL
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Excel
Imports GaltaRio.Lib.DI_LibDAL
Imports GaltaRio.Lib.DI_LibBAL.UI.ExcelInterop
Imports GaltaRio.Lib.DI_LibSDMX
Partial Public Class frmCalculates
    Inherits UC.DI_UCRTLControl.RTLForm

#Region "Present SummaryLog"

    Private Sub FillPercentSummaryLog_Old()
        Dim lnSelectedCount As Integer, lnSheetcount As Integer
        Dim loAppWkBooks As Object, loLogWorkSheet As Object
        Dim moLWorkSheets As Object, loAppWkBSheets As Object
        Dim lnRowCount As Integer, lnEndRow As Integer, lnColCount As Integer
        Dim lsArray(,) As Object
        Dim lrs As DataView
        Dim lnSelectedStartRow As Integer, lnSelectRowCount As Integer
        Dim dblNumeratorValues As Single, dblDenominatorvalues As Single
        ' blnONce records whether the current area's Area ID/Name (log sheet) and its msDataArray
        ' row have been written yet. It is reset after each area, so only the first matched value
        ' of an area fills them.
        Dim x As Integer, blnONce As Boolean
        Dim loReferenceRange As Object, loTempRange As Object
        Try

            Me.Cursor = Cursors.WaitCursor
            lnSelectedCount = lv1_1_Selected.Items.Count
            lnSheetcount = 0

            SetLocalProgressbar(moStatusBar.progressBar, 1, 100)

            'Open LogFile if it's exist.
            If System.IO.File.Exists(msLogFile) Then
                ' The template is copied over the temp path, and only the copy is opened and
                ' saved, so msLogFile itself is never modified. If msLogFile is missing, the
                ' existing file at msTempLogFile is opened as is.
                File.Copy(msLogFile, msTempLogFile, True)
            End If
            goExcel.ExcelApp.Workbooks.Open(msTempLogFile)
            loAppWkBooks = goExcel.ExcelApp.ActiveWorkbook
            loAppWkBSheets = loAppWkBooks.Sheets(1) 'Comment
            moLWorkSheets = loAppWkBooks.Sheets(2) 'Log

            'Rename the Sheets.
            loAppWkBSheets.Name = msLangugeString.SUMMARY
            ' The sheets are localised by position: Sheets(1) becomes the summary grid and
            ' Sheets(2) becomes the log.
            moLWorkSheets.name = msLangugeString.LOG
            moStatusBar.progressBar.Value = 10

            ReDim lsArray(0, 8)
            loLogWorkSheet = loAppWkBSheets
            ' Summary layout: title in A1, module/date/file name in rows 3 to 5, decimal places in
            ' B7 (the percent formula refers to it), group labels in row 8, indicator names in row
            ' 10, subgroup names and Area ID/Name headings in row 11, and one row per area from
            ' row 13.
            loLogWorkSheet.Cells(1, 1).Value = msLangugeString.VAR_WIZARD_NAME
            loLogWorkSheet.Cells(3, 1).Value = msLangugeString.sMODULE
            loLogWorkSheet.Cells(3, 2).Value = msLangugeString.VAR_WIZARD_NAME
            loLogWorkSheet.Cells(4, 1).Value = msLangugeString.DATE_TIME
            loLogWorkSheet.Cells(4, 2).Value = msTimeStamp
            loLogWorkSheet.Cells(5, 1).Value = msLangugeString.LOG_FILE_NAME
            loLogWorkSheet.Cells(5, 2).Value = "Log_Percent (" & msTimeStamp & ").xls"
            loLogWorkSheet.Cells(7, 1).Value = msLangugeString.DECIMALPLACES
            loLogWorkSheet.Cells(7, 2).Value = nud1_3_Decimals.Value
            loLogWorkSheet.Cells(8, 3).Value = msLangugeString.NUMERATOR
            ' Columns run numerators, numerator total, denominators, denominator total, target.
            ' With 2 numerators and 1 denominator that is C,D, then E, then F, then G, then H.
            loLogWorkSheet.Cells(8, 3 + lv1_1_Selected.Items.Count + 1).Value = msLangugeString.DENOMINATOR
            loLogWorkSheet.Cells(8, 3 + lv1_1_Selected.Items.Count + 1 + lv1_2_Selected.Items.Count + 1).Value = msLangugeString.TARGET
            loLogWorkSheet.Cells(11, 1).Value = msLangugeString.AREAID
            loLogWorkSheet.Cells(11, 2).Value = msLangugeString.AREANAME
            moStatusBar.progressBar.Value = 25

            Dim larrNumeratorIndicatorIDs As New ArrayList
            Dim larrNumeratorSubgroupIDs As New ArrayList

            Dim larr() As String

            For x = 0 To lv1_1_Selected.Items.Count - 1
                loLogWorkSheet.Cells(10, 3 + x).Value = lv1_1_Selected.Items(x).SubItems(0).Text
                loLogWorkSheet.Cells(11, 3 + x).Value = lv1_1_Selected.Items(x).SubItems(1).Text
                ' Each list item's Tag holds "indicatorNId_subgroupNId", so "12_4" gives indicator
                ' 12 and subgroup 4.
                larr = lv1_1_Selected.Items(x).Tag.ToString.Split("_"c)
                larrNumeratorIndicatorIDs.Add(larr(0))
                larrNumeratorSubgroupIDs.Add(larr(1))
            Next
            ' After the For loop x equals the item count, so this writes the Total heading in the
            ' column right after the last numerator.
            loLogWorkSheet.Cells(11, 3 + x).Value = msLangugeString.TOTAL

            For x = 0 To lv1_2_Selected.Items.Count - 1
                loLogWorkSheet.Cells(10, 3 + lv1_1_Selected.Items.Count + 1 + x).Value = lv1_2_Selected.Items(x).SubItems(0).Text
                loLogWorkSheet.Cells(11, 3 + lv1_1_Selected.Items.Count + 1 + x).Value = lv1_2_Selected.Items(x).SubItems(1).Text
                larr = lv1_2_Selected.Items(x).Tag.ToString.Split("_"c)
                ' Denominator IDs are added only if not already present, so the IN lists built
                ' below stay free of repeats contributed by the denominators.
                If larrNumeratorIndicatorIDs.Contains(larr(0)) = False Then larrNumeratorIndicatorIDs.Add(larr(0))
                If larrNumeratorSubgroupIDs.Contains(larr(1)) = False Then larrNumeratorSubgroupIDs.Add(larr(1))
            Next
            loLogWorkSheet.Cells(11, 3 + lv1_1_Selected.Items.Count + 1 + x).Value = msLangugeString.TOTAL
            x += 1
            ' x is advanced past the denominator total column, so the target column shows the
            ' sheet-info indicator and unit.
            loLogWorkSheet.Cells(10, 3 + lv1_1_Selected.Items.Count + 1 + x).Value = moDESheetInfo.Indicator
            loLogWorkSheet.Cells(11, 3 + lv1_1_Selected.Items.Count + 1 + x).Value = moDESheetInfo.Unit

            'Get only for selected data.
            lrs = mdvPresentationData


            ' Indicators and subgroups are filtered independently, e.g. "Indicator_NId IN (12,15)
            ' AND Subgroup_Val_NId IN (4)". Unselected pairs can therefore pass here; the per-cell
            ' filters below narrow to the exact pair.
            If lrs.RowFilter = "" Then
                lrs.RowFilter = "Indicator_NId IN (" + String.Join(",", CType(larrNumeratorIndicatorIDs.ToArray(GetType(String)), String())) + ") AND " + _
                                "Subgroup_Val_NId IN (" + String.Join(",", CType(larrNumeratorSubgroupIDs.ToArray(GetType(String)), String())) + ")"

            Else
                Dim ldv1 As DataView
                ldv1 = lrs
                ' With a filter already present, the ID conditions are ANDed onto it so the
                ' earlier restriction still applies.
                ldv1.RowFilter = ldv1.RowFilter + " AND Indicator_NId IN (" + String.Join(",", CType(larrNumeratorIndicatorIDs.ToArray(GetType(String)), String())) + ") AND " + _
                                "Subgroup_Val_NId IN (" + String.Join(",", CType(larrNumeratorSubgroupIDs.ToArray(GetType(String)), String())) + ")"

            End If

            Dim lsFilter As String
            ' The combined filter is kept as the base that each per-area filter is rebuilt from,
            ' so area and ID conditions do not pile up across iterations.
            lsFilter = lrs.RowFilter

            ' Sorting by Area_ID groups each area's rows together, which the distinct-area loop
            ' relies on. TimePeriod descending makes lrs(0) in each cell lookup the row with the
            ' highest TimePeriod.
            lrs.Sort = " Area_ID ASC, TimePeriod DESC"

            'Define The StartRow for Selected data
            lnSelectedStartRow = 13

            ' Writes one sheet row per distinct area by comparing each Area_ID with the cell just
            ' written above. The first comparison reads row 12, which is empty, so the first area
            ' is always added. Rows sorted A1,A1,A2 give A1 in row 13, A2 in row 14, lnSheetcount
            ' = 2 and lnEndRow = 14.
            For lnCount As Integer = 0 To lrs.Count - 1
                ' Appending "" turns an empty cell's value into a string for the comparison.
                If lrs(lnCount).Item("Area_ID") <> loLogWorkSheet.Cells(lnSheetcount + lnSelectedStartRow - 1, 1).Value & "" Then
                    loLogWorkSheet.Cells(lnSheetcount + lnSelectedStartRow, 1).Value = lrs(lnCount).Item("Area_ID")
                    loLogWorkSheet.Cells(lnSheetcount + lnSelectedStartRow, 2).Value = lrs(lnCount).Item("Area_Name")
                    lnSheetcount += 1
                End If
            Next

            lnEndRow = lnSelectedStartRow + lnSheetcount - 1
            moStatusBar.progressBar.Value = 35

            ' msDataArray gets one row per area with six columns: time, area ID, area name, value,
            ' subgroup and source.
            ReDim msDataArray(lnSheetcount - 1, 5)
            ' The log needs a header row and a blank row, then up to one row per numerator and
            ' denominator plus a percent row and a blank row for each area.
            ReDim lsArray(lnSheetcount * (lv1_1_Selected.Items.Count + lv1_2_Selected.Items.Count + 2) + 2, 8)
            lsArray(0, 0) = msLangugeString.AREAID
            lsArray(0, 1) = msLangugeString.AREANAME
            lsArray(0, 2) = msLangugeString.ELEMENT
            lsArray(0, 3) = msLangugeString.INDICATOR
            lsArray(0, 4) = msLangugeString.SUBGROUP
            lsArray(0, 5) = msLangugeString.TIME
            lsArray(0, 6) = msLangugeString.DATAVALUE
            lsArray(0, 7) = msLangugeString.UNIT
            lsArray(0, 8) = msLangugeString.SOURCE
            ' lnRowCount starts at 0, so this puts the first data row at index 2, leaving index 1
            ' blank under the header row.
            lnRowCount += 2

            For lnRows As Integer = lnSelectedStartRow To lnEndRow

                dblNumeratorValues = 0
                dblDenominatorvalues = 0
                ' lnSelectRowCount will hold the log row of the area's first numerator. It stays 0
                ' when no numerator was found, and then no percent row is written.
                lnSelectRowCount = 0
                For lnColumns As Integer = 0 To lv1_1_Selected.Items.Count - 1
                    lnColCount = 3 + lnColumns
                    ' The filter is rebuilt from lsFilter for the area in this sheet row, then
                    ' narrowed to one indicator/subgroup pair, so at most the matching rows for
                    ' this cell remain.
                    lrs.RowFilter = lsFilter & " AND Area_ID = '" & loLogWorkSheet.Cells(lnRows, 1).Value & "'"
                    larr = lv1_1_Selected.Items(lnColumns).Tag.ToString.Split("_"c)
                    Dim ldv1 As DataView
                    ldv1 = lrs
                    ldv1.RowFilter = ldv1.RowFilter + " AND Indicator_NId=" + larr(0) + " AND Subgroup_Val_NId =" + larr(1)

                    If lrs.Count > 0 Then
                        If lnSelectRowCount = 0 Then lnSelectRowCount = lnRowCount
                        loLogWorkSheet.Cells(lnRows, lnColCount).Value = lrs(0).Item("Data_Value")
                        ' The area's numerator sum feeds the percent computed in code; the sheet
                        ' itself totals with formulas instead.
                        dblNumeratorValues = dblNumeratorValues + lrs(0).Item("Data_Value")

                        If blnONce = False Then
                            lsArray(lnRowCount, 0) = lrs(0).Item("Area_ID")
                            lsArray(lnRowCount, 1) = lrs(0).Item("Area_Name")
                            ' Sheet row 13 is the first area row, so lnRows - 13 maps areas to
                            ' msDataArray indexes from 0.
                            msDataArray(lnRows - 13, 0) = lrs(0).Item("TimePeriod")
                            msDataArray(lnRows - 13, 1) = lrs(0).Item("Area_ID")
                            msDataArray(lnRows - 13, 2) = lrs(0).Item("Area_Name")
                            msDataArray(lnRows - 13, 3) = lrs(0).Item("Data_Value")
                            ' The subgroup stored in msDataArray comes from the combo box text,
                            ' not from the data row.
                            msDataArray(lnRows - 13, 4) = cbo1_3_Subgroup.Text
                            msDataArray(lnRows - 13, 5) = lrs(0).Item("IC_Name")
                            blnONce = True
                        End If
                        lsArray(lnRowCount, 2) = msLangugeString.NUMERATOR
                        lsArray(lnRowCount, 3) = lrs(0).Item("Indicator_Name")
                        lsArray(lnRowCount, 4) = lrs(0).Item("Subgroup_Val")
                        lsArray(lnRowCount, 5) = lrs(0).Item("TimePeriod")
                        lsArray(lnRowCount, 6) = lrs(0).Item("Data_Value")
                        lsArray(lnRowCount, 7) = lrs(0).Item("Unit_Name")
                        lsArray(lnRowCount, 8) = lrs(0).Item("IC_Name")
                        lnRowCount += 1
                    End If
                Next
                For lnColumns As Integer = 0 To lv1_2_Selected.Items.Count - 1
                    lnColCount = 3 + lv1_1_Selected.Items.Count + 1 + lnColumns
                    ' Denominators go through the same filter rebuild as numerators, using columns
                    ' after the numerator total.
                    lrs.RowFilter = lsFilter & " AND Area_ID = '" & loLogWorkSheet.Cells(lnRows, 1).Value & "'"
                    larr = lv1_2_Selected.Items(lnColumns).Tag.ToString.Split("_"c)

                    Dim ldv1 As DataView
                    ldv1 = lrs
                    ldv1.RowFilter = ldv1.RowFilter + " AND Indicator_NId=" + larr(0) + " AND Subgroup_Val_NId =" + larr(1)

                    If lrs.Count > 0 Then
                        loLogWorkSheet.Cells(lnRows, lnColCount).Value = lrs(0).Item("Data_Value")
                        dblDenominatorvalues = dblDenominatorvalues + lrs(0).Item("Data_Value")
                        If blnONce = False Then
                            lsArray(lnRowCount, 0) = lrs(0).Item("Area_ID")
                            lsArray(lnRowCount, 1) = lrs(0).Item("Area_Name")
                            msDataArray(lnRows - 13, 0) = lrs(0).Item("TimePeriod")
                            msDataArray(lnRows - 13, 1) = lrs(0).Item("Area_ID")
                            msDataArray(lnRows - 13, 2) = lrs(0).Item("Area_Name")
                            ' When the area's first match is a denominator, the value column
                            ' (index 3) of msDataArray is left unset.
                            msDataArray(lnRows - 13, 4) = cbo1_3_Subgroup.Text
                            msDataArray(lnRows - 13, 5) = lrs(0).Item("IC_Name")
                            blnONce = True
                        End If
                        lsArray(lnRowCount, 2) = msLangugeString.DENOMINATOR
                        lsArray(lnRowCount, 3) = lrs(0).Item("Indicator_Name")
                        lsArray(lnRowCount, 4) = lrs(0).Item("Subgroup_Val")
                        lsArray(lnRowCount, 5) = lrs(0).Item("TimePeriod")
                        lsArray(lnRowCount, 6) = lrs(0).Item("Data_Value")
                        lsArray(lnRowCount, 7) = lrs(0).Item("Unit_Name")
                        lsArray(lnRowCount, 8) = lrs(0).Item("IC_Name")
                        lnRowCount += 1
                    End If
                Next

                ' The percent row takes indicator, subgroup, time and source from the first
                ' numerator row. With numerators 30 and denominators 120 and 1 decimal it stores
                ' 25. When the denominators sum to 0 the value cell stays empty.
                If lnSelectRowCount > 0 Then
                    lsArray(lnRowCount, 2) = msLangugeString.PERCENT
                    lsArray(lnRowCount, 3) = lsArray(lnSelectRowCount, 3)
                    lsArray(lnRowCount, 4) = lsArray(lnSelectRowCount, 4)
                    lsArray(lnRowCount, 5) = lsArray(lnSelectRowCount, 5)
                    If dblDenominatorvalues <> 0 Then
                        lsArray(lnRowCount, 6) = Math.Round(100 * dblNumeratorValues / dblDenominatorvalues, Convert.ToInt32(nud1_3_Decimals.Value))
                    End If
                    lsArray(lnRowCount, 7) = msLangugeString.PERCENT
                    lsArray(lnRowCount, 8) = lsArray(lnSelectRowCount, 8)
                End If
                ' Skipping two rows leaves one blank log row after each area's block.
                lnRowCount += 2
                blnONce = False
            Next

            Dim lsCmd As String = ""
            Dim lsStartCell As String, lsEndCell As String
            ' Builds a relative sum of the first area row's numerator cells. Address returns
            ' "$C$13"; stripping "$" gives "C13", so AutoFill shifts the row for each area.
            For lnColumns As Integer = 0 To lv1_1_Selected.Items.Count - 1
                lnColCount = 3 + lnColumns
                If Trim(lsCmd) = "" Then
                    lsCmd = Replace(loLogWorkSheet.Cells(lnSelectedStartRow, lnColCount).Address, "$", "")
                Else
                    lsCmd &= " + " & Replace(loLogWorkSheet.Cells(lnSelectedStartRow, lnColCount).Address, "$", "")
                End If
            Next
            ' With two numerators this yields =IF(C13 + D13="","",C13 + D13), placed in the total
            ' column right after the last numerator (lnColCount + 1).
            lsCmd = "IF(" & lsCmd & "="""",""""," & lsCmd & ")"
            lsStartCell = loLogWorkSheet.Cells(lnSelectedStartRow, lnColCount + 1).Address
            loLogWorkSheet.Range(lsStartCell).Formula = "= " & lsCmd
            loReferenceRange = loLogWorkSheet.Range(Replace(loLogWorkSheet.Cells(lnSelectedStartRow, lnColCount + 1).Address, "$", ""))
            ' The two addresses are equal only when there is a single area row; AutoFill runs only
            ' when there is more than one row to fill.
            If Replace(loLogWorkSheet.Cells(lnSelectedStartRow, lnColCount + 1).Address, "$", "") <> Replace(loLogWorkSheet.Cells(lnEndRow, lnColCount + 1).Address, "$", "") Then
                lsEndCell = Replace(loLogWorkSheet.Cells(lnSelectedStartRow, lnColCount + 1).Address, "$", "") & ":" & Replace(loLogWorkSheet.Cells(lnEndRow, lnColCount + 1).Address, "$", "")
                loTempRange = loLogWorkSheet.Range(lsEndCell)
                loReferenceRange.AutoFill(Destination:=loTempRange)
            End If

            lsCmd = ""
            ' The denominator total is built the same way over the denominator columns, and lands
            ' in the column before the target.
            For lnColumns As Integer = 0 To lv1_2_Selected.Items.Count - 1
                lnColCount = 3 + lv1_1_Selected.Items.Count + 1 + lnColumns
                If Trim(lsCmd) = "" Then
                    lsCmd = Replace(loLogWorkSheet.Cells(lnSelectedStartRow, lnColCount).Address, "$", "")
                Else
                    lsCmd &= " + " & Replace(loLogWorkSheet.Cells(lnSelectedStartRow, lnColCount).Address, "$", "")
                End If
            Next
            lsCmd = "IF(" & lsCmd & "="""",""""," & lsCmd & ")"
            lsStartCell = loLogWorkSheet.Cells(lnSelectedStartRow, lnColCount + 1).Address
            loLogWorkSheet.Range(lsStartCell).Formula = "= " & lsCmd
            loReferenceRange = loLogWorkSheet.Range(Replace(loLogWorkSheet.Cells(lnSelectedStartRow, lnColCount + 1).Address, "$", ""))
            If Replace(loLogWorkSheet.Cells(lnSelectedStartRow, lnColCount + 1).Address, "$", "") <> Replace(loLogWorkSheet.Cells(lnEndRow, lnColCount + 1).Address, "$", "") Then
                lsEndCell = Replace(loLogWorkSheet.Cells(lnSelectedStartRow, lnColCount + 1).Address, "$", "") & ":" & Replace(loLogWorkSheet.Cells(lnEndRow, lnColCount + 1).Address, "$", "")
                loTempRange = loLogWorkSheet.Range(lsEndCell)
                loReferenceRange.AutoFill(Destination:=loTempRange)
            End If

            Dim lsNumeratorAddress As String
            Dim lsDenominatorAddress As String
            lsCmd = ""
            lnColCount = 3 + lv1_1_Selected.Items.Count + 1 + lv1_2_Selected.Items.Count + 1
            lsNumeratorAddress = Replace(loLogWorkSheet.Cells(lnSelectedStartRow, 3 + lv1_1_Selected.Items.Count).Address, "$", "")
            lsDenominatorAddress = Replace(loLogWorkSheet.Cells(lnSelectedStartRow, 3 + lv1_1_Selected.Items.Count + 1 + lv1_2_Selected.Items.Count).Address, "$", "")
            ' The target cell divides the numerator total by the denominator total, e.g.
            ' =IF(OR(E13="" ,G13=""),"",ROUND((E13 * 100 / G13),$B$7)). B7 keeps its "$" signs, so
            ' every filled row still reads the decimal places from B7.
            lsCmd = "IF(OR(" & lsNumeratorAddress & "="""" ," & lsDenominatorAddress & "=""""),"""",ROUND((" & lsNumeratorAddress & " * 100 / " & lsDenominatorAddress & ")," & loLogWorkSheet.Cells(7, 2).Address & "))"
            lsStartCell = loLogWorkSheet.Cells(lnSelectedStartRow, lnColCount).Address
            loLogWorkSheet.Range(lsStartCell).Formula = "= " & lsCmd
            loReferenceRange = loLogWorkSheet.Range(Replace(loLogWorkSheet.Cells(lnSelectedStartRow, lnColCount).Address, "$", ""))
            If Replace(loLogWorkSheet.Cells(lnSelectedStartRow, lnColCount).Address, "$", "") <> Replace(loLogWorkSheet.Cells(lnEndRow, lnColCount).Address, "$", "") Then
                lsEndCell = Replace(loLogWorkSheet.Cells(lnSelectedStartRow, lnColCount).Address, "$", "") & ":" & Replace(loLogWorkSheet.Cells(lnEndRow, lnColCount).Address, "$", "")
                loTempRange = loLogWorkSheet.Range(lsEndCell)
                loReferenceRange.AutoFill(Destination:=loTempRange)
            End If

            ' Font settings cover the grid from A1 down to the last area row and across to the
            ' target column.
            loLogWorkSheet.Application.Range(loLogWorkSheet.Cells(1, 1), loLogWorkSheet.Cells(lnEndRow, lnColCount)).Font.Name = goUserPreference.Language.FontName
            loLogWorkSheet.Application.Range(loLogWorkSheet.Cells(1, 1), loLogWorkSheet.Cells(lnEndRow, lnColCount)).Font.Size = goUserPreference.Language.FontSize
            loLogWorkSheet.Application.Range(loLogWorkSheet.Cells(8, 1), loLogWorkSheet.Cells(lnEndRow, lnColCount)).Columns.AutoFit()
            ' -4152 is Excel's right-alignment constant, applied to all value and formula cells.
            loLogWorkSheet.Application.Range(loLogWorkSheet.Cells(lnSelectedStartRow, 3), loLogWorkSheet.Cells(lnEndRow, lnColCount)).HorizontalAlignment = -4152

            loLogWorkSheet.Cells(1, 1).Font.Bold = True
            loLogWorkSheet.Cells(1, 1).Font.Italic = True
            loLogWorkSheet.Cells(1, 1).Font.SIZE = miTitleFontSize

            loLogWorkSheet.Application.Range(loLogWorkSheet.Cells(8, 1), loLogWorkSheet.Cells(8, lnColCount)).Font.Bold = True
            loLogWorkSheet = Nothing

            'Set the Cells for Log.
            '--------------------------------------------
            moStatusBar.progressBar.Value = 45
            ' The log sheet gets the same title block as the summary, using the log title instead.
            moLWorkSheets.Cells(1, 1).Value = msLangugeString.VAR_LOG_NAME
            moLWorkSheets.Cells(3, 1).Value = msLangugeString.sMODULE
            moLWorkSheets.Cells(3, 2).Value = msLangugeString.VAR_WIZARD_NAME
            moLWorkSheets.Cells(4, 1).Value = msLangugeString.DATE_TIME
            moLWorkSheets.Cells(4, 2).Value = msTimeStamp
            moLWorkSheets.Cells(5, 1).Value = msLangugeString.LOG_FILE_NAME
            moLWorkSheets.Cells(5, 2).Value = "Log_Percent (" & msTimeStamp & ").xls"

            'Insert calculated value to excel file.
            lnSelectedStartRow = 9
            ' The whole lsArray is written in one assignment to columns A to I (its nine columns)
            ' starting at row 9. Its header row lands on row 9, and the first data row on row 11.
            moLWorkSheets.Application.Range(moLWorkSheets.Cells(lnSelectedStartRow, 1), moLWorkSheets.Cells(lnSelectedStartRow + lsArray.GetLength(0) - 1, 9)).Value = lsArray

            'Make auto width for LogSheet.
            moLWorkSheets.Application.Range(moLWorkSheets.Cells(lnSelectedStartRow - 2, 1), moLWorkSheets.Cells(lnSelectedStartRow + lsArray.GetLength(0) - 1, 9)).Columns.AutoFit()
            ' Column 6 holds the time period; -4131 is Excel's left-alignment constant.
            moLWorkSheets.Application.Range(moLWorkSheets.Cells(lnSelectedStartRow, 6), moLWorkSheets.Cells(lnSelectedStartRow + lsArray.GetLength(0) - 1, 6)).HorizontalAlignment = -4131

            ''Set Font name
            moLWorkSheets.Application.Range(moLWorkSheets.Cells(1, 1), moLWorkSheets.Cells(lnSelectedStartRow + lsArray.GetLength(0) - 1, 9)).Font.Name = goUserPreference.Language.FontName

            'Set font size
            moLWorkSheets.Application.Range(moLWorkSheets.Cells(1, 1), moLWorkSheets.Cells(lnSelectedStartRow + lsArray.GetLength(0) - 1, 9)).Font.Size = goUserPreference.Language.FontSize

            moLWorkSheets.Cells(1, 1).Font.Bold = True
            moLWorkSheets.Cells(1, 1).Font.Italic = True
            moLWorkSheets.Cells(1, 1).Font.SIZE = miTitleFontSize

            moStatusBar.progressBar.Value = 100
            ' Activating A1 on the summary sheet makes that sheet show first when Excel is
            ' displayed.
            loAppWkBooks.Sheets(1).Cells(1, 1).Activate()

            ' The panel's window handle is passed to goExcel so Excel is shown inside pnl1_4 and
            ' sized to it.
            goExcel.SetParent(pnl1_4.Handle.ToInt32)
            goExcel.SetAppSize(pnl1_4, False, True)

            goExcel.ExcelApp.Visible = True
            ' Save writes to msTempLogFile, the path the workbook was opened from.
            goExcel.ExcelApp.ActiveWorkbook.Save()
            moStatusBar.progressBar.Visible = False
            moStatusBar.progressBar1.Visible = False


            loAppWkBSheets = Nothing
            moLWorkSheets = Nothing
            loAppWkBooks = Nothing

        Catch ex As Exception

            ' Errors are written to the console and shown to the user. The Finally block still restores the cursor.
            Console.Write(ex.Message)
            moStatusBar.progressBar.Visible = False
            moStatusBar.progressBar1.Visible = False
            MessageBox.Show(ex.Message)
        Finally
            Me.Cursor = Cursors.Default
        End Try
    End Sub

#End Region

End Class
