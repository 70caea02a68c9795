Imports System.Drawing.Imaging
Imports System.IO
Imports GaltaRio.Lib.DI_LibBAL.UI.Presentations
Imports GaltaRio.Lib.DI_LibBAL.UI.Presentations.Table
Imports GaltaRio.Lib.DI_LibBAL.UI.UserPreference
Imports GaltaRio.Lib.DI_LibDAL.Connection
Imports SpreadsheetGear

Namespace Gallery

    ''' <summary>
    ''' Saved table presentations for the gallery tests, put together with the library calls the
    ''' table wizard uses to save: a table sheet, a DATA sheet, the serialized presentation in the
    ''' Selections sheet (made from the sample database) and a thumbnail beside the workbook.
    ''' </summary>
    Public NotInheritable Class SamplePresentation

        Public Shared ReadOnly Adaptation As String = Path.GetFullPath(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "..", "..", "..", "bin", "Adaptation"))

        Private Sub New()
        End Sub

        ''' <summary>A new empty folder under the temp folder.</summary>
        Public Shared Function NewFolder() As String
            Dim sFolder As String = Path.Combine(Path.GetTempPath(), "gallery-" & Guid.NewGuid().ToString("N"))
            Directory.CreateDirectory(sFolder)
            Return sFolder
        End Function

        ''' <summary>Writes "&lt;indicator&gt; - Table.xls": the indicator's value for 2005 by area.</summary>
        Public Shared Function WriteTable(ByVal folder As String, ByVal indicator As String, ByVal ParamArray areas As String()) As String
            Dim sFile As String = Path.Combine(folder, indicator & " - Table.xls")
            Dim oBook As IWorkbook = Factory.GetWorkbook()
            Dim oTable As IWorksheet = oBook.Worksheets(0)
            oTable.Name = "Table"
            oTable.Cells(0, 0).Value = indicator
            oTable.Cells(2, 0).Value = "Area"
            oTable.Cells(2, 1).Value = "2005"
            Dim oData As IWorksheet = oBook.Worksheets.Add()
            oData.Name = "Data"
            For i As Integer = 0 To areas.Length - 1
                oTable.Cells(3 + i, 0).Value = areas(i)
                oTable.Cells(3 + i, 1).Value = 10 * (i + 1)
                oData.Cells(i, 0).Value = indicator
                oData.Cells(i, 1).Value = areas(i)
                oData.Cells(i, 2).Value = 10 * (i + 1)
            Next
            oBook.SaveAs(sFile, FileFormat.Excel8)
            oBook.Close()

            Dim oPresentation As New TablePresentation()
            oPresentation.Title = indicator
            oPresentation.UserPreference = New UserPreference(Path.Combine(Adaptation, "Language"))
            oPresentation.UserPreference.Database.SelectedConnectionDetail = New DIConnectionDetails(DIServerType.MSAccess, "", "", Path.Combine(Adaptation, "Data", "Sample.mdb"), "", "")
            Presentation.InsertSelectionSheet(oPresentation, sFile, Presentation.PresentationType.Table)

            Using oThumbnail As New Bitmap(160, 120), g As Graphics = Graphics.FromImage(oThumbnail)
                g.Clear(Color.White)
                g.DrawString(indicator, SystemFonts.DefaultFont, Brushes.Navy, New RectangleF(5, 5, 150, 110))
                oThumbnail.Save(Path.ChangeExtension(sFile, ".jpg"), ImageFormat.Jpeg)
            End Using
            Return sFile
        End Function

    End Class

End Namespace
