Imports System.IO
Imports System.Text
Imports GaltaRio.Lib.DI_LibDAL.Connection
Imports GaltaRio.Lib.DI_LibDAL.Queries

Namespace GaltaRio.Lib.DI_LibBAL.Export

    Public Enum DIExportOutputType
        CSV = 0
        HTML = 1
        PDF = 2
        XLS = 3
    End Enum

    ''' <summary>
    ''' Writes data view rows to files, and selected data to a new database.
    ''' </summary>
    Public Class DIExport

        ''' <summary>
        ''' Writes the visible columns of the rows as a CSV or HTML file. In HTML the rows of global
        ''' indicators or areas (Indicator_Global / Area_Global columns) are shown in the global
        ''' colour, and the text runs right to left when rtl is set.
        ''' </summary>
        Public Shared Sub ExportDataView(ByVal dataView As DataView, ByVal rtl As Boolean, ByVal headerText As Object, ByVal footerText As Object, ByVal globalColor As Color, ByVal outputType As DIExportOutputType, ByVal outputFilePath As String)
            Select Case outputType
                Case DIExportOutputType.CSV
                    WriteCsv(dataView, outputFilePath)
                Case DIExportOutputType.HTML
                    WriteHtml(dataView, rtl, globalColor, outputFilePath)
                Case Else
                    Throw New NotImplementedException("This export format belongs to the data view export job.")
            End Select
        End Sub

        Public Shared Sub ExportDataViewToPDF(ByVal dataView As DataView, ByVal rtl As Boolean, ByVal logoFilePath As String, ByVal sourceName As String, ByVal titleFont As Font, ByVal bodyFont As Font, ByVal globalColor As Color, ByVal outputFilePath As String)
            Throw New NotImplementedException("The PDF export belongs to the data view export job.")
        End Sub

        Public Sub ExportDataEntrySpreadsheet(ByVal singleSheet As Boolean, ByVal dataView As DataView, ByVal includeFootnotes As Boolean, ByVal template As Object, ByVal outputFilePath As String, ByVal languageFilePath As String)
            Throw New NotImplementedException("The data entry spreadsheet belongs to the data view export job.")
        End Sub

        Public Shared Sub AddFootNoteInDataTable(ByVal dataTable As DataTable, ByVal dbConnection As DIConnection, ByVal dbQueries As DIQueries)
            Throw New NotImplementedException("The data entry spreadsheet belongs to the data view export job.")
        End Sub

        Public Shared Sub AddSectorClassInDataTable(ByVal dataTable As DataTable, ByVal dbConnection As DIConnection, ByVal dbQueries As DIQueries)
            Throw New NotImplementedException("The data entry spreadsheet belongs to the data view export job.")
        End Sub

        Public Shared Sub ExportDatabase(ByVal userSelection As DI_LibDAL.UserSelection.UserSelection, ByVal dbConnection As DIConnection, ByVal dbQueries As DIQueries, ByVal maintainTemplate As Boolean, ByVal destinationDatabasePath As String, ByVal tempFolderPath As String)
            Throw New NotImplementedException("Exporting to a database belongs to the database export and calculation jobs.")
        End Sub

#Region " Writers "

        ''' <summary>
        ''' Columns written: every column except the key columns (names ending in NId or GId) and
        ''' the flag columns (ending in _Global).
        ''' </summary>
        Private Shared Function GetExportColumns(ByVal dataView As DataView) As List(Of DataColumn)
            Dim oColumns As New List(Of DataColumn)
            For Each oColumn As DataColumn In dataView.Table.Columns
                Dim sName As String = oColumn.ColumnName
                If sName.EndsWith("NId", StringComparison.OrdinalIgnoreCase) OrElse sName.EndsWith("GId", StringComparison.OrdinalIgnoreCase) OrElse _
                   sName.EndsWith("_Global", StringComparison.OrdinalIgnoreCase) OrElse oColumn.ColumnMapping = MappingType.Hidden Then
                    Continue For
                End If
                oColumns.Add(oColumn)
            Next
            Return oColumns
        End Function

        Private Shared Sub WriteCsv(ByVal dataView As DataView, ByVal outputFilePath As String)
            Dim oColumns As List(Of DataColumn) = GetExportColumns(dataView)
            Using oWriter As New StreamWriter(outputFilePath, False, New UTF8Encoding(True))
                Dim sCells As New List(Of String)
                For Each oColumn As DataColumn In oColumns
                    sCells.Add(CsvCell(oColumn.Caption))
                Next
                oWriter.WriteLine(String.Join(",", sCells.ToArray()))
                For Each oRow As DataRowView In dataView
                    sCells.Clear()
                    For Each oColumn As DataColumn In oColumns
                        sCells.Add(CsvCell(oRow(oColumn.ColumnName).ToString()))
                    Next
                    oWriter.WriteLine(String.Join(",", sCells.ToArray()))
                Next
            End Using
        End Sub

        Private Shared Function CsvCell(ByVal text As String) As String
            If text.IndexOfAny(New Char() {","c, """"c, ControlChars.Cr, ControlChars.Lf}) >= 0 Then
                Return """" & text.Replace("""", """""") & """"
            End If
            Return text
        End Function

        Private Shared Sub WriteHtml(ByVal dataView As DataView, ByVal rtl As Boolean, ByVal globalColor As Color, ByVal outputFilePath As String)
            Dim oColumns As List(Of DataColumn) = GetExportColumns(dataView)
            Dim sGlobalColor As String = ColorTranslator.ToHtml(globalColor)
            Dim bHasGlobal As Boolean = dataView.Table.Columns.Contains("Indicator_Global") OrElse dataView.Table.Columns.Contains("Area_Global")
            Using oWriter As New StreamWriter(outputFilePath, False, New UTF8Encoding(False))
                oWriter.WriteLine("<!DOCTYPE html>")
                oWriter.WriteLine("<html" & If(rtl, " dir=""rtl""", "") & "><head><meta charset=""utf-8""><title>" & HtmlText(Path.GetFileNameWithoutExtension(outputFilePath)) & "</title></head><body>")
                oWriter.WriteLine("<table border=""1"" cellspacing=""0"" cellpadding=""3"">")
                oWriter.Write("<tr>")
                For Each oColumn As DataColumn In oColumns
                    oWriter.Write("<th>" & HtmlText(oColumn.Caption) & "</th>")
                Next
                oWriter.WriteLine("</tr>")
                For Each oRow As DataRowView In dataView
                    If bHasGlobal AndAlso (IsGlobal(oRow, "Indicator_Global") OrElse IsGlobal(oRow, "Area_Global")) Then
                        oWriter.Write("<tr style=""color:" & sGlobalColor & """>")
                    Else
                        oWriter.Write("<tr>")
                    End If
                    For Each oColumn As DataColumn In oColumns
                        oWriter.Write("<td>" & HtmlText(oRow(oColumn.ColumnName).ToString()) & "</td>")
                    Next
                    oWriter.WriteLine("</tr>")
                Next
                oWriter.WriteLine("</table></body></html>")
            End Using
        End Sub

        Private Shared Function IsGlobal(ByVal row As DataRowView, ByVal columnName As String) As Boolean
            If Not row.DataView.Table.Columns.Contains(columnName) OrElse IsDBNull(row(columnName)) Then Return False
            Dim bValue As Boolean
            Return Boolean.TryParse(row(columnName).ToString(), bValue) AndAlso bValue OrElse row(columnName).ToString() = "1"
        End Function

        Private Shared Function HtmlText(ByVal text As String) As String
            Return System.Net.WebUtility.HtmlEncode(text)
        End Function

#End Region

    End Class

End Namespace
