Imports System.IO
Imports GaltaRio.Lib.DI_LibBAL.UI.DataViewPage
Imports GaltaRio.Lib.DI_LibBAL.UI.Presentations
Imports GaltaRio.Lib.DI_LibBAL.UI.Presentations.Common
Imports GaltaRio.Lib.DI_LibBAL.UI.Presentations.Graph
Imports GaltaRio.Lib.DI_LibBAL.UI.Presentations.Table
Imports GaltaRio.Lib.DI_LibBAL.UI.UserPreference
Imports GaltaRio.Lib.DI_LibDAL.Connection
Imports GaltaRio.Lib.DI_LibDAL.Queries
Imports SpreadsheetGear
Imports Xunit

Namespace Graph

    Public Class GraphPresentationTests

        Private Shared ReadOnly Adaptation As String = Path.GetFullPath(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "..", "..", "..", "bin", "Adaptation"))
        Private ReadOnly msFolder As String = Path.Combine(Path.GetTempPath(), "GraphTests" & Guid.NewGuid().ToString("N"))

        Private Function NewGraph() As GraphPresentation
            Directory.CreateDirectory(msFolder)
            Dim oPreference As New UserPreference(Path.Combine(Adaptation, "Language"))
            oPreference.UserSelection.ShowIUS = True
            oPreference.UserSelection.IndicatorNIds = "1,2"
            oPreference.UserSelection.AreaNIds = "2,3,4"
            oPreference.UserSelection.TimePeriodNIds = "1,2,3"
            oPreference.Chart.ChartType = 51
            Dim oConnection As New DIConnection(DIServerType.MSAccess, "", "", Path.Combine(Adaptation, "Data", "Sample.mdb"), "", "")
            Dim oQueries As New DIQueries("UT_", "_en")
            Return New GraphPresentation(New DIDataView(oPreference, oConnection, oQueries, "", ""), oConnection, oQueries, oPreference, msFolder, PresentationOutputType.ExcelSpreadsheet)
        End Function

        <Fact>
        Public Sub Scratch()
            Dim oGraph As GraphPresentation = NewGraph()
            oGraph.TablePresentation.PresentationType = Presentation.PresentationType.Grid
            oGraph.TablePresentation.HideTitleSubtitleRows = True
            oGraph.TablePresentation.ShowSource = False
            oGraph.TablePresentation.XLSSheetIndex = 1
            File.Copy(Path.Combine(Adaptation, "Bin", "Stock", "Graph", "GraphNonExcelTemplate.xls"), Path.Combine(msFolder, "g.xls"))
            Dim sFile As String = oGraph.GenerateGraph(msFolder, "g.xls")
            oGraph.Width = 800 : oGraph.Height = 500
            oGraph.GenerateGraphImage(Path.Combine(msFolder, sFile)).Save("/tmp/graph-chart.png")
            File.Copy(Path.Combine(msFolder, sFile), "/tmp/graph-chart.xls", True)
        End Sub

    End Class

End Namespace
