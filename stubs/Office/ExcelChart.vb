' Stand-in for Excel automation (Microsoft.Office.Interop.Excel): the parts of a chart the program
' sets (its sheet's name, data range, title, legend, axes, gridlines, chart and plot areas, data
' labels, the colours of series and of a pie's slices) and chart templates, held in the chart of
' the SpreadsheetGear stand-in the chart stands on. Colours are OLE colours (red in the low byte).
' A chart template is a file holding a chart's format without its data and title text.
Imports System.Drawing.Drawing2D
Imports SG = SpreadsheetGear

Namespace Microsoft.Office.Interop.Excel

#Region " Constants "

    Public Enum XlRowCol
        xlRows = 1
        xlColumns = 2
    End Enum

    Public Enum XlAxisType
        xlCategory = 1
        xlValue = 2
    End Enum

    Public Enum XlLegendPosition
        xlLegendPositionBottom = -4107
        xlLegendPositionLeft = -4131
        xlLegendPositionRight = -4152
        xlLegendPositionTop = -4160
    End Enum

    Public Enum XlTickLabelOrientation
        xlTickLabelOrientationHorizontal = -4128
        xlTickLabelOrientationDownward = -4170
        xlTickLabelOrientationUpward = -4171
    End Enum

    Public Enum XlTickLabelPosition
        xlTickLabelPositionNone = -4142
        xlTickLabelPositionNextToAxis = 4
    End Enum

    Public Enum XlLineStyle
        xlContinuous = 1
        xlDash = -4115
        xlDot = -4118
        xlDashDot = 4
        xlDashDotDot = 5
        xlLineStyleNone = -4142
    End Enum

    Public Enum XlBorderWeight
        xlHairline = 1
        xlThin = 2
        xlMedium = -4138
        xlThick = 4
    End Enum

    Public Enum XlDataLabelsType
        xlDataLabelsShowNone = -4142
        xlDataLabelsShowValue = 2
    End Enum

#End Region

