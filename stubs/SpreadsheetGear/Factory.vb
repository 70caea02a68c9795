' Stand-in for SpreadsheetGear (the in-memory workbook engine): the factory that makes
' workbooks, empty or read from an .xls file.
Namespace SpreadsheetGear

    Public NotInheritable Class Factory

        Private Sub New()
        End Sub

        ''' <summary>A new workbook with one empty sheet.</summary>
        Public Shared Function GetWorkbook() As IWorkbook
            Dim loBook As New Workbook()
            loBook.Worksheets.Add()
            loBook.Name = "Book1"
            Return loBook
        End Function

        ''' <summary>The workbook read from an .xls file.</summary>
        Public Shared Function GetWorkbook(ByVal filename As String) As IWorkbook
            Dim loBook As New Workbook()
            XlsFile.Read(loBook, filename)
            loBook.SetFullName(filename)
            Return loBook
        End Function

    End Class

End Namespace
