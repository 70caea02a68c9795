' Builds the Excel report for a user-defined formula calculation. It copies the log template to a
' temp file and opens it. The summary sheet gets one row per distinct area, one value column per
' selected indicator/subgroup pair and a live Excel formula column. The log sheet gets one row per
' matched data value. Values come from the form's presentation DataView, which is filtered
' repeatedly and has its filter and sort restored in Finally. The finished workbook is embedded in
' a panel and saved. Entries in miSelNId and miSelNId2 must line up by position, and each miSelNId
' entry must split on "_" into an indicator and a subgroup NId.
Imports GaltaRio.Lib.DI_LibBAL
Imports GaltaRio.Lib.DI_LibDAL


Imports GaltaRio.Lib.DI_LibSDMX



Partial Public Class frmCalculates
    Inherits UC.DI_UCRTLControl.RTLForm

#Region " FillUserDefinedFormulaSummaryLog_old "

    ''' <summary>
    ''' Errors are not rethrown; they go to the console and a message box, and the progress bars are
    ''' hidden.
    ''' </summary>
    Private Sub FillUserDefinedFormulaSummaryLog_old()

        ' Declared outside the Try so Finally can restore them; if an error occurs before the sort
        ' is captured, sOrigSort stays Nothing and no restore happens.
        Dim sOrigFilter As String = Nothing, sOrigSort As String = Nothing

        Try
            Me.Cursor = Cursors.WaitCursor

            Dim dvServer As DataView
            Dim i As Integer = 0, lRow As Integer, k As Integer, lCol As Integer, sIndNId As String = "", sSubGrpNId As String = ""
            Dim sOldFilter As String
            Dim sDelimStr As String()

            Dim DataWhouseStrtRow As Integer, DataWhouseEndRow As Integer, pdvt As Object, colEnd As Integer

            Dim rngStartCell As Object, rngEndCell As Object

            SetLocalProgressbar(Me.moStatusBar.progressBar, 1, 100)

            '----------------------------------Excel-------------------------------------------

            Dim bExists As Boolean = System.IO.File.Exists(msLogFile)
            ' The template is copied over the temp file only when it exists; the workbook opened
            ' below is always the temp copy, never the template itself.
            If bExists = True Then
                System.IO.File.Copy(msLogFile, msTempLogFile, True)
            End If

            goExcel.ExcelApp.Workbooks.Open(msTempLogFile)

            '-----------Excel objects----------
            Dim wkbookExcel As Object = goExcel.ExcelApp.ActiveWorkbook
            ' The template must hold at least two sheets; they are renamed to the localized
            ' summary and log names.
            Dim wsSheet1_Summary As Object = wkbookExcel.Sheets(1)
            Dim wsSheet2_Log As Object = wkbookExcel.Sheets(2)


            wsSheet1_Summary.Name = msLangugeString.SUMMARY
            wsSheet2_Log.name = msLangugeString.LOG

            Dim mdvCalculateDataLog As DataView

            Me.moStatusBar.progressBar.Value = 10
            ' This assigns the same DataView object, not a copy, so every filter and sort change
            ' below also changes the form's view; that is why Finally restores them.
            mdvCalculateDataLog = mdvPresentationData


            ' Placeholder only; it is resized once the number of areas is known.
            Dim oObj(0, 7)


            rngStartCell = wsSheet1_Summary
            rngStartCell.Cells(1, 1) = msLangugeString.VAR_WIZARD_NAME
            rngStartCell.Cells(3, 1) = msLangugeString.sMODULE
            rngStartCell.Cells(3, 2) = msLangugeString.VAR_WIZARD_NAME
            rngStartCell.Cells(4, 1) = msLangugeString.DATE_TIME
            rngStartCell.Cells(4, 2) = msTimeStamp
            rngStartCell.Cells(5, 1) = msLangugeString.LOG_FILE_NAME
            rngStartCell.Cells(5, 2) = "Log_User Defined Formula (" & msTimeStamp & ").xls"


            rngStartCell.Cells(7, 1) = msLangugeString.DECIMALPLACES
            rngStartCell.Cells(7, 2) = nud6_2_Decimals.Value


            rngStartCell.Cells(10, 1) = msLangugeString.AREAID
            rngStartCell.Cells(10, 2) = msLangugeString.AREANAME


            ' The formula caption sits right after area ID, area name and one column per
            ' selection; with 3 selections it lands in column 6.
            rngStartCell.Cells(10, (2 + miSelNId.Count) + 1) = txt6_1_FullFormula.Text




            moStatusBar.progressBar.Value = 25

            ' Builds comma lists for the IN filters, e.g. "12_5" and "14_7" give "12,14" and
            ' "5,7". It also writes each selection's first two list-view subitems into rows 9 and
            ' 10, starting at column 3.
            For lRow = 0 To miSelNId.Count - 1

                sDelimStr = miSelNId.Item(lRow).Split("_")
                If lRow = 0 Then
                    sIndNId = sDelimStr(0)
                    sSubGrpNId = sDelimStr(1)
                Else
                    sIndNId = sIndNId & "," & sDelimStr(0)
                    sSubGrpNId = sSubGrpNId & "," & sDelimStr(1)
                End If

                rngStartCell.Cells(9, (3 + lRow)) = Me.lv6_1_Available.Items.Item(miSelNId2.Item(lRow)).SubItems(0).Text
                rngStartCell.Cells(10, (3 + lRow)) = Me.lv6_1_Available.Items.Item(miSelNId2.Item(lRow)).SubItems(1).Text
            Next


            ' The existing view filter is ANDed in front so per-area lookups stay within what the
            ' user is currently viewing.
            If mbShowSubgroup = True Then
                sOldFilter = "Indicator_NId IN (" + sIndNId + ") AND Subgroup_Val_NId IN (" + sSubGrpNId + ")"
            Else
                sOldFilter = "Indicator_NId IN (" + sIndNId + ")"
            End If

            If mdvCalculateDataLog.RowFilter = "" Then
            Else
                sOldFilter = mdvCalculateDataLog.RowFilter & " AND " & sOldFilter
            End If


            ' ------------ Rows ---------------

            sOrigFilter = mdvCalculateDataLog.RowFilter
            sOrigSort = mdvCalculateDataLog.Sort
            ' Sorting by Area_ID puts equal IDs next to each other, so the next loop can find
            ' distinct areas by comparing against the previously written cell.
            mdvCalculateDataLog.Sort = " Area_ID ASC"

            DataWhouseStrtRow = 12
            For lRow = 0 To (mdvCalculateDataLog.Count - 1)

                ' Compares with the cell above the next free row (row 11, blank, for the first
                ' area); & "" turns an empty cell into "". Only the original filter applies here,
                ' so every area in the view gets a row.
                If mdvCalculateDataLog(lRow)("Area_ID") <> rngStartCell.Cells((i + DataWhouseStrtRow) - 1, 1).Value & "" Then

                    rngStartCell.Cells(i + DataWhouseStrtRow, 1) = mdvCalculateDataLog(lRow)("Area_ID")
                    rngStartCell.Cells(i + DataWhouseStrtRow, 2) = mdvCalculateDataLog(lRow)("Area_Name")
                    i = i + 1
                End If

            Next

            ' For example, 4 distinct areas occupy rows 12 to 15.
            DataWhouseEndRow = DataWhouseStrtRow + i - 1
            moStatusBar.progressBar.Value = 35

            ReDim msDataArray(i - 1, 5)
            Dim xIndex As Boolean
            ' Room for a header row, one row per selection for each area, and a blank separator
            ' after each area; 4 areas and 3 selections give 19 rows.
            ReDim oObj((i * miSelNId.Count) + i + 2, 7)

            oObj(0, 0) = msLangugeString.AREAID
            oObj(0, 1) = msLangugeString.AREANAME
            oObj(0, 2) = msLangugeString.INDICATOR
            oObj(0, 3) = msLangugeString.SUBGROUP
            oObj(0, 4) = msLangugeString.TIME
            oObj(0, 5) = msLangugeString.DATAVALUE
            oObj(0, 6) = msLangugeString.UNIT
            oObj(0, 7) = msLangugeString.SOURCE
            ' Data starts at index 2, leaving index 1 blank under the header.
            k = k + 2


            For lRow = DataWhouseStrtRow To DataWhouseEndRow
                For lCol = 0 To miSelNId.Count - 1
                    colEnd = 3 + lCol
                    sDelimStr = miSelNId.Item(lCol).Split("_")

                    ' The filter is rebuilt from sOldFilter on every pass so clauses from the
                    ' previous pair do not pile up; Area_ID is compared as quoted text.
                    mdvCalculateDataLog.RowFilter = sOldFilter & " AND Area_ID = '" & rngStartCell.Cells(lRow, 1).value & "'"

                    ' dvServer is the same view, so the next line narrows mdvCalculateDataLog
                    ' itself to one area, indicator and subgroup; only its first matching row is
                    ' used.
                    dvServer = mdvCalculateDataLog
                    dvServer.RowFilter = dvServer.RowFilter & " AND Indicator_NId=" & sDelimStr(0) & " AND Subgroup_Val_NId =" & sDelimStr(1)

                    If mdvCalculateDataLog.Count > 0 Then
                        rngStartCell.Cells(lRow, colEnd) = mdvCalculateDataLog.Item(0)("Data_Value")

                        ' Area ID, area name and the msDataArray row are taken once per area, from
                        ' the first selection that has data.
                        If Not xIndex Then
                            oObj(k, 0) = mdvCalculateDataLog.Item(0)("Area_ID")
                            oObj(k, 1) = mdvCalculateDataLog.Item(0)("Area_Name")

                            msDataArray(lRow - DataWhouseStrtRow, 0) = mdvCalculateDataLog.Item(0)("TimePeriod")
                            msDataArray(lRow - DataWhouseStrtRow, 1) = mdvCalculateDataLog.Item(0)("Area_ID")
                            msDataArray(lRow - DataWhouseStrtRow, 2) = mdvCalculateDataLog.Item(0)("Area_Name")
                            msDataArray(lRow - DataWhouseStrtRow, 4) = cbo6_2_Subgroup.Text
                            msDataArray(lRow - DataWhouseStrtRow, 5) = mdvCalculateDataLog.Item(0)("IC_Name")
                            xIndex = True

                        End If
                        oObj(k, 2) = mdvCalculateDataLog.Item(0)("Indicator_Name")
                        oObj(k, 3) = mdvCalculateDataLog.Item(0)("Subgroup_Val")
                        oObj(k, 4) = mdvCalculateDataLog.Item(0)("TimePeriod")
                        oObj(k, 5) = mdvCalculateDataLog.Item(0)("Data_Value")
                        oObj(k, 6) = mdvCalculateDataLog.Item(0)("Unit_Name")
                        oObj(k, 7) = mdvCalculateDataLog.Item(0)("IC_Name")
                        k = k + 1

                    End If


                Next

                ' The extra step leaves a blank log row between areas, and resetting xIndex lets
                ' the next area record its own details.
                k = k + 1
                xIndex = False
            Next

            colEnd = (3 + miSelNId.Count)
            Dim sFormulaExcel As String
            sFormulaExcel = txt6_1_Formula.Text
            ' Wraps each identifier in underscores so it can be replaced as a whole token, e.g.
            ' "A+B" becomes "_A_+_B_".
            For lRow = 0 To msIdentifierChar.Count - 1

                sFormulaExcel = sFormulaExcel.Replace(msIdentifierChar(lRow), "_" & msIdentifierChar(lRow) & "_")

            Next


            For lRow = 0 To miSelNId.Count - 1
                ' Each selection's identifier (subitem 2) becomes its cell on the first data row,
                ' with "$" removed so the reference shifts row by row under AutoFill; "_A_" might
                ' become C12.
                sFormulaExcel = sFormulaExcel.Replace("_" & Me.lv6_1_Available.Items.Item(miSelNId2.Item(lRow)).SubItems(2).Text & "_", Replace(rngStartCell.Cells(DataWhouseStrtRow, 3 + lRow).Address, "$", ""))
            Next

            ' TYPE returns 16 for an Excel error value, so errors show as blank cells. Otherwise
            ' the result is rounded to the places in B7, which keeps its "$" and stays fixed when
            ' filled down.
            sFormulaExcel = "IF(TYPE(" & sFormulaExcel & ")=16,""""," & "ROUND(" & sFormulaExcel & "," & rngStartCell.Cells(7, 2).Address & "))"

            Dim sFormulaCellRange, sFormulaCellsFill As String
            sFormulaCellRange = rngStartCell.Cells(DataWhouseStrtRow, colEnd).Address

            ' - - - Formula - - -
            rngStartCell.Range(sFormulaCellRange).Formula = "= " & sFormulaExcel

            rngEndCell = rngStartCell.Range(Replace(rngStartCell.Cells(DataWhouseStrtRow, colEnd).Address, "$", ""))

            ' AutoFill runs only when there is more than one area row, since with a single area
            ' the source and destination would be the same cell.
            If Replace(rngStartCell.Cells(DataWhouseStrtRow, colEnd).Address, "$", "") <> Replace(rngStartCell.Cells(DataWhouseEndRow, colEnd).Address, "$", "") Then

                sFormulaCellsFill = Replace(rngStartCell.Cells(DataWhouseStrtRow, colEnd).Address, "$", "") & ":" & Replace(rngStartCell.Cells(DataWhouseEndRow, colEnd).Address, "$", "")
                Dim AutoFillTo As Object = rngStartCell.Range(sFormulaCellsFill)
                rngEndCell.AutoFill(Destination:=AutoFillTo)

            End If


            ' Font and width formatting spans from column 1 to four columns past the formula
            ' column.
            With rngStartCell.Application.Range(rngStartCell.Cells(1, 1), rngStartCell.Cells(DataWhouseEndRow, colEnd + 4)).Font
                .Name = goUserPreference.Language.FontName
            End With


            With rngStartCell.Application.Range(rngStartCell.Cells(1, 1), rngStartCell.Cells(DataWhouseEndRow, colEnd + 4)).Font
                .Size = goUserPreference.Language.FontSize
            End With


            With rngStartCell.Application.Range(rngStartCell.Cells(7, 1), rngStartCell.Cells(DataWhouseEndRow, colEnd + 4)).Columns
                .AutoFit()
            End With


            'Header formating
            With rngStartCell.Cells(1, 1).Font
                .Bold = True
            End With
            With rngStartCell.Cells(1, 1).Font
                .Italic = True
            End With

            With rngStartCell.Cells(1, 1).Font
                .SIZE = miTitleFontSize
            End With


            ' Releases the COM reference to the summary sheet before the log sheet is written.
            rngStartCell = Nothing

            moStatusBar.progressBar.Value = 45

            '------------Creating log file----------

            pdvt = wsSheet2_Log
            pdvt.Cells(1, 1) = msLangugeString.VAR_LOG_NAME
            pdvt.Cells(3, 1) = msLangugeString.sMODULE
            pdvt.Cells(3, 2) = msLangugeString.VAR_WIZARD_NAME
            pdvt.Cells(4, 1) = msLangugeString.DATE_TIME
            pdvt.Cells(4, 2) = msTimeStamp
            pdvt.Cells(5, 1) = msLangugeString.LOG_FILE_NAME
            pdvt.Cells(5, 2) = "Log_User Defined Formula (" & msTimeStamp & ").xls"

            ' Log data starts at row 9, below the header block; the whole oObj array is written in
            ' one range assignment sized to its rows and 8 columns.
            DataWhouseStrtRow = 9
            pdvt.Application.Range(pdvt.Cells(DataWhouseStrtRow, 1), pdvt.Cells(DataWhouseStrtRow + oObj.GetLength(0) - 1, 8)).Value = oObj

            With pdvt.Application.Range(pdvt.Cells(DataWhouseStrtRow - 2, 1), pdvt.Cells(DataWhouseStrtRow + oObj.GetLength(0) - 1, 8)).Columns
                .AutoFit()
            End With


            With pdvt.Application.Range(pdvt.Cells(1, 1), pdvt.Cells(DataWhouseStrtRow + oObj.GetLength(0) - 1, 8)).Font
                .Name = goUserPreference.Language.FontName
            End With


            With pdvt.Application.Range(pdvt.Cells(1, 1), pdvt.Cells(DataWhouseStrtRow + oObj.GetLength(0) - 1, 8)).Font
                .Size = goUserPreference.Language.FontSize
            End With


            'Header formating
            With pdvt.Cells(1, 1).Font
                .Bold = True
            End With
            With pdvt.Cells(1, 1).Font
                .Italic = True
            End With

            With pdvt.Cells(1, 1).Font
                .SIZE = miTitleFontSize
            End With

            pdvt = Nothing

            moStatusBar.progressBar.Value = 100

            ' Activates A1 on the summary sheet, then embeds Excel in panel pnl6_3, shows it and
            ' saves the temp workbook.
            wkbookExcel.Sheets(1).Cells(1, 1).Activate()

            goExcel.SetParent(pnl6_3.Handle.ToInt32)
            goExcel.SetAppSize(pnl6_3)
            goExcel.ExcelApp.Visible = True

            goExcel.ExcelApp.ActiveWorkbook.Save()

            moStatusBar.progressBar.Visible = False
            moStatusBar.progressBar1.Visible = False

            wsSheet1_Summary = Nothing
            wsSheet2_Log = Nothing


            wkbookExcel = Nothing

        Catch ex As Exception
            Console.Write(ex.Message)
            moStatusBar.progressBar.Visible = False
            moStatusBar.progressBar1.Visible = False
            MessageBox.Show(ex.Message)
        Finally
            ' sOrigFilter is captured just before sOrigSort, so a non-Nothing sort means both are
            ' valid to restore onto mdvPresentationData.
            If sOrigSort IsNot Nothing Then
                mdvPresentationData.RowFilter = sOrigFilter
                mdvPresentationData.Sort = sOrigSort
            End If
            Me.Cursor = Cursors.Default

        End Try


    End Sub

#End Region


End Class