#Region " Chart "

    Partial Public Class Chart

        Private ReadOnly Property Data As SG.Charts.Chart
            Get
                Return moShape.ChartData
            End Get
        End Property

        ''' <summary>The name of the chart's sheet, a chart sheet being a sheet that holds the chart alone.</summary>
        Public Property Name As String
            Get
                Return moSheet.Name
            End Get
            Set(ByVal value As String)
                moSheet.Name = value
            End Set
        End Property

        ''' <summary>Plots a range, its series down its columns (xlColumns, the default) or along its rows.</summary>
        Public Sub SetSourceData(ByVal Source As Range, Optional ByVal PlotBy As Object = Nothing)
            Data.SetSourceData(Source.Cells, If(PlotBy IsNot Nothing AndAlso CInt(PlotBy) = XlRowCol.xlRows, SG.Charts.RowCol.Rows, SG.Charts.RowCol.Columns))
        End Sub

        Public Property HasTitle As Boolean
            Get
                Return Data.HasTitle
            End Get
            Set(ByVal value As Boolean)
                Data.HasTitle = value
            End Set
        End Property

        Public ReadOnly Property ChartTitle As ChartTitle
            Get
                Return New ChartTitle(Data.ChartTitle)
            End Get
        End Property

        Public Property HasLegend As Boolean
            Get
                Return Data.HasLegend
            End Get
            Set(ByVal value As Boolean)
                Data.HasLegend = value
            End Set
        End Property

        Public ReadOnly Property Legend As Legend
            Get
                Return New Legend(Data.Legend)
            End Get
        End Property

        Public ReadOnly Property PlotArea As ChartFormat
            Get
                Return New ChartFormat(Data.PlotArea)
            End Get
        End Property

        ''' <summary>The category axis (xlCategory) or the value axis (xlValue).</summary>
        Public Function Axes(ByVal Type As Object, Optional ByVal AxisGroup As Object = Nothing) As Axis
            ' AxisGroup is ignored, so there is no secondary axis, and any type other than
            ' xlCategory gives the value axis; Excel instead selects axes by group and also has a
            ' series axis.
            Return New Axis(Data.Axes(If(CInt(Type) = XlAxisType.xlCategory, SG.Charts.AxisType.Category, SG.Charts.AxisType.Value)))
        End Function

        ''' <summary>Writes each value beside its point; xlDataLabelsShowNone takes the labels away.</summary>
        Public Sub ApplyDataLabels(Optional ByVal Type As Object = Nothing)
            ' Any type other than xlDataLabelsShowNone only turns labels on. Excel would instead
            ' show the kind of label asked for, such as percents or category names.
            Data.HasDataLabels = Type Is Nothing OrElse CInt(Type) <> XlDataLabelsType.xlDataLabelsShowNone
        End Sub

        ''' <summary>The series plotted, or the one at a position counted from 1.</summary>
        Public Function SeriesCollection(Optional ByVal Index As Object = Nothing) As Object
            Dim loSeries As New SeriesCollection(Data)
            If Index Is Nothing Then Return loSeries
            ' The index goes through CInt, so a series name fails here unless it reads as a
            ' number; Excel also looks up a series by its name.
            Return loSeries(Index)
        End Function

        ''' <summary>Writes the chart's format to a file.</summary>
        Public Sub SaveChartTemplate(ByVal Filename As String)
            Dim loFormat As XElement = XElement.Parse(Data.Serialize())
            loFormat.SetAttributeValue("sourceSheet", Nothing)
            loFormat.SetAttributeValue("source", Nothing)
            loFormat.Save(Filename)
        End Sub

        ''' <summary>Gives the chart the format (and chart type) of a chart template; it keeps its data and title text.</summary>
        Public Sub ApplyChartTemplate(ByVal Filename As String)
            Dim lsTitle As String = Data.ChartTitle.Text
            Data.Deserialize(IO.File.ReadAllText(Filename))
            Data.ChartTitle.Text = lsTitle
        End Sub

    End Class

    Partial Public Class ChartArea

        Public ReadOnly Property Font As ChartFont
            Get
                Return New ChartFont(moShape.ChartData.ChartArea.Font)
            End Get
        End Property

        Public ReadOnly Property Interior As ChartInterior
            Get
                Return New ChartInterior(moShape.ChartData.ChartArea)
            End Get
        End Property

        Public ReadOnly Property Border As ChartBorder
            Get
                Return New ChartBorder(moShape.ChartData.ChartArea, Nothing)
            End Get
        End Property

    End Class

#End Region

#Region " Formats "

    ''' <summary>A part of a chart drawn in a box: its font, fill and border.</summary>
    Public Class ChartFormat

        Friend ReadOnly Element As SG.Charts.IChartElement

        Friend Sub New(ByVal element As SG.Charts.IChartElement)
            Me.Element = element
        End Sub

        Public ReadOnly Property Font As ChartFont
            Get
                Return New ChartFont(Element.Font)
            End Get
        End Property

        Public ReadOnly Property Interior As ChartInterior
            Get
                Return New ChartInterior(Element)
            End Get
        End Property

        Public ReadOnly Property Border As ChartBorder
            Get
                Return New ChartBorder(Element, Nothing)
            End Get
        End Property

    End Class

    Public Class ChartTitle
        Inherits ChartFormat

        Friend Sub New(ByVal title As SG.Charts.IChartTitle)
            MyBase.New(title)
        End Sub

        ''' <summary>The title; a line feed starts a new line.</summary>
        Public Property Text As String
            Get
                Return DirectCast(Element, SG.Charts.IChartTitle).Text
            End Get
            Set(ByVal value As String)
                DirectCast(Element, SG.Charts.IChartTitle).Text = value
            End Set
        End Property

        Public Property HorizontalAlignment As Object
            Get
                Select Case DirectCast(Element, SG.Charts.IChartTitle).Alignment
                    Case StringAlignment.Near : Return XlHAlign.xlHAlignLeft
                    Case StringAlignment.Far : Return XlHAlign.xlHAlignRight
                End Select
                Return XlHAlign.xlHAlignCenter
            End Get
            Set(ByVal value As Object)
                Dim leAlignment As StringAlignment = StringAlignment.Center
                If CInt(value) = XlHAlign.xlHAlignLeft Then leAlignment = StringAlignment.Near
                If CInt(value) = XlHAlign.xlHAlignRight Then leAlignment = StringAlignment.Far
                DirectCast(Element, SG.Charts.IChartTitle).Alignment = leAlignment
            End Set
        End Property

    End Class

    Public Class Legend
        Inherits ChartFormat

        Friend Sub New(ByVal legend As SG.Charts.ILegend)
            MyBase.New(legend)
        End Sub

        Public Property Position As Object
            Get
                Select Case DirectCast(Element, SG.Charts.ILegend).Position
                    Case SG.Charts.LegendPosition.Bottom : Return XlLegendPosition.xlLegendPositionBottom
                    Case SG.Charts.LegendPosition.Left : Return XlLegendPosition.xlLegendPositionLeft
                    Case SG.Charts.LegendPosition.Top : Return XlLegendPosition.xlLegendPositionTop
                End Select
                Return XlLegendPosition.xlLegendPositionRight
            End Get
            Set(ByVal value As Object)
                Dim lePosition As SG.Charts.LegendPosition = SG.Charts.LegendPosition.Right
                Select Case CInt(value)
                    Case XlLegendPosition.xlLegendPositionBottom : lePosition = SG.Charts.LegendPosition.Bottom
                    Case XlLegendPosition.xlLegendPositionLeft : lePosition = SG.Charts.LegendPosition.Left
                    Case XlLegendPosition.xlLegendPositionTop : lePosition = SG.Charts.LegendPosition.Top
                End Select
                DirectCast(Element, SG.Charts.ILegend).Position = lePosition
            End Set
        End Property

    End Class

    Public Class ChartFont

        Private ReadOnly moFont As SG.Charts.IChartFont

        Friend Sub New(ByVal font As SG.Charts.IChartFont)
            moFont = font
        End Sub

        Public Property Name As Object
            Get
                Return moFont.Name
            End Get
            Set(ByVal value As Object)
                moFont.Name = CStr(value)
            End Set
        End Property

        Public Property Size As Object
            Get
                Return moFont.Size
            End Get
            Set(ByVal value As Object)
                moFont.Size = CDbl(value)
            End Set
        End Property

        Public Property Bold As Object
            Get
                Return moFont.Bold
            End Get
            Set(ByVal value As Object)
                moFont.Bold = CBool(value)
            End Set
        End Property

        Public Property Italic As Object
            Get
                Return moFont.Italic
            End Get
            Set(ByVal value As Object)
                moFont.Italic = CBool(value)
            End Set
        End Property

        Public Property Color As Object
            Get
                Return ColorTranslator.ToOle(moFont.Color)
            End Get
            Set(ByVal value As Object)
                moFont.Color = ColorTranslator.FromOle(CInt(value))
            End Set
        End Property

    End Class

    Public Class ChartInterior

        Private ReadOnly moElement As SG.Charts.IChartElement

        Friend Sub New(ByVal element As SG.Charts.IChartElement)
            moElement = element
        End Sub

        Public Property Color As Object
            Get
                Return ColorTranslator.ToOle(moElement.FillColor)
            End Get
            Set(ByVal value As Object)
                moElement.FillColor = ColorTranslator.FromOle(CInt(value))
            End Set
        End Property

        ''' <summary>The fill as an entry of the default palette, counted from 1; xlColorIndexNone takes the fill away.</summary>
        Public WriteOnly Property ColorIndex As Object
            Set(ByVal value As Object)
                ' Write-only here, whereas Excel also reads ColorIndex. Apart from
                ' xlColorIndexNone, only palette positions work: xlColorIndexAutomatic, which
                ' Excel accepts, falls outside the palette.
                moElement.FillColor = If(CInt(value) = XL_COLOR_INDEX_NONE, System.Drawing.Color.Empty, SG.XlsFile.DefaultPalette()(CInt(value) - 1))
            End Set
        End Property

        Private Const XL_COLOR_INDEX_NONE As Integer = -4142

    End Class

    ''' <summary>The border of a box (which xlLineStyleNone takes away) or a line (colour, weight, dash pattern).</summary>
    Public Class ChartBorder

        Private ReadOnly moElement As SG.Charts.IChartElement
        Private ReadOnly moLine As SG.Charts.IChartLine

        Friend Sub New(ByVal element As SG.Charts.IChartElement, ByVal line As SG.Charts.IChartLine)
            moElement = element
            moLine = line
        End Sub

        Public Property Color As Object
            Get
                Return ColorTranslator.ToOle(If(moLine Is Nothing, moElement.BorderColor, moLine.Color))
            End Get
            Set(ByVal value As Object)
                If moLine Is Nothing Then
                    moElement.BorderColor = ColorTranslator.FromOle(CInt(value))
                Else
                    moLine.Color = ColorTranslator.FromOle(CInt(value))
                End If
            End Set
        End Property

        Public Property LineStyle As Object
            Get
                If moLine Is Nothing Then Return If(moElement.BorderColor.IsEmpty, XlLineStyle.xlLineStyleNone, XlLineStyle.xlContinuous)
                Select Case moLine.DashStyle
                    Case DashStyle.Dash : Return XlLineStyle.xlDash
                    Case DashStyle.Dot : Return XlLineStyle.xlDot
                    Case DashStyle.DashDot : Return XlLineStyle.xlDashDot
                    Case DashStyle.DashDotDot : Return XlLineStyle.xlDashDotDot
                End Select
                Return XlLineStyle.xlContinuous
            End Get
            Set(ByVal value As Object)
                If moLine Is Nothing Then
                    ' For a box border, only xlLineStyleNone has an effect. Setting xlContinuous
                    ' afterwards does not bring the border back, as it would in Excel.
                    If CInt(value) = XlLineStyle.xlLineStyleNone Then moElement.BorderColor = System.Drawing.Color.Empty
                    Return
                End If
                Select Case CInt(value)
                    Case XlLineStyle.xlDash : moLine.DashStyle = DashStyle.Dash
                    Case XlLineStyle.xlDot : moLine.DashStyle = DashStyle.Dot
                    Case XlLineStyle.xlDashDot : moLine.DashStyle = DashStyle.DashDot
                    Case XlLineStyle.xlDashDotDot : moLine.DashStyle = DashStyle.DashDotDot
                    Case Else : moLine.DashStyle = DashStyle.Solid
                End Select
            End Set
        End Property

        ''' <summary>A line's weight: hairline, thin, medium or thick (a quarter, three quarters, one and a half or three points).</summary>
        Public Property Weight As Object
            Get
                If moLine Is Nothing OrElse moLine.Weight <= 0.5 Then Return XlBorderWeight.xlHairline
                If moLine.Weight <= 1 Then Return XlBorderWeight.xlThin
                Return If(moLine.Weight <= 2, XlBorderWeight.xlMedium, XlBorderWeight.xlThick)
            End Get
            Set(ByVal value As Object)
                ' Weight is ignored for a box border, and the getter reports xlHairline for one;
                ' Excel gives the chart and plot areas' borders a weight too.
                If moLine Is Nothing Then Return
                Select Case CInt(value)
                    Case XlBorderWeight.xlHairline : moLine.Weight = 0.25
                    Case XlBorderWeight.xlMedium : moLine.Weight = 1.5
                    Case XlBorderWeight.xlThick : moLine.Weight = 3
                    Case Else : moLine.Weight = 0.75
                End Select
            End Set
        End Property

    End Class

