' Builds the Excel log workbook for a unit transformation of one indicator. A template is copied
' to a temp path and opened through the shared Excel instance, and its first two sheets are
' renamed as summary and log. The form's presentation view is filtered to the first selected
' indicator, sorted by area and unit, and walked twice: once into a raw-data array with each row's
' conversion factor, and once into an area-grouped array with a blank row before each area. The
' first pass also fills msDataArray and collects distinct subgroup NIds, whose values and GUIDs
' are then looked up into moDESheetInfo. The summary sheet gets a rounding formula, value times
' factor, filled down all rows; the workbook is then embedded in pnl5_4, shown and saved.
Imports SpreadsheetGear
Imports GaltaRio.Lib.DI_LibDAL
Imports System.IO
Imports GaltaRio.Lib.DI_LibBAL.Utility
Imports GaltaRio.Lib.DI_LibBAL.UI.ExportToSelectedFormats
Imports Microsoft.Office.Core
Partial Public Class frmCalculates
    Inherits UC.DI_UCRTLControl.RTLForm
#Region "Function Create Transform Unit Summary Log file"
    ''' <summary>
    ''' Expects lv5_1_Selected to hold at least one item, since only Items(0) is read. Expects
    ''' dg5_2_Conversion to be bound to a DataView with Unit_NId and Factor columns. Any error is
    ''' caught below, so a partly filled workbook can stay open in Excel.
    ''' </summary>
    Private Sub FillTransformUnitSummaryLog_old()

        Dim oSummarySheet, oRawDataSheet As Object
        Dim mdvLogFileData As DataView
        Dim mdvSubgroupvals As DataView
        Dim drData As DataRowView
        Dim currArea As String
        Dim c As Integer
        Dim rowcnt As Integer
        Dim col As Integer

        Dim arrRaw(,) As Object
        Dim arrUnit(,) As Object
        Dim objBook As Object
        Dim iAutoFill As Integer
        Dim i As Integer
        Dim sql As String
        Dim scInds As Collections.Specialized.StringCollection
        Dim hashConversion As Collections.Specialized.StringDictionary

        Dim strRange1, strRange2, objStartRange As String
        Dim srcRange, destRange As Object

        Try
            Me.Cursor = Cursors.WaitCursor
            c = 0

            scInds = New Collections.Specialized.StringCollection()

            SetLocalProgressbar(moStatusBar.progressBar, 1, 100)

            '' Open Blank Template file for Audit Trails
            If File.Exists(msLogFile) Then
                ' If the template is missing, the copy is skipped and whatever file already sits
                ' at msTempLogFile is opened next.
                File.Copy(msLogFile, msTempLogFile, True)
            End If

            goExcel.ExcelApp.Workbooks.Open(msTempLogFile)

            objBook = goExcel.ExcelApp.ActiveWorkbook

            oSummarySheet = objBook.Sheets(1)
            oRawDataSheet = objBook.Sheets(2)

            With oSummarySheet
                .Name = msLangugeString.SUMMARY
            End With

            With oRawDataSheet
                .name = msLangugeString.LOG
            End With

            moStatusBar.progressBar.Value = 10

            ' This is the same DataView object, not a copy, so the filter and sort set below
            ' remain on mdvPresentationData after this method. A second run appends another
            ' Indicator_NId clause to the existing filter.
            mdvLogFileData = mdvPresentationData

            'Filter Reponse Data By selected Indicators
            If mdvLogFileData.RowFilter = "" Then
                mdvLogFileData.RowFilter = "Indicator_NId = " & lv5_1_Selected.Items(0).Tag
            Else
                mdvLogFileData.RowFilter &= " AND Indicator_NId = " & lv5_1_Selected.Items(0).Tag
            End If
            ' Sorting by Area_ID keeps all rows of one area together, which both loops below rely
            ' on to count and group areas by watching Area_ID change.
            mdvLogFileData.Sort = " Area_ID ASC, Unit_Name Asc"

            'Get COnversion FActor from Conversion Factor Data Grid 
            hashConversion = New Collections.Specialized.StringDictionary
            For Each drData In DirectCast(dg5_2_Conversion.DataSource, DataView)
                ' StringDictionary.Add throws on a duplicate key, so each Unit_NId may appear only
                ' once in the grid. The key is the NId as text, matching the CStr lookup in the
                ' loop.
                hashConversion.Add(CStr(drData("Unit_NId")), drData("Factor"))
            Next

            ReDim msDataArray(mdvLogFileData.Count - 1, 5)

            'Define Array to store records 
            'with conversion factor for selected indicator
            ReDim arrRaw(mdvLogFileData.Count - 1 + 2, 8)

            '''''fill Header in Array
            arrRaw(0, 0) = msLangugeString.AREAID
            arrRaw(0, 1) = msLangugeString.AREANAME
            arrRaw(0, 2) = msLangugeString.UNIT
            arrRaw(0, 3) = msLangugeString.DATAVALUE
            arrRaw(0, 4) = msLangugeString.CONVERSION_FACTOR
            ' The header of column 5 is the target unit text. Its data cells stay empty in the
            ' array and are filled in Excel by the ROUND formula further down.
            arrRaw(0, 5) = txt5_2_Unit.Text
            arrRaw(0, 6) = msLangugeString.SUBGROUP
            arrRaw(0, 7) = msLangugeString.TIME
            arrRaw(0, 8) = msLangugeString.SOURCE

            currArea = ""
            ' Records start at index 2, leaving index 1 as a blank row under the header; that is
            ' why the array has Count + 2 rows.
            col = 2

            '    ''''Fill Raw Data in Array
            For Each drData In mdvLogFileData


                ' c counts areas. Because rows are sorted by Area_ID, each change is a new area:
                ' IDs A, A, B give c = 2. c sizes arrUnit below.
                If currArea <> drData("Area_ID") Then
                    c = c + 1
                    currArea = drData("Area_ID")
                End If


                arrRaw(col, 0) = drData("Area_ID")
                arrRaw(col, 1) = drData("Area_Name")
                arrRaw(col, 2) = drData("Unit_Name")
                arrRaw(col, 3) = drData("Data_Value")
                ' A Unit_NId missing from the grid yields Nothing here, leaving an empty factor
                ' cell for the formula to multiply by.
                arrRaw(col, 4) = hashConversion(CStr(drData("Unit_NId")))
                arrRaw(col, 6) = drData("Subgroup_Val")
                ' Keeps each distinct subgroup NId once, in first-seen order; that order is the
                ' index into moDESheetInfo.Subgroup.
                If scInds.Contains(CStr(drData("Subgroup_Val_NId"))) = False Then
                    scInds.Add(CStr(drData("Subgroup_Val_NId")))
                End If

                arrRaw(col, 7) = drData("TimePeriod")
                arrRaw(col, 8) = drData("IC_Name")

                ' col - 2 maps the array row back to a zero-based record index.
                msDataArray(col - 2, 0) = drData("TimePeriod")
                msDataArray(col - 2, 1) = drData("Area_ID")
                msDataArray(col - 2, 2) = drData("Area_Name")
                msDataArray(col - 2, 4) = drData("Subgroup_Val")
                msDataArray(col - 2, 5) = drData("IC_Name")

                col = col + 1
            Next
            'Release Memory of Hash Table
            hashConversion = Nothing

            'Prepare data for conversion part
            ReDim arrUnit(mdvLogFileData.Count - 1 + c + 2, 7)
            '''''fill Header in Array
            arrUnit(0, 0) = msLangugeString.AREAID
            arrUnit(0, 1) = msLangugeString.AREANAME
            arrUnit(0, 2) = msLangugeString.INDICATOR
            arrUnit(0, 3) = msLangugeString.SUBGROUP
            arrUnit(0, 4) = msLangugeString.TIME
            arrUnit(0, 5) = msLangugeString.DATAVALUE
            arrUnit(0, 6) = msLangugeString.UNIT
            arrUnit(0, 7) = msLangugeString.SOURCE

            currArea = ""
            ' col is bumped on each new area before writing, so every area block is preceded by a
            ' blank row. For example, area A with 2 rows and area B with 1 row fill rows 2, 3 and
            ' 5, leaving 1 and 4 empty, which fits the Count + c + 2 rows allocated.
            col = 1

            ' ''''Fill Raw Data in Array
            mdvLogFileData.GetEnumerator.Reset()
            For Each drData In mdvLogFileData

                If currArea <> drData("Area_ID") Then
                    col = col + 1

                    currArea = drData("Area_ID")

                    ' Area ID and name go only on the first row of each area; later rows of that
                    ' area leave these columns blank.
                    arrUnit(col, 0) = drData("Area_ID")
                    arrUnit(col, 1) = drData("Area_Name")
                End If

                arrUnit(col, 2) = drData("Indicator_Name")
                arrUnit(col, 3) = drData("Subgroup_Val")
                arrUnit(col, 4) = drData("TimePeriod")
                arrUnit(col, 5) = drData("Data_Value")
                arrUnit(col, 6) = drData("Unit_Name")
                arrUnit(col, 7) = drData("IC_Name")
                col = col + 1

            Next

            ReDim moDESheetInfo.Subgroup(scInds.Count - 1)
            ReDim moDESheetInfo.SubgroupGUID(scInds.Count - 1)

            For i = 0 To scInds.Count - 1
                sql = goDIQueries.Subgroup.GetSubgroupVals(Queries.FilterFieldType.Subgroup_Val_NId, scInds(i))

                mdvSubgroupvals = goDIConnection.ExecuteDataTable(sql).DefaultView

                ' When no subgroup row is found, a fresh GUID is made and Subgroup(i) is left
                ' unset.
                If mdvSubgroupvals.Count > 0 Then
                    moDESheetInfo.Subgroup(i) = mdvSubgroupvals(0)("Subgroup_Val")
                    moDESheetInfo.SubgroupGUID(i) = mdvSubgroupvals(0)("Subgroup_Val_GId")
                Else
                    moDESheetInfo.SubgroupGUID(i) = Guid.NewGuid.ToString
                End If

            Next

            'Fill Title 
            With oSummarySheet
                'Fill Variable Name in Range
                .Cells(1, 1) = msLangugeString.VAR_WIZARD_NAME

                .Cells(3, 1) = msLangugeString.sMODULE
                .Cells(3, 2) = msLangugeString.VAR_WIZARD_NAME
                .Cells(4, 1) = msLangugeString.DATE_TIME
                .Cells(4, 2) = msTimeStamp

                .Cells(5, 1) = msLangugeString.LOG_FILE_NAME
                .Cells(5, 2) = "Log_Transform Unit (" & msTimeStamp & ").xls"


                'Decimal places
                .Cells(7, 1) = msLangugeString.DECIMALPLACES
                ' B7 holds the decimal places. The ROUND formula refers to it absolutely, so
                ' editing B7 in Excel re-rounds every converted value.
                .Cells(7, 2) = nud5_3_Decimals.Value


                .Cells(8, 3) = lv5_1_Selected.Items(0).SubItems.Item(0).Text()

                moStatusBar.progressBar.Value = 25

                ' arrRaw is pasted from row 9, with the header on 9, the blank row on 10 and the
                ' first record on 11. So rowcnt = 9 + (Count + 2) - 1 = Count + 10; for example, 3
                ' records end on row 13.
                rowcnt = 9 + arrRaw.GetLength(0) - 1
                col = 9
                '''''Copy Data in Excel
                .Application.Range(.Cells(9, 1), .Cells(rowcnt, col)).Value = arrRaw
                .Application.Range(.Cells(9, 1), .Cells(rowcnt, col)).Columns.AutoFit()

                .Application.Range(.Cells(8, 1), .Cells(rowcnt, col)).HorizontalAlignment = Excel.Constants.xlLeft
                ' Right-aligns columns D to F, which hold data value, factor and converted value.
                .Application.Range(.Cells(9, 4), .Cells(rowcnt, 6)).HorizontalAlignment = Excel.Constants.xlRight

                moStatusBar.progressBar.Value = 35

                'Auto Fill
                iAutoFill = 11
                col = 6

                strRange1 = ""
                ' Builds ROUND(D11*E11,$B$7): D and E are relative and B7 is absolute, so filling
                ' down shifts only the row of D and E.
                strRange1 = "ROUND(" & Replace(.Cells(iAutoFill, 4).Address, "$", "") & "*" & Replace(.Cells(iAutoFill, 5).Address, "$", "") & "," & .Cells(7, 2).Address & ")"

                strRange2 = .Cells(iAutoFill, col).Address
                .Range(strRange2).Formula = "= " & strRange1

                srcRange = .Range(Replace(.Cells(iAutoFill, col).Address, "$", ""))

                ' With a single record the first and last cells are the same, so the fill-down is
                ' skipped.
                If Replace(.Cells(iAutoFill, col).Address, "$", "") <> Replace(.Cells(rowcnt, col).Address, "$", "") Then
                    objStartRange = Replace(.Cells(iAutoFill, col).Address, "$", "") & ":" & Replace(.Cells(rowcnt, col).Address, "$", "")
                    destRange = .Range(objStartRange)

                    srcRange.AutoFill(Destination:=destRange)
                End If

                col = 9

                '''''Set Font
                .Application.Range(.Cells(1, 1), .Cells(rowcnt, col)).Font.Name = goUserPreference.Language.FontName
                .Application.Range(.Cells(1, 1), .Cells(rowcnt, col)).Font.Size = CSng(goUserPreference.Language.FontSize)

                .Cells(1, 1).Font.Bold = True
                .Cells(1, 1).Font.Italic = True
                .Cells(1, 1).Font.SIZE = miTitleFontSize

                .Cells(8, 3).Font.Bold = True
            End With

            moStatusBar.progressBar.Value = 45

            With oRawDataSheet
                'Fill Variable Name in Range
                .Cells(1, 1) = msLangugeString.VAR_LOG_NAME


                .Cells(3, 1) = msLangugeString.sMODULE
                .Cells(3, 2) = msLangugeString.VAR_WIZARD_NAME
                .Cells(4, 1) = msLangugeString.DATE_TIME
                .Cells(4, 2) = msTimeStamp

                .Cells(5, 1) = msLangugeString.LOG_FILE_NAME
                .Cells(5, 2) = "Log_Transform Unit (" & msTimeStamp & ").xls"

                iAutoFill = 9
                ' arrUnit has Count + c + 2 rows, so rowcnt = Count + c + 10. The header sits on
                ' row 9 and the first area on row 11.
                rowcnt = iAutoFill + arrUnit.GetLength(0) - 1
                col = 8
                '''''Copy Data in Excel
                .Application.Range(.Cells(iAutoFill, 1), .Cells(rowcnt, col)).Value = arrUnit
                .Application.Range(.Cells(iAutoFill, 1), .Cells(rowcnt, col)).Columns.AutoFit()

                ' Column E holds the time period.
                .Application.Range(.Cells(iAutoFill, 5), .Cells(rowcnt, 5)).HorizontalAlignment = Excel.Constants.xlLeft

                'Set Font
                .Application.Range(.Cells(1, 1), .Cells(rowcnt, col)).Font.Name = goUserPreference.Language.FontName
                .Application.Range(.Cells(1, 1), .Cells(rowcnt, col)).Font.Size = CSng(goUserPreference.Language.FontSize)

                .Cells(1, 1).Font.Bold = True
                .Cells(1, 1).Font.Italic = True
                .Cells(1, 1).Font.SIZE = miTitleFontSize
            End With

            moStatusBar.progressBar.Value = 100

            objBook.Sheets(1).Cells(1, 1).Activate()

            'Display it
            goExcel.SetParent(pnl5_4.Handle.ToInt32)
            goExcel.SetAppSize(pnl5_4, False, True)
            goExcel.ExcelApp.Visible = True

            ' The active workbook is the temp copy opened above, so the template file is left as
            ' it was.
            goExcel.ExcelApp.ActiveWorkbook.Save()

            moStatusBar.progressBar.Visible = False
            moStatusBar.progressBar1.Visible = False

            oSummarySheet = Nothing
            oRawDataSheet = Nothing
            objBook = Nothing
        Catch ex As Exception
            ' Failures are written to the console and shown to the user. The Finally block still
            ' restores the cursor.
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
