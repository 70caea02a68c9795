Imports System.Runtime.InteropServices
Imports GaltaRio.Lib.DI_LibBAL.UI.Presentations
Imports GaltaRio.Lib.DI_LibBAL.UI.Presentations.Common
Imports GaltaRio.Lib.DI_LibBAL.UI.Presentations.Graph
Imports SpreadsheetGear.Charts

Namespace GaltaRio.Lib.DI_LibExcel

    ''' <summary>
    ''' The Excel program embedded in the main window when the "show Excel" option is on. Excel is
    ''' driven late-bound through ExcelApp (the object CreateObject("Excel.Application") gives),
    ''' so whatever answers to that name does the work. Its window is placed inside a panel of the
    ''' program on Windows.
    ''' </summary>
    Public Class clsExcel

        ''' <summary>
        ''' Kind of presentation a workbook holds; the numbers equal those of
        ''' Presentation.PresentationType for table, graph and map.
        ''' </summary>
        Public Enum PresentationType
            Table = 0
            Graph = 1
            Chart = 1
            Map = 2
        End Enum

        Public Event ExcelWorkBookClose()
        Public Event ExcelWorkBookOpen()

        Private Shared moInstance As clsExcel
        Private moExcelApp As Object
        Private miParentHandle As Integer

        <DllImport("user32.dll", EntryPoint:="SetParent")>
        Private Shared Function NativeSetParent(ByVal hWndChild As IntPtr, ByVal hWndNewParent As IntPtr) As IntPtr
        End Function

        <DllImport("user32.dll", EntryPoint:="SetForegroundWindow")>
        Private Shared Function NativeSetForegroundWindow(ByVal hWnd As IntPtr) As Boolean
        End Function

        <DllImport("user32.dll", EntryPoint:="MoveWindow")>
        Private Shared Function NativeMoveWindow(ByVal hWnd As IntPtr, ByVal x As Integer, ByVal y As Integer, ByVal width As Integer, ByVal height As Integer, ByVal repaint As Boolean) As Boolean
        End Function

        Private Sub New()
            moExcelApp = CreateObject("Excel.Application")
        End Sub

        ''' <summary>
        ''' The running Excel, started when there is none.
        ''' </summary>
        Public Shared Function GetInstance() As clsExcel
            If moInstance Is Nothing OrElse moInstance.moExcelApp Is Nothing Then
                moInstance = New clsExcel
            End If
            Return moInstance
        End Function

        ''' <summary>
        ''' Excel's Application object (late-bound).
        ''' </summary>
        Public ReadOnly Property ExcelApp() As Object
            Get
                Return moExcelApp
            End Get
        End Property

        Private Shared ReadOnly Property IsWindows() As Boolean
            Get
                Return Environment.OSVersion.Platform = PlatformID.Win32NT
            End Get
        End Property

        Private ReadOnly Property ExcelWindow() As IntPtr
            Get
                Return New IntPtr(CInt(moExcelApp.Hwnd))
            End Get
        End Property

#Region " Window "

        ''' <summary>
        ''' Places Excel's window inside the window with the given handle.
        ''' </summary>
        Public Sub SetParent(ByVal parentHandle As Integer)
            miParentHandle = parentHandle
            If IsWindows AndAlso moExcelApp IsNot Nothing Then
                NativeSetParent(ExcelWindow, New IntPtr(parentHandle))
            End If
        End Sub

        ''' <summary>
        ''' Fits Excel's window to a control, with or without its caption and status bar.
        ''' </summary>
        Public Sub SetAppSize(ByVal hostControl As Control, Optional ByVal showCaption As Boolean = False, Optional ByVal showStatusBar As Boolean = False)
            If moExcelApp Is Nothing OrElse hostControl Is Nothing Then Return
            moExcelApp.DisplayStatusBar = showStatusBar
            If IsWindows Then
                Dim iTop As Integer = 0
                If Not showCaption Then iTop = -SystemInformation.CaptionHeight
                NativeMoveWindow(ExcelWindow, 0, iTop, hostControl.ClientSize.Width, hostControl.ClientSize.Height - iTop, True)
            End If
            moExcelApp.Visible = True
        End Sub

        Public Sub SetExcelToForeground()
            If moExcelApp Is Nothing Then Return
            moExcelApp.Visible = True
            If IsWindows Then NativeSetForegroundWindow(ExcelWindow)
        End Sub

#End Region

