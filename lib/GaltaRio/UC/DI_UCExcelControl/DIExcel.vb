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

        ''' <summary>Fits the widths of the columns startColumn..endColumn of a sheet to their contents.</summary>
        Public Sub AutoFitColumns(ByVal sheetIndex As Integer, ByVal startRow As Integer, ByVal startColumn As Integer, ByVal endRow As Integer, ByVal endColumn As Integer)
            Dim oSheet As ISheet = moWorkbook.GetSheetAt(sheetIndex)
            For iColumn As Integer = startColumn To endColumn
                oSheet.AutoSizeColumn(iColumn)
            Next
        End Sub

        Public Sub Save()
            Using oStream As New FileStream(msFileName, FileMode.Create, FileAccess.Write)
                moWorkbook.Write(oStream)
            End Using
        End Sub

    End Class

End Namespace
