Imports System.IO
Imports GaltaRio.Lib.DI_LibBAL.UI.Calculates
Imports GaltaRio.Lib.DI_LibBAL.UI.DataViewPage
Imports GaltaRio.Lib.DI_LibBAL.UI.UserPreference
Imports GaltaRio.Lib.DI_LibDAL.Connection
Imports GaltaRio.Lib.DI_LibDAL.Queries
Imports SpreadsheetGear

Namespace Calculations

    ''' <summary>
    ''' A calculation engine set up as the Calculate wizard sets it (SetBALCalculateCommonProperties):
    ''' the numbers of the data view of a selection of the sample database as its data, log and data-entry
    ''' templates (a two-sheet and a one-sheet workbook) copied into a new temp folder.
    ''' </summary>
    Friend Module Calculation

        Public ReadOnly Adaptation As String = Path.GetFullPath(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "..", "..", "..", "bin", "Adaptation"))

        ''' <summary>A preference selecting the IUS in the areas (the program's, on the sample database).</summary>
        Public Function NewPreference(ByVal iusNIds As String, ByVal areaNIds As String) As UserPreference
            Dim oPreference As New UserPreference(Path.Combine(Adaptation, "Language"))
            oPreference.UserSelection.ShowIUS = True
            oPreference.UserSelection.IndicatorNIds = iusNIds
            oPreference.UserSelection.AreaNIds = areaNIds
            oPreference.Database.SelectedConnectionDetail = New DIConnectionDetails(DIServerType.MSAccess, "", "", SampleDatabase, "", "")
            Return oPreference
        End Function

        Public ReadOnly Property SampleDatabase As String
            Get
                Return Path.Combine(Adaptation, "Data", "Sample.mdb")
            End Get
        End Property

        Public Function NewDataView(ByVal preference As UserPreference) As DIDataView
            Return New DIDataView(preference, New DIConnection(DIServerType.MSAccess, "", "", SampleDatabase, "", ""), New DIQueries("UT_", "_en"), "", "")
        End Function

        Public Function NewCalculates(ByVal type As Calculates.WizardType, ByVal iusNIds As String, ByVal areaNIds As String, ByVal timePeriodNIds As String, Optional ByVal sourceNIds As String = "") As Calculates
            Dim oPreference As UserPreference = NewPreference(iusNIds, areaNIds)
            oPreference.UserSelection.TimePeriodNIds = timePeriodNIds
            oPreference.UserSelection.SourceNIds = sourceNIds
            Dim sFolder As String = Path.Combine(Path.GetTempPath(), "calculates-" & Guid.NewGuid().ToString("N"))
            Directory.CreateDirectory(sFolder)
            Dim oLog As IWorkbook = Factory.GetWorkbook()
            oLog.Worksheets.Add()
            oLog.SaveAs(Path.Combine(sFolder, "Log_Calculate.xls"), FileFormat.Excel8)
            Factory.GetWorkbook().SaveAs(Path.Combine(sFolder, "DataEntry.xls"), FileFormat.Excel8)
            Dim oCalculates As New Calculates With {
                .PresentationData = New System.Data.DataView(NewDataView(oPreference).GetPresentationData().ToTable(), "NumericData IS NOT NULL", "", DataViewRowState.CurrentRows),
                .DBConnection = New DIConnection(DIServerType.MSAccess, "", "", SampleDatabase, "", ""),
                .DBQueries = New DIQueries("UT_", "_en"),
                .LogFilePath = Path.Combine(sFolder, "Log_Calculate.xls"),
                .TempLogFilePath = Path.Combine(sFolder, "Temp", "Log.xls"),
                .DESFilePath = Path.Combine(sFolder, "DataEntry.xls"),
                .TempDESFilePath = Path.Combine(sFolder, "Temp", "DETemp.xls"),
                .LangFilePath = Path.Combine(Adaptation, "Language", "DI_English [en].xml"),
                .ApplicationWizardType = type}
            oCalculates.DESheetInformation.Subgroup = {""}
            oCalculates.DESheetInformation.SubgroupGUID = {"SGV_NEW"}
            Return oCalculates
        End Function

        ''' <summary>A step selection table (GetDataTableFromSelection): "indicator_subgroup" NIds with their names.</summary>
        Public Function Selection(ByVal ParamArray operands() As String) As DataTable
            Dim dtSelection As New DataTable()
            For Each sColumn As String In {"Indicator_Name", "Subgroup_Val", "Indicator_NId", "Subgroup_Val_NId", "Label"}
                dtSelection.Columns.Add(sColumn)
            Next
            For i As Integer = 0 To operands.Length - 1
                Dim sKey() As String = operands(i).Split("_"c)
                dtSelection.Rows.Add("Indicator " & sKey(0), If(sKey.Length > 1, "Subgroup " & sKey(1), Nothing), sKey(0), If(sKey.Length > 1, sKey(1), Nothing), ChrW(65 + i))
            Next
            Return dtSelection
        End Function

        ''' <summary>A cell of a sheet of a workbook file, 1-based as the wizard's layout counts.</summary>
        Public Function Cell(ByVal file As String, ByVal sheet As Integer, ByVal row As Integer, ByVal column As Integer) As Object
            Return Factory.GetWorkbook(file).Worksheets(sheet).Cells(row - 1, column - 1).Value
        End Function

        ''' <summary>The values of a column of a sheet from a row down to the first empty cell.</summary>
        Public Function Column(ByVal file As String, ByVal sheet As Integer, ByVal row As Integer, ByVal columnNo As Integer) As Object()
            Dim oValues As New List(Of Object)
            Dim oSheet As IWorksheet = Factory.GetWorkbook(file).Worksheets(sheet)
            Do While oSheet.Cells(row - 1, 0).Value IsNot Nothing
                oValues.Add(oSheet.Cells(row - 1, columnNo - 1).Value)
                row += 1
            Loop
            Return oValues.ToArray()
        End Function

    End Module

End Namespace
