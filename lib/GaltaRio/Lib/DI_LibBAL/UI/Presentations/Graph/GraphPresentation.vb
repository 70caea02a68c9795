Imports System.IO
Imports System.Xml.Serialization
Imports GaltaRio.Lib.DI_LibBAL.UI.DataViewPage
Imports GaltaRio.Lib.DI_LibBAL.UI.Presentations.Common
Imports GaltaRio.Lib.DI_LibBAL.UI.Presentations.Table
Imports GaltaRio.Lib.DI_LibDAL.Connection
Imports GaltaRio.Lib.DI_LibDAL.Queries
Imports SpreadsheetGear
Imports SpreadsheetGear.Charts
Imports SpreadsheetGear.Shapes
Imports System.Drawing.Imaging

Namespace GaltaRio.Lib.DI_LibBAL.UI.Presentations.Graph

    ''' <summary>
    ''' A graph presentation: a table presentation giving the chart's data (rows as categories,
    ''' columns as series), the chart type and the graph's style template. Saved as XML.
    ''' </summary>
    Public Class GraphPresentation
        Implements IDisposable

        ''' <summary>What Equals compares: everything, or everything but the table's data layout.</summary>
        Public Enum ObjectComparison
            ThreeObjectComparison
            AllExceptIndicator
        End Enum

#Region "Constructors"

        Public Sub New()
        End Sub

        ''' <summary>A new graph of the data view's data, with the preferred chart type and the default graph style.</summary>
        Public Sub New(ByVal dataView As DIDataView, ByVal dbConnection As DIConnection, ByVal dbQueries As DIQueries, ByVal userPreference As Global.GaltaRio.Lib.DI_LibBAL.UI.UserPreference.UserPreference, ByVal tempFolder As String, ByVal outputType As PresentationOutputType)
            TablePresentation = New TablePresentation(dataView, dbConnection, dbQueries, userPreference, String.Empty)
            TablePresentation.PresentationType = Presentation.PresentationType.Graph
            TablePresentation.PresentationOutputType = outputType
            TablePresentation.ChartType = userPreference.Chart.ChartType
            TablePresentation.Fields.Sort.Clear()
            TablePresentation.Fields.Sort.Add(TablePresentation.Fields.All("Area_Name"))
            TablePresentation.Fields.Sort.Add(TablePresentation.Fields.All("TimePeriod"))
            GraphAppearence = New StyleTemplate(Presentation.PresentationType.Graph, userPreference.General.ShowExcel)
            SpreadsheetGearChartType = GetSpreadsheetChartTypeFromXlChartType(userPreference.Chart.ChartType)
        End Sub

#End Region

#Region "Properties"

        Public Property TablePresentation As TablePresentation
        Public Property GraphAppearence As StyleTemplate = New StyleTemplate()
        Public Property SpreadsheetGearChartType As ChartType = ChartType.ColumnClustered

        ''' <summary>Size of the chart picture, in pixels.</summary>
        Public Property Width As Integer = 600
        Public Property Height As Integer = 400

        <XmlIgnore()>
        Public Property GraphObjectComparison As ObjectComparison = ObjectComparison.ThreeObjectComparison

#End Region

#Region "Chart types"

        ''' <summary>The chart type for an Excel chart type number.</summary>
        Public Shared Function GetSpreadsheetChartTypeFromXlChartType(ByVal xlChartType As CommonVariables.GraphType) As ChartType
            Select Case xlChartType
                Case CommonVariables.GraphType.xlLine : Return ChartType.Line
                Case CommonVariables.GraphType.xlPie : Return ChartType.Pie
                Case CommonVariables.GraphType.xlBarClustered : Return ChartType.BarClustered
                Case CommonVariables.GraphType.xlRadar : Return ChartType.Radar
                Case Else : Return ChartType.ColumnClustered
            End Select
        End Function

        ''' <summary>The Excel chart type number for a chart type.</summary>
        Public Shared Function GetXlChartTypeFromSpreadsheetChartType(ByVal chartType As ChartType) As CommonVariables.GraphType
            Select Case chartType
                Case ChartType.Line : Return CommonVariables.GraphType.xlLine
                Case ChartType.Pie : Return CommonVariables.GraphType.xlPie
                Case ChartType.BarClustered : Return CommonVariables.GraphType.xlBarClustered
                Case ChartType.Radar : Return CommonVariables.GraphType.xlRadar
                Case Else : Return CommonVariables.GraphType.xlColumnClustered
            End Select
        End Function

#End Region

#Region "Initialisation"

        Public Sub IntializeGraphPresentation(ByVal dbConnection As DIConnection, ByVal dbQueries As DIQueries, ByVal languageFile As String, ByVal dataView As DIDataView)
            TablePresentation.IntializeTablePresentation(dbConnection, dbQueries, languageFile, dataView)
        End Sub

        ''' <summary>Binds a loaded graph to a database and fetches its data; False when the mask folder is missing.</summary>
        Public Function IntializeGraphPresentation(ByVal dbConnection As DIConnection, ByVal dbQueries As DIQueries, ByVal languageFile As String, ByVal maskFolder As String) As Boolean
            Return TablePresentation.IntializeTablePresentation(dbConnection, dbQueries, languageFile, maskFolder)
        End Function

