' Stand-in for SpreadsheetGear (the in-memory workbook engine): charts over a range of a
' worksheet, drawn with System.Drawing (columns, bars, lines, pie, radar) with a title, a legend,
' axes, gridlines and data labels, each formatted by the caller, and in the palette's colours or
' the series colours the caller gives.
Imports System.Drawing.Drawing2D
Imports System.Globalization

Namespace SpreadsheetGear.Charts

    Public Enum ChartType
        BarClustered = 6
        ColumnClustered = 16
        Line = 25
        Pie = 44
        Radar = 48
    End Enum

    ''' <summary>Whether the series of a source range run along its rows or its columns.</summary>
    Public Enum RowCol
        Rows = 0
        Columns = 1
    End Enum

    Public Enum LegendPosition
        Top = 0
        Left = 1
        Right = 2
        Bottom = 3
    End Enum

    ''' <summary>The category axis (the labels of the data rows) or the value axis.</summary>
    Public Enum AxisType
        Category = 0
        Value = 1
    End Enum

    Public Interface IChartFont
        Property Name As String
        ''' <summary>Size in points.</summary>
        Property Size As Double
        Property Bold As Boolean
        Property Italic As Boolean
        Property Color As Color
    End Interface

    ''' <summary>A part of the chart drawn in a box: its text font, fill and border; Color.Empty draws no fill or no border.</summary>
    Public Interface IChartElement
        ReadOnly Property Font As IChartFont
        Property FillColor As Color
        Property BorderColor As Color
    End Interface

    Public Interface IChartTitle
        Inherits IChartElement
        ''' <summary>The title; each line break starts a new line.</summary>
        Property Text As String
        Property Alignment As StringAlignment
    End Interface

    Public Interface ILegend
        Inherits IChartElement
        Property Position As LegendPosition
    End Interface

    Public Interface IChartLine
        Property Color As Color
        ''' <summary>Width in points.</summary>
        Property Weight As Double
        Property DashStyle As DashStyle
    End Interface

    Public Interface IAxis
        ''' <summary>False hides the axis labels.</summary>
        Property Visible As Boolean
        ReadOnly Property TickLabelFont As IChartFont
        ''' <summary>Angle of the labels in degrees, counter-clockwise; 90 reads upwards.</summary>
        Property TickLabelOrientation As Integer
        Property HasMajorGridlines As Boolean
        ReadOnly Property MajorGridlines As IChartLine
    End Interface

    Public Interface IChart
        Property ChartType As ChartType
        Sub SetSourceData(ByVal source As IRange, ByVal rowCol As RowCol)
        Property HasTitle As Boolean
        ReadOnly Property ChartTitle As IChartTitle
        Property HasLegend As Boolean
        ReadOnly Property Legend As ILegend
        ReadOnly Property Axes(ByVal type As AxisType) As IAxis
        ''' <summary>The whole chart's box.</summary>
        ReadOnly Property ChartArea As IChartElement
        ''' <summary>The box of the columns, bars, lines or pie.</summary>
        ReadOnly Property PlotArea As IChartElement
        ''' <summary>True writes each value beside its column, bar, point or slice.</summary>
        Property HasDataLabels As Boolean
        ReadOnly Property DataLabelFont As IChartFont
    End Interface

#Region " Formats "

    Friend Class ChartFont
        Implements IChartFont

        Public Property Name As String = "Arial" Implements IChartFont.Name
        Public Property Size As Double = 8 Implements IChartFont.Size
        Public Property Bold As Boolean Implements IChartFont.Bold
        Public Property Italic As Boolean Implements IChartFont.Italic
        Public Property Color As Color = Color.Black Implements IChartFont.Color

        ''' <summary>The font in world units, for a Graphics whose world unit is the point.</summary>
        Friend Function CreateFont() As Font
            Dim leStyle As FontStyle = If(Bold, FontStyle.Bold, FontStyle.Regular) Or If(Italic, FontStyle.Italic, FontStyle.Regular)
            Return New Font(Name, CSng(Math.Max(1, Size)), leStyle, GraphicsUnit.World)
        End Function

        Friend Function ToXml(ByVal name As String) As XElement
            Return New XElement(name, New XAttribute("name", Me.Name), New XAttribute("size", Size.ToString(CultureInfo.InvariantCulture)),
                                New XAttribute("bold", Bold), New XAttribute("italic", Italic), New XAttribute("color", ColorText(Color)))
        End Function

        Friend Sub FromXml(ByVal element As XElement)
            If element Is Nothing Then Return
            Name = element.@name
            Size = Double.Parse(element.@size, CultureInfo.InvariantCulture)
            Bold = CBool(element.@bold)
            Italic = CBool(element.@italic)
            Color = ParseColor(element.@color)
        End Sub

        Friend Shared Function ColorText(ByVal value As Color) As String
            Return If(value.IsEmpty, String.Empty, value.ToArgb().ToString("X8", CultureInfo.InvariantCulture))
        End Function

        Friend Shared Function ParseColor(ByVal text As String) As Color
            If String.IsNullOrEmpty(text) Then Return Color.Empty
            Return Color.FromArgb(Integer.Parse(text, NumberStyles.HexNumber, CultureInfo.InvariantCulture))
        End Function
    End Class

    Friend Class ChartElement
        Implements IChartElement

        Private ReadOnly moFont As New ChartFont()

        Public Sub New(ByVal fill As Color, ByVal border As Color)
            FillColor = fill
            BorderColor = border
        End Sub

        Public ReadOnly Property Font As IChartFont Implements IChartElement.Font
            Get
                Return moFont
            End Get
        End Property

        Friend ReadOnly Property ElementFont As ChartFont
            Get
                Return moFont
            End Get
        End Property

        Public Property FillColor As Color Implements IChartElement.FillColor
        Public Property BorderColor As Color Implements IChartElement.BorderColor

        Friend Overridable Function ToXml(ByVal name As String) As XElement
            Return New XElement(name, New XAttribute("fill", ChartFont.ColorText(FillColor)), New XAttribute("border", ChartFont.ColorText(BorderColor)), moFont.ToXml("font"))
        End Function

        Friend Overridable Sub FromXml(ByVal element As XElement)
            If element Is Nothing Then Return
            FillColor = ChartFont.ParseColor(element.@fill)
            BorderColor = ChartFont.ParseColor(element.@border)
            moFont.FromXml(element.<font>.FirstOrDefault())
        End Sub

        ''' <summary>Fills and outlines a box as the element says.</summary>
        Friend Sub DrawBox(ByVal g As Graphics, ByVal box As RectangleF)
            If Not FillColor.IsEmpty Then
                Using loBrush As New SolidBrush(FillColor)
                    g.FillRectangle(loBrush, box)
                End Using
            End If
            If Not BorderColor.IsEmpty Then
                Using loPen As New Pen(BorderColor, 0.75F)
                    g.DrawRectangle(loPen, box.X, box.Y, box.Width, box.Height)
                End Using
            End If
        End Sub
    End Class

    Friend Class ChartTitle
        Inherits ChartElement
        Implements IChartTitle

        Public Sub New()
            MyBase.New(Color.Empty, Color.Empty)
            ElementFont.Size = 12
            ElementFont.Bold = True
        End Sub

        Public Property Text As String = String.Empty Implements IChartTitle.Text
        Public Property Alignment As StringAlignment = StringAlignment.Center Implements IChartTitle.Alignment

        Friend Overrides Function ToXml(ByVal name As String) As XElement
            Dim loElement As XElement = MyBase.ToXml(name)
            loElement.Add(New XAttribute("text", Text), New XAttribute("alignment", Alignment.ToString()))
            Return loElement
        End Function

        Friend Overrides Sub FromXml(ByVal element As XElement)
            If element Is Nothing Then Return
            MyBase.FromXml(element)
            Text = element.@text
            Alignment = CType([Enum].Parse(GetType(StringAlignment), element.@alignment), StringAlignment)
        End Sub
    End Class

    Friend Class Legend
        Inherits ChartElement
        Implements ILegend

        Public Sub New()
            MyBase.New(Color.Empty, Color.Empty)
        End Sub

        Public Property Position As LegendPosition = LegendPosition.Right Implements ILegend.Position

        Friend Overrides Function ToXml(ByVal name As String) As XElement
            Dim loElement As XElement = MyBase.ToXml(name)
            loElement.Add(New XAttribute("position", Position.ToString()))
            Return loElement
        End Function

        Friend Overrides Sub FromXml(ByVal element As XElement)
            If element Is Nothing Then Return
            MyBase.FromXml(element)
            Position = CType([Enum].Parse(GetType(LegendPosition), element.@position), LegendPosition)
        End Sub
    End Class

    Friend Class ChartLine
        Implements IChartLine

        Public Property Color As Color = Color.LightGray Implements IChartLine.Color
        Public Property Weight As Double = 0.75 Implements IChartLine.Weight
        Public Property DashStyle As DashStyle = DashStyle.Solid Implements IChartLine.DashStyle

        Friend Function CreatePen() As Pen
            Return New Pen(Color, CSng(Math.Max(0.25, Weight))) With {.DashStyle = DashStyle}
        End Function
    End Class

    Friend Class Axis
        Implements IAxis

        Private ReadOnly moFont As New ChartFont()
        Private ReadOnly moGridlines As New ChartLine()

        Public Sub New(ByVal gridlines As Boolean)
            HasMajorGridlines = gridlines
        End Sub

        Public Property Visible As Boolean = True Implements IAxis.Visible
        Public Property TickLabelOrientation As Integer Implements IAxis.TickLabelOrientation
        Public Property HasMajorGridlines As Boolean Implements IAxis.HasMajorGridlines

        Public ReadOnly Property TickLabelFont As IChartFont Implements IAxis.TickLabelFont
            Get
                Return moFont
            End Get
        End Property

        Public ReadOnly Property MajorGridlines As IChartLine Implements IAxis.MajorGridlines
            Get
                Return moGridlines
            End Get
        End Property

        Friend ReadOnly Property LabelFont As ChartFont
            Get
                Return moFont
            End Get
        End Property

        Friend ReadOnly Property Gridlines As ChartLine
            Get
                Return moGridlines
            End Get
        End Property

        Friend Function ToXml(ByVal name As String) As XElement
            Return New XElement(name, New XAttribute("visible", Visible), New XAttribute("angle", TickLabelOrientation),
                                New XAttribute("gridlines", HasMajorGridlines), New XAttribute("gridColor", ChartFont.ColorText(moGridlines.Color)),
                                New XAttribute("gridWeight", moGridlines.Weight.ToString(CultureInfo.InvariantCulture)), New XAttribute("gridDash", moGridlines.DashStyle.ToString()),
                                moFont.ToXml("font"))
        End Function

        Friend Sub FromXml(ByVal element As XElement)
            If element Is Nothing Then Return
            Visible = CBool(element.@visible)
            TickLabelOrientation = CInt(element.@angle)
            HasMajorGridlines = CBool(element.@gridlines)
            moGridlines.Color = ChartFont.ParseColor(element.@gridColor)
            moGridlines.Weight = Double.Parse(element.@gridWeight, CultureInfo.InvariantCulture)
            moGridlines.DashStyle = CType([Enum].Parse(GetType(DashStyle), element.@gridDash), DashStyle)
            moFont.FromXml(element.<font>.FirstOrDefault())
        End Sub
    End Class

#End Region

    Friend Class Chart
        Implements IChart

        Private ReadOnly moSheet As Worksheet
        Private meChartType As ChartType = ChartType.ColumnClustered
        Private moSourceSheet As Worksheet
        Private moSource As Rectangle
        Private mePlotBy As RowCol = RowCol.Columns
        Private ReadOnly moTitle As New ChartTitle()
        Private ReadOnly moLegend As New Legend()
        Private ReadOnly moCategoryAxis As New Axis(False)
        Private ReadOnly moValueAxis As New Axis(True)
        Private ReadOnly moChartArea As New ChartElement(Color.White, Color.Black)
        Private ReadOnly moPlotArea As New ChartElement(Color.Empty, Color.Empty)
        Private ReadOnly moDataLabelFont As New ChartFont()

        ''' <summary>Colours given to series (to a pie's slices) by their index, in place of the palette's.</summary>
        Friend ReadOnly SeriesColors As New Dictionary(Of Integer, Color)()

        Public Sub New(ByVal sheet As Worksheet)
            moSheet = sheet
        End Sub

        Public Property ChartType As ChartType Implements IChart.ChartType
            Get
                Return meChartType
            End Get
            Set(ByVal value As ChartType)
                meChartType = value
            End Set
        End Property

        Public Sub SetSourceData(ByVal source As IRange, ByVal rowCol As RowCol) Implements IChart.SetSourceData
            Dim loRange As Range = DirectCast(source, Range)
            moSourceSheet = loRange.Sheet
            moSource = Rectangle.FromLTRB(loRange.Column, loRange.Row, loRange.LastColumn + 1, loRange.LastRow + 1)
            mePlotBy = rowCol
        End Sub

        Public Property HasTitle As Boolean Implements IChart.HasTitle
        Public Property HasLegend As Boolean = True Implements IChart.HasLegend
        Public Property HasDataLabels As Boolean Implements IChart.HasDataLabels

        Public ReadOnly Property ChartTitle As IChartTitle Implements IChart.ChartTitle
            Get
                Return moTitle
            End Get
        End Property

        Public ReadOnly Property Legend As ILegend Implements IChart.Legend
            Get
                Return moLegend
            End Get
        End Property

        Public ReadOnly Property Axes(ByVal type As AxisType) As IAxis Implements IChart.Axes
            Get
                Return If(type = AxisType.Category, moCategoryAxis, moValueAxis)
            End Get
        End Property

        Public ReadOnly Property ChartArea As IChartElement Implements IChart.ChartArea
            Get
                Return moChartArea
            End Get
        End Property

        Public ReadOnly Property PlotArea As IChartElement Implements IChart.PlotArea
            Get
                Return moPlotArea
            End Get
        End Property

        Public ReadOnly Property DataLabelFont As IChartFont Implements IChart.DataLabelFont
            Get
                Return moDataLabelFont
            End Get
        End Property

#Region " Keeping the chart in a file "

        ''' <summary>The chart's settings as one line of text, for the .xls writer.</summary>
        Friend Function Serialize() As String
            Dim loElement As New XElement("chart",
                New XAttribute("type", meChartType.ToString()),
                New XAttribute("plotBy", mePlotBy.ToString()),
                New XAttribute("hasTitle", HasTitle), New XAttribute("hasLegend", HasLegend), New XAttribute("hasDataLabels", HasDataLabels),
                moTitle.ToXml("title"), moLegend.ToXml("legend"), moChartArea.ToXml("chartArea"), moPlotArea.ToXml("plotArea"),
                moCategoryAxis.ToXml("categoryAxis"), moValueAxis.ToXml("valueAxis"), moDataLabelFont.ToXml("dataLabels"))
            For Each loPair As KeyValuePair(Of Integer, Color) In SeriesColors
                loElement.Add(New XElement("seriesColor", New XAttribute("index", loPair.Key), New XAttribute("color", ChartFont.ColorText(loPair.Value))))
            Next
            If moSourceSheet IsNot Nothing Then
                loElement.Add(New XAttribute("sourceSheet", moSourceSheet.Name),
                              New XAttribute("source", New Range(moSourceSheet, moSource.Top, moSource.Left, moSource.Bottom - 1, moSource.Right - 1).Address))
            End If
            Return loElement.ToString(SaveOptions.DisableFormatting)
        End Function

        ''' <summary>Restores the settings written by Serialize, once every sheet of the workbook is read.</summary>
        Friend Sub Deserialize(ByVal text As String)
            Dim loElement As XElement = XElement.Parse(text)
            meChartType = CType([Enum].Parse(GetType(ChartType), loElement.@type), ChartType)
            mePlotBy = CType([Enum].Parse(GetType(RowCol), loElement.@plotBy), RowCol)
            If loElement.@hasTitle IsNot Nothing Then
                HasTitle = CBool(loElement.@hasTitle)
                HasLegend = CBool(loElement.@hasLegend)
                HasDataLabels = CBool(loElement.@hasDataLabels)
            End If
            moTitle.FromXml(loElement.<title>.FirstOrDefault())
            moLegend.FromXml(loElement.<legend>.FirstOrDefault())
            moChartArea.FromXml(loElement.<chartArea>.FirstOrDefault())
            moPlotArea.FromXml(loElement.<plotArea>.FirstOrDefault())
            moCategoryAxis.FromXml(loElement.<categoryAxis>.FirstOrDefault())
            moValueAxis.FromXml(loElement.<valueAxis>.FirstOrDefault())
            moDataLabelFont.FromXml(loElement.<dataLabels>.FirstOrDefault())
            SeriesColors.Clear()
            For Each loColor As XElement In loElement.<seriesColor>
                SeriesColors(CInt(loColor.@index)) = ChartFont.ParseColor(loColor.@color)
            Next
            If loElement.@sourceSheet IsNot Nothing Then
                Dim loSheet As IWorksheet = moSheet.Book.Worksheets(loElement.@sourceSheet)
                If loSheet IsNot Nothing Then SetSourceData(loSheet.Cells(loElement.@source), mePlotBy)
            End If
        End Sub

#End Region

#Region " Reading the data "

        Private Class SeriesData
            Public Name As String
            Public Values As Double()
            ''' <summary>Points whose cell holds no number: a line leaves a gap there, as Excel does.</summary>
            Public Blank As Boolean()
        End Class

        ''' <summary>
        ''' Reads the source range. Leading rows holding no number are headings: their text names
        ''' the series. Leading columns holding no number below the headings are labels: their
        ''' text, joined, names the categories (leaving out a label column with one value all down,
        ''' when there are several). Trailing rows and columns holding no number (notes) are left out.
        ''' </summary>
        Private Sub ReadData(ByRef categories As List(Of String), ByRef series As List(Of SeriesData))
            categories = New List(Of String)()
            series = New List(Of SeriesData)()
            If moSourceSheet Is Nothing Then Return
            ' In the orientation where series are columns: r runs along categories, c along series.
            Dim liCategories As Integer = If(mePlotBy = RowCol.Columns, moSource.Height, moSource.Width)
            Dim liSeries As Integer = If(mePlotBy = RowCol.Columns, moSource.Width, moSource.Height)
            Dim lfGet = Function(r As Integer, c As Integer) As Object
                            Dim loCell As Cell = If(mePlotBy = RowCol.Columns, moSourceSheet.GetCell(moSource.Top + r, moSource.Left + c), moSourceSheet.GetCell(moSource.Top + c, moSource.Left + r))
                            Return If(loCell Is Nothing, Nothing, loCell.Value)
                        End Function
            Dim lfHasNumber = Function(r As Integer, c1 As Integer, c2 As Integer) As Boolean
                                  For c As Integer = c1 To c2
                                      If TypeOf lfGet(r, c) Is Double Then Return True
                                  Next
                                  Return False
                              End Function
            Dim liHeadings As Integer = 0
            Do While liHeadings < liCategories AndAlso Not lfHasNumber(liHeadings, 0, liSeries - 1)
                liHeadings += 1
            Loop
            Do While liCategories > liHeadings AndAlso Not lfHasNumber(liCategories - 1, 0, liSeries - 1)
                liCategories -= 1
            Loop
            Dim lfColumnHasNumber = Function(c As Integer) As Boolean
                                        For r As Integer = liHeadings To liCategories - 1
                                            If TypeOf lfGet(r, c) Is Double Then Return True
                                        Next
                                        Return False
                                    End Function
            Dim liLabels As Integer = 0
            Do While liLabels < liSeries AndAlso Not lfColumnHasNumber(liLabels)
                liLabels += 1
            Loop
            Do While liSeries > liLabels AndAlso Not lfColumnHasNumber(liSeries - 1)
                liSeries -= 1
            Loop
            Dim lfJoin = Function(values As IEnumerable(Of Object), separator As String) As String
                             Dim loTexts As New List(Of String)()
                             For Each loValue As Object In values
                                 If loValue IsNot Nothing AndAlso loValue.ToString().Trim() <> String.Empty Then loTexts.Add(Range.FormatValue(loValue, "General"))
                             Next
                             Return String.Join(separator, loTexts.ToArray())
                         End Function
            ' Of several label columns, those holding one value all down name no category apart.
            Dim loLabelColumns As List(Of Integer) = Enumerable.Range(0, liLabels).Where(Function(c) Enumerable.Range(liHeadings, liCategories - liHeadings).Select(Function(r) Convert.ToString(lfGet(r, c))).Distinct().Count() > 1).ToList()
            If loLabelColumns.Count = 0 Then loLabelColumns = Enumerable.Range(0, liLabels).ToList()
            For r As Integer = liHeadings To liCategories - 1
                Dim liRow As Integer = r
                Dim lsLabel As String = lfJoin(loLabelColumns.Select(Function(c) lfGet(liRow, c)), " - ")
                categories.Add(If(lsLabel = String.Empty, (r - liHeadings + 1).ToString(CultureInfo.CurrentCulture), lsLabel))
            Next
            For c As Integer = liLabels To liSeries - 1
                Dim liColumn As Integer = c
                Dim loSeries As New SeriesData()
                loSeries.Name = lfJoin(Enumerable.Range(0, liHeadings).Select(Function(r) lfGet(r, liColumn)), " ")
                If loSeries.Name = String.Empty Then loSeries.Name = "Series" & (c - liLabels + 1)
                loSeries.Values = New Double(categories.Count - 1) {}
                loSeries.Blank = Enumerable.Repeat(True, categories.Count).ToArray()
                For r As Integer = liHeadings To liCategories - 1
                    Dim loValue As Object = lfGet(r, c)
                    If TypeOf loValue Is Double Then loSeries.Values(r - liHeadings) = CDbl(loValue) : loSeries.Blank(r - liHeadings) = False
                Next
                series.Add(loSeries)
            Next
        End Sub

#End Region

#Region " Drawing "

        ''' <summary>How many series the chart plots, and how many points (categories) each has.</summary>
        Friend Sub CountData(ByRef seriesCount As Integer, ByRef pointCount As Integer)
            Dim loCategories As List(Of String) = Nothing
            Dim loSeries As List(Of SeriesData) = Nothing
            ReadData(loCategories, loSeries)
            seriesCount = loSeries.Count
            pointCount = loCategories.Count
        End Sub

        Friend Function SeriesColor(ByVal index As Integer) As Color
            If SeriesColors.ContainsKey(index) Then Return SeriesColors(index)
            ' Else the workbook palette's chart fill entries, 24 to 31; past the eighth series they
            ' come back lighter, then darker, by turns.
            Dim loColor As Color = moSheet.Book.Colors(24 + index Mod 8)
            Dim liRound As Integer = index \ 8
            If liRound = 0 Then Return loColor
            Return If(liRound Mod 2 = 1, ControlPaint.Light(loColor, 0.6F), ControlPaint.Dark(loColor, 0.2F))
        End Function

        Private Shared Function ValueText(ByVal value As Double) As String
            Return value.ToString("G10", CultureInfo.CurrentCulture)
        End Function

        ''' <summary>Draws the chart into a rectangle, on a Graphics whose world unit is the point.</summary>
        Friend Sub Draw(ByVal g As Graphics, ByVal bounds As RectangleF)
            Dim loCategories As List(Of String) = Nothing
            Dim loSeries As List(Of SeriesData) = Nothing
            ReadData(loCategories, loSeries)
            moChartArea.DrawBox(g, bounds)

            Dim lsOldSmoothing As SmoothingMode = g.SmoothingMode
            g.SmoothingMode = SmoothingMode.AntiAlias
            Dim loInner As RectangleF = RectangleF.Inflate(bounds, -6, -6)
            If HasTitle AndAlso Not String.IsNullOrEmpty(moTitle.Text) Then
                Using loFont As Font = moTitle.ElementFont.CreateFont(), loBrush As New SolidBrush(moTitle.Font.Color), loFormat As New StringFormat() With {.Alignment = moTitle.Alignment}
                    Dim loSize As SizeF = g.MeasureString(moTitle.Text, loFont, CInt(loInner.Width), loFormat)
                    Dim lfLeft As Single = loInner.Left + If(moTitle.Alignment = StringAlignment.Center, (loInner.Width - loSize.Width) / 2, If(moTitle.Alignment = StringAlignment.Far, loInner.Width - loSize.Width, 0))
                    Dim loBox As New RectangleF(lfLeft, loInner.Top, loSize.Width, loSize.Height)
                    moTitle.DrawBox(g, RectangleF.Inflate(loBox, 2, 1))
                    g.DrawString(moTitle.Text, loFont, loBrush, New RectangleF(loInner.Left, loInner.Top, loInner.Width, loSize.Height), loFormat)
                    loInner = RectangleF.FromLTRB(loInner.Left, loInner.Top + loSize.Height + 6, loInner.Right, loInner.Bottom)
                End Using
            End If
            If loSeries.Count > 0 AndAlso loCategories.Count > 0 Then
                If HasLegend Then
                    Dim loNames As List(Of String) = If(meChartType = ChartType.Pie, loCategories, loSeries.ConvertAll(Function(s) s.Name))
                    loInner = DrawLegend(g, loInner, loNames)
                End If
                moPlotArea.DrawBox(g, loInner)
                Dim loPlot As RectangleF = RectangleF.Inflate(loInner, -4, -4)
                Select Case meChartType
                    Case ChartType.Pie
                        DrawPie(g, loPlot, loSeries(0).Values)
                    Case ChartType.Radar
                        DrawRadar(g, loPlot, loCategories, loSeries)
                    Case Else
                        DrawAxisChart(g, loPlot, loCategories, loSeries)
                End Select
            End If
            g.SmoothingMode = lsOldSmoothing
        End Sub

        ''' <summary>Draws the legend on its side of the area and gives back what is left.</summary>
        Private Function DrawLegend(ByVal g As Graphics, ByVal area As RectangleF, ByVal names As List(Of String)) As RectangleF
            Using loFont As Font = moLegend.ElementFont.CreateFont(), loBrush As New SolidBrush(moLegend.Font.Color)
                Dim lfLine As Single = loFont.GetHeight(g) + 2
                Dim lfSwatch As Single = lfLine * 0.6F
                Dim loWidths As List(Of Single) = names.ConvertAll(Function(n) g.MeasureString(n, loFont).Width + lfSwatch + 10)
                Dim lbAcross As Boolean = moLegend.Position = LegendPosition.Top OrElse moLegend.Position = LegendPosition.Bottom
                ' Entries side by side in rows (top, bottom) or one under another (left, right).
                Dim loPlaces As New List(Of PointF)()
                Dim lfWidth As Single = 0, lfHeight As Single = 0
                If lbAcross Then
                    Dim lfX As Single = 0, lfY As Single = 0
                    For Each lfEntry As Single In loWidths
                        If lfX > 0 AndAlso lfX + lfEntry > area.Width - 8 Then
                            lfX = 0
                            lfY += lfLine
                        End If
                        loPlaces.Add(New PointF(lfX, lfY))
                        lfX += lfEntry
                        lfWidth = Math.Max(lfWidth, lfX)
                    Next
                    lfHeight = Math.Min(lfY + lfLine, area.Height / 3)
                Else
                    For i As Integer = 0 To names.Count - 1
                        loPlaces.Add(New PointF(0, i * lfLine))
                        lfWidth = Math.Max(lfWidth, loWidths(i))
                    Next
                    lfWidth = Math.Min(lfWidth, area.Width / 3)
                    lfHeight = Math.Min(names.Count * lfLine, area.Height)
                End If
                Dim loBox As RectangleF
                Select Case moLegend.Position
                    Case LegendPosition.Top
                        loBox = New RectangleF(area.Left + (area.Width - lfWidth) / 2, area.Top, lfWidth, lfHeight)
                        area = RectangleF.FromLTRB(area.Left, loBox.Bottom + 6, area.Right, area.Bottom)
                    Case LegendPosition.Bottom
                        loBox = New RectangleF(area.Left + (area.Width - lfWidth) / 2, area.Bottom - lfHeight, lfWidth, lfHeight)
                        area = RectangleF.FromLTRB(area.Left, area.Top, area.Right, loBox.Top - 6)
                    Case LegendPosition.Left
                        loBox = New RectangleF(area.Left, area.Top + (area.Height - lfHeight) / 2, lfWidth, lfHeight)
                        area = RectangleF.FromLTRB(loBox.Right + 6, area.Top, area.Right, area.Bottom)
                    Case Else
                        loBox = New RectangleF(area.Right - lfWidth, area.Top + (area.Height - lfHeight) / 2, lfWidth, lfHeight)
                        area = RectangleF.FromLTRB(area.Left, area.Top, loBox.Left - 6, area.Bottom)
                End Select
                moLegend.DrawBox(g, RectangleF.Inflate(loBox, 3, 2))
                Dim loState As GraphicsState = g.Save()
                g.SetClip(RectangleF.Inflate(loBox, 1, 1), CombineMode.Intersect)
                Dim loFormat As New StringFormat(StringFormatFlags.NoWrap) With {.Trimming = StringTrimming.EllipsisCharacter}
                For i As Integer = 0 To names.Count - 1
                    Dim loAt As New PointF(loBox.Left + loPlaces(i).X, loBox.Top + loPlaces(i).Y)
                    Using loSwatch As New SolidBrush(SeriesColor(i))
                        g.FillRectangle(loSwatch, loAt.X, loAt.Y + (lfLine - lfSwatch) / 2, lfSwatch, lfSwatch)
                    End Using
                    g.DrawString(names(i), loFont, loBrush, New RectangleF(loAt.X + lfSwatch + 3, loAt.Y, loWidths(i) - lfSwatch - 3, lfLine), loFormat)
                Next
                loFormat.Dispose()
                g.Restore(loState)
            End Using
            Return area
        End Function

        ''' <summary>The box a label takes when turned by an angle (degrees, counter-clockwise).</summary>
        Private Shared Function TurnedSize(ByVal size As SizeF, ByVal angle As Integer) As SizeF
            Dim ldAngle As Double = angle * Math.PI / 180
            Return New SizeF(CSng(Math.Abs(size.Width * Math.Cos(ldAngle)) + Math.Abs(size.Height * Math.Sin(ldAngle))),
                             CSng(Math.Abs(size.Width * Math.Sin(ldAngle)) + Math.Abs(size.Height * Math.Cos(ldAngle))))
        End Function

        ''' <summary>The box of a label below the axis that is not turned: wrapped to the slot, three lines at most.</summary>
        Private Shared Function WrappedSize(ByVal g As Graphics, ByVal text As String, ByVal font As Font, ByVal width As Single) As SizeF
            Dim loSize As SizeF = g.MeasureString(text, font, CInt(Math.Max(1, width)))
            Return New SizeF(width, Math.Min(loSize.Height, font.GetHeight(g) * 3))
        End Function

        ''' <summary>
        ''' Draws an axis label turned by an angle: below the anchor (centred and wrapped to
        ''' slotWidth when not turned, else ending at it) or left of it (ending at it, centred on it
        ''' vertically).
        ''' </summary>
        Private Shared Sub DrawLabel(ByVal g As Graphics, ByVal text As String, ByVal font As Font, ByVal brush As Brush, ByVal anchor As PointF, ByVal below As Boolean, ByVal angle As Integer, Optional ByVal slotWidth As Single = 0, Optional ByVal maxLength As Single = Single.MaxValue)
            If below AndAlso angle = 0 AndAlso slotWidth > 0 Then
                Dim loBox As SizeF = WrappedSize(g, text, font, slotWidth)
                Using loFormat As New StringFormat() With {.Alignment = StringAlignment.Center, .Trimming = StringTrimming.EllipsisWord}
                    g.DrawString(text, font, brush, New RectangleF(anchor.X - loBox.Width / 2, anchor.Y, loBox.Width, loBox.Height), loFormat)
                End Using
                Return
            End If
            Dim loSize As SizeF = g.MeasureString(text, font)
            ' A turned label longer than the room is cut short with an ellipsis.
            loSize.Width = Math.Min(loSize.Width, maxLength)
            Dim loTurned As SizeF = TurnedSize(loSize, angle)
            Dim loCentre As PointF
            If below Then
                Dim lfX As Single = If(angle = 0, anchor.X, If(angle > 0, anchor.X - loTurned.Width / 2, anchor.X + loTurned.Width / 2))
                loCentre = New PointF(lfX, anchor.Y + loTurned.Height / 2)
            Else
                loCentre = New PointF(anchor.X - loTurned.Width / 2, anchor.Y)
            End If
            Dim loState As GraphicsState = g.Save()
            g.TranslateTransform(loCentre.X, loCentre.Y)
            g.RotateTransform(-angle)
            Using loFormat As New StringFormat(StringFormatFlags.NoWrap) With {.Trimming = StringTrimming.EllipsisCharacter}
                g.DrawString(text, font, brush, New RectangleF(-loSize.Width / 2, -loSize.Height / 2, loSize.Width + 1, loSize.Height), loFormat)
            End Using
            g.Restore(loState)
        End Sub

        Private Sub DrawDataLabel(ByVal g As Graphics, ByVal font As Font, ByVal brush As Brush, ByVal value As Double, ByVal centre As PointF)
            Dim lsText As String = ValueText(value)
            Dim loSize As SizeF = g.MeasureString(lsText, font)
            g.DrawString(lsText, font, brush, centre.X - loSize.Width / 2, centre.Y - loSize.Height / 2)
        End Sub

        Private Sub DrawPie(ByVal g As Graphics, ByVal plot As RectangleF, ByVal values As Double())
            Dim ldTotal As Double = 0
            For Each ldValue As Double In values
                ldTotal += Math.Abs(ldValue)
            Next
            If ldTotal = 0 Then Return
            Using loFont As Font = moDataLabelFont.CreateFont(), loBrush As New SolidBrush(moDataLabelFont.Color)
                ' Data labels stand just outside the pie.
                Dim loLabel As SizeF = SizeF.Empty
                If HasDataLabels Then
                    For Each ldValue As Double In values
                        Dim loSize As SizeF = g.MeasureString(ValueText(ldValue), loFont)
                        loLabel = New SizeF(Math.Max(loLabel.Width, loSize.Width), Math.Max(loLabel.Height, loSize.Height))
                    Next
                End If
                Dim lfSize As Single = Math.Min(plot.Width - 2 * loLabel.Width, plot.Height - 2 * loLabel.Height)
                If lfSize <= 0 Then Return
                Dim loCircle As New RectangleF(plot.X + (plot.Width - lfSize) / 2, plot.Y + (plot.Height - lfSize) / 2, lfSize, lfSize)
                Dim lfAngle As Single = -90
                For i As Integer = 0 To values.Length - 1
                    Dim lfSweep As Single = CSng(Math.Abs(values(i)) / ldTotal * 360)
                    Using loSlice As New SolidBrush(SeriesColor(i))
                        g.FillPie(loSlice, loCircle.X, loCircle.Y, loCircle.Width, loCircle.Height, lfAngle, lfSweep)
                    End Using
                    g.DrawPie(Pens.White, loCircle.X, loCircle.Y, loCircle.Width, loCircle.Height, lfAngle, lfSweep)
                    If HasDataLabels Then
                        Dim ldMiddle As Double = (lfAngle + lfSweep / 2) * Math.PI / 180
                        Dim lfReach As Single = CSng(lfSize / 2 + Math.Abs(Math.Cos(ldMiddle)) * loLabel.Width / 2 + Math.Abs(Math.Sin(ldMiddle)) * loLabel.Height / 2 + 2)
                        DrawDataLabel(g, loFont, loBrush, values(i), New PointF(CSng(loCircle.X + lfSize / 2 + Math.Cos(ldMiddle) * lfReach), CSng(loCircle.Y + lfSize / 2 + Math.Sin(ldMiddle) * lfReach)))
                    End If
                    lfAngle += lfSweep
                Next
            End Using
        End Sub

        ''' <summary>A scale from the data's minimum (or 0) to its maximum, in round steps.</summary>
        Private Shared Sub ValueScale(ByVal series As List(Of SeriesData), ByRef minimum As Double, ByRef maximum As Double, ByRef stepSize As Double)
            minimum = 0
            maximum = 0
            For Each loSeries As SeriesData In series
                For Each ldValue As Double In loSeries.Values
                    minimum = Math.Min(minimum, ldValue)
                    maximum = Math.Max(maximum, ldValue)
                Next
            Next
            If maximum = minimum Then maximum = minimum + 1
            Dim ldRough As Double = (maximum - minimum) / 5
            Dim ldPower As Double = Math.Pow(10, Math.Floor(Math.Log10(ldRough)))
            stepSize = ldPower * If(ldRough / ldPower > 5, 10, If(ldRough / ldPower > 2, 5, If(ldRough / ldPower > 1, 2, 1)))
            minimum = Math.Floor(minimum / stepSize) * stepSize
            maximum = Math.Ceiling(maximum / stepSize) * stepSize
        End Sub

        Private Sub DrawAxisChart(ByVal g As Graphics, ByVal plot As RectangleF, ByVal categories As List(Of String), ByVal series As List(Of SeriesData))
            Dim ldMin, ldMax, ldStep As Double
            ValueScale(series, ldMin, ldMax, ldStep)
            Dim lbHorizontal As Boolean = (meChartType = ChartType.BarClustered)
            Dim loTicks As New List(Of Double)()
            For i As Integer = 0 To CInt(Math.Round((ldMax - ldMin) / ldStep))
                loTicks.Add(ldMin + i * ldStep)
            Next

            Using loValueFont As Font = moValueAxis.LabelFont.CreateFont(), loValueBrush As New SolidBrush(moValueAxis.LabelFont.Color),
                  loCategoryFont As Font = moCategoryAxis.LabelFont.CreateFont(), loCategoryBrush As New SolidBrush(moCategoryAxis.LabelFont.Color),
                  loLabelFont As Font = moDataLabelFont.CreateFont(), loLabelBrush As New SolidBrush(moDataLabelFont.Color)
                ' Room for the value labels and the category labels: across for the axis at the
                ' left, down for the axis at the bottom.
                Dim lfRoom = Function(texts As IEnumerable(Of String), font As Font, angle As Integer, below As Boolean, slotWidth As Single) As Single
                                 Dim lfMost As Single = 0
                                 For Each lsText As String In texts
                                     Dim loSize As SizeF = If(below AndAlso angle = 0 AndAlso slotWidth > 0, WrappedSize(g, lsText, font, slotWidth), TurnedSize(g.MeasureString(lsText, font), angle))
                                     lfMost = Math.Max(lfMost, If(below, loSize.Height, loSize.Width))
                                 Next
                                 Return lfMost + 3
                             End Function
                Dim loTickTexts As List(Of String) = loTicks.ConvertAll(Function(t) ValueText(t))
                Dim lfValueRoom As Single = If(moValueAxis.Visible, lfRoom(loTickTexts, loValueFont, moValueAxis.TickLabelOrientation, lbHorizontal, 0), 0)
                ' Labels under a column chart wrap within their slot.
                Dim lfSlotWidth As Single = If(lbHorizontal, 0, (plot.Width - lfValueRoom) / categories.Count)
                ' Labels with a word too wide for their slot stand upright instead.
                Dim liCategoryAngle As Integer = moCategoryAxis.TickLabelOrientation
                If Not lbHorizontal AndAlso liCategoryAngle = 0 AndAlso categories.Exists(Function(c) c.Split(" "c).Any(Function(w) g.MeasureString(w, loCategoryFont).Width > lfSlotWidth)) Then liCategoryAngle = 90
                Dim lfCategoryRoom As Single = If(moCategoryAxis.Visible, lfRoom(categories, loCategoryFont, liCategoryAngle, Not lbHorizontal, lfSlotWidth), 0)
                Dim loArea As RectangleF
                If lbHorizontal Then
                    lfCategoryRoom = Math.Min(lfCategoryRoom, plot.Width / 3)
                    loArea = RectangleF.FromLTRB(plot.Left + lfCategoryRoom, plot.Top, plot.Right, plot.Bottom - lfValueRoom)
                Else
                    lfCategoryRoom = Math.Min(lfCategoryRoom, plot.Height / 3)
                    loArea = RectangleF.FromLTRB(plot.Left + lfValueRoom, plot.Top, plot.Right, plot.Bottom - lfCategoryRoom)
                End If
                If loArea.Width <= 0 OrElse loArea.Height <= 0 Then Return

                ' Position of a value along the value axis, in points.
                Dim lfValue = Function(v As Double) As Single
                                  Dim ldShare As Double = (v - ldMin) / (ldMax - ldMin)
                                  Return CSng(If(lbHorizontal, loArea.Left + ldShare * loArea.Width, loArea.Bottom - ldShare * loArea.Height))
                              End Function

                ' Gridlines and value labels.
                Using loGridPen As Pen = moValueAxis.Gridlines.CreatePen()
                    For i As Integer = 0 To loTicks.Count - 1
                        Dim lfAt As Single = lfValue(loTicks(i))
                        If lbHorizontal Then
                            If moValueAxis.HasMajorGridlines Then g.DrawLine(loGridPen, lfAt, loArea.Top, lfAt, loArea.Bottom)
                            If moValueAxis.Visible Then DrawLabel(g, loTickTexts(i), loValueFont, loValueBrush, New PointF(lfAt, loArea.Bottom + 2), True, moValueAxis.TickLabelOrientation)
                        Else
                            If moValueAxis.HasMajorGridlines Then g.DrawLine(loGridPen, loArea.Left, lfAt, loArea.Right, lfAt)
                            If moValueAxis.Visible Then DrawLabel(g, loTickTexts(i), loValueFont, loValueBrush, New PointF(loArea.Left - 2, lfAt), False, moValueAxis.TickLabelOrientation)
                        End If
                    Next
                End Using
                Dim lfZero As Single = lfValue(Math.Max(ldMin, Math.Min(0, ldMax)))
                If lbHorizontal Then
                    g.DrawLine(Pens.Gray, lfZero, loArea.Top, lfZero, loArea.Bottom)
                Else
                    g.DrawLine(Pens.Gray, loArea.Left, lfZero, loArea.Right, lfZero)
                End If

                Dim lfSlot As Single = If(lbHorizontal, loArea.Height, loArea.Width) / categories.Count
                For i As Integer = 0 To categories.Count - 1
                    ' Slots run from the top down in a bar chart, so the first category and the
                    ' first series of each cluster are drawn at the top. Excel, whose charts
                    ' SpreadsheetGear follows, puts the first category of a clustered bar chart at
                    ' the bottom, next to the origin, unless the category axis is reversed.
                    Dim lfSlotStart As Single = If(lbHorizontal, loArea.Top, loArea.Left) + i * lfSlot
                    If moCategoryAxis.Visible Then
                        If lbHorizontal Then
                            DrawLabel(g, categories(i), loCategoryFont, loCategoryBrush, New PointF(loArea.Left - 3, lfSlotStart + lfSlot / 2), False, liCategoryAngle, 0, lfCategoryRoom)
                        Else
                            DrawLabel(g, categories(i), loCategoryFont, loCategoryBrush, New PointF(lfSlotStart + lfSlot / 2, loArea.Bottom + 3), True, liCategoryAngle, lfSlot, lfCategoryRoom / Math.Max(0.2F, CSng(Math.Abs(Math.Sin(liCategoryAngle * Math.PI / 180)))))
                        End If
                    End If
                    If meChartType = ChartType.Line Then Continue For
                    ' Clustered bars: the series side by side in the middle two thirds of the slot.
                    Dim lfBar As Single = lfSlot * 2 / 3 / series.Count
                    For s As Integer = 0 To series.Count - 1
                        Dim lfAt As Single = lfValue(series(s).Values(i))
                        Dim lfFrom As Single = lfSlotStart + lfSlot / 6 + s * lfBar
                        Dim loBar As RectangleF = If(lbHorizontal,
                            RectangleF.FromLTRB(Math.Min(lfZero, lfAt), lfFrom, Math.Max(lfZero, lfAt), lfFrom + lfBar),
                            RectangleF.FromLTRB(lfFrom, Math.Min(lfZero, lfAt), lfFrom + lfBar, Math.Max(lfZero, lfAt)))
                        Using loBrush As New SolidBrush(SeriesColor(s))
                            g.FillRectangle(loBrush, loBar)
                        End Using
                        If HasDataLabels Then
                            Dim loSize As SizeF = g.MeasureString(ValueText(series(s).Values(i)), loLabelFont)
                            Dim lfOut As Single = If(series(s).Values(i) < 0, -1, 1)
                            DrawDataLabel(g, loLabelFont, loLabelBrush, series(s).Values(i), If(lbHorizontal,
                                New PointF(lfAt + lfOut * (loSize.Width / 2 + 2), lfFrom + lfBar / 2),
                                New PointF(lfFrom + lfBar / 2, lfAt - lfOut * (loSize.Height / 2 + 1))))
                        End If
                    Next
                Next
                If meChartType = ChartType.Line Then
                    For s As Integer = 0 To series.Count - 1
                        Dim loPoints(categories.Count - 1) As PointF
                        For i As Integer = 0 To categories.Count - 1
                            loPoints(i) = New PointF(loArea.Left + (i + 0.5F) * lfSlot, lfValue(series(s).Values(i)))
                        Next
                        Using loPen As New Pen(SeriesColor(s), 2), loBrush As New SolidBrush(SeriesColor(s))
                            For i As Integer = 1 To loPoints.Length - 1
                                If Not (series(s).Blank(i - 1) OrElse series(s).Blank(i)) Then g.DrawLine(loPen, loPoints(i - 1), loPoints(i))
                            Next
                            For i As Integer = 0 To loPoints.Length - 1
                                If series(s).Blank(i) Then Continue For
                                ' Each point of ChartType.Line that holds a number gets a square
                                ' marker here. In SpreadsheetGear, as in Excel, the plain line
                                ' type draws no markers; LineMarkers is the type that does.
                                g.FillRectangle(loBrush, loPoints(i).X - 2.5F, loPoints(i).Y - 2.5F, 5, 5)
                                If HasDataLabels Then DrawDataLabel(g, loLabelFont, loLabelBrush, series(s).Values(i), New PointF(loPoints(i).X, loPoints(i).Y - loLabelFont.GetHeight(g)))
                            Next
                        End Using
                    Next
                End If
            End Using
        End Sub

        Private Sub DrawRadar(ByVal g As Graphics, ByVal plot As RectangleF, ByVal categories As List(Of String), ByVal series As List(Of SeriesData))
            Dim ldMin, ldMax, ldStep As Double
            ValueScale(series, ldMin, ldMax, ldStep)
            Using loFont As Font = moCategoryAxis.LabelFont.CreateFont(), loTextBrush As New SolidBrush(moCategoryAxis.LabelFont.Color), loGridPen As Pen = moValueAxis.Gridlines.CreatePen()
                Dim lfLine As Single = loFont.GetHeight(g)
                Dim lfRadius As Single = Math.Min(plot.Width, plot.Height) / 2 - lfLine - 2
                If lfRadius <= 0 Then Return
                Dim loCentre As New PointF(plot.X + plot.Width / 2, plot.Y + plot.Height / 2)
                Dim lfPoint = Function(i As Integer, v As Double) As PointF
                                  Dim ldAngle As Double = -Math.PI / 2 + 2 * Math.PI * i / categories.Count
                                  Dim ldShare As Double = (v - ldMin) / (ldMax - ldMin)
                                  Return New PointF(CSng(loCentre.X + Math.Cos(ldAngle) * lfRadius * ldShare), CSng(loCentre.Y + Math.Sin(ldAngle) * lfRadius * ldShare))
                              End Function
                If moValueAxis.HasMajorGridlines Then
                    For ldTick As Double = ldMin + ldStep To ldMax + ldStep / 2 Step ldStep
                        Dim loRing(categories.Count - 1) As PointF
                        For i As Integer = 0 To categories.Count - 1
                            loRing(i) = lfPoint(i, ldTick)
                        Next
                        If loRing.Length > 2 Then g.DrawPolygon(loGridPen, loRing)
                    Next
                End If
                For i As Integer = 0 To categories.Count - 1
                    Dim loEnd As PointF = lfPoint(i, ldMax)
                    g.DrawLine(Pens.Gray, loCentre, loEnd)
                    If Not moCategoryAxis.Visible Then Continue For
                    Dim loSize As SizeF = g.MeasureString(categories(i), loFont)
                    g.DrawString(categories(i), loFont, loTextBrush, loEnd.X + (loEnd.X - loCentre.X) / lfRadius * loSize.Width / 2 - loSize.Width / 2, loEnd.Y + (loEnd.Y - loCentre.Y) / lfRadius * lfLine / 2 - lfLine / 2)
                Next
                For s As Integer = 0 To series.Count - 1
                    Dim loPoints(categories.Count - 1) As PointF
                    For i As Integer = 0 To categories.Count - 1
                        loPoints(i) = lfPoint(i, series(s).Values(i))
                    Next
                    Using loPen As New Pen(SeriesColor(s), 2)
                        If loPoints.Length > 2 Then g.DrawPolygon(loPen, loPoints) Else If loPoints.Length = 2 Then g.DrawLines(loPen, loPoints)
                    End Using
                Next
            End Using
        End Sub

#End Region

    End Class

End Namespace
