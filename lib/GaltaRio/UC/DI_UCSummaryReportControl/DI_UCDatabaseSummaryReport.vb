Imports System.IO
Imports GaltaRio.Lib.DI_LibDAL.Connection
Imports GaltaRio.Lib.DI_LibDAL.Queries
Imports GaltaRio.UC.Common
Imports NPOI.HSSF.UserModel
Imports NPOI.SS.UserModel

Namespace GaltaRio.UC.DI_UCSummaryReportControl

    ''' <summary>
    ''' Summary of a database: how many indicators, units, subgroups, indicator-unit-subgroup
    ''' combinations, areas, time periods and sources it holds. Shown in a list and written to the
    ''' .xls file named at construction.
    ''' </summary>
    Public Class DI_UCDatabaseSummaryReport
        Inherits Form

        ''' <summary>
        ''' Raised with the number of counts to run, seven here, before any query starts.
        ''' </summary>
        Public Event ProgressBar_Initialize(ByVal maximumValue As Integer)
        ''' <summary>
        ''' Raised from the Finally block, so the progress display closes even when a query or the
        ''' file write fails.
        ''' </summary>
        Public Event ProgressBar_Close()

        Private ReadOnly moConnection As DIConnection
        Private ReadOnly moQueries As DIQueries
        Private ReadOnly msReportFile As String
        Private ReadOnly lvSummary As New ListView

        Public Sub New(ByVal dbConnection As DIConnection, ByVal dbQueries As DIQueries, ByVal reportFile As String, ByVal fontName As String, ByVal fontSize As Single)
            moConnection = dbConnection
            moQueries = dbQueries
            msReportFile = reportFile
            Me.Text = CommonUtility.LanguageText("SUMMARY_REPORT", "Summary report")
            Me.ClientSize = New Size(420, 260)
            Me.ShowInTaskbar = False
            Try
                ' If the Font constructor rejects the name or size with ArgumentException, the
                ' form keeps its default font.
                Me.Font = New Font(fontName, fontSize)
            Catch ex As ArgumentException
            End Try
            lvSummary.Dock = DockStyle.Fill
            lvSummary.View = View.Details
            lvSummary.Columns.Add(CommonUtility.LanguageText("ELEMENT", "Element"), 250)
            ' Counts are right-aligned in the second column.
            lvSummary.Columns.Add(CommonUtility.LanguageText("COUNT", "Count"), 120, System.Windows.Forms.HorizontalAlignment.Right)
            Me.Controls.Add(lvSummary)
        End Sub

        Protected Overrides Sub OnLoad(ByVal e As EventArgs)
            MyBase.OnLoad(e)
            ' Caption and count pairs collected for the workbook, in the same order as the list.
            Dim oRows As New List(Of KeyValuePair(Of String, Integer))
            ' Each entry pairs a translated caption with the text of an unfiltered query for one
            ' element. Its count is the number of rows that query returns.
            Dim oCounts As New List(Of KeyValuePair(Of String, String)) From {
                New KeyValuePair(Of String, String)(CommonUtility.LanguageText("INDICATOR", "Indicators"), moQueries.Indicators.GetIndicator(FilterFieldType.None, String.Empty, FieldSelection.Light)),
                New KeyValuePair(Of String, String)(CommonUtility.LanguageText("UNIT", "Units"), moQueries.Unit.GetUnit(FilterFieldType.None, String.Empty)),
                New KeyValuePair(Of String, String)(CommonUtility.LanguageText("SUBGROUP", "Subgroups"), moQueries.Subgroup.GetSubgroupVals(FilterFieldType.None, String.Empty)),
                New KeyValuePair(Of String, String)(CommonUtility.LanguageText("IUS", "Indicator - unit - subgroup"), moQueries.IUS.GetIUS(FilterFieldType.None, String.Empty, FieldSelection.Light)),
                New KeyValuePair(Of String, String)(CommonUtility.LanguageText("AREA", "Areas"), moQueries.Area.GetArea(FilterFieldType.None, String.Empty)),
                New KeyValuePair(Of String, String)(CommonUtility.LanguageText("TIMEPERIOD", "Time periods"), moQueries.Timeperiod.GetTimePeriod(FilterFieldType.None, String.Empty)),
                New KeyValuePair(Of String, String)(CommonUtility.LanguageText("SOURCE", "Sources"), moQueries.IndicatorClassification.GetIC(FilterFieldType.None, String.Empty, ICType.Source, FieldSelection.Light))}

            RaiseEvent ProgressBar_Initialize(oCounts.Count)
            Try
                For Each oCount As KeyValuePair(Of String, String) In oCounts
                    ' The count is taken by loading the whole result and reading Rows.Count.
                    Dim iCount As Integer = moConnection.ExecuteDataTable(oCount.Value).Rows.Count
                    oRows.Add(New KeyValuePair(Of String, Integer)(oCount.Key, iCount))
                    ' Each row appears as soon as it is counted, with the caption first and the
                    ' count as text.
                    lvSummary.Items.Add(oCount.Key).SubItems.Add(iCount.ToString())
                Next
                ' The workbook is written only after all seven counts succeed. An exception in any
                ' query skips the write.
                WriteWorkbook(oRows)
            Finally
                RaiseEvent ProgressBar_Close()
            End Try
        End Sub

        Private Sub WriteWorkbook(ByVal rows As List(Of KeyValuePair(Of String, Integer)))
            ' With no report file named, the counts are only shown on screen.
            If String.IsNullOrEmpty(msReportFile) Then Exit Sub
            Dim oWorkbook As New HSSFWorkbook
            ' A single sheet where row i holds the caption in column A and the count as a number
            ' in column B. For example, row 0 might read Indicators | 12.
            Dim oSheet As ISheet = oWorkbook.CreateSheet("Summary")
            For iRow As Integer = 0 To rows.Count - 1
                Dim oRow As IRow = oSheet.CreateRow(iRow)
                oRow.CreateCell(0).SetCellValue(rows(iRow).Key)
                oRow.CreateCell(1).SetCellValue(rows(iRow).Value)
            Next
            ' For a bare file name the folder is "", so the file goes to the current directory. A
            ' named folder that is missing is created first.
            Dim sFolder As String = Path.GetDirectoryName(msReportFile)
            If sFolder.Length > 0 AndAlso Not Directory.Exists(sFolder) Then Directory.CreateDirectory(sFolder)
            ' FileMode.Create replaces an existing report, and Using closes the stream even if
            ' Write throws.
            Using oStream As New FileStream(msReportFile, FileMode.Create, FileAccess.Write)
                oWorkbook.Write(oStream)
            End Using
        End Sub

    End Class

End Namespace
