' Handles completion and clicks of the table, graph and map preview controls, opens saved
' presentations in sidebar mode, and builds data views for export. A finished table preview
' refreshes the graph preview next, unless RegenrateGraphAfterTableGeneration was cleared to skip
' one refresh. Clicks launch a wizard only after mbFullDataViewGenerated is set. In sidebar
' special mode, a finished preview of the chosen type is treated as a click on it. The export
' views come from goDIDataView, shaped by the grid's visible column order or padded with columns
' needed for SDMX.
Imports System.Data.OleDb
Imports System.IO

Imports GaltaRio.Lib.DI_LibBAL.Connection
Imports GaltaRio.Lib.DI_LibBAL.ImportExport
Imports GaltaRio.Lib.DI_LibBAL.Metadata.Structure
Imports GaltaRio.Lib.DI_LibBAL.Utility
Imports GaltaRio.Lib.DI_LibBAL.UI
Imports GaltaRio.Lib.DI_LibBAL.UI.Presentations
Imports GaltaRio.Lib.DI_LibBAL.UI.Presentations.Graph
Imports GaltaRio.Lib.DI_LibBAL.UI.ValueSelector
Imports GaltaRio.Lib.DI_LibDAL.Connection
Imports GaltaRio.Lib.DI_LibDAL.Data
Imports GaltaRio.Lib.DI_LibDAL.Metadata.Structure
Imports GaltaRio.Lib.DI_LibDAL.Utility
Imports GaltaRio.Lib.DI_LibExcel
Imports GaltaRio.Lib.DI_LibSdmx
Imports Infragistics.Win.UltraWinGrid
Imports Microsoft.Win32
Imports SpreadsheetGear

Partial Public Class frmData
    Inherits GaltaRio.UC.DI_UCRTLControl.RTLForm

    Public Enum GetDataAction
        None 'we will never use it
        NewData 'get new data because we came here for the first time i.e. InitializeComponent ()
        NewDataPreserveFilter
        Filter ' get filtered data because we are simply coming back here from other form.
        Sort
    End Enum


#Region " Windows Form Variables "

