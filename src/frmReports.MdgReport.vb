' Exports the first selected custom report, an XML file, into a new visible Excel workbook driven
' through late-bound COM automation. The XML is loaded into a DataSet, and its TypeInfo, Area,
' TimeperiodInfo and TrafficLights tables are written top to bottom in the first three columns of
' one worksheet. A single row cursor, currJ, advances through every block and is then handed to
' GetIndicators so that the indicator rows continue below the legend. The thread culture is
' switched to en-US for the Excel work and restored afterwards.
Imports System.Data.SqlClient
Imports System.Xml
Imports System.Threading
Imports System.Globalization

Imports GaltaRio.Lib.DI_LibDAL
Imports GaltaRio.Lib.DI_LibBAL.Utility
Imports GaltaRio.Lib.DI_LibBAL
Imports GaltaRio.Lib.DI_LibBAL.UserManagement
Imports GaltaRio.Lib.DI_LibBAL.WorkSpace
Imports GaltaRio.Lib.DI_LibDAL.Connection
Imports GaltaRio.Lib.DI_LibDAL.Interfaces
Imports GaltaRio.Lib.DI_LibBAL.Interfaces
Imports GaltaRio.Lib.DI_LibSDMX.UpdateReporDB
Imports GaltaRio.Lib.DI_LibSDMX.Domain.Dataflow
Imports GaltaRio.Lib.DI_LibSDMX.DSD
Imports GaltaRio.Lib.DI_LibSDMX

Imports GaltaRio.Lib.DI_LibBAL.Upload_Files.Area

Partial Public Class frmReports
    Inherits GaltaRio.UC.DI_UCRTLControl.RTLForm


