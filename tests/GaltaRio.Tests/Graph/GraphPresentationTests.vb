Imports System.Drawing.Imaging
Imports System.IO
Imports GaltaRio.Lib.DI_LibBAL.UI.DataViewPage
Imports GaltaRio.Lib.DI_LibBAL.UI.Presentations
Imports GaltaRio.Lib.DI_LibBAL.UI.Presentations.Common
Imports GaltaRio.Lib.DI_LibBAL.UI.Presentations.Graph
Imports GaltaRio.Lib.DI_LibBAL.UI.Presentations.Table
Imports GaltaRio.Lib.DI_LibBAL.UI.UserPreference
Imports GaltaRio.Lib.DI_LibDAL.Connection
Imports GaltaRio.Lib.DI_LibDAL.Queries
Imports GaltaRio.Lib.DI_LibExcel
Imports SpreadsheetGear
Imports SpreadsheetGear.Charts
Imports Xunit

Namespace Graph

    ''' <summary>
    ''' The graph engine as the graph wizard, the gallery and the reports call it (GraphPresentation:
    ''' GenerateGraph into a copy of the graph template, ApplyTemplate, GenerateGraphImage;
    ''' clsExcel.GetPresentationImage for thumbnails) on the sample database: total and female
    ''' population (IUS 1 and 2) of the three regions, 2000 and 2010.
    ''' </summary>
    Public Class GraphPresentationTests

        ''' <summary>
        ''' Resolves three folders up from the test binaries' folder, then into bin\Adaptation. The
        ''' language files, Data\Sample.mdb and the stock graph template are all read from here. It
        ''' is shared, so every test reads the same copies.
        ''' </summary>
        Private Shared ReadOnly Adaptation As String = Path.GetFullPath(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "..", "..", "..", "bin", "Adaptation"))
        ''' <summary>
        ''' A new GUID goes into the name of each test instance's folder. xUnit makes a new instance
        ''' for each test, so generated workbooks and pictures from different tests never share a
        ''' folder.
        ''' </summary>
        Private ReadOnly msFolder As String = Path.Combine(Path.GetTempPath(), "GraphTests" & Guid.NewGuid().ToString("N"))

        ''' <summary>A new graph of the data view as the wizard makes it (column chart, graph style).</summary>
        Private Function NewGraph(Optional ByVal timePeriodNIds As String = "1,2,3") As GraphPresentation
            ' CreateDirectory does nothing when the folder already exists, so NewGraph can be
            ' called twice in one test, as the first test does.
            Directory.CreateDirectory(msFolder)
            Dim oPreference As New UserPreference(Path.Combine(Adaptation, "Language"))
            ' With ShowIUS on, the ids below select the IUS rows 1 and 2 named in the class
            ' summary.
            oPreference.UserSelection.ShowIUS = True
            oPreference.UserSelection.IndicatorNIds = "1,2"
            oPreference.UserSelection.AreaNIds = "2,3,4"
            ' The default is the three periods. The first test passes "99", a selection without
            ' data, to reach the empty-result path of GenerateGraph.
            oPreference.UserSelection.TimePeriodNIds = timePeriodNIds
            oPreference.Chart.ChartType = 51
            Dim oConnection As New DIConnection(DIServerType.MSAccess, "", "", Path.Combine(Adaptation, "Data", "Sample.mdb"), "", "")
            Dim oQueries As New DIQueries("UT_", "_en")
            ' The same connection, queries and preference go both into the data view and into the
            ' presentation, so both read one selection.
            Return New GraphPresentation(New DIDataView(oPreference, oConnection, oQueries, "", ""), oConnection, oQueries, oPreference, msFolder, PresentationOutputType.ExcelSpreadsheet)
        End Function

        ''' <summary>Generates the graph into a copy of the graph template, with the wizard's table settings; gives the workbook's path.</summary>
        Private Function Generate(ByVal graph As GraphPresentation) As String
            ' The copy overwrites any earlier Graph.xls. A second Generate in the same folder
            ' therefore starts again from the untouched template instead of the previous result.
            File.Copy(Path.Combine(Adaptation, "Bin", "Stock", "Graph", "GraphNonExcelTemplate.xls"), Path.Combine(msFolder, "Graph.xls"), True)
            graph.TablePresentation.HideTitleSubtitleRows = True
            graph.TablePresentation.ShowSource = False
            graph.TablePresentation.XLSSheetIndex = 1
            ' GenerateGraph gives the workbook's file name within the folder, or an empty string
            ' when nothing was written. The If keeps that empty string, because
            ' Path.Combine(msFolder, "") would give the folder itself.
            Dim sFile As String = graph.GenerateGraph(msFolder, "Graph.xls")
            Return If(sFile = String.Empty, String.Empty, Path.Combine(msFolder, sFile))
        End Function

        Private Shared Function ChartOf(ByVal workbookPath As String) As IChart
            ' Reads the workbook from disk, so assertions see what was saved. The chart is the
            ' first shape on the sheet named "Graph".
            Return Factory.GetWorkbook(workbookPath).Worksheets("Graph").Shapes(0).Chart
        End Function

        ''' <summary>Pixels of a colour in a picture.</summary>
        Private Shared Function Count(ByVal image As Image, ByVal color As Color) As Integer
            ' The image is copied into a Bitmap to use GetPixel. Colours are compared by ToArgb
            ' because Color equality also compares names, so Color.Red would not equal an unnamed
            ' pixel of the same value.
            Dim oBitmap As New Bitmap(image)
            Dim iCount As Integer = 0
            For x As Integer = 0 To oBitmap.Width - 1
                For y As Integer = 0 To oBitmap.Height - 1
                    If oBitmap.GetPixel(x, y).ToArgb() = color.ToArgb() Then iCount += 1
                Next
            Next
            Return iCount
        End Function

        <Fact>
        Public Sub GraphSheetGetsAChartOfTheTableTitledByIndicatorAndUnit()
            ' The chart title joins the table's title and subtitle with a line feed, giving
            ' "Population" over "Number".
            Dim oChart As IChart = ChartOf(Generate(NewGraph()))
            Assert.Equal(ChartType.ColumnClustered, oChart.ChartType)
            Assert.True(oChart.HasTitle)
            Assert.Equal("Population" & vbLf & "Number", oChart.ChartTitle.Text)
            Assert.Equal(LegendPosition.Bottom, oChart.Legend.Position)
            ' A selection without data writes no workbook.
            Assert.Equal(String.Empty, Generate(NewGraph("99")))
        End Sub

        <Fact>
        Public Sub StyleTemplateSettingsReachTheChart()
            Dim oGraph As GraphPresentation = NewGraph()
            Dim sWorkbook As String = Generate(oGraph)
            With oGraph.GraphAppearence
                .Legends.ElementPosition = LegendPosition.Right
                .Legends.FontTemplate.BorderStyle = FontSetting.CellBorderStyle.ContinuousLine
                .Legends.FontTemplate.BorderColor = "#FF0000"
                .XAxis.Orientation = TextOrientation.VerticalLeftFacing
                .YAxis.Orientation = TextOrientation.CustomOrientation
                .YAxis.OrientationAngle = 30
                .YAxis.Show = False
                .Grid.Show = False
                .Footnotes.Show = True
                .TitleSetting.FontTemplate.FontStyle = FontStyle.Italic
                .ChartArea.FontTemplate.ShowBackColor = True
                .ChartArea.FontTemplate.BackColor = Color.Yellow
            End With
            ' Emptying the subtitle drops the title's second line, which is why only "Population"
            ' is expected below.
            oGraph.TablePresentation.Subtitle = String.Empty
            ' ApplyTemplate writes the GraphAppearence settings into the saved workbook. The chart
            ' is then read again from the file to see them.
            oGraph.ApplyTemplate(sWorkbook)
            Dim oChart As IChart = ChartOf(sWorkbook)
            Assert.Equal("Population", oChart.ChartTitle.Text)
            Assert.Equal({True, False}, {oChart.ChartTitle.Font.Italic, oChart.ChartTitle.Font.Bold})
            Assert.Equal(LegendPosition.Right, oChart.Legend.Position)
            Assert.Equal(Color.Red.ToArgb(), oChart.Legend.BorderColor.ToArgb())
            ' Vertical left-facing text comes out as a tick-label orientation of 90. The custom
            ' orientation takes OrientationAngle, 30 here.
            Assert.Equal(90, oChart.Axes(AxisType.Category).TickLabelOrientation)
            Assert.Equal(30, oChart.Axes(AxisType.Value).TickLabelOrientation)
            ' Hiding the Y axis and the grid turns off the value axis and its major gridlines. The
            ' category axis stays visible.
            Assert.Equal({True, False, False}, {oChart.Axes(AxisType.Category).Visible, oChart.Axes(AxisType.Value).Visible, oChart.Axes(AxisType.Value).HasMajorGridlines})
            ' The test expects Footnotes.Show to turn on the chart's data labels.
            Assert.True(oChart.HasDataLabels)
            Assert.Equal(Color.Yellow.ToArgb(), oChart.ChartArea.FillColor.ToArgb())
            Assert.True(oChart.PlotArea.BorderColor.IsEmpty)
        End Sub

        <Fact>
        Public Sub PicturesOfTheChartShowItsSeriesAtTheAskedSize()
            Dim oGraph As GraphPresentation = NewGraph()
            Dim sWorkbook As String = Generate(oGraph)
            ' Colour 24 of the workbook's palette is the one looked for in the picture below.
            Dim oSeries As Color = Factory.GetWorkbook(sWorkbook).Colors(24)
            ' The gallery and the reports draw a saved graph with a graph of no data of its own.
            Dim oReader As New GraphPresentation()
            ' Width and Height on this reader set the pixel size of the picture GenerateGraphImage
            ' draws.
            oReader.Width = 500
            oReader.Height = 300
            Dim oImage As Image = oReader.GenerateGraphImage(sWorkbook)
            Assert.Equal(New Size(500, 300), oImage.Size)
            ' More than 1000 pixels of the series colour means the series were drawn, not just an
            ' empty chart frame.
            Assert.True(Count(oImage, oSeries) > 1000)
            Dim oThumbnail As Image = clsExcel.GetPresentationImage(sWorkbook, clsExcel.PresentationType.Graph, ImageFormat.Png, New Size(160, 120))
            ' Size and format are compared as strings in two arrays, so one assertion checks both.
            Assert.Equal({New Size(160, 120).ToString(), ImageFormat.Png.Guid.ToString()}, {oThumbnail.Size.ToString(), oThumbnail.RawFormat.Guid.ToString()})
            ' The gallery's import draws the graph alone, as a picture file.
            oGraph.Width = 400
            oGraph.Height = 250
            ' This overload with a Boolean writes a picture file into msFolder and gives its file
            ' name.
            Dim sPicture As String = oGraph.GenerateGraph(msFolder, True)
            ' Using releases the lock Image.FromFile keeps on the file.
            Using oPicture As Image = Image.FromFile(Path.Combine(msFolder, sPicture))
                Assert.Equal(New Size(400, 250), oPicture.Size)
            End Using
        End Sub

    End Class

End Namespace