#Region " Workbooks "

        ''' <summary>
        ''' Closes every open workbook without saving.
        ''' </summary>
        Public Sub CloseWorkbook()
            If moExcelApp Is Nothing Then Return
            Dim oWorkbooks As Object = moExcelApp.Workbooks
            Dim iCount As Integer = CInt(oWorkbooks.Count)
            For i As Integer = iCount To 1 Step -1
                oWorkbooks(i).Close(False)
            Next
            If iCount > 0 Then RaiseEvent ExcelWorkBookClose()
        End Sub

        ''' <summary>
        ''' Closes the workbooks, hides Excel and hands its window back to the given parent.
        ''' </summary>
        Public Sub CloseExcelApplication(ByVal parentHandle As Integer)
            If moExcelApp Is Nothing Then Return
            CloseWorkbook()
            moExcelApp.Visible = False
            SetParent(parentHandle)
        End Sub

        Public Sub CloseExcelApplication(ByVal parentHandle As IntPtr)
            CloseExcelApplication(parentHandle.ToInt32())
        End Sub

        ''' <summary>
        ''' Closes the workbooks and ends Excel.
        ''' </summary>
        Public Sub Close()
            If moExcelApp Is Nothing Then Return
            Try
                CloseWorkbook()
                moExcelApp.Quit()
            Finally
                moExcelApp = Nothing
                If moInstance Is Me Then moInstance = Nothing
            End Try
        End Sub

        ''' <summary>
        ''' Opens a workbook in Excel and reports it.
        ''' </summary>
        Friend Function OpenWorkbook(ByVal workbookPath As String) As Object
            Dim oWorkbook As Object = moExcelApp.Workbooks.Open(workbookPath)
            RaiseEvent ExcelWorkBookOpen()
            Return oWorkbook
        End Function

#End Region

