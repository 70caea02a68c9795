Imports System.Drawing.Drawing2D
Imports System.IO
Imports System.Runtime.Serialization
Imports System.Xml

Namespace GaltaRio.Lib.DI_LibBAL.UI.Presentations.Map

    ''' <summary>
    ''' A theme: the data of one indicator, unit and subgroup shown on the map as colour or hatch classes,
    ''' symbols, labels, dot density or charts, with its classification into legends.
    ''' </summary>
    <Serializable()> _
    Public Class Theme

#Region " Identity "

        Public Property ID As String = Guid.NewGuid().ToString()
        Public Property Name As String = ""
        Public Property Type As ThemeType = ThemeType.Color
        Public Property Visible As Boolean = True
        Public Property LegendTitle As String = ""
        Public Property LegendIsExpanded As Boolean = True

#End Region

#Region " Data "

        Public Property IndicatorNId As List(Of String) = New List(Of String)
        ''' <summary>-1 for every unit.</summary>
        Public Property UnitNId As Integer = -1
        ''' <summary>"-1" for every subgroup.</summary>
        Public Property SubgroupNId As List(Of String) = New List(Of String)
        Public Property IndicatorName As String() = New String() {}
        Public Property UnitName As String = ""
        Public Property SubgroupName As String() = New String() {}
        Public Property IUSNid As Integer = -1
        Public Property SubgroupSelectAll As Boolean
        ''' <summary>Area ID to the value the theme shows for it.</summary>
        Public Property AreaIndexes As Dictionary(Of String, AreaInfo) = New Dictionary(Of String, AreaInfo)
        ''' <summary>Areas of the data view (at the area level shown) that have no value in this theme: drawn in the missing-value class.</summary>
        Public Property MissingAreaIDs As List(Of String) = New List(Of String)

        ''' <summary>Sets the legend title from the chosen indicator, unit and subgroup; when every subgroup
        ''' is shown, the subgroup text is the whole title.</summary>
        Public Sub SetLegendTitle(ByVal indicator As String, ByVal unit As String, ByVal subgroup As String)
            If SubgroupSelectAll Then
                LegendTitle = subgroup
            Else
                LegendTitle = indicator & ", " & subgroup & " (" & unit & ")"
            End If
        End Sub

#End Region

