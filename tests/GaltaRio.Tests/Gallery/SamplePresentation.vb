Imports System.IO
Imports GaltaRio.Lib.DI_LibBAL.UI.DataViewPage
Imports GaltaRio.Lib.DI_LibBAL.UI.Presentations
Imports GaltaRio.Lib.DI_LibBAL.UI.Presentations.Table
Imports GaltaRio.Lib.DI_LibBAL.UI.UserPreference
Imports GaltaRio.Lib.DI_LibDAL.Connection
Imports GaltaRio.Lib.DI_LibDAL.Queries
Imports SpreadsheetGear

Namespace Gallery

    ''' <summary>
    ''' Saved table presentations for the gallery tests, made with the library calls the table
    ''' wizard saves with: a table of the sample database's data in the default layout
    ''' (GeneratePresentation), its data on a DATA sheet, the serialized presentation in the
    ''' Selections sheet (InsertSelectionSheet) and its thumbnail beside the workbook.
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

        ''' <summary>Writes "&lt;name&gt; - Table.xls": the IUS by the areas in the period (NIds of the sample database).</summary>
        Public Shared Function WriteTable(ByVal folder As String, ByVal name As String, ByVal iusNId As Integer, ByVal areaNIds As String, ByVal timePeriodNId As Integer) As String
            Return WriteTable(New DIConnectionDetails(DIServerType.MSAccess, "", "", Path.Combine(Adaptation, "Data", "Sample.mdb"), "admin", ""), folder, name, iusNId, areaNIds, timePeriodNId)
        End Function

        ''' <summary>The same, made on the database of those connection details.</summary>
        Public Shared Function WriteTable(ByVal database As DIConnectionDetails, ByVal folder As String, ByVal name As String, ByVal iusNId As Integer, ByVal areaNIds As String, ByVal timePeriodNId As Integer) As String
            Dim sFile As String = Path.Combine(folder, name & " - Table.xls")
            Dim oPreference As New UserPreference(Path.Combine(Adaptation, "Language"))
            oPreference.Database.SelectedConnectionDetail = database
            oPreference.Database.SelectedDatasetPrefix = "UT_"
            oPreference.Database.DatabaseLanguage = "_en"
            oPreference.UserSelection.ShowIUS = True
            oPreference.UserSelection.IndicatorNIds = iusNId.ToString()
            oPreference.UserSelection.AreaNIds = areaNIds
            oPreference.UserSelection.TimePeriodNIds = timePeriodNId.ToString()
            Using oConnection As New DIConnection(database)
                Dim oQueries As New DIQueries("UT_", "_en")
                Dim oTable As New TablePresentation(New DIDataView(oPreference, oConnection, oQueries, "", ""), oConnection, oQueries, oPreference, Path.Combine(Adaptation, "Language", "DI_English [en].xml"))
                oTable.GeneratePresentation(folder, Path.GetFileName(sFile))
                Dim oBook As IWorkbook = Factory.GetWorkbook(sFile)
                Dim oData As IWorksheet = oBook.Worksheets.Add()
                oData.Name = "Data"
                Dim iRow As Integer = 0
                For Each oRow As DataRowView In oTable.PresentationData
                    oData.Cells(iRow, 0).Value = oRow("Indicator_Name")
                    oData.Cells(iRow, 1).Value = oRow("Area_Name")
                    oData.Cells(iRow, 2).Value = oRow("Data_Value")
                    iRow += 1
                Next
                oBook.Save()
                oBook.Close()
                Presentation.InsertSelectionSheet(oTable, sFile, Presentation.PresentationType.Table)
            End Using
            TablePresentation.SaveTableImage(sFile, Path.ChangeExtension(sFile, ".jpg"), New Size(160, 120))
            Return sFile
        End Function

    End Class

End Namespace
