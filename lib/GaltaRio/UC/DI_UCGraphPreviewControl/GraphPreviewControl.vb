Imports System.IO
Imports GaltaRio.Lib.DI_LibBAL.UI.DataViewPage
Imports GaltaRio.Lib.DI_LibBAL.UI.Presentations.Graph
Imports GaltaRio.Lib.DI_LibBAL.UI.UserPreference
Imports GaltaRio.Lib.DI_LibDAL.Connection
Imports GaltaRio.Lib.DI_LibDAL.Queries
Imports GaltaRio.Lib.DI_LibExcel

Namespace GaltaRio.UC.DI_UCGraphPreviewControl

    ''' <summary>The data view's graph preview: a thumbnail of the default chart, with its chart type.</summary>
    Public Class GraphPreviewControl
        Inherits Common.PreviewPanel

        ''' <summary>
        ''' Graph preview panel on Common.PreviewPanel, with a drop-down of five chart types docked
        ''' on top of a picture drawn from a GraphPresentation. LoadGraphPreviewControl must run
        ''' first, since it supplies the temp folder into which SetGraphPreview and a chart-type
        ''' change generate the chart image. Every change of chart type, from the drop-down or from
        ''' code, passes through the ChartType setter, which raises ChartTypeChanged once.
        ''' mbShowingChartType keeps the setter's own update of the drop-down from being handled
        ''' again as a user choice.
        ''' </summary>
        Public Event FullMode_Clicked(ByVal sender As Object)
        Public Event ChartTypeChanged(ByVal chartType As SpreadsheetGear.Charts.ChartType)

        Public Property ExcelFilePath As String = String.Empty
        Public Property ExcelTemplateFolder As String = String.Empty
        Public Property TemplateFilePath As String = String.Empty
        Public Property Graph As GraphPresentation
        Public Property GraphExcel As clsExcel

        Private meChartType As SpreadsheetGear.Charts.ChartType = SpreadsheetGear.Charts.ChartType.ColumnClustered
        Private msTempFolder As String = String.Empty
        Private miRecordLimit As Integer
        Private msFormatFolder As String = String.Empty
        Private msGalleryDatabase As String = String.Empty
        Private moThumbnailSize As Size
        Private mbShowExcel As Boolean

        ''' <summary>The chart types the preview offers, as GraphPresentation maps them to Excel's.</summary>
        Private Shared ReadOnly ChartTypes() As SpreadsheetGear.Charts.ChartType = {SpreadsheetGear.Charts.ChartType.ColumnClustered, SpreadsheetGear.Charts.ChartType.BarClustered, _
            SpreadsheetGear.Charts.ChartType.Line, SpreadsheetGear.Charts.ChartType.Pie, SpreadsheetGear.Charts.ChartType.Radar}
        Private WithEvents moChartTypes As New ComboBox()
        ''' <summary>
        ''' True while code sets the drop-down, so SelectedIndexChanged ignores that change.
        ''' </summary>
        Private mbShowingChartType As Boolean

        Public Sub New()
            moChartTypes.Dock = DockStyle.Top
            moChartTypes.DropDownStyle = ComboBoxStyle.DropDownList
            For Each eType As SpreadsheetGear.Charts.ChartType In ChartTypes
                moChartTypes.Items.Add(eType)
            Next
            ' Guards the initial selection so construction raises no ChartTypeChanged and draws
            ' nothing.
            mbShowingChartType = True
            moChartTypes.SelectedItem = meChartType
            mbShowingChartType = False
            Me.Controls.Add(moChartTypes)
        End Sub

        ''' <summary>The user's chart type: reported, and the preview drawn again in it.</summary>
        Private Sub moChartTypes_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles moChartTypes.SelectedIndexChanged
            If mbShowingChartType Then Exit Sub
            ' Goes through the property so ChartTypeChanged is raised; the setter's own drop-down
            ' update is stopped by the flag above.
            ChartType = CType(moChartTypes.SelectedItem, SpreadsheetGear.Charts.ChartType)
            If Graph Is Nothing Then Exit Sub
            Graph.SpreadsheetGearChartType = meChartType
            ' GenerateGraph writes into the temp folder, and its result is combined with that
            ' folder to find the image.
            ShowImageFile(Path.Combine(msTempFolder, Graph.GenerateGraph(msTempFolder, True)))
        End Sub

        ''' <summary>The chart type of the preview; a change is reported by ChartTypeChanged.</summary>
        Public Property ChartType() As SpreadsheetGear.Charts.ChartType
            Get
                Return meChartType
            End Get
            Set(ByVal value As SpreadsheetGear.Charts.ChartType)
                ' An unchanged value raises nothing, so setting the same type twice neither
                ' reports nor loops.
                If value = meChartType Then Exit Property
                meChartType = value
                mbShowingChartType = True
                ' A type outside ChartTypes is stored and reported but leaves the drop-down on its
                ' previous item.
                If moChartTypes.Items.Contains(value) Then moChartTypes.SelectedItem = value
                mbShowingChartType = False
                RaiseEvent ChartTypeChanged(value)
            End Set
        End Property

        Public Sub LoadGraphPreviewControl(ByVal tempFolder As String, ByVal showPreview As Boolean, ByVal recordLimit As Integer, ByVal formatFolder As String, ByVal galleryDatabase As String, ByVal thumbnailSize As Size, ByVal showExcel As Boolean)
            msTempFolder = tempFolder
            ' Hiding here is the only effect of showPreview in this control.
            Me.Visible = showPreview
            miRecordLimit = recordLimit
            msFormatFolder = formatFolder
            msGalleryDatabase = galleryDatabase
            moThumbnailSize = thumbnailSize
            mbShowExcel = showExcel
        End Sub

        ''' <summary>Makes the default chart of the data view, of the preview's chart type, and draws it.</summary>
        Public Sub SetGraphPreview(ByVal dataView As DIDataView, ByVal dbConnection As DIConnection, ByVal dbQueries As DIQueries, ByVal userPreference As UserPreference)
            ' GenerateGraph writes into this folder, so it must exist first.
            If Not Directory.Exists(msTempFolder) Then Directory.CreateDirectory(msTempFolder)
            Graph = New GraphPresentation(dataView, dbConnection, dbQueries, userPreference, msTempFolder, Global.GaltaRio.Lib.DI_LibBAL.UI.Presentations.Table.PresentationOutputType.XLS)
            Graph.SpreadsheetGearChartType = meChartType
            ' At least 100 by 100, e.g. a picture not yet laid out at width 0 still gives a
            ' 100-wide chart.
            Graph.Width = Math.Max(picPreview.Width, 100)
            Graph.Height = Math.Max(picPreview.Height, 100)
            ShowImageFile(Path.Combine(msTempFolder, Graph.GenerateGraph(msTempFolder, True)))
        End Sub

        ''' <summary>Draws the chart of a saved graph workbook as the preview.</summary>
        Public Sub DrawSpreadsheetGearImage(ByVal workbookPath As String)
            ' With no current graph an empty GraphPresentation renders the workbook's chart.
            Dim oGraph As GraphPresentation = If(Graph, New GraphPresentation())
            ShowPreview(oGraph.GenerateGraphImage(workbookPath))
        End Sub

        Private Sub ShowImageFile(ByVal imagePath As String)
            ' Image.FromFile keeps the file locked until disposed, so a Bitmap copy is shown and
            ' the file freed, letting the next GenerateGraph overwrite it.
            Using oImage As Image = Image.FromFile(imagePath)
                ShowPreview(New Bitmap(oImage))
            End Using
        End Sub

        ''' <summary>Shows the placeholder used when there are too many records for a preview.</summary>
        Public Sub ShowDummyImage()
            ShowLoaderImage()
        End Sub

        ''' <summary>Puts the chart type of the preview's graph into ChartType.</summary>
        Public Sub ChangeToolbarChartType()
            If Graph Is Nothing Then Exit Sub
            ' Converts the presentation's Excel chart type into the SpreadsheetGear type; the
            ' setter then updates the drop-down and raises ChartTypeChanged.
            ChartType = GraphPresentation.GetSpreadsheetChartTypeFromXlChartType(Graph.TablePresentation.ChartType)
        End Sub

        ''' <summary>The workbook the graph wizard left in the temp folder, if any.</summary>
        Protected Overrides Function PresentationFile() As String
            ' An empty ExcelFilePath means no workbook; otherwise it is a file name inside the
            ' temp folder.
            If String.IsNullOrEmpty(ExcelFilePath) Then Return String.Empty
            Return Path.Combine(msTempFolder, ExcelFilePath)
        End Function

        Protected Overrides Sub OnFullModeClicked()
            RaiseEvent FullMode_Clicked(Me)
        End Sub

    End Class

End Namespace
