' Stand-in for SpreadsheetGear (the in-memory workbook engine): charts over a range of a
' worksheet, drawn with System.Drawing (columns, bars, lines, pie, radar) with a legend.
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

    Public Interface IChart
        Property ChartType As ChartType
        Sub SetSourceData(ByVal source As IRange, ByVal rowCol As RowCol)
    End Interface

    Friend Class Chart
        Implements IChart

        Private ReadOnly moSheet As Worksheet
        Private meChartType As ChartType = ChartType.ColumnClustered
        Private moSourceSheet As Worksheet
        Private moSource As Rectangle
        Private mePlotBy As RowCol = RowCol.Columns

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

#Region " Keeping the chart in a file "

        ''' <summary>The chart's settings as one line of text, for the .xls writer.</summary>
        Friend Function Serialize() As String
            Dim loElement As New XElement("chart",
                New XAttribute("type", meChartType.ToString()),
                New XAttribute("plotBy", mePlotBy.ToString()))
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
            If loElement.@sourceSheet IsNot Nothing Then
                Dim loSheet As IWorksheet = moSheet.Book.Worksheets(loElement.@sourceSheet)
                If loSheet IsNot Nothing Then SetSourceData(loSheet.Cells(loElement.@source), mePlotBy)
            End If
        End Sub

#End Region

#Region " Drawing "

        Private Class SeriesData
            Public Name As String
            Public Values As Double()
        End Class

        ''' <summary>
        ''' Reads the source range: a first row or column holding text (or an empty top left
        ''' cell) gives the category labels and the series names.
        ''' </summary>
        Private Sub ReadData(ByRef categories As List(Of String), ByRef series As List(Of SeriesData))
            categories = New List(Of String)()
            series = New List(Of SeriesData)()
            If moSourceSheet Is Nothing Then Return
            Dim liRows As Integer = moSource.Height, liColumns As Integer = moSource.Width
            Dim lfGet = Function(r As Integer, c As Integer) As Object
                            Dim loCell As Cell = If(mePlotBy = RowCol.Columns, moSourceSheet.GetCell(moSource.Top + r, moSource.Left + c), moSourceSheet.GetCell(moSource.Top + c, moSource.Left + r))
                            Return If(loCell Is Nothing, Nothing, loCell.Value)
                        End Function
            ' In the orientation where series are columns: r runs along categories, c along series.
            Dim liCategories As Integer = If(mePlotBy = RowCol.Columns, liRows, liColumns)
            Dim liSeries As Integer = If(mePlotBy = RowCol.Columns, liColumns, liRows)
            Dim lbHeaderRow As Boolean = lfGet(0, 0) Is Nothing
            Dim lbHeaderColumn As Boolean = lfGet(0, 0) Is Nothing
            For c As Integer = 0 To liSeries - 1
                If TypeOf lfGet(0, c) Is String Then lbHeaderRow = True
            Next
            For r As Integer = If(lbHeaderRow, 1, 0) To liCategories - 1
                If TypeOf lfGet(r, 0) Is String Then lbHeaderColumn = True
            Next
            Dim liFirstRow As Integer = If(lbHeaderRow, 1, 0), liFirstColumn As Integer = If(lbHeaderColumn, 1, 0)
            For r As Integer = liFirstRow To liCategories - 1
                categories.Add(If(lbHeaderColumn, Range.FormatValue(lfGet(r, 0), "General"), (r - liFirstRow + 1).ToString(CultureInfo.CurrentCulture)))
            Next
            For c As Integer = liFirstColumn To liSeries - 1
                Dim loSeries As New SeriesData()
                loSeries.Name = If(lbHeaderRow, Range.FormatValue(lfGet(0, c), "General"), "Series" & (c - liFirstColumn + 1))
                loSeries.Values = New Double(categories.Count - 1) {}
                For r As Integer = liFirstRow To liCategories - 1
                    Dim loValue As Object = lfGet(r, c)
                    If TypeOf loValue Is Double Then loSeries.Values(r - liFirstRow) = CDbl(loValue)
                Next
                series.Add(loSeries)
            Next
        End Sub

        Private Function SeriesColor(ByVal index As Integer) As Color
            ' The workbook palette's chart fill entries, 24 to 31.
            Return moSheet.Book.Colors(24 + index Mod 8)
        End Function

        ''' <summary>Draws the chart into a rectangle, on a Graphics whose world unit is the point.</summary>
        Friend Sub Draw(ByVal g As Graphics, ByVal bounds As RectangleF)
            Dim loCategories As List(Of String) = Nothing
            Dim loSeries As List(Of SeriesData) = Nothing
            ReadData(loCategories, loSeries)
            g.FillRectangle(Brushes.White, bounds)
            g.DrawRectangle(Pens.Black, bounds.X, bounds.Y, bounds.Width, bounds.Height)
            If loSeries.Count = 0 OrElse loCategories.Count = 0 Then Return

            Dim lsOldSmoothing As SmoothingMode = g.SmoothingMode
            g.SmoothingMode = SmoothingMode.AntiAlias
            Using loFont As New Font("Arial", 8, GraphicsUnit.World)
                ' Legend on the right: series names, or the categories of a pie.
                Dim loNames As List(Of String) = If(meChartType = ChartType.Pie, loCategories, loSeries.ConvertAll(Function(s) s.Name))
                Dim lfLegendWidth As Single = 0
                For Each lsName As String In loNames
                    lfLegendWidth = Math.Max(lfLegendWidth, g.MeasureString(lsName, loFont).Width)
                Next
                lfLegendWidth = Math.Min(lfLegendWidth + 20, bounds.Width / 3)
                Dim lfLine As Single = loFont.GetHeight(g)
                Dim lfLegendTop As Single = bounds.Y + (bounds.Height - loNames.Count * lfLine) / 2
                For i As Integer = 0 To loNames.Count - 1
                    Dim lfY As Single = lfLegendTop + i * lfLine
                    Using loBrush As New SolidBrush(SeriesColor(i))
                        g.FillRectangle(loBrush, bounds.Right - lfLegendWidth, lfY + 2, 7, 7)
                    End Using
                    g.DrawString(loNames(i), loFont, Brushes.Black, New RectangleF(bounds.Right - lfLegendWidth + 10, lfY, lfLegendWidth - 12, lfLine))
                Next

                Dim loPlot As New RectangleF(bounds.X + 8, bounds.Y + 8, bounds.Width - lfLegendWidth - 16, bounds.Height - 16)
                Select Case meChartType
                    Case ChartType.Pie
                        DrawPie(g, loPlot, loSeries(0).Values)
                    Case ChartType.Radar
                        DrawRadar(g, loPlot, loFont, loCategories, loSeries)
                    Case Else
                        DrawAxisChart(g, loPlot, loFont, loCategories, loSeries)
                End Select
            End Using
            g.SmoothingMode = lsOldSmoothing
        End Sub

        Private Sub DrawPie(ByVal g As Graphics, ByVal plot As RectangleF, ByVal values As Double())
            Dim ldTotal As Double = 0
            For Each ldValue As Double In values
                ldTotal += Math.Abs(ldValue)
            Next
            If ldTotal = 0 Then Return
            Dim lfSize As Single = Math.Min(plot.Width, plot.Height)
            Dim loCircle As New RectangleF(plot.X + (plot.Width - lfSize) / 2, plot.Y + (plot.Height - lfSize) / 2, lfSize, lfSize)
            Dim lfAngle As Single = -90
            For i As Integer = 0 To values.Length - 1
                Dim lfSweep As Single = CSng(Math.Abs(values(i)) / ldTotal * 360)
                Using loBrush As New SolidBrush(SeriesColor(i))
                    g.FillPie(loBrush, loCircle.X, loCircle.Y, loCircle.Width, loCircle.Height, lfAngle, lfSweep)
                End Using
                g.DrawPie(Pens.White, loCircle.X, loCircle.Y, loCircle.Width, loCircle.Height, lfAngle, lfSweep)
                lfAngle += lfSweep
            Next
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

        Private Sub DrawAxisChart(ByVal g As Graphics, ByVal plot As RectangleF, ByVal font As Font, ByVal categories As List(Of String), ByVal series As List(Of SeriesData))
            Dim ldMin, ldMax, ldStep As Double
            ValueScale(series, ldMin, ldMax, ldStep)
            Dim lbHorizontal As Boolean = (meChartType = ChartType.BarClustered)
            Dim lfLine As Single = font.GetHeight(g)

            ' Room for the value labels and the category labels.
            Dim lfValueLabel As Single = 0
            For ldTick As Double = ldMin To ldMax + ldStep / 2 Step ldStep
                lfValueLabel = Math.Max(lfValueLabel, g.MeasureString(ldTick.ToString("G", CultureInfo.CurrentCulture), font).Width)
            Next
            Dim lfCategoryLabel As Single = lfLine
            If lbHorizontal Then
                lfCategoryLabel = 0
                For Each lsCategory As String In categories
                    lfCategoryLabel = Math.Max(lfCategoryLabel, g.MeasureString(lsCategory, font).Width)
                Next
                lfCategoryLabel = Math.Min(lfCategoryLabel, plot.Width / 3)
            End If
            Dim loArea As RectangleF
            If lbHorizontal Then
                loArea = RectangleF.FromLTRB(plot.Left + lfCategoryLabel + 4, plot.Top, plot.Right, plot.Bottom - lfLine - 2)
            Else
                loArea = RectangleF.FromLTRB(plot.Left + lfValueLabel + 4, plot.Top, plot.Right, plot.Bottom - lfCategoryLabel - 2)
            End If
            If loArea.Width <= 0 OrElse loArea.Height <= 0 Then Return

            ' Position of a value along the value axis, in points.
            Dim lfValue = Function(v As Double) As Single
                              Dim ldShare As Double = (v - ldMin) / (ldMax - ldMin)
                              Return CSng(If(lbHorizontal, loArea.Left + ldShare * loArea.Width, loArea.Bottom - ldShare * loArea.Height))
                          End Function

            ' Gridlines and value labels.
            For ldTick As Double = ldMin To ldMax + ldStep / 2 Step ldStep
                Dim lfAt As Single = lfValue(ldTick)
                Dim lsTick As String = ldTick.ToString("G", CultureInfo.CurrentCulture)
                If lbHorizontal Then
                    g.DrawLine(Pens.LightGray, lfAt, loArea.Top, lfAt, loArea.Bottom)
                    g.DrawString(lsTick, font, Brushes.Black, lfAt - g.MeasureString(lsTick, font).Width / 2, loArea.Bottom + 2)
                Else
                    g.DrawLine(Pens.LightGray, loArea.Left, lfAt, loArea.Right, lfAt)
                    g.DrawString(lsTick, font, Brushes.Black, loArea.Left - g.MeasureString(lsTick, font).Width - 2, lfAt - lfLine / 2)
                End If
            Next
            g.DrawRectangle(Pens.Gray, loArea.X, loArea.Y, loArea.Width, loArea.Height)

            Dim lfSlot As Single = If(lbHorizontal, loArea.Height, loArea.Width) / categories.Count
            Dim lfZero As Single = lfValue(Math.Max(ldMin, Math.Min(0, ldMax)))
            For i As Integer = 0 To categories.Count - 1
                Dim lfSlotStart As Single = If(lbHorizontal, loArea.Top, loArea.Left) + i * lfSlot
                Using loFormat As New StringFormat() With {.Alignment = StringAlignment.Center, .Trimming = StringTrimming.EllipsisCharacter}
                    If lbHorizontal Then
                        loFormat.Alignment = StringAlignment.Far
                        loFormat.LineAlignment = StringAlignment.Center
                        g.DrawString(categories(i), font, Brushes.Black, New RectangleF(plot.Left, lfSlotStart, lfCategoryLabel, lfSlot), loFormat)
                    Else
                        g.DrawString(categories(i), font, Brushes.Black, New RectangleF(lfSlotStart, loArea.Bottom + 2, lfSlot, lfLine), loFormat)
                    End If
                End Using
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
                Next
            Next
            If meChartType = ChartType.Line Then
                For s As Integer = 0 To series.Count - 1
                    Dim loPoints(categories.Count - 1) As PointF
                    For i As Integer = 0 To categories.Count - 1
                        loPoints(i) = New PointF(loArea.Left + (i + 0.5F) * lfSlot, lfValue(series(s).Values(i)))
                    Next
                    Using loPen As New Pen(SeriesColor(s), 2), loBrush As New SolidBrush(SeriesColor(s))
                        If loPoints.Length > 1 Then g.DrawLines(loPen, loPoints)
                        For Each loPoint As PointF In loPoints
                            g.FillRectangle(loBrush, loPoint.X - 2.5F, loPoint.Y - 2.5F, 5, 5)
                        Next
                    End Using
                Next
            End If
        End Sub

        Private Sub DrawRadar(ByVal g As Graphics, ByVal plot As RectangleF, ByVal font As Font, ByVal categories As List(Of String), ByVal series As List(Of SeriesData))
            Dim ldMin, ldMax, ldStep As Double
            ValueScale(series, ldMin, ldMax, ldStep)
            Dim lfLine As Single = font.GetHeight(g)
            Dim lfRadius As Single = Math.Min(plot.Width, plot.Height) / 2 - lfLine - 2
            If lfRadius <= 0 Then Return
            Dim loCentre As New PointF(plot.X + plot.Width / 2, plot.Y + plot.Height / 2)
            Dim lfPoint = Function(i As Integer, v As Double) As PointF
                              Dim ldAngle As Double = -Math.PI / 2 + 2 * Math.PI * i / categories.Count
                              Dim ldShare As Double = (v - ldMin) / (ldMax - ldMin)
                              Return New PointF(CSng(loCentre.X + Math.Cos(ldAngle) * lfRadius * ldShare), CSng(loCentre.Y + Math.Sin(ldAngle) * lfRadius * ldShare))
                          End Function
            For ldTick As Double = ldMin + ldStep To ldMax + ldStep / 2 Step ldStep
                Dim loRing(categories.Count - 1) As PointF
                For i As Integer = 0 To categories.Count - 1
                    loRing(i) = lfPoint(i, ldTick)
                Next
                If loRing.Length > 2 Then g.DrawPolygon(Pens.LightGray, loRing)
            Next
            For i As Integer = 0 To categories.Count - 1
                Dim loEnd As PointF = lfPoint(i, ldMax)
                g.DrawLine(Pens.Gray, loCentre, loEnd)
                Dim loSize As SizeF = g.MeasureString(categories(i), font)
                g.DrawString(categories(i), font, Brushes.Black, loEnd.X + (loEnd.X - loCentre.X) / lfRadius * loSize.Width / 2 - loSize.Width / 2, loEnd.Y + (loEnd.Y - loCentre.Y) / lfRadius * lfLine / 2 - lfLine / 2)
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
        End Sub

#End Region

    End Class

End Namespace
