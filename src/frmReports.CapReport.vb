' Builds an Excel worksheet for one selected custom report by driving Excel through late-bound
' COM. It reads the report's XML file into a DataSet and writes a title, the area and region
' names, and a Year / Valid From / Valid To table from the TimeperiodInfo rows. The cursor
' variable, now pointing at the first free row, is then passed to GetIndicators, which continues
' filling the same worksheet. The thread culture is switched to en-US while Excel is driven and
' switched back afterwards.
#Region "References"

Option Explicit On 

Imports GaltaRio.Lib.DI_LibDAL.Connection
Imports GaltaRio.Lib.DI_LibDAL.Queries
Imports GaltaRio.Lib.DI_LibDAL.Utility

Imports System
Imports System.Windows.Forms
Imports System.Data
Imports System.Drawing
Imports System.IO
Imports System.Xml
Imports System.Threading

Imports System.Globalization

Imports GaltaRio.Lib.DI_LibBAL
Imports GaltaRio.Lib.DI_LibBAL.DIException
Imports System.Data.OleDb

'Extra Class Added 
Imports GaltaRio.Lib.DI_LibBAL.IndicatorDataTableCreator
Imports GaltaRio.Lib.DI_LibBAL.DataModuleXml
Imports GaltaRio.UC.DI_UCRTLControl
Imports GaltaRio.Lib.DI_LibBAL.CommonDelegates
Imports GaltaRio.Lib.DI_LibBAL.DataTransport
Imports GaltaRio.Lib.DI_LibSdmx
#End Region 'References

Partial Public Class frmReports
    Inherits RTLForm
	
#Region "Private Functions"

#Region "All other Functions"
   

