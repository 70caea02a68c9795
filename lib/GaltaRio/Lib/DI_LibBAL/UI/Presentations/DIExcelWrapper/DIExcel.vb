Imports SpreadsheetGear

Namespace GaltaRio.Lib.DI_LibBAL.UI.Presentations.DIExcelWrapper

    ''' <summary>Reads the sheets of a saved workbook.</summary>
    Public Class DIExcel

        Private moWorkbook As IWorkbook

        Public Sub New(ByVal workbookFileNameWPath As String)
            moWorkbook = Factory.GetWorkbook(workbookFileNameWPath)
        End Sub

        ''' <summary>Index of the sheet of that name (ignoring case); -1 when there is none.</summary>
        Public Function GetSheetIndex(ByVal sheetName As String) As Integer
            Dim oSheet As IWorksheet = moWorkbook.Worksheets(sheetName)
            If oSheet Is Nothing Then Return -1
            Return oSheet.Index
        End Function

        Public Function GetSheetName(ByVal sheetIndex As Integer) As String
            Return moWorkbook.Worksheets(sheetIndex).Name
        End Function

        Public Sub Close()
            If moWorkbook IsNot Nothing Then moWorkbook.Close()
            moWorkbook = Nothing
        End Sub

    End Class

End Namespace
