' Builds a two-sheet Excel subtotal log for the first indicator in lv4_1_Selected. The Summary
' sheet holds per-area subgroup totals, rolled up from the deepest area level through each parent
' level. The Log sheet lists each presentation-data row, grouped by area.
' FillSubtotalSummaryLog_OLD reads the selected subgroups and areas from the database and sums
' mdvPresentationData into hashtables keyed by area NId, then by subgroup NId as a string. It
' walks the area hierarchy twice, once to size arrays and once to fill them, writes the arrays
' into a copy of the log file and embeds Excel in pnl4_3. It also leaves results in the form field
' msDataArray and in the subgroup arrays of moDESheetInfo.
Option Strict Off
Option Explicit On

Imports GaltaRio.Lib.DI_LibBAL.DILanguage
Imports GaltaRio.Lib.DI_LibBAL.DIGenFunction
Imports GaltaRio.Lib.DI_LibBAL.Utility
Imports GaltaRio.Lib.DI_LibBAL.Files
Imports Microsoft.Office.Interop
Imports System.Runtime.InteropServices.Marshal
Imports System.Linq
Imports System.Collections.Specialized
Imports System.Windows.Forms
Imports System.Drawing

Imports GaltaRio.Lib.DI_LibDAL.UserData
Imports GaltaRio.Lib.DI_LibDAL.MetaData
Imports GaltaRio.Lib.DI_LibDAL.Info
Imports GaltaRio.Lib.DI_LibDAL.Work
Imports GaltaRio.Lib.DI_LibDAL.Queries
Imports GaltaRio.Lib.DI_LibDAL.Connection

Imports GaltaRio.Lib.DI_LibBAL.UI.UIControls

Imports System.Xml
Imports GaltaRio.Lib.DI_LibBAL
Partial Public Class frmCalculates
    Inherits GaltaRio.UC.DI_UCRTLControl.RTLForm