#End Region

#Region " Axes and series "

    Public Class Axis

        Private ReadOnly moAxis As SG.Charts.IAxis

        Friend Sub New(ByVal axis As SG.Charts.IAxis)
            moAxis = axis
        End Sub

        Public ReadOnly Property TickLabels As TickLabels
            Get
                Return New TickLabels(moAxis)
            End Get
        End Property

        ''' <summary>xlTickLabelPositionNone hides the axis labels.</summary>
        Public Property TickLabelPosition As Object
            Get
                Return If(moAxis.Visible, XlTickLabelPosition.xlTickLabelPositionNextToAxis, XlTickLabelPosition.xlTickLabelPositionNone)
            End Get
            Set(ByVal value As Object)
                moAxis.Visible = CInt(value) <> XlTickLabelPosition.xlTickLabelPositionNone
            End Set
        End Property

        Public Property HasMajorGridlines As Boolean
            Get
                Return moAxis.HasMajorGridlines
            End Get
            Set(ByVal value As Boolean)
                moAxis.HasMajorGridlines = value
            End Set
        End Property

        Public ReadOnly Property MajorGridlines As Gridlines
            Get
                Return New Gridlines(moAxis.MajorGridlines)
            End Get
        End Property

    End Class

    Public Class TickLabels

        Private ReadOnly moAxis As SG.Charts.IAxis

        Friend Sub New(ByVal axis As SG.Charts.IAxis)
            moAxis = axis
        End Sub

        Public ReadOnly Property Font As ChartFont
            Get
                Return New ChartFont(moAxis.TickLabelFont)
            End Get
        End Property

        ''' <summary>Degrees counter-clockwise (-90 to 90), or xlTickLabelOrientationUpward, Downward or Horizontal.</summary>
        Public Property Orientation As Object
            Get
                Return moAxis.TickLabelOrientation
            End Get
            Set(ByVal value As Object)
                Select Case CInt(value)
                    Case XlTickLabelOrientation.xlTickLabelOrientationUpward : moAxis.TickLabelOrientation = 90
                    Case XlTickLabelOrientation.xlTickLabelOrientationDownward : moAxis.TickLabelOrientation = -90
                    Case XlTickLabelOrientation.xlTickLabelOrientationHorizontal : moAxis.TickLabelOrientation = 0
                    Case Else : moAxis.TickLabelOrientation = Math.Max(-90, Math.Min(90, CInt(value)))
                End Select
            End Set
        End Property

    End Class

    Public Class Gridlines

        Private ReadOnly moLine As SG.Charts.IChartLine

        Friend Sub New(ByVal line As SG.Charts.IChartLine)
            moLine = line
        End Sub

        Public ReadOnly Property Border As ChartBorder
            Get
                Return New ChartBorder(Nothing, moLine)
            End Get
        End Property

    End Class

    Public Class SeriesCollection

        Private ReadOnly moChart As SG.Charts.Chart

        Friend Sub New(ByVal chart As SG.Charts.Chart)
            moChart = chart
        End Sub

        Public ReadOnly Property Count As Integer
            Get
                Dim liSeries, liPoints As Integer
                moChart.CountData(liSeries, liPoints)
                Return liSeries
            End Get
        End Property

        Default Public ReadOnly Property Item(ByVal Index As Object) As Series
            Get
                Return New Series(moChart, CInt(Index) - 1)
            End Get
        End Property

    End Class

    ''' <summary>A series: its fill (Interior) and its line (Border) are its one colour here; a pie draws its points (slices) in colours of their own.</summary>
    Public Class Series

        Private ReadOnly moChart As SG.Charts.Chart
        Private ReadOnly miIndex As Integer

        Friend Sub New(ByVal chart As SG.Charts.Chart, ByVal index As Integer)
            moChart = chart
            miIndex = index
        End Sub

        Public ReadOnly Property Interior As SeriesColor
            Get
                Return New SeriesColor(moChart, miIndex)
            End Get
        End Property

        Public ReadOnly Property Border As SeriesColor
            Get
                Return New SeriesColor(moChart, miIndex)
            End Get
        End Property

        ''' <summary>The series' points, or the one at a position counted from 1.</summary>
        Public Function Points(Optional ByVal Index As Object = Nothing) As Object
            ' Points is not tied to this series: point n reads and writes the chart's colour at n,
            ' the same entry series n uses. In Excel, each series owns its own points.
            Dim loPoints As New Points(moChart)
            If Index Is Nothing Then Return loPoints
            Return loPoints(Index)
        End Function

    End Class

    Public Class Points

        Private ReadOnly moChart As SG.Charts.Chart

        Friend Sub New(ByVal chart As SG.Charts.Chart)
            moChart = chart
        End Sub

        Public ReadOnly Property Count As Integer
            Get
                Dim liSeries, liPoints As Integer
                moChart.CountData(liSeries, liPoints)
                Return liPoints
            End Get
        End Property

        Default Public ReadOnly Property Item(ByVal Index As Object) As Point
            Get
                Return New Point(moChart, CInt(Index) - 1)
            End Get
        End Property

    End Class

    Public Class Point

        Private ReadOnly moChart As SG.Charts.Chart
        Private ReadOnly miIndex As Integer

        Friend Sub New(ByVal chart As SG.Charts.Chart, ByVal index As Integer)
            moChart = chart
            miIndex = index
        End Sub

        Public ReadOnly Property Interior As SeriesColor
            Get
                Return New SeriesColor(moChart, miIndex)
            End Get
        End Property

    End Class

    ''' <summary>The colour a series, or a pie's slice, is drawn in: its own once set, else the palette's.</summary>
    Public Class SeriesColor

        Private ReadOnly moChart As SG.Charts.Chart
        Private ReadOnly miIndex As Integer

        Friend Sub New(ByVal chart As SG.Charts.Chart, ByVal index As Integer)
            moChart = chart
            miIndex = index
        End Sub

        Public Property Color As Object
            Get
                Return ColorTranslator.ToOle(moChart.SeriesColor(miIndex))
            End Get
            Set(ByVal value As Object)
                moChart.SeriesColors(miIndex) = ColorTranslator.FromOle(CInt(value))
            End Set
        End Property

    End Class

#End Region

End Namespace