#Region "Generate Excel for CAP and LOT"

    ''' <summary>
    ''' Generate Excel file for CAP And LOT report Type
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub GenerateXLSForCAP()
        ' Although named for a column, this is passed as the first (row) argument of Cells, so it
        ' is the moving row cursor.
        Dim nStartColumn As Integer
        ' Passed as the column argument of Cells and never changed, so every label lands in column
        ' 1, with Valid From and Valid To at columns 2 and 3.
        Dim nStartRow As Integer
        Dim sAreaName As String
        Dim sRegionName As String

        Dim ds As DataSet
        Dim dRow As DataRow
        Dim ms_Result As Object
        Dim ms_Object As Object

        ' Only the first selected item is ever processed, because the Exit For at the end of the
        ' body leaves the loop after one pass.
        For Each chfItem As ListViewItem In lstCustomReportsList.SelectedItems

            Dim strXMLFileName As String = CStr(chfItem.Tag)

            ' A tag not ending in ".xml" ends the whole method rather than skipping to the next
            ' item.
            If strXMLFileName.EndsWith(".xml") = False Then
                Return
            End If

            ds = New DataSet
            ' The XML read and the Rows(0) lookups below run before the Try, so a missing file,
            ' table or row is not reported by the message box in the Catch.
            ds.ReadXml(strXMLFileName)

            Dim strReportName As String = ds.Tables("TypeInfo").Rows(0).Item("Type").ToString
            sAreaName = ds.Tables("Area").Rows(0).Item("Areaname").ToString
            sRegionName = ds.Tables("Region").Rows(0).Item("Regionname").ToString

            '--- start point
            nStartColumn = 1
            nStartRow = 1

            Dim thisThread As Thread = Thread.CurrentThread
            ' The previous culture is saved so it can be restored after the Try, whether or not
            ' Excel raised an error.
            Dim oldCI As Globalization.CultureInfo = thisThread.CurrentCulture
            Try

                ' Excel is driven under en-US so that values written as text are interpreted with
                ' that culture's conventions.
                thisThread.CurrentCulture = New CultureInfo("en-US")

                Dim xlApp As Object

                'Excel application is defined Late Binding
                xlApp = CreateObject("Excel.Application")
                'Create the excel workbook
                xlApp.Workbooks.Add()


                'Get the first workbook and its first worksheet
                ms_Result = xlApp.Workbooks(1)
                ' ms_Object is the first worksheet of the new workbook and is the target of every
                ' write below and of GetIndicators.
                ms_Object = ms_Result.Worksheets(1)
                'Added to make the Excel workbook visible
                xlApp.Visible = True

                With ms_Object
                    ' Row cursor 1 holds the report title; each single-cell Range is built from
                    ' the same Cells reference at both ends.
                    .Range(.cells(nStartColumn, nStartRow), .cells(nStartColumn, nStartRow)).Value = strReportName & " - Report"
                    .Range(.cells(nStartColumn, nStartRow), .cells(nStartColumn, nStartRow)).Font.Bold = True
                    .Range(.cells(nStartColumn, nStartRow), .cells(nStartColumn, nStartRow)).ColumnWidth = 20

                    'Move down for area
                    nStartColumn += 2

                    .Range(.cells(nStartColumn, nStartRow), .cells(nStartColumn, nStartRow)).Value = "Country"
                    .Range(.cells(nStartColumn, nStartRow), .cells(nStartColumn, nStartRow)).Font.Bold = True

                    ' Steps from the "Country" label row to the row holding the area name, giving
                    ' rows 3 and 4 for the area and rows 6 and 7 for the region.
                    nStartColumn += 1

                    .Range(.cells(nStartColumn, nStartRow), .cells(nStartColumn, nStartRow)).Value = sAreaName

                    'Move down for region
                    nStartColumn += 2

                    .Range(.cells(nStartColumn, nStartRow), .cells(nStartColumn, nStartRow)).Value = "Region"
                    .Range(.cells(nStartColumn, nStartRow), .cells(nStartColumn, nStartRow)).Font.Bold = True

                    nStartColumn += 1

                    .Range(.cells(nStartColumn, nStartRow), .cells(nStartColumn, nStartRow)).Value = sRegionName

                    'Move down for timeperiods
                    nStartColumn += 2

                    .Range(.cells(nStartColumn, nStartRow), .cells(nStartColumn, nStartRow)).Value = "Year"
                    .Range(.cells(nStartColumn, nStartRow), .cells(nStartColumn, nStartRow)).Font.Bold = True

                    'Next column for Valid From
                    .Range(.cells(nStartColumn, nStartRow + 1), .cells(nStartColumn, nStartRow + 1)).Value = "Valid From"
                    .Range(.cells(nStartColumn, nStartRow + 1), .cells(nStartColumn, nStartRow + 1)).Font.Bold = True
                    .Range(.cells(nStartColumn, nStartRow + 1), .cells(nStartColumn, nStartRow + 1)).ColumnWidth = 15

                    'Next column for Valid To
                    .Range(.cells(nStartColumn, nStartRow + 2), .cells(nStartColumn, nStartRow + 2)).Value = "Valid To"
                    .Range(.cells(nStartColumn, nStartRow + 2), .cells(nStartColumn, nStartRow + 2)).Font.Bold = True
                    .Range(.cells(nStartColumn, nStartRow + 2), .cells(nStartColumn, nStartRow + 2)).ColumnWidth = 15

                    'Move down for timeperiodinfo table
                    nStartColumn += 1
                End With

                Dim iRowno As Integer = 1
                ' Each time period fills one row starting at row 10; with two periods they land in
                ' rows 10 and 11 and the cursor ends at 12.
                For Each dRow In ds.Tables("TimeperiodInfo").Rows
                    With ms_Object
                        .Range(.cells(nStartColumn, nStartRow), .cells(nStartColumn, nStartRow)).Value = dRow("Timeperiod").ToString
                        .Range(.cells(nStartColumn, nStartRow + 1), .cells(nStartColumn, nStartRow + 1)).Value = dRow("RangeFrom").ToString
                        .Range(.cells(nStartColumn, nStartRow + 2), .cells(nStartColumn, nStartRow + 2)).Value = dRow("RangeTo").ToString
                        nStartColumn += 1
                    End With
                Next

                'Align the written cells to the left
                With ms_Object
                    ' Left-aligns columns A to C from row 1 down to the cursor row, for example
                    ' A1:C12 in the two-period case.
                    .Range(.cells(1, 1), .cells(nStartColumn, 3)).HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                End With

                ' GetIndicators receives the cursor as its starting row, so indicator output
                ' begins directly below the time-period table.
                GetIndicators(strXMLFileName, ms_Object, nStartColumn)
                xlApp.Visible = True
                xlApp = Nothing

            Catch ex As Exception
                ' Only the message is shown; the workbook already opened stays open and visible.
                MessageBox.Show(ex.Message)
            End Try
            ' An error in the Excel steps ends up in the Catch, which shows its message; the later
            ' steps are skipped and the culture is still restored here.
            thisThread.CurrentCulture = oldCI
            Exit For
        Next

    End Sub


#End Region

#End Region

#End Region
End Class
