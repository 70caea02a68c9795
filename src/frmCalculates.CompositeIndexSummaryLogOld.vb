' Builds the composite index workbook from the presentation data. A temporary copy of the log
' workbook is opened through the shared Excel automation object; its first sheet becomes a summary
' and its second a log. The summary gets the settings and one row per area holding each selected
' indicator's value. Excel formulas then rescale each indicator, combine the indicators by weight
' into a score and map the score onto the chosen scale, and averages stand in for missing values.
' The log sheet receives, in one block write, an array collected while the summary rows were
' filled, and the workbook is then embedded in a panel, shown and saved.
Imports GaltaRio.Lib.DI_LibBAL
Imports Excel = Microsoft.Office.Interop.Excel
Imports GaltaRio.Lib.DI_LibDAL.Queries
Imports System.Data.OleDb
Imports System.Data.SqlClient
Imports GaltaRio.Lib.DI_LibSDMX
Imports GaltaRio.UC.DI_UCRTLControl
Imports Microsoft.Office.Interop


Partial Public Class frmCalculates
    Inherits RTLForm


#Region "Fills Logs"


    ''' <summary>
    ''' Reads the selected indicators from lv3_1_Selected, the weights from dg3_2_Weight and the
    ''' scale and decimals from the numeric controls, then filters mdvPresentationData per area and
    ''' indicator. The summary layout is fixed: settings in rows 1 to 11, headers in row 14 and data
    ''' from row 16. Indicator i's value sits in column 2(i+1) with its rescaled index one column to
    ''' the right, followed by Score, Composite Index and Area Id. Errors are shown in a message
    ''' box, and the outer Finally restores the cursor on every path.
    ''' </summary>
    Private Sub FillCompositeIndexSummaryLog_Old()
        Try
            Dim i, ii, iiCounter, IndicatorCount As Integer
            Dim inRows As Boolean = False
            Dim strSelectedIndicators, strSelectedSubgroups As String
            Dim dbookExcel, dSheetData, objRange, dSheet As Object
            Dim iRowArea As Integer
            Dim strDataRange As String
            Dim iCntr As Integer
            Dim iRowNum As Integer
            Dim iCol As Integer
            Dim aSelectedIndicator() As String
            Dim aTempArray() As String
            Dim dvAreaData As DataView
            Dim strCompositeIndexWeight() As String
            Dim objTempExcelRange As Object
            Dim aValueRangeArray() As String
            Dim strStartRangeName, strDataRange1, strEndRangeName As String
            Dim aSum() As Single
            Dim sRange As String
            Dim sFirstCell, sColumnName As String
            Dim strNextData, strFirstData As String
            Try
                Cursor = Cursors.WaitCursor

                IndicatorCount = Me.lv3_1_Selected.Items.Count
                iRowArea = 0
                strSelectedIndicators = ""
                strSelectedSubgroups = ""
                SetLocalProgressbar(moStatusBar.progressBar, 1, 100)
                ' Working on a copy leaves msLogFile unchanged; when msLogFile does not exist,
                ' whatever is already at msTempLogFile is opened.
                If IO.File.Exists(msLogFile) Then IO.File.Copy(msLogFile, msTempLogFile, True)
                goExcel.ExcelApp.Workbooks.Open(msTempLogFile)

                dbookExcel = goExcel.ExcelApp.ActiveWorkbook
                dSheetData = dbookExcel.Sheets(1)
                dSheet = dbookExcel.Sheets(2)

                dSheetData.Name = msLangugeString.SUMMARY
                dSheet.name = msLangugeString.LOG
                moStatusBar.progressBar.Value = 10

                'System setting area part 
                Dim SystemSettingArray(0, 7)
                With dSheetData
                    .Cells(1, 1) = msLangugeString.VAR_WIZARD_NAME
                    .Cells(3, 1) = msLangugeString.sMODULE
                    .Cells(3, 2) = msLangugeString.VAR_WIZARD_NAME
                    .Cells(4, 1) = msLangugeString.DATE_TIME
                    .Cells(4, 2) = msTimeStamp
                    .Cells(5, 1) = msLangugeString.LOG_FILE_NAME
                    .Cells(5, 2) = "Log_Composite Index (" & msTimeStamp & ").xls"
                    ' Decimals go to E7 and the scale min and max to B7 and B8; the index formulas
                    ' below refer to these cells by address, so moving them here would break those
                    ' formulas.
                    .Cells(7, 4) = msLangugeString.DECIMALPLACES
                    .Cells(7, 5) = nud3_3_Decimals.Value
                    .Cells(7, 1) = msLangugeString.SCALE_MIN
                    .Cells(7, 2) = nud3_3_Min.Value
                    .Cells(8, 1) = msLangugeString.SCALE_MAX
                    .Cells(8, 2) = nud3_3_Max.Value
                    .Cells(10, 1) = msLangugeString.PERCENT_WEIGHT
                    .Cells(11, 1) = msLangugeString.HIGHISGOOD

                    ' ii walks the even columns 2, 4, ..., 2n for n indicators, and ii/2 - 1 maps
                    ' back to the zero-based weight row: column 2 is row 0, column 4 is row 1. Row
                    ' 10 takes the weight, row 11 the high-is-good flag and row 14 the indicator
                    ' name, with INDEX heading the odd column beside it.
                    For ii = 2 To IndicatorCount * 2 Step 2
                        .Cells(10, ii) = dg3_2_Weight(((ii / 2) - 1), 1).ToString
                        .Cells(11, ii) = dg3_2_Weight(((ii / 2) - 1), 2).ToString
                        With .Cells(11, ii)
                            .HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
                        End With
                        .Cells(14, ii) = dg3_2_Weight(((ii / 2) - 1), 0).ToString
                        .Cells(14, ii + 1) = msLangugeString.INDEX
                    Next ' For Weight Of Indicator
                    ' After the loop ii has stepped one past the end, to 2n + 2, so Score,
                    ' Composite Index and Area Id land in columns 2n+2 to 2n+4; with 3 indicators
                    ' that is columns 8, 9 and 10.
                    .Cells(14, 1) = "Area Name"
                    .Cells(14, ii) = "Score"
                    .Cells(14, ii + 1) = "Composite Index"
                    .Cells(14, ii + 2) = "Area Id"

                    moStatusBar.progressBar.Value = 25

                    ' Each Tag is split on underscores: part 0 is the indicator NId and, when
                    ' subgroups are shown, part 1 is the subgroup value NId. The parts are joined
                    ' into comma lists for the IN clauses below.
                    For ii = 0 To IndicatorCount - 1
                        aSelectedIndicator = lv3_1_Selected.Items(ii).Tag.ToString.Split("_")
                        If ii = 0 Then
                            If mbShowSubgroup Then
                                strSelectedIndicators = aSelectedIndicator(0)
                                strSelectedSubgroups = aSelectedIndicator(1)
                            Else
                                strSelectedIndicators = aSelectedIndicator(0)
                            End If

                        Else
                            If mbShowSubgroup Then
                                strSelectedIndicators += "," & aSelectedIndicator(0)
                                strSelectedSubgroups += "," & aSelectedIndicator(1)
                            Else
                                strSelectedIndicators += "," & aSelectedIndicator(0)
                            End If


                        End If
                    Next
                    ' This is a separate DataView over the same table, so the filter and sort set
                    ' here do not change mdvPresentationData.
                    dvAreaData = New DataView(mdvPresentationData.Table, mdvPresentationData.RowFilter, mdvPresentationData.Sort, mdvPresentationData.RowStateFilter)

                    If mbShowSubgroup Then
                        strDataRange = "Indicator_NId IN (" & strSelectedIndicators & ") AND Subgroup_Val_NId IN (" & strSelectedSubgroups & ")"
                    Else
                        strDataRange = "Indicator_NId IN (" & strSelectedIndicators & ")"
                    End If

                    ' The indicator filter is combined with any filter already on the presentation
                    ' data, and the combined text is kept in strDataRange so each per-area filter
                    ' below can start again from it.
                    If dvAreaData.RowFilter = "" Then
                        dvAreaData.RowFilter = strDataRange
                    Else
                        dvAreaData.RowFilter &= " AND " & strDataRange
                    End If
                    strDataRange = dvAreaData.RowFilter
                    ' Sorting by Area_ID puts all rows of one area next to each other, which the
                    ' duplicate check in the next loop relies on.
                    dvAreaData.Sort = " Area_ID ASC"
                    iCol = 16

                    For ii = 0 To dvAreaData.Count - 1
                        ' A row is written only when the Area_ID differs from the Area Id cell of
                        ' the previously written row, so each area gets one row starting at row
                        ' 16; for the first record the cell compared is in row 15, which nothing
                        ' here writes to.
                        If dvAreaData.Item(ii).Item("Area_ID") <> .Cells(iRowArea + iCol - 1, IndicatorCount * 2 + 4).Value & "" Then
                            .Cells(iRowArea + iCol, 1) = dvAreaData.Item(ii).Item("Area_Name")
                            .Cells(iRowArea + iCol, IndicatorCount * 2 + 4) = dvAreaData.Item(ii).Item("Area_ID")
                            iRowArea += 1
                        End If
                    Next
                    ' With 3 areas the rows are 16, 17 and 18, so iRowNum is 18; every later loop
                    ' and formula range runs from iCol to iRowNum.
                    iRowNum = iCol + iRowArea - 1	'Set the value of iRowNum to last value of iRowNum, for level distribution setting purpose 

                    'Store Data in array
                    moStatusBar.progressBar.Value = 35

                    ReDim msDataArray(iRowArea - 1, 5)
                    ' The log array holds a header row, a blank row and, per area, up to one row
                    ' per indicator plus a blank separator: with 3 areas and 2 indicators the
                    ' upper bound is 3*2 + 3 + 2 = 11, giving 12 rows.
                    ReDim SystemSettingArray(iRowArea * IndicatorCount + iRowArea + 2, 7)
                    SystemSettingArray(0, 0) = msLangugeString.AREAID
                    SystemSettingArray(0, 1) = msLangugeString.AREANAME
                    SystemSettingArray(0, 2) = msLangugeString.INDICATOR
                    SystemSettingArray(0, 3) = msLangugeString.SUBGROUP
                    SystemSettingArray(0, 4) = msLangugeString.TIME
                    SystemSettingArray(0, 5) = msLangugeString.DATAVALUE
                    SystemSettingArray(0, 6) = msLangugeString.UNIT
                    SystemSettingArray(0, 7) = msLangugeString.SOURCE
                    ' iiCounter is still zero here, so log entries start at index 2, leaving index
                    ' 1 blank under the header.
                    iiCounter += 2
                    strNextData = ""
                    strFirstData = ""

                    Dim value As Single
                    ' aStoreIICol counts and aSum totals the values found per indicator, giving
                    ' the average that fills missing cells; strCompositeIndexWeight collects those
                    ' missing cells per indicator.
                    Dim aStoreIICol(IndicatorCount - 1) As Integer
                    ReDim aSum(IndicatorCount - 1)
                    ReDim strCompositeIndexWeight(IndicatorCount - 1)

                    For ii = iCol To iRowNum
                        For i = 0 To IndicatorCount - 1
                            iCntr = (i + 1) * 2
                            ' Each pass narrows the saved filter to one area, read back from the
                            ' Area Id column, and to one indicator (and subgroup), and only the
                            ' first matching row is used.
                            dvAreaData.RowFilter = strDataRange & " AND Area_ID = '" & .Cells(ii, IndicatorCount * 2 + 4).Value & "'"
                            aSelectedIndicator = lv3_1_Selected.Items(i).Tag.ToString.Split("_")

                            If mbShowSubgroup Then
                                dvAreaData.RowFilter &= " AND Indicator_NId=" & aSelectedIndicator(0) & " AND Subgroup_Val_NId =" & aSelectedIndicator(1)
                            Else
                                dvAreaData.RowFilter &= " AND Indicator_NId=" & aSelectedIndicator(0)
                            End If


                            If dvAreaData.Count = 0 Then
                                .Cells(ii, iCntr) = 0
                                .Cells(ii, iCntr).NumberFormat = "0.00"
                                .Cells(ii, iCntr).Font.Bold = True
                                .Cells(ii, iCntr).Font.ColorIndex = 15
                                ' The missing cell is recorded as "row,col;" so that the
                                ' indicator's average can replace the placeholder 0 once all areas
                                ' have been read.
                                strCompositeIndexWeight(i) &= ii & "," & iCntr & ";"
                            Else
                                .Cells(ii, iCntr) = dvAreaData.Item(0).Item("Data_Value")
                                ' Area id and name go into the log and msDataArray only for the
                                ' first indicator found for an area; inRows is cleared again after
                                ' each area row.
                                If Not inRows Then
                                    SystemSettingArray(iiCounter, 0) = dvAreaData.Item(0)("Area_ID")
                                    SystemSettingArray(iiCounter, 1) = dvAreaData.Item(0)("Area_Name")
                                    msDataArray(ii - iCol, 0) = CStr(dvAreaData.Item(0).Item("TimePeriod"))
                                    msDataArray(ii - iCol, 1) = CStr(dvAreaData.Item(0).Item("Area_ID"))
                                    msDataArray(ii - iCol, 2) = CStr(dvAreaData.Item(0).Item("Area_Name"))
                                    msDataArray(ii - iCol, 4) = cbo3_3_Subgroup.Text
                                    msDataArray(ii - iCol, 5) = dvAreaData.Item(0).Item("IC_Name")
                                    inRows = True
                                End If
                                SystemSettingArray(iiCounter, 2) = dvAreaData.Item(0)("Indicator_Name")
                                SystemSettingArray(iiCounter, 3) = dvAreaData.Item(0)("Subgroup_Val")
                                SystemSettingArray(iiCounter, 4) = dvAreaData.Item(0)("TimePeriod")
                                SystemSettingArray(iiCounter, 5) = dvAreaData.Item(0)("Data_Value")
                                SystemSettingArray(iiCounter, 6) = dvAreaData.Item(0)("Unit_Name")
                                SystemSettingArray(iiCounter, 7) = dvAreaData.Item(0)("IC_Name")
                                aStoreIICol(i) += 1
                                aSum(i) += dvAreaData.Item(0).Item("Data_Value") 'Storing Data values for Average for scores formula
                                iiCounter += 1
                            End If

                            ' Formulas are written only on the first data row and then AutoFilled
                            ' down to iRowNum, so they use absolute addresses for fixed cells and
                            ' ranges and a relative address for the current row's value.
                            If ii = iCol Then 'Start Doing delcarations here
                                strDataRange1 = .Cells(11, iCntr).Address
                                ' Row 1's address without $ is, for example, B1 or AB1; the
                                ' trailing 1 is cut off and 16 is appended, giving B16 or AB16.
                                ' Only one- and two-letter column names are split this way.
                                sFirstCell = Replace(.Cells(1, iCntr).Address, "$", "")
                                sFirstCell = IIf(Len(sFirstCell) = 3, Mid(sFirstCell, 1, 2), Mid(sFirstCell, 1, 1))
                                sFirstCell &= CStr(iCol)
                                strStartRangeName = "Min(" & .Cells(iCol, iCntr).Address & ":" & .Cells(iRowNum, iCntr).Address & ")"
                                strEndRangeName = "Max(" & .Cells(iCol, iCntr).Address & ":" & .Cells(iRowNum, iCntr).Address & ")"

                                sRange = .Cells(iCol, iCntr + 1).Address
                                ' The index rescales the value to 0..1 across all areas. With
                                ' high-is-good true it is (x - min)/(max - min); otherwise it is
                                ' (x - max)/(min - max), so the lowest value scores 1. If every
                                ' area has the same value, the index is 1. Example: values 10, 30,
                                ' 50 give 0, 0.5, 1 when high is good and 1, 0.5, 0 otherwise.
                                .Range(sRange).Formula = "= IF((" & strEndRangeName & " - " & strStartRangeName & ") = 0," & 1 & ",IF(" & strDataRange1 & ",(" & sFirstCell & " - " & strStartRangeName & ") / (" & strEndRangeName & " - " & strStartRangeName & "), (" & sFirstCell & " - " & strEndRangeName & ") / (" & strStartRangeName & " - " & strEndRangeName & ")))"

                                objRange = .Range(Replace(.Cells(iCol, iCntr + 1).Address, "$", ""))
                                ' AutoFill is skipped when there is a single area, because the
                                ' first and last cells are then the same.
                                If Replace(.Cells(iCol, iCntr + 1).Address, "$", "") <> Replace(.Cells(iRowNum, iCntr + 1).Address, "$", "") Then
                                    strEndRangeName = Replace(.Cells(iCol, iCntr + 1).Address, "$", "") & ":" & Replace(.Cells(iRowNum, iCntr + 1).Address, "$", "")
                                    objTempExcelRange = .Range(strEndRangeName)
                                    objRange.AutoFill(Destination:=objTempExcelRange)
                                End If

                                ' Each indicator adds index*weight to the numerator and its weight
                                ' to the denominator, for example C16*$B$10 + E16*$D$10 over $B$10
                                ' + $D$10.
                                If Trim(strNextData) = "" Then 'when the first series execute  
                                    strNextData = Replace(.Cells(iCol, iCntr + 1).Address, "$", "") & "*" & .Cells(10, iCntr).Address
                                    strFirstData = .Cells(10, iCntr).Address
                                Else
                                    strNextData = strNextData & " + " & Replace(.Cells(iCol, iCntr + 1).Address, "$", "") & "*" & .Cells(10, iCntr).Address
                                    strFirstData = strFirstData & " + " & .Cells(10, iCntr).Address
                                End If
                            End If
                        Next

                        ' After the inner loop iCntr is 2n, the last indicator's value column, so
                        ' iCntr+2, +3 and +4 are the Score, Composite Index and Area Id columns.
                        If ii = iCol Then
                            sRange = .Cells(iCol, iCntr + 2).Address
                            ' The score is the weighted average of the indices: indices 0.5 and 1
                            ' with weights 60 and 40 give (30 + 40) / 100 = 0.7.
                            .Range(sRange).Formula = "= (" & strNextData & ") / (" & strFirstData & ")"

                            objRange = .Range(Replace(.Cells(iCol, iCntr + 2).Address, "$", ""))
                            If Replace(.Cells(iCol, iCntr + 2).Address, "$", "") <> Replace(.Cells(iRowNum, iCntr + 2).Address, "$", "") Then
                                strEndRangeName = Replace(.Cells(iCol, iCntr + 2).Address, "$", "") & ":" & Replace(.Cells(iRowNum, iCntr + 2).Address, "$", "")
                                objTempExcelRange = .Range(strEndRangeName)
                                objRange.AutoFill(Destination:=objTempExcelRange)
                            End If

                            ' The score column letters are taken from the AutoFill range text, so
                            ' H16:H18 gives H and AA16:AA18 gives AA. They are joined with the
                            ' fixed row 16 in the formula below.
                            sColumnName = IIf(Len(Mid(strEndRangeName, 1, InStr(1, strEndRangeName, ":") - 1)) = 4, Mid(strEndRangeName, 1, 2), Mid(strEndRangeName, 1, 1))

                            strStartRangeName = "Min(" & .Cells(iCol, iCntr + 2).Address & ":" & .Cells(iRowNum, iCntr + 2).Address & ")"
                            strEndRangeName = "Max(" & .Cells(iCol, iCntr + 2).Address & ":" & .Cells(iRowNum, iCntr + 2).Address & ")"

                            'Formulas for Index calculation 
                            strDataRange1 = "IF((" & strEndRangeName & " - " & strStartRangeName & ") = 0, $B$8,$B$7 + ( (" & sColumnName & 16 & " - " & strStartRangeName & ") / (" & strEndRangeName & " - " & strStartRangeName & ") ) * ($B$8 - $B$7))"
                            ' The composite index maps the score onto the scale in B7..B8 as min +
                            ' (score - minScore)/(maxScore - minScore) * (max - min), rounded to
                            ' the decimals in E7; if all scores are equal it is the scale maximum.
                            ' Example: scale 0 to 100 with scores 0.2, 0.5, 0.8 gives 0, 50, 100.
                            strDataRange1 = "ROUND(" & strDataRange1 & "," & .Cells(7, 5).Address & ")"

                            sRange = .Cells(iCol, iCntr + 3).Address
                            .Range(sRange).Formula = "= " & strDataRange1
                            .Cells(iCol, iCntr + 3).NumberFormat = "General"

                            objRange = .Range(Replace(.Cells(iCol, iCntr + 3).Address, "$", ""))
                            If Replace(.Cells(iCol, iCntr + 3).Address, "$", "") <> Replace(.Cells(iRowNum, iCntr + 3).Address, "$", "") Then
                                strEndRangeName = Replace(.Cells(iCol, iCntr + 3).Address, "$", "") & ":" & Replace(.Cells(iRowNum, iCntr + 3).Address, "$", "")
                                objTempExcelRange = .Range(strEndRangeName)
                                objRange.AutoFill(Destination:=objTempExcelRange)
                            End If
                        End If
                        ' The extra increment leaves a blank log row after each area's entries.
                        iiCounter += 1 'need to saparate Criteria for system setting 
                        inRows = False
                    Next

                    'Missing values get the average of the indicator
                    For ii = 0 To IndicatorCount - 1
                        ' An entry is Nothing when every area had a value for that indicator, so
                        ' no cell is replaced.
                        If Not IsNothing(strCompositeIndexWeight(ii)) Then
                            ' Example: found values 4 and 8 give 6, which is written into each
                            ' recorded cell while the grey bold formatting stays; the sheet
                            ' formulas then recalculate with the average.
                            value = aSum(ii) / aStoreIICol(ii)
                            ' The trailing semicolon leaves an empty last piece, which the check
                            ' below skips.
                            aValueRangeArray = strCompositeIndexWeight(ii).Split(";")
                            For i = 0 To aValueRangeArray.Length - 1
                                If aValueRangeArray(i) <> "" Then
                                    aTempArray = aValueRangeArray(i).Split(",")
                                    .Cells(CInt(aTempArray(0)), CInt(aTempArray(1))) = value
                                End If
                            Next

                        End If
                    Next

                    ' The formatted range reaches row iRowNum and column iCntr+4, the Area Id
                    ' column.
                    .Application.Range(.Cells(1, 1), .Cells(iRowNum, iCntr + 4)).Font.Name = goUserPreference.Language.FontName
                    .Application.Range(.Cells(1, 1), .Cells(iRowNum, iCntr + 4)).Font.Size = CSng(goUserPreference.Language.FontSize)
                    .Application.Range(.Cells(7, 1), .Cells(iRowNum, iCntr + 4)).Columns.AutoFit()
                    .Application.Range(.Cells(14, 2), .Cells(14, IndicatorCount * 2 + 4)).HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
                    .Cells(1, 1).Font.Bold = True
                    .Cells(1, 1).Font.Italic = True
                    .Cells(1, 1).Font.SIZE = miTitleFontSize
                End With

                moStatusBar.progressBar.Value = 45
                ''''' TO ADD LOG TABLE	
                With dSheet
                    .Cells(1, 1) = msLangugeString.VAR_LOG_NAME
                    .Cells(3, 1) = msLangugeString.sMODULE
                    .Cells(3, 2) = msLangugeString.VAR_WIZARD_NAME
                    .Cells(4, 1) = msLangugeString.DATE_TIME
                    .Cells(4, 2) = msTimeStamp
                    .Cells(5, 1) = msLangugeString.LOG_FILE_NAME
                    .Cells(5, 2) = "Log_Composite Index (" & msTimeStamp & ").xls"

                    ' Log entries start at row 9, and the array's first row supplies the column
                    ' headers.
                    iCol = 9

                    ' Assigning the 2-D array to a range of the same size writes all log rows
                    ' across the 8 columns in one call instead of cell by cell.
                    .Application.Range(.Cells(iCol, 1), .Cells(iCol + SystemSettingArray.GetLength(0) - 1, 8)).Value = SystemSettingArray
                    .Application.Range(.Cells(iCol - 2, 1), .Cells(iCol + SystemSettingArray.GetLength(0) - 1, 8)).Columns.AutoFit()
                    .Application.Range(.Cells(1, 1), .Cells(iCol + SystemSettingArray.GetLength(0) - 1, 8)).Font.Name = goUserPreference.Language.FontName
                    .Application.Range(.Cells(1, 1), .Cells(iCol + SystemSettingArray.GetLength(0) - 1, 8)).Font.Size = CSng(goUserPreference.Language.FontSize)
                    .Cells(1, 1).Font.Bold = True
                    .Cells(1, 1).Font.Italic = True
                    .Cells(1, 1).Font.SIZE = miTitleFontSize
                End With

                moStatusBar.progressBar.Value = 100
                dbookExcel.Sheets(1).Cells(1, 1).Activate()
                ' The workbook window is placed inside pnl3_4 through goExcel before Excel is made
                ' visible.
                goExcel.SetParent(pnl3_4.Handle.ToInt32)
                goExcel.SetAppSize(pnl3_4, False, True)

                goExcel.ExcelApp.Visible = True
                ' Saving writes to msTempLogFile, the file that was opened, not to msLogFile.
                goExcel.ExcelApp.ActiveWorkbook.Save()
                moStatusBar.progressBar.Visible = False
                moStatusBar.progressBar1.Visible = False
                dSheetData = Nothing
                dSheet = Nothing
                dbookExcel = Nothing
                ' Exit Sub still runs the outer Finally, which restores the cursor.
                Exit Sub

            Catch oExcepn As Exception
                ' On error the progress bars are hidden and the message is shown; the workbook is
                ' left open in whatever state it had reached.
                Console.Write(oExcepn.Message)
                moStatusBar.progressBar.Visible = False
                moStatusBar.progressBar1.Visible = False
                MessageBox.Show(oExcepn.Message)
            End Try
        Finally
            Me.Cursor = Cursors.Default
        End Try
    End Sub

#End Region


End Class