#Region " Methods "


    ''' <summary>
    ''' Builds the worksheet for one report: title, country list, year ranges, traffic-light legend,
    ''' then the indicators written by GetIndicators.
    ''' </summary>
    Private Sub GenerateXLSForMDG()


        Dim CustomCURow, DataSetRow, MetadataSetRow As DataRow
        Dim Filename As String
        Dim XLSApp As Object
        Dim XLSWKBook As Object
        Dim XLSWKSheet As Object
        ' Base column; every block writes to columns lnXlow to lnXlow + 2, which are 1 to 3.
        Dim lnXlow As Int32
        Dim ciCulInfo As CultureInfo

        Dim objd As DataSet
        Dim objreader As DI5_INIFile.DI5_IniFileReader
        ' currJ is the row cursor shared by every block and passed on to GetIndicators; currI is
        ' set but not read here.
        Dim currI As Integer
        Dim currJ As Integer
        Dim Name As String

        For Each objitem As ListViewItem In Me.lstCustomReportsList.SelectedItems

            Filename = CStr(objitem.Tag)

            ' A selected file without the .xml extension ends the whole method before any workbook
            ' is created.
            If Not Filename.EndsWith(".xml") Then
                Exit Sub
            End If

            objd = New DataSet()
            objd.ReadXml(Filename)

            objreader = New DI5_INIFile.DI5_IniFileReader(Filename)

            ' This runs outside the Try, so a missing TypeInfo table or an empty one throws to the
            ' caller instead of showing a message box.
            Name = objd.Tables("TypeInfo").Rows(0).Item("Type").ToString()

            currJ = 1
            lnXlow = 1

            ' Saved here and restored after the Try, so the user's culture comes back whether or
            ' not Excel fails.
            ciCulInfo = System.Threading.Thread.CurrentThread.CurrentCulture

            Try
                System.Threading.Thread.CurrentThread.CurrentCulture = New CultureInfo("en-US")

                ' Late binding needs Excel installed; a failure here lands in the Catch.
                XLSApp = CreateObject("Excel.Application")
                XLSApp.Workbooks.Add()
                XLSWKBook = XLSApp.Workbooks(1)
                XLSWKSheet = XLSWKBook.Worksheets(1)

                XLSApp.Visible = True

                'To Write the Headings
                With XLSWKSheet
                    .Range(.cells(currJ, lnXlow), .cells(currJ, lnXlow)).Value = Name & " - Report"
                    .Range(.cells(currJ, lnXlow), .cells(currJ, lnXlow)).Font.Bold = True
                    .Range(.cells(currJ, lnXlow), .cells(currJ, lnXlow)).ColumnWidth = 20

                    ' Layout trace: title on row 1, "Country" on row 3, areas from row 4. With two
                    ' areas, rows 4 and 5 are filled and currJ ends at 6.
                    currJ += 2

                    .Range(.cells(currJ, lnXlow), .cells(currJ, lnXlow)).Value = "Country"
                    .Range(.cells(currJ, lnXlow), .cells(currJ, lnXlow)).Font.Bold = True

                    currJ += 1

                    For Each CustomCURow In objd.Tables("Area").Rows
                        .Range(.cells(currJ, lnXlow), .cells(currJ, lnXlow)).Value = CustomCURow("Areaname").ToString()
                        currJ += 1
                    Next

                    ' Leaves three blank rows; in the two-area example the Year header lands on
                    ' row 9 and the periods start on row 10.
                    currJ += 3

                    .Range(.cells(currJ, lnXlow), .cells(currJ, lnXlow)).Value = "Year"
                    .Range(.cells(currJ, lnXlow), .cells(currJ, lnXlow)).Font.Bold = True

                    .Range(.cells(currJ, lnXlow + 1), .cells(currJ, lnXlow + 1)).Value = "Valid From"
                    .Range(.cells(currJ, lnXlow + 1), .cells(currJ, lnXlow + 1)).Font.Bold = True
                    .Range(.cells(currJ, lnXlow + 1), .cells(currJ, lnXlow + 1)).ColumnWidth = 15

                    .Range(.cells(currJ, lnXlow + 2), .cells(currJ, lnXlow + 2)).Value = "Valid To"
                    .Range(.cells(currJ, lnXlow + 2), .cells(currJ, lnXlow + 2)).Font.Bold = True
                    .Range(.cells(currJ, lnXlow + 2), .cells(currJ, lnXlow + 2)).ColumnWidth = 15

                    currJ += 1
                End With

                currI = 1

                For Each DataSetRow In objd.Tables("TimeperiodInfo").Rows
                    With XLSWKSheet
                        .Range(.cells(currJ, lnXlow), .cells(currJ, lnXlow)).Value = DataSetRow("Timeperiod").ToString()
                        .Range(.cells(currJ, lnXlow + 1), .cells(currJ, lnXlow + 1)).Value = DataSetRow("RangeFrom").ToString()
                        .Range(.cells(currJ, lnXlow + 2), .cells(currJ, lnXlow + 2)).Value = DataSetRow("RangeTo").ToString()
                        currJ += 1
                    End With
                Next

                ' One blank row separates the period table from the traffic-light legend.
                currJ += 1

                'TrafficLights Number Caption Color
                With XLSWKSheet
                    .Range(.cells(currJ, lnXlow), .cells(currJ, lnXlow)).Value = "Traffic Lights"
                    .Range(.cells(currJ, lnXlow), .cells(currJ, lnXlow)).Font.Bold = True

                    currJ += 1

                    .Range(.cells(currJ, lnXlow), .cells(currJ, lnXlow)).Value = "Number"
                    .Range(.cells(currJ, lnXlow), .cells(currJ, lnXlow)).Font.Bold = True

                    .Range(.cells(currJ, lnXlow + 1), .cells(currJ, lnXlow + 1)).Value = "Caption"
                    .Range(.cells(currJ, lnXlow + 1), .cells(currJ, lnXlow + 1)).Font.Bold = True
                    .Range(.cells(currJ, lnXlow + 1), .cells(currJ, lnXlow + 1)).ColumnWidth = 15

                    .Range(.cells(currJ, lnXlow + 2), .cells(currJ, lnXlow + 2)).Value = "Color"
                    .Range(.cells(currJ, lnXlow + 2), .cells(currJ, lnXlow + 2)).Font.Bold = True
                    .Range(.cells(currJ, lnXlow + 2), .cells(currJ, lnXlow + 2)).ColumnWidth = 15
                End With

                currJ += 1

                For Each MetadataSetRow In objd.Tables("TrafficLights").Rows
                    With XLSWKSheet
                        .Range(.cells(currJ, lnXlow), .cells(currJ, lnXlow)).Value = MetadataSetRow("Number").ToString()
                        .Range(.cells(currJ, lnXlow + 1), .cells(currJ, lnXlow + 1)).Value = MetadataSetRow("Caption").ToString()
                        ' The Color field is parsed as an HTML colour string, and ToOle turns it
                        ' into the integer Excel expects; only the cell fill is coloured, with no
                        ' text written.
                        .Range(.cells(currJ, lnXlow + 2), .cells(currJ, lnXlow + 2)).Interior.Color = System.Drawing.ColorTranslator.ToOle(System.Drawing.ColorTranslator.FromHtml(MetadataSetRow("Color").ToString()))
                        currJ += 1
                    End With
                Next

                With XLSWKSheet
                    ' Left-aligns columns 1 to 3 from row 1 to currJ, which is one row past the
                    ' last legend entry.
                    .Range(.cells(1, 1), .cells(currJ, 3)).HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                End With

                ' GetIndicators starts at the next free row, so the blocks above must finish
                ' before this call.
                GetIndicators(Filename, XLSWKSheet, currJ)

                XLSApp.Visible = True

                'Release the objects obtained
                XLSApp = Nothing

            Catch ex As Exception
                ' Any COM or data error is shown to the user, and the method continues to restore
                ' the culture.
                MessageBox.Show(ex.Message)
            End Try

            System.Threading.Thread.CurrentThread.CurrentCulture = ciCulInfo

            ' Only the first selected report is exported, even when several items are selected.
            Exit For

        Next

    End Sub

#End Region


End Class