#Region " Classification "

        Public Property BreakType As BreakType = BreakType.EqualCount
        Public Property BreakCount As Integer = 4
        Public Property Decimals As Integer
        Public Property Minimum As Decimal
        Public Property Maximum As Decimal
        Public Property MissingColor As Color = Color.White
        ''' <summary>Range classes first, then the missing-value class.</summary>
        Public Property Legends As Legends = New Legends
        Public Property MultiLegend As Boolean
        ''' <summary>"" (none), "SRC" (by source), "SGP" (by subgroup) or a metadata field.</summary>
        Public Property MultiLegendCriteria As String = ""
        ''' <summary>Criteria value to its own Legends.</summary>
        Public Property MultiLegendCol As Hashtable = New Hashtable()

        ''' <summary>Grades the colours of the range classes evenly from the first to the last.</summary>
        Public Sub Smooth()
            SmoothLegends(Legends)
            For Each oLegends As Legends In MultiLegendCol.Values
                SmoothLegends(oLegends)
            Next
        End Sub

        Private Shared Sub SmoothLegends(ByVal legends As Legends)
            Dim iLast As Integer = legends.Count - 2
            If iLast < 2 Then Exit Sub
            Dim oFirst As Color = legends(0).Color, oLast As Color = legends(iLast).Color
            For i As Integer = 1 To iLast - 1
                legends(i).Color = Color.FromArgb(Blend(oFirst.A, oLast.A, i, iLast), Blend(oFirst.R, oLast.R, i, iLast), _
                                                  Blend(oFirst.G, oLast.G, i, iLast), Blend(oFirst.B, oLast.B, i, iLast))
            Next
        End Sub

        Private Shared Function Blend(ByVal first As Integer, ByVal last As Integer, ByVal index As Integer, ByVal lastIndex As Integer) As Integer
            Return CInt(first + (last - first) * index / lastIndex)
        End Function

        ''' <summary>Recounts the areas whose value falls in each range class, and those with no value.</summary>
        Public Sub UpdateLegendBreakCount()
            For i As Integer = 0 To Legends.Count - 2
                Legends(i).ShapeCount = 0
                For Each oInfo As AreaInfo In AreaIndexes.Values
                    If oInfo.DataValue >= Legends(i).RangeFrom AndAlso oInfo.DataValue <= Legends(i).RangeTo Then
                        Legends(i).ShapeCount += 1
                    End If
                Next
            Next
            If Legends.Count > 0 Then Legends(Legends.Count - 1).ShapeCount = MissingAreaIDs.Count
        End Sub

        ''' <summary>The range class of a value; the missing-value class when no range holds it.</summary>
        Friend Function GetLegend(ByVal value As Decimal) As Legend
            For i As Integer = 0 To Legends.Count - 2
                If value >= Legends(i).RangeFrom AndAlso value <= Legends(i).RangeTo Then Return Legends(i)
            Next
            Return Legends(Legends.Count - 1)
        End Function

        ''' <summary>Ends range class legendIndex at value and starts the next one just above it, so the
        ''' ranges stay continuous.</summary>
        Public Sub UpdateLegendRanges(ByVal legendIndex As Integer, ByVal value As Decimal)
            Dim dStep As Decimal = CDec(1 / 10 ^ Decimals)
            Legends(legendIndex).RangeTo = value
            If legendIndex + 1 <= Legends.Count - 2 Then
                Dim oNext As Legend = Legends(legendIndex + 1)
                oNext.RangeFrom = value + dStep
                If oNext.RangeTo < oNext.RangeFrom Then oNext.RangeTo = oNext.RangeFrom
                oNext.Title = FormatRange(oNext)
            End If
            Legends(legendIndex).Title = FormatRange(Legends(legendIndex))
            UpdateLegendBreakCount()
        End Sub

        Friend Function FormatRange(ByVal legend As Legend) As String
            Return FormatNumber(legend.RangeFrom, Decimals) & " - " & FormatNumber(legend.RangeTo, Decimals)
        End Function

#End Region

#Region " Borders, legend fonts and labels "

        Public Property BorderColor As Color = Color.Gray
        ''' <summary>A System.Drawing.Drawing2D.DashStyle value.</summary>
        Public Property BorderStyle As Integer = DashStyle.Solid
        Public Property BorderWidth As Single = 1
        Public Property LegendFont As Font = New Font("Arial", 9, FontStyle.Bold)
        Public Property LegendBodyFont As Font = New Font("Arial", 8)
        Public Property LegendColor As Color = Color.Black
        Public Property LegendBodyColor As Color = Color.Black

        Public Property LabelVisible As Boolean
        ''' <summary>The label fields as digits: 0 area ID, 1 area name, 2 data value, 3 unit, 4 subgroup, 5 time period.</summary>
        Public Property LabelField As String = "1"
        Public Property LabelMultirow As Boolean
        Public Property LabelIndented As Boolean
        Public Property LabelFont As Font = New Font("Arial", 8)
        Public Property LabelColor As Color = Color.Black
        Public Property LabelCase As LabelCase = LabelCase.Normal
        Public Property LabelCharacterSpacing As Integer
        Public Property X_Offset As Integer
        Public Property Y_Offset As Integer

        Private moLayerVisibility As New Dictionary(Of String, Boolean)

        ''' <summary>Whether the theme is drawn on that layer; True until set otherwise.</summary>
        Public Property LayerVisibility(ByVal layerId As String) As Boolean
            Get
                Dim bVisible As Boolean = True
                If moLayerVisibility.TryGetValue(layerId, bVisible) Then Return bVisible
                Return True
            End Get
            Set(ByVal value As Boolean)
                moLayerVisibility(layerId) = value
            End Set
        End Property

#End Region

#Region " Dot density "

        Public Property DotSize As Single = 2
        Public Property DotColor As Color = Color.Black
        ''' <summary>Data value one dot stands for.</summary>
        Public Property DotValue As Double = 1
        Public Property DotStyle As MarkerStyle = MarkerStyle.Circle
        Public Property DotFont As Font = New Font("Webdings", 2)
        Public Property DotChar As Char = "n"c

