' Builds a "100 minus" log workbook for one indicator. It filters the shared presentation view to
' that indicator and turns the sorted rows into two object arrays, which are written in bulk to a
' Summary sheet and a Log sheet. The summary sheet then replaces the complement column with ROUND
' formulas tied to a decimal places cell. Distinct subgroups met on the way are looked up again to
' fill the subgroup names and GUIDs of moDESheetInfo. Excel is then embedded in pnl2_3 and the
' workbook is saved.
Option Explicit On 

Imports System.Collections.Specialized

Imports GaltaRio.Lib.DI_LibDAL
Imports GaltaRio.Lib.DI_LibDAL.Connection
Imports GaltaRio.Lib.DI_LibDAL.Queries
Imports GaltaRio.Lib.DI_LibBAL

Partial Public Class frmCalculates
    Inherits UC.DI_UCRTLControl.RTLForm

#Region " CODE FOR 100 MINUS OPERATOR SUMMARY LOG REMOVED AND REPLACED BY CODE FOR GENERIC LOG"

    ''' <summary>
    ''' Builds the Summary and Log sheets for the first selected indicator in a local copy of the
    ''' log workbook, shows Excel inside pnl2_3 and saves. Any error is shown to the user and hides
    ''' the progress bar, and the cursor is reset in Finally either way.
    ''' </summary>
    Private Sub Fill100MinusSummaryLog_Old()
        '---Not in User Control because folder structure is different for DE
        '    and to copy over secondary excel places difficult
        Dim dvRowView As DataRowView
        Dim dv As DataView
        Dim bk As Object
        Dim sh As Object
        Dim lnCount As Integer
        Dim lnC, lnR, lnRows, lnCols As Integer
        Dim vaArray As Object(,)
        Dim dataArray As Object(,)
        Dim colSubgroup As StringCollection
        Dim sSQL, sPrevID As String
        Dim v As Object, r As Object
        Dim strRange, strDestCell, strRngFormula, strLowerRow As String

        Try
            Cursor = Cursors.WaitCursor
            lnR = 0
            colSubgroup = New StringCollection

            Me.SetLocalProgressbar(moStatusBar.progressBar, 1, 100)

            'Is log file located on network? If so copy to local folder
            If System.IO.File.Exists(msLogFile) Then
                ' The copy overwrites any earlier temp file; when msLogFile is absent, the open
                ' below uses whatever already sits at msTempLogFile.
                System.IO.File.Copy(msLogFile, msTempLogFile, True)
            End If
            goExcel.ExcelApp.Workbooks.Open(msTempLogFile)

            ' bk relies on the workbook just opened becoming the active one.
            bk = goExcel.ExcelApp.ActiveWorkbook

            ' Excel sheet indexes start at 1, so the template must hold at least two sheets.
            sh = bk.Sheets(1)
            Dim shLoc As Object
            shLoc = bk.Sheets(2)

            sh.Name = msLangugeString.SUMMARY
            shLoc.name = msLangugeString.LOG

            moStatusBar.progressBar.Value = 10

            ' DataView is a reference type, so the filter and sort set below stay on
            ' mdvPresentationData after this method returns.
            dv = mdvPresentationData

            ' An existing filter is kept and narrowed with AND; only the first selected list item
            ' is used, and its Tag supplies the indicator NId.
            If dv.RowFilter = "" Then
                dv.RowFilter = "Indicator_NId = " & lv2_1_Selected.Items(0).Tag
            Else
                dv.RowFilter = dv.RowFilter & " AND Indicator_NId = " & lv2_1_Selected.Items(0).Tag
            End If

            ' Sorting by Area_ID keeps each area's rows together, which lets both loops detect a
            ' new area by comparing with the previous ID.
            dv.Sort = " Area_ID ASC"
            ' msDataArray gets one row per view row and six columns; column 3 is not written here.
            ReDim msDataArray(dv.Count - 1, 5)
            ' Row 0 is the header, row 1 stays blank, and view rows start at row 2; three view
            ' rows give a 5 by 8 array.
            ReDim dataArray(dv.Count - 1 + 2, 7)        'Local computation log

            dataArray(0, 0) = msLangugeString.AREAID
            dataArray(0, 1) = msLangugeString.AREANAME
            dataArray(0, 2) = lv2_1_Selected.Items(0).SubItems(0).Text
            dataArray(0, 3) = msLangugeString.VAR_WIZARD_NAME
            dataArray(0, 4) = msLangugeString.SUBGROUP
            dataArray(0, 5) = msLangugeString.TIME
            dataArray(0, 6) = msLangugeString.UNIT
            dataArray(0, 7) = msLangugeString.SOURCE

            sPrevID = ""
            ' lnCount starts at 0, so data begins at row 2, after the header and the blank row.
            lnCount += 2
            For Each dvRowView In dv
                ' Area ID and name go only on the first row of each area, leaving later rows of
                ' that area blank; lnR counts the areas for sizing vaArray.
                If sPrevID <> dvRowView("Area_ID") Then
                    lnR += 1
                    sPrevID = dvRowView("Area_ID")
                    dataArray(lnCount, 0) = dvRowView("Area_ID")
                    dataArray(lnCount, 1) = dvRowView("Area_Name")
                End If

                dataArray(lnCount, 2) = dvRowView("Data_Value")
                ' Complement of the value, e.g. 37.5 gives 62.5; on the sheet this column is later
                ' overwritten by a formula from its first data row.
                dataArray(lnCount, 3) = 100 - dvRowView("Data_Value")
                dataArray(lnCount, 4) = dvRowView("Subgroup_Val")

                ' Each subgroup NId is kept once, in first-seen order, to size the moDESheetInfo
                ' arrays.
                If Not colSubgroup.Contains(dvRowView("Subgroup_Val_NId")) Then
                    colSubgroup.Add(dvRowView("Subgroup_Val_NId"))
                End If

                dataArray(lnCount, 5) = dvRowView("TimePeriod")
                dataArray(lnCount, 6) = dvRowView("Unit_Name")
                dataArray(lnCount, 7) = dvRowView("IC_Name")

                ' lnCount - 2 maps back to the 0-based view row.
                msDataArray(lnCount - 2, 0) = dvRowView("TimePeriod")
                msDataArray(lnCount - 2, 1) = dvRowView("Area_ID")
                msDataArray(lnCount - 2, 2) = dvRowView("Area_Name")
                msDataArray(lnCount - 2, 4) = dvRowView("Subgroup_Val")
                msDataArray(lnCount - 2, 5) = dvRowView("IC_Name")
                lnCount += 1
            Next 'row

            ' The Log layout uses one header row, one blank row before each area and one row per
            ' view row, so this size leaves one spare row.
            ReDim vaArray(dv.Count - 1 + lnR + 2, 8)
            vaArray(0, 0) = msLangugeString.AREAID
            vaArray(0, 1) = msLangugeString.AREANAME
            vaArray(0, 2) = msLangugeString.INDICATOR
            vaArray(0, 3) = msLangugeString.SUBGROUP
            vaArray(0, 4) = msLangugeString.TIME
            vaArray(0, 5) = msLangugeString.DATAVALUE
            vaArray(0, 6) = msLangugeString.UNIT
            vaArray(0, 7) = msLangugeString.SOURCE
            vaArray(0, 8) = msLangugeString.VAR_WIZARD_NAME

            sPrevID = ""
            ' Incremented on the first area, so data starts at row 2. With area A (2 rows) then B
            ' (1 row), A fills rows 2 and 3, row 4 stays blank and B lands on row 5.
            lnCount = 1
            ' For Each takes its own enumerator, so this pass also starts from the first sorted
            ' row.
            dv.GetEnumerator.Reset()
            For Each dvRowView In dv
                If sPrevID <> dvRowView("Area_ID") Then
                    lnCount += 1
                    sPrevID = dvRowView("Area_ID")
                    vaArray(lnCount, 0) = dvRowView("Area_ID")
                    vaArray(lnCount, 1) = dvRowView("Area_Name")
                End If

                vaArray(lnCount, 2) = dvRowView("Indicator_Name")
                vaArray(lnCount, 3) = dvRowView("Subgroup_Val")
                vaArray(lnCount, 4) = dvRowView("TimePeriod")
                vaArray(lnCount, 5) = dvRowView("Data_Value")
                vaArray(lnCount, 6) = dvRowView("Unit_Name")
                vaArray(lnCount, 7) = dvRowView("IC_Name")
                vaArray(lnCount, 8) = 100 - dvRowView("Data_Value")
                lnCount += 1
            Next 'row

            ' Both arrays are sized to the number of distinct subgroups; with none, they get upper
            ' bound -1.
            ReDim moDESheetInfo.Subgroup(colSubgroup.Count - 1)
            ReDim moDESheetInfo.SubgroupGUID(colSubgroup.Count - 1)

            For lnCount = 0 To colSubgroup.Count - 1
                sSQL = goDIQueries.Subgroup.GetSubgroupVals(FilterFieldType.NId, colSubgroup(lnCount))
                dv = goDIConnection.ExecuteDataTable(sSQL).DefaultView
                moDESheetInfo.Subgroup(lnCount) = dv(0).Item("Subgroup_Val")
                If dv.Count > 0 Then
                    ' The stored GUID comes from the query row; when no row comes back, a new
                    ' random GUID is used.
                    moDESheetInfo.SubgroupGUID(lnCount) = dv(0).Item("Subgroup_Val_GId")
                Else
                    moDESheetInfo.SubgroupGUID(lnCount) = Guid.NewGuid.ToString
                End If
            Next

            With sh
                .Cells(1, 1) = msLangugeString.VAR_WIZARD_NAME
                .Cells(3, 1) = msLangugeString.sMODULE
                .Cells(3, 2) = msLangugeString.VAR_WIZARD_NAME
                .Cells(4, 1) = msLangugeString.DATE_TIME
                .Cells(4, 2) = msTimeStamp
                .Cells(5, 1) = msLangugeString.LOG_FILE_NAME
                .Cells(5, 2) = "Log_100 Minus (" & msTimeStamp & ").xls"
                .Cells(7, 1) = msLangugeString.DECIMALPLACES
                ' B7 holds the decimal places; the ROUND formulas point to it absolutely, so
                ' editing B7 re-rounds every complement.
                .Cells(7, 2) = nud2_2_Decimals.Value

                'Begin setting summary log
                moStatusBar.progressBar.Value = 25
                ' One bulk assignment writes the whole array from A9, e.g. three view rows fill
                ' A9:H13.
                .Application.Range(.Cells(9, 1), .Cells(9 + dataArray.GetLength(0) - 1, 8)).Value = dataArray

                moStatusBar.progressBar.Value = 35
                ' Data starts at row 11 because the header is on row 9 and row 10 is blank.
                lnRows = 11
                ' Last data row: with three view rows, 11 + 5 - 1 - 2 = 13.
                lnCols = lnRows + dataArray.GetLength(0) - 1 - 2
                lnC = 4

                strRngFormula = ""

                ' Stripping the $ keeps the C reference relative, so AutoFill shifts it to C12,
                ' C13 and so on, while $B$7 stays fixed: D11 becomes ROUND(100 - C11,$B$7).
                strRngFormula = "ROUND(100 - " & Replace(.Cells(lnRows, 3).Address, "$", "") & "," & .Cells(7, 2).Address & ")"

                strRange = .Cells(lnRows, lnC).Address
                .Range(strRange).Formula = "= " & strRngFormula

                v = .Range(Replace(.Cells(lnRows, lnC).Address, "$", ""))
                ' With a single data row the first and last cells match, so no fill is needed.
                If Replace(.Cells(lnRows, lnC).Address, "$", "") <> Replace(.Cells(lnCols, lnC).Address, "$", "") Then
                    strDestCell = Replace(.Cells(lnRows, lnC).Address, "$", "") & ":" & Replace(.Cells(lnCols, lnC).Address, "$", "")
                    r = .Range(strDestCell)
                    v.AutoFill(Destination:=r)
                End If

                ' Column 8 (H) is the last column of the summary table.
                lnC = 8

                ' Added to set the Font of Excel file
                .Application.Range(.Cells(1, 1), .Cells(lnCols, lnC)).Font.Name = goUserPreference.Language.FontName
                .Application.Range(.Cells(1, 1), .Cells(lnCols, lnC)).Font.Size = goUserPreference.Language.FontSize
                .Application.Range(.Cells(9, 1), .Cells(lnCols, lnC)).Columns.AutoFit()
                ' Column E holds the subgroup text on this sheet.
                .Application.Range(.Cells(lnRows, 5), .Cells(lnCols, 5)).HorizontalAlignment = -4131 'xlLeft
                .Cells(1, 1).Font.Bold = True
                .Cells(1, 1).Font.Italic = True
                .Cells(1, 1).Font.SIZE = miTitleFontSize
            End With

            moStatusBar.progressBar.Value = 45
            With shLoc
                .Cells(1, 1) = msLangugeString.VAR_LOG_NAME
                .Cells(3, 1) = msLangugeString.sMODULE
                .Cells(3, 2) = msLangugeString.VAR_WIZARD_NAME
                .Cells(4, 1) = msLangugeString.DATE_TIME
                .Cells(4, 2) = msTimeStamp
                .Cells(5, 1) = msLangugeString.LOG_FILE_NAME
                .Cells(5, 2) = "Log_100 Minus (" & msTimeStamp & ").xls"

                'Set the arrays 
                lnRows = 9
                ' The Log array goes to A9 across nine columns (A:I).
                .Application.Range(.Cells(lnRows, 1), .Cells(lnRows + vaArray.GetLength(0) - 1, 9)).Value = vaArray
                .Application.Range(.Cells(lnRows, 1), .Cells(lnRows + vaArray.GetLength(0) - 1, 9)).Columns.AutoFit()
                ' Column E holds the time period on this sheet.
                .Application.Range(.Cells(lnRows, 5), .Cells(lnRows + vaArray.GetLength(0) - 1, 5)).HorizontalAlignment = -4131 'xlLeft

                .Application.Range(.Cells(1, 1), .Cells(lnRows + vaArray.GetLength(0) - 1, 9)).Font.Name = goUserPreference.Language.FontName
                .Application.Range(.Cells(1, 1), .Cells(lnRows + vaArray.GetLength(0) - 1, 9)).Font.Size = goUserPreference.Language.FontSize
                .Cells(1, 1).Font.Bold = True
                .Cells(1, 1).Font.Italic = True
                .Cells(1, 1).Font.SIZE = miTitleFontSize
            End With

            moStatusBar.progressBar.Value = 100
            ' Selecting A1 on the Summary sheet puts the title in view when Excel is shown.
            bk.Sheets(1).Cells(1, 1).Activate()

            ' Excel's window is reparented into pnl2_3 and sized to it before it is made visible.
            goExcel.SetParent(pnl2_3.Handle.ToInt32)
            goExcel.SetAppSize(Me.pnl2_3, False, True)
            ' Save writes to msTempLogFile, the path the workbook was opened from, not to
            ' msLogFile.
            goExcel.ExcelApp.Visible = True
            'Save again and release objects
            goExcel.ExcelApp.ActiveWorkbook.Save()

            moStatusBar.progressBar.Visible = False
            moStatusBar.progressBar1.Visible = False

            ' Only the local references are cleared; the workbook stays open in the embedded
            ' Excel.
            sh = Nothing
            shLoc = Nothing
            bk = Nothing

        Catch ex As Exception
            ' On failure the message goes to the console and a message box, and both progress bars
            ' are hidden.
            System.Console.Write(ex.Message)
            moStatusBar.progressBar.Visible = False
            moStatusBar.progressBar1.Visible = False
            MessageBox.Show(ex.Message)
        Finally
            ' Runs on success and failure alike, so the wait cursor never stays on.
            Me.Cursor = Cursors.Default
        End Try
    End Sub

#End Region

End Class
