Imports System.IO
Imports NPOI.HSSF.UserModel
Imports NPOI.SS.UserModel

Namespace GaltaRio.UC.DI_UCExcelControl

    ''' <summary>Edits an .xls workbook file on disk (through NPOI).</summary>
    Public Class DIExcel

        Private ReadOnly msFileName As String
        Private ReadOnly moWorkbook As IWorkbook

        Public Sub New(ByVal fileName As String)
            msFileName = fileName
            Using oStream As New FileStream(fileName, FileMode.Open, FileAccess.Read)
                moWorkbook = New HSSFWorkbook(oStream)
            End Using
        End Sub

        ''' <summary>Fits the widths of the columns startColumn..endColumn of a sheet to their contents in rows startRow..endRow.</summary>
        Public Sub AutoFitColumns(ByVal sheetIndex As Integer, ByVal startRow As Integer, ByVal startColumn As Integer, ByVal endRow As Integer, ByVal endColumn As Integer)
            Dim oSheet As ISheet = moWorkbook.GetSheetAt(sheetIndex)
            Dim oFormatter As New DataFormatter()
            For iColumn As Integer = startColumn To endColumn
                ' Width in characters of a 10-point font: the longest text, scaled by its font size.
                Dim dWidth As Double = 0
                For iRow As Integer = startRow To endRow
                    Dim oRow As IRow = oSheet.GetRow(iRow)
                    Dim oCell As ICell = If(oRow Is Nothing, Nothing, oRow.GetCell(iColumn))
                    If oCell Is Nothing Then Continue For
                    dWidth = Math.Max(dWidth, oFormatter.FormatCellValue(oCell).Length * oCell.CellStyle.GetFont(moWorkbook).FontHeightInPoints / 10.0)
                Next
                If dWidth > 0 Then oSheet.SetColumnWidth(iColumn, CInt(Math.Min(255, dWidth + 1) * 256))
            Next
        End Sub

        Public Sub Save()
            Using oStream As New FileStream(msFileName, FileMode.Create, FileAccess.Write)
                moWorkbook.Write(oStream)
            End Using
        End Sub

    End Class

End Namespace