#End Region

#Region " Chart "

        Public Property ChartType As ChartType = ChartType.Column
        Public Property ChartSeriestype As ChartSeriesType = ChartSeriesType.Subgroup
        Public Property ChartSize As Integer = 13
        Public Property ChartWidth As Integer = 8
        Public Property DisplayChartData As Boolean
        ''' <summary>True charts the most recent value only; False charts the checked time periods.</summary>
        Public Property DisplayChartMRD As Boolean = True
        Public Property ShowChartAxis As Boolean = True
        ''' <summary>ARGB colour of each series, as text.</summary>
        Public Property SubgroupFillStyle As String() = New String() {}
        ''' <summary>"1" for each shown subgroup series, "0" for a hidden one.</summary>
        Public Property SubgroupVisible As String() = New String() {}
        Public Property SourceName As String() = New String() {}
        ''' <summary>"1" for each shown source series, "0" for a hidden one.</summary>
        Public Property SourceVisible As String() = New String() {}
        Public Property ChartLeaderVisible As Boolean
        Public Property ChartLeaderColor As Color = Color.Black
        ''' <summary>A System.Drawing.Drawing2D.DashStyle value.</summary>
        Public Property ChartLeaderStyle As Integer
        Public Property ChartLeaderWidth As Integer = 1
        Public Property ChartAxisColor As Color = Color.Black
        Public Property RoundDecimals As Integer
        Public Property PieSize As Single = 20
        Public Property PieAutoSize As Boolean = True
        Public Property PieAutoSizeFactor As Single = 1
        Public Property ColumnsGap As Integer
        Public Property ChartLineThickness As Integer = 1
        ''' <summary>Time period to whether the chart shows it.</summary>
        Public Property ChartTimePeriods As SortedList(Of String, Boolean) = New SortedList(Of String, Boolean)
        ''' <summary>Areas that get no chart.</summary>
        Public Property ExcludeAreaIDs As List(Of String) = New List(Of String)
        ''' <summary>"layerId_areaId" to the map point a chart was moved to.</summary>
        Public Property ModifiedCharts As Dictionary(Of String, PointF) = New Dictionary(Of String, PointF)
        Public Property ChartDataLabelSettings As CustomLabelSetting = New CustomLabelSetting
        Public Property ChartAxisLabelSettings As CustomLabelSetting = New CustomLabelSetting

        ''' <summary>Shows or hides series index, among the subgroup or the source series after ChartSeriestype.</summary>
        Public Sub SetChartSeriesVisibility(ByVal index As Integer, ByVal visible As Boolean)
            Dim sVisible() As String = If(ChartSeriestype = ChartSeriesType.Source, SourceVisible, SubgroupVisible)
            If index >= 0 AndAlso index < sVisible.Length Then sVisible(index) = If(visible, "1", "0")
        End Sub

#End Region

#Region " Copy and palette file "

        Public Function Clone() As Theme
            Return MapUtility.DeepClone(Me)
        End Function

        ''' <summary>Writes the theme as a legend palette file (.plf, .plc or .pld), read back by
        ''' Map.GetTheme, Map.UpdateChartSettings and Map.UpdateDotThemeSettings.</summary>
        Public Sub Save(ByVal fileName As String)
            Using oWriter As XmlWriter = XmlWriter.Create(fileName, New XmlWriterSettings With {.Indent = True})
                MapUtility.CreateSerializer(GetType(Theme)).WriteObject(oWriter, Me)
            End Using
        End Sub

        ''' <summary>A theme read from a legend palette file written by Save.</summary>
        Friend Shared Function LoadPalette(ByVal fileName As String) As Theme
            Using oReader As XmlReader = XmlReader.Create(fileName)
                Return CType(MapUtility.CreateSerializer(GetType(Theme)).ReadObject(oReader), Theme)
            End Using
        End Function

#End Region

    End Class

End Namespace