#Region " Charts and images (Excel display only) "

        ''' <summary>
        ''' Picture of the first chart of a saved graph workbook, exported by Excel.
        ''' </summary>
        Public Shared Function GetExcelGraphImage(ByVal excel As clsExcel, ByVal workbookPath As String, Optional ByVal width As Integer = 0, Optional ByVal height As Integer = 0) As Image
            Dim oWorkbook As Object = excel.OpenWorkbook(workbookPath)
            Dim sImagePath As String = IO.Path.Combine(IO.Path.GetTempPath(), Guid.NewGuid().ToString() & ".png")
            Try
                Dim oChart As Object
                If CInt(oWorkbook.Charts.Count) > 0 Then
                    oChart = oWorkbook.Charts(1)
                Else
                    oChart = oWorkbook.ActiveSheet.ChartObjects(1).Chart
                End If
                oChart.Export(sImagePath, "PNG")
                Dim oImage As Image
                Using oFile As Image = Image.FromFile(sImagePath)
                    If width > 0 AndAlso height > 0 Then
                        oImage = New Bitmap(oFile, width, height)
                    Else
                        oImage = New Bitmap(oFile)
                    End If
                End Using
                Return oImage
            Finally
                oWorkbook.Close(False)
                If IO.File.Exists(sImagePath) Then IO.File.Delete(sImagePath)
            End Try
        End Function

        ''' <summary>
        ''' Picture of a saved presentation workbook for gallery thumbnails, imageSize big and
        ''' encoded in imageFormat (so that saving it without a format writes that format): the
        ''' table sheet of a table, the chart of a graph, the first picture of a map.
        ''' </summary>
        Public Shared Function GetPresentationImage(ByVal workbookPath As String, ByVal presentationType As PresentationType, ByVal imageFormat As System.Drawing.Imaging.ImageFormat, ByVal imageSize As Size) As Image
            Dim oImage As Image
            Select Case presentationType
                Case PresentationType.Table
                    oImage = GaltaRio.Lib.DI_LibBAL.UI.Presentations.Table.TablePresentation.GetTableImage(workbookPath, imageSize)
                Case PresentationType.Graph
                    Dim oGraph As New GaltaRio.Lib.DI_LibBAL.UI.Presentations.Graph.GraphPresentation()
                    oGraph.Width = imageSize.Width
                    oGraph.Height = imageSize.Height
                    oImage = oGraph.GenerateGraphImage(workbookPath)
                Case Else
                    Dim oWorkbook As SpreadsheetGear.IWorkbook = SpreadsheetGear.Factory.GetWorkbook(workbookPath)
                    Try
                        oImage = oWorkbook.Worksheets(0).Shapes(0).GetImage(imageSize.Width, imageSize.Height)
                    Finally
                        oWorkbook.Close()
                    End Try
            End Select
            Dim oStream As New IO.MemoryStream()
            Using oImage
                oImage.Save(oStream, imageFormat)
            End Using
            Return Image.FromStream(oStream)
        End Function

        Public Shared Function GetPresentationImage(ByVal excel As clsExcel, ByVal workbookPath As String, ByVal presentationType As GaltaRio.Lib.DI_LibBAL.UI.Presentations.Presentation.PresentationType, ByVal imageFormat As System.Drawing.Imaging.ImageFormat, ByVal imageSize As Size) As Image
            Return GetPresentationImage(workbookPath, CType(presentationType, PresentationType), imageFormat, imageSize)
        End Function

        Public Shared Sub DefineChartRange(ByVal excel As clsExcel, ByVal workbookPath As String, ByVal chartType As Integer, ByVal title As String, ByVal subtitle As String, ByVal firstRow As Integer, ByVal rowCount As Integer, ByVal chartSheetName As String, ByVal sourcePath As String)
            excel.DefineChartRange(workbookPath, chartType, title, subtitle, firstRow, rowCount, chartSheetName, sourcePath)
        End Sub

        ''' <summary>
        ''' Sets the chart of a workbook made from the graph template over its table (rows
        ''' firstRow + 1 to firstRow + rowCount of the first worksheet holding values, series down
        ''' the columns), of chartType, titled by the title and the subtitle, its sheet named
        ''' chartSheetName, and saves the workbook, which stays open. A graph refreshed from a saved
        ''' one (sourcePath) takes that graph's chart format.
        ''' </summary>
        Public Sub DefineChartRange(ByVal workbookPath As String, ByVal chartType As Integer, ByVal title As String, ByVal subtitle As String, ByVal firstRow As Integer, ByVal rowCount As Integer, ByVal chartSheetName As String, ByVal sourcePath As String)
            Dim oWorkbook As Object = GetWorkbook(workbookPath)
            Dim oChart As Object = oWorkbook.Charts(1)
            For i As Integer = 1 To CInt(oWorkbook.Worksheets.Count)
                Dim oSheet As Object = oWorkbook.Worksheets(i)
                If oSheet.UsedRange.Value IsNot Nothing Then
                    Dim iLastColumn As Integer = CInt(oSheet.UsedRange.Column) + CInt(oSheet.UsedRange.Columns.Count) - 1
                    oChart.SetSourceData(oSheet.Range(oSheet.Cells(firstRow + 1, 1), oSheet.Cells(firstRow + rowCount, iLastColumn)), XL_COLUMNS)
                    Exit For
                End If
            Next
            If Not String.IsNullOrEmpty(sourcePath) AndAlso IO.File.Exists(sourcePath) Then
                Dim sFormat As String = IO.Path.Combine(IO.Path.GetTempPath(), Guid.NewGuid().ToString("N") & ".crtx")
                Dim oSource As Object = moExcelApp.Workbooks.Open(sourcePath)
                Try
                    If CInt(oSource.Charts.Count) > 0 Then
                        oSource.Charts(1).SaveChartTemplate(sFormat)
                        oChart.ApplyChartTemplate(sFormat)
                    End If
                Finally
                    oSource.Close(False)
                    If IO.File.Exists(sFormat) Then IO.File.Delete(sFormat)
                End Try
            End If
            oChart.ChartType = chartType
            oChart.Name = chartSheetName
            SetTitle(oChart, title, subtitle, True)
            oWorkbook.Save()
        End Sub

        Public Shared Sub ExcelChartFormatting(ByVal excel As clsExcel, ByVal graphPresentation As Object, ByVal applyTemplate As Boolean, ByVal chartType As Integer)
            excel.ExcelChartFormatting(graphPresentation, applyTemplate, chartType)
        End Sub

        ''' <summary>
        ''' Formats the chart of the active workbook as the graph's style (GraphAppearence) says,
        ''' of chartType, titled by the graph's title and subtitle; applyTemplate formats it as a
        ''' template, its title text left as it is. Nothing is done when no workbook with a chart
        ''' is open.
        ''' </summary>
        Public Sub ExcelChartFormatting(ByVal graphPresentation As Object, ByVal applyTemplate As Boolean, ByVal chartType As Integer)
            Dim oChart As Object = ActiveChart()
            If oChart Is Nothing Then Return
            Dim oGraph As GraphPresentation = CType(graphPresentation, GraphPresentation)
            Dim oStyle As StyleTemplate = oGraph.GraphAppearence
            oChart.ChartType = chartType
            If applyTemplate Then
                oChart.HasTitle = oStyle.TitleSetting.Show
            Else
                SetTitle(oChart, oGraph.TablePresentation.Title, oGraph.TablePresentation.Subtitle, oStyle.TitleSetting.Show)
            End If
            If CBool(oChart.HasTitle) Then
                SetBox(oChart.ChartTitle, oStyle.TitleSetting.FontTemplate, Color.Empty)
                oChart.ChartTitle.HorizontalAlignment = If(oStyle.TitleSetting.ElementAlignment = StringAlignment.Near, XL_LEFT, If(oStyle.TitleSetting.ElementAlignment = StringAlignment.Far, XL_RIGHT, XL_CENTER))
            End If
            LegendFormatting(oGraph)

            ' A pie has no axes.
            If chartType <> XL_PIE Then
                SetAxis(oChart.Axes(XL_CATEGORY), oStyle.XAxis)
                SetAxis(oChart.Axes(XL_VALUE), oStyle.YAxis)
                Dim oValueAxis As Object = oChart.Axes(XL_VALUE)
                oValueAxis.HasMajorGridlines = oStyle.Grid.Show
                If oStyle.Grid.Show Then
                    Dim oLine As Object = oValueAxis.MajorGridlines.Border
                    oLine.Color = ColorTranslator.ToOle(ColorTranslator.FromHtml(oStyle.Grid.LineColor))
                    oLine.Weight = If(oStyle.Grid.LineWidth <= 1, XL_THIN, If(oStyle.Grid.LineWidth = 2, XL_MEDIUM, XL_THICK))
                    oLine.LineStyle = LINE_STYLES(CInt(oStyle.Grid.LineStyle))
                End If
            End If

            SetBox(oChart.ChartArea, oStyle.ChartArea.FontTemplate, Color.White)
            SetBox(oChart.PlotArea, oStyle.PlotArea.FontTemplate, Color.Empty)
            ' The "data labels" of the graph toolbar are the values written beside the points.
            oChart.ApplyDataLabels(If(oStyle.Footnotes.Show, XL_SHOW_VALUE, XL_NONE))
        End Sub

        Public Shared Sub LoadTemplate(ByVal excel As clsExcel, ByVal templateFolder As String, ByVal workbookPath As String)
            excel.LoadTemplate(templateFolder, workbookPath)
        End Sub

        ''' <summary>
        ''' Gives the chart of a workbook the format of the graph template's chart (kept by
        ''' SaveTemplate in the template folder) and saves the workbook, which stays open.
        ''' </summary>
        Public Sub LoadTemplate(ByVal templateFolder As String, ByVal workbookPath As String)
            Dim sTemplate As String = IO.Path.Combine(templateFolder, CHART_TEMPLATE)
            Dim oWorkbook As Object = GetWorkbook(workbookPath)
            If IO.File.Exists(sTemplate) AndAlso CInt(oWorkbook.Charts.Count) > 0 Then
                oWorkbook.Charts(1).ApplyChartTemplate(sTemplate)
                oWorkbook.Save()
            End If
        End Sub

        ''' <summary>
        ''' Opens a workbook made from the graph template and keeps the format of its chart (the
        ''' one the graph wizard last gave the template) as a chart template in the template folder.
        ''' </summary>
        Public Shared Sub SaveTemplate(ByVal excel As clsExcel, ByVal templateFolder As String, ByVal workbookPath As String)
            Dim oWorkbook As Object = excel.GetWorkbook(workbookPath)
            If CInt(oWorkbook.Charts.Count) > 0 Then oWorkbook.Charts(1).SaveChartTemplate(IO.Path.Combine(templateFolder, CHART_TEMPLATE))
        End Sub

        Public Shared Sub LegendFormatting(ByVal excel As clsExcel, ByVal graphPresentation As Object)
            excel.LegendFormatting(graphPresentation)
        End Sub

        ''' <summary>Shows or hides the legend of the active workbook's chart, placed and formatted as the graph's style says.</summary>
        Public Sub LegendFormatting(ByVal graphPresentation As Object)
            Dim oChart As Object = ActiveChart()
            If oChart Is Nothing Then Return
            Dim oLegend As ElementSetting = CType(graphPresentation, GraphPresentation).GraphAppearence.Legends
            oChart.HasLegend = oLegend.Show
            If Not oLegend.Show Then Return
            Select Case oLegend.ElementPosition
                Case LegendPosition.Top : oChart.Legend.Position = XL_LEGEND_TOP
                Case LegendPosition.Left : oChart.Legend.Position = XL_LEGEND_LEFT
                Case LegendPosition.Bottom : oChart.Legend.Position = XL_LEGEND_BOTTOM
                Case Else : oChart.Legend.Position = XL_LEGEND_RIGHT
            End Select
            SetBox(oChart.Legend, oLegend.FontTemplate, Color.Empty)
        End Sub

        Public Shared Sub SetLegendColor(ByVal excel As clsExcel, ByVal chartType As Integer)
            excel.SetLegendColor(chartType)
        End Sub

        ''' <summary>
        ''' Gives each series of the active workbook's chart (and so its legend entry) a colour of
        ''' the workbook palette's chart colours, entries 25 to 32 in turn: a line its line, the
        ''' other chart types their fill.
        ''' </summary>
        Public Sub SetLegendColor(ByVal chartType As Integer)
            Dim oChart As Object = ActiveChart()
            If oChart Is Nothing Then Return
            For i As Integer = 1 To CInt(oChart.SeriesCollection.Count)
                Dim oColor As Object = moExcelApp.ActiveWorkbook.Colors(PaletteChartColor(i))
                If chartType = XL_LINE Then
                    oChart.SeriesCollection(i).Border.Color = oColor
                Else
                    oChart.SeriesCollection(i).Interior.Color = oColor
                End If
            Next
        End Sub

        ''' <summary>Colours the series of the active workbook's chart as SetLegendColor does for its chart type (a pie turned into another chart).</summary>
        Public Shared Sub SetSeriesColor(ByVal excel As clsExcel)
            Dim oChart As Object = excel.ActiveChart()
            If oChart IsNot Nothing Then excel.SetLegendColor(CInt(oChart.ChartType))
        End Sub

        ''' <summary>For a pie (chartType), gives each slice of the active workbook's chart a colour of the palette's chart colours in turn.</summary>
        Public Shared Sub PieChartColor(ByVal excel As clsExcel, ByVal chartType As Integer)
            Dim oChart As Object = excel.ActiveChart()
            If oChart Is Nothing OrElse chartType <> XL_PIE OrElse CInt(oChart.SeriesCollection.Count) = 0 Then Return
            For i As Integer = 1 To CInt(oChart.SeriesCollection(1).Points.Count)
                oChart.SeriesCollection(1).Points(i).Interior.Color = excel.ExcelApp.ActiveWorkbook.Colors(PaletteChartColor(i))
            Next
        End Sub

        ''' <summary>File in the graph template folder holding the format of the graph template's chart.</summary>
        Private Const CHART_TEMPLATE As String = "GraphExcelTemplate.crtx"

        ' Excel's numbers for chart types, axes, alignments, legend places, lines and labels.
        Private Const XL_LINE As Integer = 4
        Private Const XL_PIE As Integer = 5
        Private Const XL_COLUMNS As Integer = 2
        Private Const XL_CATEGORY As Integer = 1
        Private Const XL_VALUE As Integer = 2
        Private Const XL_NONE As Integer = -4142
        Private Const XL_CONTINUOUS As Integer = 1
        Private Const XL_NEXT_TO_AXIS As Integer = 4
        Private Const XL_SHOW_VALUE As Integer = 2
        Private Const XL_LEFT As Integer = -4131
        Private Const XL_CENTER As Integer = -4108
        Private Const XL_RIGHT As Integer = -4152
        Private Const XL_LEGEND_TOP As Integer = -4160
        Private Const XL_LEGEND_LEFT As Integer = -4131
        Private Const XL_LEGEND_RIGHT As Integer = -4152
        Private Const XL_LEGEND_BOTTOM As Integer = -4107
        Private Const XL_THIN As Integer = 2
        Private Const XL_MEDIUM As Integer = -4138
        Private Const XL_THICK As Integer = 4
        ''' <summary>Excel's line styles for LineDrawStyle Solid, Dash, Dot, DashDot and DashDotDot.</summary>
        Private Shared ReadOnly LINE_STYLES As Integer() = {XL_CONTINUOUS, -4115, -4118, 4, 5}

        ''' <summary>The palette entry of the i-th chart colour (i from 1): 25 to 32 in turn.</summary>
        Private Shared Function PaletteChartColor(ByVal i As Integer) As Integer
            Return 25 + (i - 1) Mod 8
        End Function

        ''' <summary>The first chart of the active workbook; Nothing when there is none.</summary>
        Private Function ActiveChart() As Object
            If moExcelApp Is Nothing OrElse moExcelApp.ActiveWorkbook Is Nothing Then Return Nothing
            If CInt(moExcelApp.ActiveWorkbook.Charts.Count) = 0 Then Return Nothing
            Return moExcelApp.ActiveWorkbook.Charts(1)
        End Function

        ''' <summary>The open workbook of a file, opened when it is not open.</summary>
        Private Function GetWorkbook(ByVal workbookPath As String) As Object
            Dim sPath As String = FullPath(workbookPath)
            For i As Integer = 1 To CInt(moExcelApp.Workbooks.Count)
                If String.Equals(FullPath(CStr(moExcelApp.Workbooks(i).FullName)), sPath, StringComparison.OrdinalIgnoreCase) Then Return moExcelApp.Workbooks(i)
            Next
            Return OpenWorkbook(workbookPath)
        End Function

        Private Shared Function FullPath(ByVal filePath As String) As String
            Return IO.Path.GetFullPath(filePath.Replace("\"c, IO.Path.DirectorySeparatorChar))
        End Function

        ''' <summary>The title (first line) and the subtitle (second line), shown when show is on and there is text.</summary>
        Private Shared Sub SetTitle(ByVal chart As Object, ByVal title As String, ByVal subtitle As String, ByVal show As Boolean)
            Dim sText As String = If(title, String.Empty)
            If Not String.IsNullOrEmpty(subtitle) Then sText = If(sText = String.Empty, subtitle, sText & vbLf & subtitle)
            chart.HasTitle = show AndAlso sText <> String.Empty
            If CBool(chart.HasTitle) Then chart.ChartTitle.Text = sText
        End Sub

        Private Shared Sub SetFont(ByVal font As Object, ByVal setting As FontSetting)
            font.Name = setting.FontName
            font.Size = setting.FontSize
            font.Bold = (setting.FontStyle And FontStyle.Bold) = FontStyle.Bold
            font.Italic = (setting.FontStyle And FontStyle.Italic) = FontStyle.Italic
            font.Color = ColorTranslator.ToOle(setting.ForeColor)
        End Sub

        ''' <summary>Font, fill (the back colour when shown, else defaultFill; none for Color.Empty) and border (none for CellBorderStyle.None).</summary>
        Private Shared Sub SetBox(ByVal element As Object, ByVal setting As FontSetting, ByVal defaultFill As Color)
            SetFont(element.Font, setting)
            Dim oFill As Color = If(setting.ShowBackColor, setting.BackColor, defaultFill)
            If oFill.IsEmpty Then
                element.Interior.ColorIndex = XL_NONE
            Else
                element.Interior.Color = ColorTranslator.ToOle(oFill)
            End If
            If setting.BorderStyle = FontSetting.CellBorderStyle.None Then
                element.Border.LineStyle = XL_NONE
            Else
                element.Border.LineStyle = XL_CONTINUOUS
                element.Border.Color = ColorTranslator.ToOle(ColorTranslator.FromHtml(setting.BorderColor))
            End If
        End Sub

        ''' <summary>Shows or hides an axis's labels, in the axis setting's font and orientation.</summary>
        Private Shared Sub SetAxis(ByVal axis As Object, ByVal setting As AxisSetting)
            axis.TickLabelPosition = If(setting.Show, XL_NEXT_TO_AXIS, XL_NONE)
            SetFont(axis.TickLabels.Font, setting.FontTemplate)
            Select Case setting.Orientation
                Case TextOrientation.VerticalLeftFacing : axis.TickLabels.Orientation = 90
                Case TextOrientation.VerticalRightFacing : axis.TickLabels.Orientation = -90
                Case TextOrientation.CustomOrientation : axis.TickLabels.Orientation = setting.OrientationAngle
                Case Else : axis.TickLabels.Orientation = 0
            End Select
        End Sub

#End Region

    End Class

End Namespace