#End Region

#Region "Generation"

        ''' <summary>The chart stands on the first sheet; the table on TablePresentation.XLSSheetIndex.</summary>
        Private Const CHART_SHEET_INDEX As Integer = 0

        ''' <summary>
        ''' Writes the table into the workbook folder\fileName (a copy of the graph template), adds
        ''' the chart over it, applies GraphAppearence and returns the workbook's file name ("" when
        ''' there is no data).
        ''' </summary>
        Public Function GenerateGraph(ByVal folder As String, ByVal fileName As String) As String
            If TablePresentation.PresentationDataRowCount = 0 Then Return String.Empty
            CreateChartAndSetDataRange(Path.Combine(folder, fileName))
            ApplyTemplate(Path.Combine(folder, fileName))
            Return fileName
        End Function

        ''' <summary>Writes the chart picture (PNG, Width by Height) into the folder and returns the picture's file name.</summary>
        Public Function GenerateGraph(ByVal folder As String, ByVal asImage As Boolean) As String
            ' The chart is built in a workbook of its own, which is dropped once it is drawn.
            Dim oWorkbook As IWorkbook = Factory.GetWorkbook()
            Do While oWorkbook.Worksheets.Count <= TablePresentation.XLSSheetIndex
                oWorkbook.Worksheets.Add()
            Loop
            Dim sWorkbook As String = Path.Combine(folder, Path.GetRandomFileName() & ".xls")
            oWorkbook.SaveAs(sWorkbook, FileFormat.Excel8)
            oWorkbook.Close()
            sWorkbook = Path.Combine(folder, GenerateGraph(folder, Path.GetFileName(sWorkbook)))
            Dim sImage As String = Path.ChangeExtension(sWorkbook, ".png")
            Using oImage As Image = GenerateGraphImage(sWorkbook)
                oImage.Save(sImage, ImageFormat.Png)
            End Using
            File.Delete(sWorkbook)
            Return Path.GetFileName(sImage)
        End Function

        ''' <summary>Applies GraphAppearence and the title to the chart of a saved workbook.</summary>
        Public Sub ApplyTemplate(ByVal workbookFileNameWPath As String)
            EditChart(workbookFileNameWPath, AddressOf FormatChart)
        End Sub

        ''' <summary>
        ''' Writes the table of the presentation's data anew on sheet TablePresentation.XLSSheetIndex
        ''' of a saved workbook and sets the chart of SpreadsheetGearChartType over it: the chart the
        ''' workbook has (a copy of a saved graph, refreshed, keeps its format), else a new one,
        ''' Width by Height (600 by 400 at least, so that smaller pictures are the chart shrunk).
        ''' </summary>
        Public Sub CreateChartAndSetDataRange(ByVal workbookFileNameWPath As String)
            Dim oWorkbook As IWorkbook = Factory.GetWorkbook(workbookFileNameWPath)
            Try
                Do While oWorkbook.Worksheets.Count <= TablePresentation.XLSSheetIndex
                    oWorkbook.Worksheets.Add()
                Loop
                Dim oTable As IWorksheet = oWorkbook.Worksheets(TablePresentation.XLSSheetIndex)
                oTable.Cells.Clear()
                TablePresentation.WriteTable(oTable)
                Dim oSheet As IWorksheet = oWorkbook.Worksheets(CHART_SHEET_INDEX)
                Dim oShape As IShape = FirstChart(oWorkbook)
                If oShape Is Nothing Then oShape = oSheet.Shapes.AddChart(10, 10, Math.Max(Width, 600) * 0.75, Math.Max(Height, 400) * 0.75)
                oShape.Chart.SetSourceData(oTable.UsedRange, RowCol.Columns)
                oShape.Chart.ChartType = SpreadsheetGearChartType
                oSheet.Select()
                oWorkbook.Save()
            Finally
                oWorkbook.Close()
            End Try
        End Sub

        ''' <summary>Writes the title and subtitle into the chart of a saved workbook.</summary>
        Public Sub UpdateTitle(ByVal workbookFileNameWPath As String)
            EditChart(workbookFileNameWPath, AddressOf SetTitle)
        End Sub

        ''' <summary>Picture of the chart of a saved workbook, Width by Height.</summary>
        Public Function GenerateGraphImage(ByVal workbookFileNameWPath As String) As Image
            Dim oWorkbook As IWorkbook = Factory.GetWorkbook(workbookFileNameWPath)
            Try
                Return FirstChart(oWorkbook).GetImage(Width, Height)
            Finally
                oWorkbook.Close()
            End Try
        End Function

        ''' <summary>Writes a JPEG picture of the chart of a saved workbook.</summary>
        Public Sub GenerateGraphImageFromExcel(ByVal workbookFileNameWPath As String, ByVal imageFileNameWPath As String)
            Using oImage As Image = GenerateGraphImage(workbookFileNameWPath)
                oImage.Save(imageFileNameWPath, ImageFormat.Jpeg)
            End Using
        End Sub

        Private Shared Function FirstChart(ByVal workbook As IWorkbook) As IShape
            For i As Integer = 0 To workbook.Worksheets.Count - 1
                For Each oShape As IShape In workbook.Worksheets(i).Shapes
                    If oShape.Chart IsNot Nothing Then Return oShape
                Next
            Next
            Return Nothing
        End Function

        Private Shared Sub EditChart(ByVal workbookFileNameWPath As String, ByVal edit As Action(Of IChart))
            Dim oWorkbook As IWorkbook = Factory.GetWorkbook(workbookFileNameWPath)
            Try
                edit(FirstChart(oWorkbook).Chart)
                oWorkbook.Save()
            Finally
                oWorkbook.Close()
            End Try
        End Sub

        ''' <summary>The title (first line) and the subtitle (second line), shown when the template shows the title.</summary>
        Private Sub SetTitle(ByVal chart As IChart)
            Dim sText As String = TablePresentation.Title
            If Not String.IsNullOrEmpty(TablePresentation.Subtitle) Then sText = If(String.IsNullOrEmpty(sText), TablePresentation.Subtitle, sText & vbLf & TablePresentation.Subtitle)
            chart.ChartTitle.Text = If(sText, String.Empty)
            chart.HasTitle = GraphAppearence.TitleSetting.Show AndAlso Not String.IsNullOrEmpty(sText)
        End Sub

        Private Sub FormatChart(ByVal chart As IChart)
            SetTitle(chart)
            SetElement(chart.ChartTitle, GraphAppearence.TitleSetting.FontTemplate, Color.Empty)
            chart.ChartTitle.Alignment = GraphAppearence.TitleSetting.ElementAlignment

            chart.HasLegend = GraphAppearence.Legends.Show
            chart.Legend.Position = GraphAppearence.Legends.ElementPosition
            SetElement(chart.Legend, GraphAppearence.Legends.FontTemplate, Color.Empty)

            SetAxis(chart.Axes(AxisType.Category), GraphAppearence.XAxis)
            SetAxis(chart.Axes(AxisType.Value), GraphAppearence.YAxis)
            With chart.Axes(AxisType.Value)
                .HasMajorGridlines = GraphAppearence.Grid.Show
                .MajorGridlines.Color = ColorTranslator.FromHtml(GraphAppearence.Grid.LineColor)
                .MajorGridlines.Weight = GraphAppearence.Grid.LineWidth
                ' LineDrawStyle numbers its members as DashStyle does (Solid, Dash, Dot, DashDot, DashDotDot).
                .MajorGridlines.DashStyle = CType(GraphAppearence.Grid.LineStyle, Drawing2D.DashStyle)
            End With

            SetElement(chart.ChartArea, GraphAppearence.ChartArea.FontTemplate, Color.White)
            SetElement(chart.PlotArea, GraphAppearence.PlotArea.FontTemplate, Color.Empty)

            ' The "data labels" of the graph toolbar are the values written beside the points.
            chart.HasDataLabels = GraphAppearence.Footnotes.Show
            SetFont(chart.DataLabelFont, GraphAppearence.Footnotes.FontTemplate)
        End Sub

        Private Shared Sub SetFont(ByVal font As IChartFont, ByVal setting As FontSetting)
            font.Name = setting.FontName
            font.Size = setting.FontSize
            font.Bold = (setting.FontStyle And FontStyle.Bold) = FontStyle.Bold
            font.Italic = (setting.FontStyle And FontStyle.Italic) = FontStyle.Italic
            font.Color = setting.ForeColor
        End Sub

        ''' <summary>Font, fill (the back colour when shown, else defaultFill) and border (none for CellBorderStyle.None).</summary>
        Private Shared Sub SetElement(ByVal element As IChartElement, ByVal setting As FontSetting, ByVal defaultFill As Color)
            SetFont(element.Font, setting)
            element.FillColor = If(setting.ShowBackColor, setting.BackColor, defaultFill)
            element.BorderColor = If(setting.BorderStyle = FontSetting.CellBorderStyle.None, Color.Empty, ColorTranslator.FromHtml(setting.BorderColor))
        End Sub

        Private Shared Sub SetAxis(ByVal axis As IAxis, ByVal setting As AxisSetting)
            axis.Visible = setting.Show
            SetFont(axis.TickLabelFont, setting.FontTemplate)
            Select Case setting.Orientation
                Case TextOrientation.VerticalLeftFacing : axis.TickLabelOrientation = 90
                Case TextOrientation.VerticalRightFacing : axis.TickLabelOrientation = -90
                Case TextOrientation.CustomOrientation : axis.TickLabelOrientation = setting.OrientationAngle
                Case Else : axis.TickLabelOrientation = 0
            End Select
        End Sub

#End Region

#Region "Persistence"

        Private Shared moSerializer As XmlSerializer

        Private Shared ReadOnly Property Serializer As XmlSerializer
            Get
                If moSerializer Is Nothing Then moSerializer = New XmlSerializer(GetType(GraphPresentation))
                Return moSerializer
            End Get
        End Property

        Public Sub Save(ByVal fileNameWPath As String)
            Using oWriter As New StreamWriter(fileNameWPath, False, System.Text.Encoding.UTF8)
                Serializer.Serialize(oWriter, Me)
            End Using
        End Sub

        Friend Function GetSerializedText() As String
            Using oWriter As New StringWriter()
                Serializer.Serialize(oWriter, Me)
                Return oWriter.ToString()
            End Using
        End Function

        ''' <summary>Reads a graph saved by Save; Nothing when the file cannot be read.</summary>
        Public Shared Function Load(ByVal fileNameWPath As String) As GraphPresentation
            Try
                Using oReader As New StreamReader(fileNameWPath)
                    Return CType(Serializer.Deserialize(oReader), GraphPresentation)
                End Using
            Catch ex As Exception
                Return Nothing
            End Try
        End Function

        Public Shared Function Load(ByVal fileNameWPath As String, ByVal dbConnection As DIConnection, ByVal dbQueries As DIQueries) As GraphPresentation
            Dim oPresentation As GraphPresentation = Load(fileNameWPath)
            If oPresentation IsNot Nothing Then oPresentation.TablePresentation.SetDBConnection(dbConnection, dbQueries)
            Return oPresentation
        End Function

        Public Shared Function LoadFromSerializeText(ByVal serializedText As String) As GraphPresentation
            Using oReader As New StringReader(serializedText)
                Return CType(Serializer.Deserialize(oReader), GraphPresentation)
            End Using
        End Function

        Public Shared Function LoadFromSerializeText(ByVal serializedText As String, ByVal dbConnection As DIConnection, ByVal dbQueries As DIQueries) As GraphPresentation
            Dim oPresentation As GraphPresentation = LoadFromSerializeText(serializedText)
            oPresentation.TablePresentation.SetDBConnection(dbConnection, dbQueries)
            Return oPresentation
        End Function

        Public Function Clone() As Object
            Dim oCopy As GraphPresentation = LoadFromSerializeText(GetSerializedText())
            oCopy.TablePresentation = CType(TablePresentation.Clone(), TablePresentation)
            oCopy.GraphObjectComparison = GraphObjectComparison
            Return oCopy
        End Function

        ''' <summary>
        ''' Compares with another graph as GraphObjectComparison says: the table, the style and the
        ''' chart type (ThreeObjectComparison), or the style and the chart type only (AllExceptIndicator).
        ''' </summary>
        Public Overrides Function Equals(ByVal obj As Object) As Boolean
            Dim oOther As GraphPresentation = TryCast(obj, GraphPresentation)
            If oOther Is Nothing Then Return False
            If SpreadsheetGearChartType <> oOther.SpreadsheetGearChartType Then Return False
            If Not GetStyleText(GraphAppearence) = GetStyleText(oOther.GraphAppearence) Then Return False
            If GraphObjectComparison = ObjectComparison.AllExceptIndicator Then Return True
            Return TablePresentation.Equals(oOther.TablePresentation)
        End Function

        Private Shared Function GetStyleText(ByVal style As StyleTemplate) As String
            Using oWriter As New StringWriter()
                Call New XmlSerializer(GetType(StyleTemplate)).Serialize(oWriter, style)
                Return oWriter.ToString()
            End Using
        End Function

        Public Sub Dispose() Implements IDisposable.Dispose
            If TablePresentation IsNot Nothing Then TablePresentation.Dispose()
        End Sub

#End Region

    End Class

End Namespace