#End Region


    ''' <summary>
    ''' Runs each time the table preview finishes and decides what the graph preview shows.
    ''' </summary>
    Private Sub TablePreviewControl_PreviewGenerated(ByVal sender As Object) Handles TablePreviewControl.PreviewGenerated
        Try
            ' Failure to create the Temp\Graph folder is swallowed, so the graph step below still
            ' runs.
            If Not Directory.Exists(Path.Combine(gsFldrStock, "Temp\Graph")) Then
                Directory.CreateDirectory(Path.Combine(gsFldrStock, "Temp\Graph"))
            End If
        Catch eX As System.Exception

        End Try

        Try
            ' A False flag skips exactly one graph refresh and is set back to True, so the next
            ' table preview refreshes the graph again.
            If RegenrateGraphAfterTableGeneration Then
                ' The record count picks the outcome: with a limit of 500, 120 records build a
                ' real graph, 500 or more show a dummy image, and 0 clears the preview.
                If goDIDataView.PresentationRecordCount < goUserPreference.DataView.GraphPreviewLimit Then
                    If goDIDataView.PresentationRecordCount > 0 Then
                        ' ShowExcel selects the template here and also sets DisplaySaveButton
                        ' below.
                        If goUserPreference.General.ShowExcel Then
                            GraphPreviewControl.TemplateFilePath = Path.Combine(gsFldrGraphTemplate, "GraphExcelTemplate.xls")
                        Else
                            GraphPreviewControl.TemplateFilePath = Path.Combine(gsFldrGraphTemplate, "GraphNonExcelTemplate.xls")
                        End If
                        GraphPreviewControl.ExcelTemplateFolder = gsGraphTemplatePath
                        GraphPreviewControl.DisplaySaveButton = goUserPreference.General.ShowExcel
                        GraphPreviewControl.LastSavedPresentationLocation = gsLastSavedPresentationLocation
                        GraphPreviewControl.GraphExcel = goExcel
                        GraphPreviewControl.ChartType = GraphPresentation.GetSpreadsheetChartTypeFromXlChartType(goUserPreference.Chart.ChartType)
                        GraphPreviewControl.SetGraphPreview(goDIDataView, goDIConnection, goDIQueries, goUserPreference)
                    Else
                        GraphPreviewControl.Clear()
                    End If
                Else
                    GraphPreviewControl.ChartType = GraphPresentation.GetSpreadsheetChartTypeFromXlChartType(goUserPreference.Chart.ChartType)
                    GraphPreviewControl.ShowDummyImage()
                End If
            Else
                RegenrateGraphAfterTableGeneration = True
            End If
        Catch eX As System.Exception

        End Try

        ' In sidebar special mode a finished table preview opens the table wizard as if the
        ' preview had been clicked.
        If gbSidebarSpecialMode = True AndAlso gsSidebarPresentationType = Presentation.PresentationType.Table Then
            TablePreviewControl_Clicked(TablePreviewControl)
        End If
    End Sub

    Private Sub GraphPreviewControl_PreviewGenerated(sender As Object) Handles GraphPreviewControl.PreviewGenerated
        If gbSidebarSpecialMode = True AndAlso gsSidebarPresentationType = Presentation.PresentationType.Graph Then
            GraphPreviewControl_Clicked(GraphPreviewControl)
        End If
        ' Grid sort state is refreshed after every graph preview, whether or not sidebar mode is
        ' on.
        EnableDisableGridSort()
    End Sub

    ''' <summary>
    ''' Clicks that arrive before the full data view is generated are ignored; the graph and map
    ''' handlers follow the same rule.
    ''' </summary>
    Private Sub TablePreviewControl_Clicked(ByVal sender As Object) Handles TablePreviewControl.FullMode_Clicked, TablePreviewControl.Clicked
        If mbFullDataViewGenerated Then
            LaunchTableWizard(goDIConnection, goDIQueries, goDIDataView, goUserPreference, TablePreviewControl, mnuDenominator.Checked)
        End If
    End Sub

    Private Sub GraphPreviewControl_ChartTypeChanged(chartType As SpreadsheetGear.Charts.ChartType) Handles GraphPreviewControl.ChartTypeChanged
        ClearGraphCache()
        goUserPreference.Chart.ChartType = GraphPresentation.GetXlChartTypeFromSpreadsheetChartType(chartType)
    End Sub

    Private Sub GraphPreviewControl_Clicked(ByVal sender As Object) Handles GraphPreviewControl.Clicked, GraphPreviewControl.FullMode_Clicked
        If mbFullDataViewGenerated Then
            LaunchGraphWizard(goDIConnection, goDIQueries, goDIDataView, goUserPreference, GraphPreviewControl, mnuDenominator.Checked)
        End If
    End Sub

    Private Sub MapPreviewControl_Clicked(ByVal sender As Object) Handles MapPreviewControl.FullModeClicked, MapPreviewControl.Clicked
        If mbFullDataViewGenerated Then
            LaunchMapWizard(goDIConnection, goDIQueries, goDIDataView, goUserPreference, MapPreviewControl, mnuDenominator.Checked)
        End If
    End Sub

    ''' <summary>
    ''' Does nothing if the file is missing. Otherwise it opens the presentation modally in the
    ''' matching wizard and then exits the application.
    ''' </summary>
    Friend Sub OpenPresentationInSidebarMode(ByVal presentationType As Presentation.PresentationType, ByVal xlspresentationPath As String)
        Dim strSerializedFilePath As String = String.Empty
        Dim strPresentationName As String = String.Empty

        If File.Exists(xlspresentationPath) Then

            strSerializedFilePath = Presentation.GetSerializedPresentationText(xlspresentationPath, presentationType)
            ' For an input named Sales.xls the text goes to gsFldrStock\Temp\Sales.xml,
            ' overwriting any file already there.
            strPresentationName = Path.Combine(gsFldrStock, "Temp\" + Path.GetFileNameWithoutExtension(xlspresentationPath) + ".xml")
            File.WriteAllText(strPresentationName, strSerializedFilePath)

            Select Case presentationType

                Case Presentation.PresentationType.Map
                    Dim mapWizardForm As New frmMap()
                    With mapWizardForm
                        .WizardMode = GaltaRio.Lib.DI_LibBAL.UI.Presentations.Presentation.WizardMode.SidebarMode
                        ' The presentation folder comes from gsSidebarPresentationFilePath, not
                        ' from the xlspresentationPath argument.
                        .PresentationPath = Path.GetDirectoryName(gsSidebarPresentationFilePath)
                        .ReportName = strPresentationName
                        ' The map wizard is shown without an owner form, unlike the graph and
                        ' table wizards.
                        .ShowDialog()
                    End With

                Case Presentation.PresentationType.Graph
                    Dim graphWizardForm As New frmGraphWizard()
                    With graphWizardForm
                        .WizardMode = GaltaRio.Lib.DI_LibBAL.UI.Presentations.Presentation.WizardMode.SidebarMode
                        .PresentationPath = Path.GetDirectoryName(gsSidebarPresentationFilePath)
                        .ReportName = strPresentationName
                        .ShowDialog(Me)
                    End With

                Case Presentation.PresentationType.Table
                    Dim tableWizardForm As New frmTable1()
                    With tableWizardForm
                        .WizardMode = GaltaRio.Lib.DI_LibBAL.UI.Presentations.Presentation.WizardMode.SidebarMode
                        .ReportName = strPresentationName
                        .PresentationPath = Path.GetDirectoryName(gsSidebarPresentationFilePath)
                        .ReportSelectionType = frmTable1.SelectionReportType.ReportSelection
                        .ShowDialog(Me)
                    End With

            End Select

            ' The flag is cleared and the application exits after the dialog closes; a
            ' presentation type with no matching case opens no dialog but still exits.
            gbSidebarSpecialMode = False
            ExitApplication()
        End If
    End Sub

    ''' <summary>
    ''' Returns the visible, non-Boolean grid columns in on-screen order with their header captions,
    ''' followed by five global columns.
    ''' </summary>
    Public Function GetDataViewForExport() As Data.DataView
        Dim objColumnsList As List(Of String)
        Dim objColumnsCaptionList As List(Of String)

        Dim objTable As DataTable
        Dim iIndex As Integer = 0

        objColumnsList = New List(Of String)
        objColumnsCaptionList = New List(Of String)

        Try
            Dim objBand As UltraGridBand
            objBand = Me.dgdata.DisplayLayout.Bands(0)
            Dim colIndex As Integer
            Dim searchRowIndex As Integer
            ' The outer loop walks display positions and the inner loop finds the column at each
            ' one. For example, B at position 0, hidden C at 1 and A at 2 give the order B, A.
            For colIndex = 0 To objBand.Columns.Count - 1
                For searchRowIndex = 0 To objBand.Columns.Count - 1
                    If (objBand.Columns(searchRowIndex).Header.VisiblePosition = colIndex) Then
                        If objBand.Columns(searchRowIndex).Hidden = False AndAlso objBand.Columns(searchRowIndex).DataType IsNot GetType(Boolean) Then
                            objColumnsList.Add(objBand.Columns(searchRowIndex).Key)
                            objColumnsCaptionList.Add(objBand.Columns(searchRowIndex).Header.Caption)
                        End If
                    End If
                Next
            Next

            ' These columns are appended after the captioned ones and have no entry in the caption
            ' list, so they keep their names as captions.
            objColumnsList.Add("Indicator_Global")
            objColumnsList.Add("Unit_Global")
            objColumnsList.Add("Subgroup_Val_Global")
            objColumnsList.Add("Area_Global")
            objColumnsList.Add("IC_Global")

            Dim dvTemp As DataView

            dvTemp = goDIDataView.GetPresentationData()

            ' The sort is applied only when the data fits on a single page.
            If goDIDataView.PageCount = 1 Then
                dvTemp.Sort = goDIDataView.UpdateSortFields()
            End If

            ' Passing False keeps duplicate rows. A listed column that is missing from the view
            ' raises an error, which the handler below reports.
            objTable = dvTemp.ToTable("TableForExport", False, objColumnsList.ToArray())

            iIndex = 0
            For Each objName As String In objColumnsCaptionList
                ' Indexes match because the caption list has the same order as the first entries
                ' of objColumnsList.
                objTable.Columns(iIndex).Caption = objName.ToString()
                iIndex += 1
            Next

            Return objTable.DefaultView
        Catch ex As Exception
            ' Any failure while building the view is shown, and the export gets Nothing instead
            ' of a table.
            ShowErrorMessage(ex)
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Copies every column of the presentation data and adds FootNote, IC_Name and Data_Denominator
    ''' when absent, as string columns with no values.
    ''' </summary>
    Public Function GetDataViewForSDMXExport() As Data.DataView
        Dim objTable As DataTable

        objTable = goDIDataView.GetPresentationData().ToTable()

        If Not objTable.Columns.Contains("FootNote") Then
            objTable.Columns.Add("FootNote")
        End If

        If Not objTable.Columns.Contains("IC_Name") Then
            objTable.Columns.Add("IC_Name")
        End If

        If Not objTable.Columns.Contains("Data_Denominator") Then
            objTable.Columns.Add("Data_Denominator")
        End If

        ' Accepting changes leaves the new columns in rows marked as unchanged.
        objTable.AcceptChanges()

        Return objTable.DefaultView
    End Function

    ''' <summary>
    ''' Sends the same view as GetDataViewForExport to PDF export, with a wait cursor while it runs.
    ''' </summary>
    Private Sub PrintDataView()
        Me.Cursor = Cursors.WaitCursor
        ExportData.ExportDataValue(GetDataViewForExport(), ExportData.DIExportType.PDF)
        Me.Cursor = Cursors.Default
    End Sub

End Class