#Region "Print Subtotal log"
    ''' <summary>
    ''' Needs at least one item in lv4_1_Selected, whose Tag is the indicator NId. It also needs
    ''' lv4_2_Level to hold an item for each area level from 1 up to miLastAreaLevel - 1, and
    ''' goExcel to hold a running Excel instance.
    ''' </summary>
    Private Sub FillSubtotalSummaryLog_OLD()
        ' Declared outside the Try so the Catch block can close the workbook if any later step
        ' throws.
        Dim mwb As Object = Nothing
        Try
            Cursor = Cursors.WaitCursor
            SetLocalProgressbar(moStatusBar.progressBar, 1, 100)

            Dim lnInnerCounter As Integer
            Dim lsFilter As String = ""
            Dim lsIndicator As String

            Dim loAreaTable As Hashtable
            Dim loAreaList As ArrayList

            'Temp ArrayList for enable to insert or add any elements to it
            Dim loAreaList_Temp As ArrayList
            Dim loAreaTable_Temp As Hashtable

            Dim AreaView As DataView
            Dim DVIndicatorSubGroup As DataView
            Dim lnArea_NId As Integer

            Dim loIndicatorDesc As String
            Dim loTimePeriod As String

            Dim MXD_View As DataView

            ' The work is done on a copy so the template at msLogFile keeps its content. If the
            ' template is missing, Open uses whatever file already sits at msTempLogFile.
            If System.IO.File.Exists(msLogFile) Then
                System.IO.File.Copy(msLogFile, msTempLogFile, True)
            End If

            goExcel.ExcelApp.Workbooks.Open(msTempLogFile)
            mwb = goExcel.ExcelApp.ActiveWorkbook
            ' The workbook must contain at least two sheets. Sheet 1 becomes the Summary and sheet
            ' 2 the Log.
            Dim lstSummary As Object = mwb.Sheets(1)
            Dim lstLog As Object = mwb.Sheets(2)
            lstSummary.Name = msLangugeString.SUMMARY
            lstLog.name = msLangugeString.LOG
            moStatusBar.progressBar.Value = 10
            ' MXD_View is the same DataView object as mdvPresentationData. Every RowFilter and
            ' Sort set below therefore stays on that view after the method ends; the last state is
            ' the indicator filter sorted by Area_ID.
            MXD_View = mdvPresentationData
            Dim lsSQL As String = String.Empty

            lsSQL = goDIQueries.Calculates.Indicator_Subgroup_Selected(True, goUserPreference.UserSelection, goUserPreference.Database.SelectedConnectionDetail.ServerType)

            DVIndicatorSubGroup = goDIConnection.ExecuteDataTable(lsSQL).DefaultView

            lsSQL = goDIQueries.Area.GetArea(FilterFieldType.None, goUserPreference.UserSelection.AreaNIds)
            AreaView = goDIConnection.ExecuteDataTable(lsSQL).DefaultView
            ' Buffer for the Log sheet, 8 columns wide. Its rows come from the view's count under
            ' its incoming filter, before the indicator filter narrows it. The extra
            ' AreaView.Count + 2 rows leave room for the header and the blank rows between areas.
            Dim mTempAOHArray(0 To MXD_View.Count - 1 + AreaView.Count + 2, 0 To 7) As Object
            DVIndicatorSubGroup.RowFilter = "Indicator_NId = " & lv4_1_Selected.Items(0).Tag

            Dim SubgroupValList As StringCollection = New StringCollection
            Dim SubgroupValTextList As StringCollection = New StringCollection
            Dim SubgroupValStringListT As StringCollection = New StringCollection

            Dim i As Integer

            ' Collects distinct subgroup NIds with their texts at the same index. StringCollection
            ' stores the NIds as strings, so every hashtable lookup below uses CStr keys to match.
            For i = 0 To DVIndicatorSubGroup.Count - 1
                If Not SubgroupValList.Contains(DVIndicatorSubGroup.Item(i).Item("Subgroup_Val_NId")) Then
                    SubgroupValList.Add(DVIndicatorSubGroup.Item(i).Item("Subgroup_Val_NId"))
                    SubgroupValTextList.Add(DVIndicatorSubGroup.Item(i).Item("Subgroup_Val"))
                End If
            Next

            Dim lsAreaSubgroupVals As String = ""
            loAreaList = New ArrayList
            loAreaTable = New Hashtable

            ' Keeps any filter already on the view and appends the indicator and level conditions
            ' with AND.
            If MXD_View.RowFilter = "" Then lsFilter = "" Else lsFilter = MXD_View.RowFilter & " AND "
            MXD_View.RowFilter = lsFilter & "Indicator_NId = " & lv4_1_Selected.Items(0).Tag & " AND Area_Level=" & miLastAreaLevel
            MXD_View.Sort = " TimePeriod DESC"

            ' Sums each deepest-level row into its parent area. Example: two children of area 7
            ' with values 10 and 15 for subgroup "3" give loAreaTable(7)("3") = 25.
            For Each drv As DataRowView In MXD_View
                AreaView.RowFilter = "Area_NId=" & drv.Item("Area_NId")
                ' Item(0) throws if an area is missing from AreaView, and the Catch block then
                ' handles the failure.
                lnArea_NId = AreaView.Item(0).Item("Area_Parent_NId")
                AreaView.RowFilter = "Area_NId=" & lnArea_NId

                If Not loAreaTable.ContainsKey(lnArea_NId) Then
                    loAreaList.Add(lnArea_NId)
                    loAreaTable.Add(lnArea_NId, 0)
                    loAreaTable(lnArea_NId) = New Hashtable

                    For i = 0 To SubgroupValList.Count - 1
                        CType(loAreaTable(lnArea_NId), Hashtable).Add(SubgroupValList.Item(i), 0)
                    Next

                End If
                CType(loAreaTable(lnArea_NId), Hashtable).Item(CStr(drv.Item("Subgroup_Val_NId"))) = CInt(CType(loAreaTable(lnArea_NId), Hashtable).Item(CStr(drv.Item("Subgroup_Val_NId")))) + CInt(drv.Item("Data_Value"))
                ' After the loop, these hold the values of the last row enumerated. Every
                ' DataArray row below reuses them.
                loIndicatorDesc = drv.Item("IC_Name")
                loTimePeriod = drv.Item("TimePeriod")
            Next

            '===================================================
            MXD_View.RowFilter = lsFilter & "Indicator_NId = " & lv4_1_Selected.Items(0).Tag _
                    & " AND Area_Level=" & miLastAreaLevel - 1
            MXD_View.Sort = " TimePeriod DESC"

            ' Adds parent-level areas that have their own rows. The assignment replaces, not adds,
            ' so a parent's own value overrides the total summed from its children. Example: area
            ' 7 summed to 25 but has its own row of 30, so it ends at 30.
            For Each drv As DataRowView In MXD_View
                If Not loAreaTable.ContainsKey(drv.Item("Area_NId")) Then
                    loAreaList.Add(drv.Item("Area_NId"))
                    loAreaTable.Add(drv.Item("Area_NId"), 0)
                    loAreaTable(drv.Item("Area_NId")) = New Hashtable
                    For i = 0 To SubgroupValList.Count - 1

                        CType(loAreaTable(drv.Item("Area_NId")), Hashtable).Add(SubgroupValList.Item(i), 0)
                    Next

                End If
                CType(loAreaTable(drv.Item("Area_NId")), Hashtable).Item(CStr(drv.Item("Subgroup_Val_NId"))) = CInt(drv.Item("Data_Value"))

            Next

            '========================================================
            loAreaList_Temp = New ArrayList
            ' These are references to the same objects, not copies. The counting pass only binds
            ' loAreaList and loAreaTable to new collections and never changes the originals, so
            ' reassigning them afterwards restores the starting state.
            loAreaList_Temp = loAreaList
            loAreaTable_Temp = New Hashtable
            loAreaTable_Temp = loAreaTable

            ' Starts at 2 so that row 0 (header) and row 1 (left blank) are included in the
            ' summary size.
            Dim lnRowCount As Integer = 2
            Dim index As Integer


            '=================================================

            For llEach As Integer = miLastAreaLevel - 1 To 1 Step -1

                Dim loAreaTable_Each As Hashtable = New Hashtable
                Dim loAreaList_Each As ArrayList = New ArrayList

                For lnEach As Integer = 0 To loAreaList.Count - 1

                    Dim loAreaSubgroupVals_Each As Object
                    loAreaSubgroupVals_Each = loAreaTable(loAreaList.Item(lnEach))
                    Dim loMXD_View1 As DataView = Nothing
                    Dim lsSQL_Each As String = String.Empty
                    Dim lnArea_NId_Each As Integer
                    ' Runs one database query per area per level to read the area's parent.
                    lsSQL_Each = goDIQueries.Area.GetArea(FilterFieldType.None, loAreaList.Item(lnEach))

                    loMXD_View1 = goDIConnection.ExecuteDataTable(lsSQL_Each).DefaultView

                    lnArea_NId_Each = loMXD_View1.Item(0).Item("Area_Parent_NId")


                    If Not loAreaTable_Each.ContainsKey(lnArea_NId_Each) Then
                        loAreaList_Each.Add(lnArea_NId_Each)
                        loAreaTable_Each.Add(lnArea_NId_Each, 0)
                        loAreaTable_Each(lnArea_NId_Each) = New Hashtable

                    End If

                    ' lv4_2_Level is zero-based, so level llEach maps to item llEach - 1. A
                    ' checked level adds one summary row per area and one DataArray row per area
                    ' and subgroup.
                    If lv4_2_Level.Items(llEach - 1).Checked Then
                        For lnint As Integer = 0 To SubgroupValList.Count - 1
                            lnInnerCounter += 1
                        Next
                        lnRowCount += 1
                    End If

                Next



                ' Next-level areas that have data but no child in the current list still join the
                ' list for the following step.
                MXD_View.RowFilter = lsFilter & "Indicator_NId = " & lv4_1_Selected.Items(0).Tag _
                    & " AND Area_Level=" & llEach - 1
                MXD_View.Sort = " TimePeriod DESC"

                For Each drv As DataRowView In MXD_View

                    If Not loAreaTable_Each.ContainsKey(drv.Item("Area_NId")) Then

                        loAreaList_Each.Add(drv.Item("Area_NId"))
                        loAreaTable_Each.Add(drv.Item("Area_NId"), 0)
                        loAreaTable_Each(drv.Item("Area_NId")) = New Hashtable
                        For lnint As Integer = 0 To SubgroupValList.Count - 1
                            CType(loAreaTable_Each(drv.Item("Area_NId")), Hashtable).Add(SubgroupValList.Item(lnint), 0)
                        Next

                    End If

                Next
                loAreaList = loAreaList_Each
                loAreaTable = loAreaTable_Each
            Next

            'Reassign originals values in loAreaList and loAreaTable
            loAreaList = loAreaList_Temp
            loAreaTable = loAreaTable_Temp

            ' Summary buffer with columns for area ID, area name, then one per subgroup. Example:
            ' 4 areas at level 2 and 1 at level 1, both checked, with 3 subgroups, give lnRowCount
            ' 7. That makes this array 9 rows by 5 columns and DataArray 15 rows. Rows 1, 7 and 8
            ' stay empty.
            Dim lsDataFile_Summary(0 To lnRowCount - 1 + 2, 0 To 1 + SubgroupValList.Count) As Object
            Dim DataArray(0 To lnInnerCounter - 1, 0 To 5) As Object

            lsDataFile_Summary(0, 0) = msLangugeString.AREAID
            lsDataFile_Summary(0, 1) = msLangugeString.AREANAME

            ' Fills the header captions for each subgroup. Filtering by subgroup NId replaces the
            ' earlier indicator filter on DVIndicatorSubGroup.
            For index = 0 To SubgroupValList.Count - 1
                DVIndicatorSubGroup.RowFilter = "Subgroup_Val_NId=" & CStr(SubgroupValList.Item(index))
                lsDataFile_Summary(0, 2 + index) = DVIndicatorSubGroup.Item(0).Item("Subgroup_Val")
            Next

            ' lnColCount is used as the summary row index despite its name. It starts at row 2,
            ' below the header and the blank row.
            Const Main_Col_Count As Integer = 2
            Dim lnColCount, llCount1, llCount2, lnArray_row As Integer
            lnArray_row = 0
            lnColCount = Main_Col_Count
            ' Fill pass. It repeats the counting pass in the same order, so lnColCount and
            ' lnArray_row stay within the sizes computed above. Any change to one loop must be
            ' made in the other.
            For llEach As Integer = miLastAreaLevel - 1 To 1 Step -1
                Dim loAreaTable_Each As Hashtable = New Hashtable
                Dim loAreaList_Each As ArrayList = New ArrayList
                For lnEach As Integer = 0 To loAreaList.Count - 1
                    Dim loAreaSubgroupVals_Each As Object = loAreaTable(loAreaList.Item(lnEach))
                    Dim loMXD_View1 As DataView = Nothing
                    Dim lsSQL_Each As String = String.Empty
                    Dim lnArea_NId_Each As Integer

                    lsSQL_Each = goDIQueries.Area.GetArea(FilterFieldType.None, CDbl(CStr(loAreaList.Item(lnEach))))

                    loMXD_View1 = goDIConnection.ExecuteDataTable(lsSQL_Each).DefaultView

                    ' Only checked levels are written to the sheet, but unchecked levels still
                    ' roll their totals up to their parents.
                    If lv4_2_Level.Items(llEach - 1).Checked Then
                        lsDataFile_Summary(lnColCount, 0) = loMXD_View1.Item(0).Item("Area_ID")
                        lsDataFile_Summary(lnColCount, 1) = loMXD_View1.Item(0).Item("Area_Name")
                    End If

                    lnArea_NId_Each = loMXD_View1.Item(0).Item("Area_Parent_NId")

                    If Not loAreaTable_Each.ContainsKey(lnArea_NId_Each) Then
                        loAreaList_Each.Add(lnArea_NId_Each)
                        loAreaTable_Each.Add(lnArea_NId_Each, 0)
                        loAreaTable_Each(lnArea_NId_Each) = New Hashtable
                        For lnint As Integer = 0 To SubgroupValList.Count - 1
                            CType(loAreaTable_Each(lnArea_NId_Each), Hashtable).Add(SubgroupValList.Item(lnint), 0)
                        Next
                    End If

                    ' For each subgroup, writes the summary cell and one DataArray row. It then
                    ' adds the area's value into its parent's entry, so the parent's total is
                    ' complete by the next level step. With Option Strict Off, the + on Object
                    ' values is late-bound numeric addition.
                    If lv4_2_Level.Items(llEach - 1).Checked Then
                        For index = 0 To SubgroupValList.Count - 1

                            lsDataFile_Summary(lnColCount, 2 + index) = _
                            CType(loAreaTable(loAreaList.Item(lnEach)), Hashtable).Item(SubgroupValList.Item(index))
                            DataArray(lnArray_row, 0) = loTimePeriod
                            DataArray(lnArray_row, 1) = loMXD_View1.Item(0).Item("Area_ID")
                            DataArray(lnArray_row, 2) = loMXD_View1.Item(0).Item("Area_Name")
                            DataArray(lnArray_row, 3) = lsDataFile_Summary(lnColCount, 2 + index)
                            DataArray(lnArray_row, 4) = SubgroupValTextList.Item(index)
                            DataArray(lnArray_row, 5) = loIndicatorDesc
                            lnArray_row = lnArray_row + 1
                            CType(loAreaTable_Each(lnArea_NId_Each), Hashtable).Item(SubgroupValList.Item(index)) = _
                                CType(loAreaTable_Each(lnArea_NId_Each), Hashtable).Item(SubgroupValList.Item(index)) + _
                                CType(loAreaTable(loAreaList.Item(lnEach)), Hashtable).Item(SubgroupValList.Item(index))
                        Next
                        lnColCount = lnColCount + 1
                    End If
                Next


                MXD_View.RowFilter = lsFilter & "Indicator_NId = " & lv4_1_Selected.Items(0).Tag _
                    & " AND Area_Level=" & llEach - 1
                MXD_View.Sort = " TimePeriod DESC"

                ' Next-level areas with their own rows are added here. Their own Data_Value
                ' replaces the rolled-up total for that subgroup, the same rule as in the first
                ' aggregation.
                For Each drv As DataRowView In MXD_View

                    If Not loAreaTable_Each.ContainsKey(drv.Item("Area_NId")) Then
                        loAreaList_Each.Add(drv.Item("Area_NId"))
                        loAreaTable_Each.Add(drv.Item("Area_NId"), 0)
                        loAreaTable_Each(drv.Item("Area_NId")) = New Hashtable
                        For lnint As Integer = 0 To SubgroupValList.Count - 1
                            CType(loAreaTable_Each(drv.Item("Area_NId")), Hashtable).Add(SubgroupValList.Item(lnint), 0)
                        Next
                    End If

                    CType(loAreaTable_Each(drv.Item("Area_NId")), Hashtable).Item(CStr(drv.Item("Subgroup_Val_NId"))) = CInt(drv.Item("Data_Value"))

                Next

                loAreaList = loAreaList_Each
                loAreaTable = loAreaTable_Each
            Next

            ' Copies only the filled rows into msDataArray as strings. The columns are time
            ' period, area ID, area name, value, subgroup text and IC_Name.
            msDataArray = New String(0 To lnArray_row - 1, 0 To 5) {}

            For llCount1 = 0 To lnArray_row - 1

                For llCount2 = 0 To 5
                    msDataArray(llCount1, llCount2) = DataArray(llCount1, llCount2)
                Next
            Next

            mTempAOHArray(0, 0) = msLangugeString.AREAID
            mTempAOHArray(0, 1) = msLangugeString.AREANAME
            mTempAOHArray(0, 2) = msLangugeString.INDICATOR
            mTempAOHArray(0, 3) = msLangugeString.SUBGROUP
            mTempAOHArray(0, 4) = msLangugeString.TIME
            mTempAOHArray(0, 5) = msLangugeString.DATAVALUE
            mTempAOHArray(0, 6) = msLangugeString.UNIT
            mTempAOHArray(0, 7) = msLangugeString.SOURCE

            ' Holds the current Area_ID, not an indicator. It detects when the sorted rows move on
            ' to a new area.
            lsIndicator = ""
            Dim liLngCounter As Integer = 1

            MXD_View.RowFilter = lsFilter & "Indicator_NId = " & lv4_1_Selected.Items(0).Tag

            MXD_View.GetEnumerator.Reset()

            ' Sorting by Area_ID groups each area's rows together for the Log sheet.
            MXD_View.Sort = " Area_ID"

            'Writing each Area Value Detail
            For Each Drv As DataRowView In MXD_View

                ' On a new area the counter skips one row, leaving a blank separator. Example:
                ' area A with 2 rows then B with 1 fills rows 2 and 3 for A and row 5 for B, and
                ' rows 1 and 4 stay blank.
                If lsIndicator <> Drv.Item("Area_ID") Then
                    liLngCounter = liLngCounter + 1
                    lsIndicator = Drv.Item("Area_ID")
                    mTempAOHArray(liLngCounter, 0) = Drv.Item("Area_ID")
                    mTempAOHArray(liLngCounter, 1) = Drv.Item("Area_Name")
                End If
                mTempAOHArray(liLngCounter, 2) = Drv.Item("Indicator_Name")
                mTempAOHArray(liLngCounter, 3) = Drv.Item("Subgroup_Val")
                mTempAOHArray(liLngCounter, 4) = Drv.Item("TimePeriod")
                mTempAOHArray(liLngCounter, 5) = Drv.Item("Data_Value")
                mTempAOHArray(liLngCounter, 6) = Drv.Item("Unit_Name")
                mTempAOHArray(liLngCounter, 7) = Drv.Item("IC_Name")

                liLngCounter = liLngCounter + 1
            Next

            'get subgroup values
            ReDim moDESheetInfo.Subgroup(0 To SubgroupValList.Count - 1)
            ReDim moDESheetInfo.SubgroupGUID(0 To SubgroupValList.Count - 1)
            Dim lsSubgroupSQL As String = String.Empty
            For index = 0 To SubgroupValList.Count - 1

                lsSubgroupSQL = goDIQueries.Subgroup.GetSubgroupVals(FilterFieldType.None, CDbl(SubgroupValList(index)))

                Dim oDVSubgroup As DataView = goDIConnection.ExecuteDataTable(lsSubgroupSQL).DefaultView

                moDESheetInfo.Subgroup(index) = oDVSubgroup.Item(0).Item("Subgroup_Val")
                If oDVSubgroup.Count > 0 Then
                    moDESheetInfo.SubgroupGUID(index) = oDVSubgroup.Item(0).Item("Subgroup_Val_GId")
                Else
                    moDESheetInfo.SubgroupGUID(index) = Guid.NewGuid.ToString
                End If
            Next

            ' Summary layout: title in A1, module, date and log file name in rows 3–5, the
            ' indicator in C9, and the data block from row 10.
            Dim oExcelSheet As Object = lstSummary

            oExcelSheet.Cells(1, 1) = msLangugeString.VAR_WIZARD_NAME
            oExcelSheet.Cells(3, 1) = msLangugeString.sMODULE
            oExcelSheet.Cells(3, 2) = msLangugeString.VAR_WIZARD_NAME

            oExcelSheet.Cells(4, 1) = msLangugeString.DATE_TIME
            oExcelSheet.Cells(4, 2) = msTimeStamp
            oExcelSheet.Cells(5, 1) = msLangugeString.LOG_FILE_NAME
            oExcelSheet.Cells(5, 2) = "Log_Subtotal (" & msTimeStamp & ").xls"

            oExcelSheet.Cells(9, 3) = moDESheetInfo.Indicator

            moStatusBar.progressBar.Value = 25

            ' Two fixed columns plus one per subgroup, the same width as lsDataFile_Summary, so
            ' the target Range and the array have the same shape.
            Dim liLastColumn As Integer = Main_Col_Count + SubgroupValList.Count
            'Writing data to excel sheet
            Dim liSrcRow As Integer = 10
            Dim liCalCol As Integer

            Dim liStartRow As Integer = liSrcRow
            Dim liLastRow As Integer = liStartRow + lsDataFile_Summary.GetLength(0) - 1

            liCalCol = liLastColumn

            Dim lRange As Object
            lRange = oExcelSheet.Application.Range(oExcelSheet.Cells(liStartRow, 1), _
                                oExcelSheet.Cells(liLastRow, liCalCol))


            ' Assigning the 2-D array to Range.Value writes the whole block in one COM call.
            lRange.Value = lsDataFile_Summary

            moStatusBar.progressBar.Value = 35

            'Paste to /formatting
            lRange = oExcelSheet.Application.Range(oExcelSheet.Cells(1, 1), oExcelSheet.Cells(liLastRow, liCalCol))
            lRange.Font.Name = goUserPreference.Language.FontName
            lRange = oExcelSheet.Application.Range(oExcelSheet.Cells(1, 1), oExcelSheet.Cells(liLastRow, liCalCol))
            lRange.Font.Size = goUserPreference.Language.FontSize
            lRange = oExcelSheet.Application.Range(oExcelSheet.Cells(liStartRow, 1), oExcelSheet.Cells(liLastRow, liCalCol))
            lRange.Columns.AutoFit()

            oExcelSheet.Cells(1, 1).Font.Bold = True
            oExcelSheet.Cells(1, 1).Font.Italic = True
            oExcelSheet.Cells(1, 1).Font.SIZE = miTitleFontSize
            oExcelSheet.Cells(9, 3).Font.Bold = True

            'Data tab data entry
            oExcelSheet = Nothing

            moStatusBar.progressBar.Value = 45

            'Data entry for Log Tab
            Dim loExcelSheet1 As Object = lstLog

            loExcelSheet1.Cells(1, 1) = msLangugeString.VAR_LOG_NAME

            loExcelSheet1.Cells(3, 1) = msLangugeString.sMODULE
            loExcelSheet1.Cells(3, 2) = msLangugeString.VAR_WIZARD_NAME

            loExcelSheet1.Cells(4, 1) = msLangugeString.DATE_TIME
            loExcelSheet1.Cells(4, 2) = msTimeStamp
            loExcelSheet1.Cells(5, 1) = msLangugeString.LOG_FILE_NAME
            loExcelSheet1.Cells(5, 2) = "Log_Subtotal (" & msTimeStamp & ").xls"
            liSrcRow = 9
            ' The Log block starts at row 9 and spans 8 columns, matching mTempAOHArray. Unused
            ' rows at the end of the array are written as blanks.
            lRange = loExcelSheet1.Application.Range(loExcelSheet1.Cells(liSrcRow, 1), _
                                                     loExcelSheet1.Cells(liSrcRow + mTempAOHArray.GetLength(0) - 1, 8))

            lRange.Value = mTempAOHArray
            lRange = loExcelSheet1.Application.Range(loExcelSheet1.Cells(liSrcRow, 1), _
                                                     loExcelSheet1.Cells(liSrcRow + mTempAOHArray.GetLength(0) - 1, 8))

            lRange.Columns.AutoFit()

            lRange = loExcelSheet1.Application.Range(loExcelSheet1.Cells(liSrcRow, 5), _
                                                     loExcelSheet1.Cells(liSrcRow + mTempAOHArray.GetLength(0) - 1, 5))
            ' Column 5 holds TimePeriod and is left-aligned.
            lRange.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft

            lRange = loExcelSheet1.Application.Range(loExcelSheet1.Cells(1, 1), _
                                                     loExcelSheet1.Cells(liSrcRow + mTempAOHArray.GetLength(0) - 1, 8))

            lRange.Font.Name = goUserPreference.Language.FontName
            lRange = loExcelSheet1.Application.Range(loExcelSheet1.Cells(1, 1), _
                                                loExcelSheet1.Cells(liSrcRow + mTempAOHArray.GetLength(0) - 1, 8))
            lRange.Font.Size = goUserPreference.Language.FontSize
            loExcelSheet1.Cells(1, 1).Font.Bold = True
            loExcelSheet1.Cells(1, 1).Font.Italic = True
            loExcelSheet1.Cells(1, 1).Font.SIZE = miTitleFontSize

            loExcelSheet1 = Nothing

            moStatusBar.progressBar.Value = 100

            ' Embeds the Excel window in pnl4_3 and shows it. Save writes to msTempLogFile, the
            ' copy opened above.
            mwb.Sheets(1).Cells(1, 1).Activate()
            goExcel.SetParent(pnl4_3.Handle.ToInt32)
            goExcel.SetAppSize(pnl4_3, False, True)
            goExcel.ExcelApp.Visible = True
            goExcel.ExcelApp.ActiveWorkbook.Save()
            moStatusBar.progressBar.Visible = False
            moStatusBar.progressBar1.Visible = False

            lstSummary = Nothing
            lstLog = Nothing
            mwb = Nothing

            Exit Sub
        Catch ex As Exception
            ' On failure the message goes only to the console, and the workbook is closed without
            ' saving.
            Console.Write(ex.Message)
            If mwb IsNot Nothing Then
                mwb.Close(False)
                mwb = Nothing
            End If
        Finally
            ' Finally also runs after the Exit Sub in the Try block, so the cursor is reset on
            ' both success and failure.
            Cursor = Cursors.Default
        End Try
    End Sub

#End Region

End Class
