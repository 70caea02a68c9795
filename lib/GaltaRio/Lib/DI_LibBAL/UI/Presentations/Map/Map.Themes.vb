Imports GaltaRio.Lib.DI_LibDAL.Queries

Namespace GaltaRio.Lib.DI_LibBAL.UI.Presentations.Map

    ' Themes: building and classifying them from the data view, legend palettes, chart series.
    Partial Public Class Map

#Region " Building and classification "

        ''' <summary>Builds a theme of the data view's values for an indicator, unit and subgroup ("-1" for
        ''' all), classifies them into legends and inserts it at index (-1: at the end).</summary>
        Public Function CreateTheme(ByVal indicatorNId As String, ByVal unitNId As String, ByVal subgroupValNId As String, ByVal themeType As ThemeType, Optional ByVal index As Integer = -1) As Theme
            Throw New NotImplementedException()
        End Function

        ''' <summary>As CreateTheme, for a chart theme of the given chart and series type.</summary>
        Public Function CreateTheme(ByVal indicatorNId As String, ByVal unitNId As String, ByVal subgroupValNId As String, ByVal themeType As ThemeType, ByVal chartType As ChartType, ByVal seriesType As ChartSeriesType, ByVal index As Integer) As Theme
            Throw New NotImplementedException()
        End Function

        ''' <summary>Points a theme at another indicator, unit and subgroup and classifies it again.</summary>
        Public Sub UpdateTheme(ByVal theme As Theme, ByVal indicatorNId As String, ByVal unitNId As String, ByVal subgroupValNId As String)
            Throw New NotImplementedException()
        End Sub

        ''' <summary>Sets each area's value in theme themeIndex for a time period (-1: most recent) and area level (-1: all).</summary>
        Public Sub UpdateRenderingInfo(ByVal timePeriodNId As Integer, ByVal areaLevel As Integer, ByVal themeIndex As Integer)
            Throw New NotImplementedException()
        End Sub

        ''' <summary>Classifies theme themeIndex again over the values of the time periods (or the most
        ''' recent ones) and the area level (-1: all).</summary>
        Public Sub UpdateThemeLegend(ByVal showTimePeriods As Boolean, ByVal areaLevel As Integer, ByVal themeIndex As Integer, ByVal keepBreaks As Boolean)
            Throw New NotImplementedException()
        End Sub

        ''' <summary>Builds the legends of theme themeIndex from its break type, count, minimum, maximum and decimals.</summary>
        Public Sub setThemeRange(ByVal themeIndex As Integer)
            Throw New NotImplementedException()
        End Sub

#End Region

#Region " Legend palettes "

        ''' <summary>Applies a legend palette file (written by Theme.Save) to theme themeIndex: its colours,
        ''' ranges, captions and break settings, as chosen; returns the theme.</summary>
        Public Function GetTheme(ByVal paletteFile As String, ByVal themeIndex As Integer, ByVal applyColor As Boolean, ByVal applyRange As Boolean, ByVal applyLabel As Boolean, ByVal applyBreaks As Boolean) As Theme
            Dim oTheme As Theme = moThemes(themeIndex)
            Dim oPalette As Theme = Theme.LoadPalette(paletteFile)
            If applyBreaks Then
                oTheme.BreakType = oPalette.BreakType
                oTheme.BreakCount = oPalette.BreakCount
                oTheme.Decimals = oPalette.Decimals
                oTheme.Minimum = oPalette.Minimum
                oTheme.Maximum = oPalette.Maximum
            End If
            If applyRange OrElse applyBreaks Then
                Dim oLegends As New Legends
                For i As Integer = 0 To oPalette.Legends.Count - 1
                    oLegends.Add(If(i < oTheme.Legends.Count, oTheme.Legends(i), oPalette.Legends(i)).Clone())
                    oLegends(i).RangeFrom = oPalette.Legends(i).RangeFrom
                    oLegends(i).RangeTo = oPalette.Legends(i).RangeTo
                    oLegends(i).Title = oPalette.Legends(i).Title
                Next
                oTheme.Legends = oLegends
            End If
            For i As Integer = 0 To Math.Min(oTheme.Legends.Count, oPalette.Legends.Count) - 1
                If applyColor Then
                    oTheme.Legends(i).Color = oPalette.Legends(i).Color
                    oTheme.Legends(i).FillStyle = oPalette.Legends(i).FillStyle
                    oTheme.Legends(i).MarkerType = oPalette.Legends(i).MarkerType
                    oTheme.Legends(i).MarkerSize = oPalette.Legends(i).MarkerSize
                    oTheme.Legends(i).MarkerFont = oPalette.Legends(i).MarkerFont
                    oTheme.Legends(i).MarkerChar = oPalette.Legends(i).MarkerChar
                    oTheme.Legends(i).SymbolImage = oPalette.Legends(i).SymbolImage
                End If
                If applyLabel Then oTheme.Legends(i).Caption = oPalette.Legends(i).Caption
            Next
            oTheme.UpdateLegendBreakCount()
            Return oTheme
        End Function

        ''' <summary>Gives a chart theme the chart settings of a chart palette file (.plc).</summary>
        Public Sub UpdateChartSettings(ByVal theme As Theme, ByVal paletteFile As String)
            Dim oPalette As Theme = Theme.LoadPalette(paletteFile)
            With theme
                .ChartType = oPalette.ChartType
                .ChartSize = oPalette.ChartSize
                .ChartWidth = oPalette.ChartWidth
                .DisplayChartData = oPalette.DisplayChartData
                .ShowChartAxis = oPalette.ShowChartAxis
                .ChartLeaderVisible = oPalette.ChartLeaderVisible
                .ChartLeaderColor = oPalette.ChartLeaderColor
                .ChartLeaderStyle = oPalette.ChartLeaderStyle
                .ChartLeaderWidth = oPalette.ChartLeaderWidth
                .ChartAxisColor = oPalette.ChartAxisColor
                .RoundDecimals = oPalette.RoundDecimals
                .PieSize = oPalette.PieSize
                .PieAutoSize = oPalette.PieAutoSize
                .PieAutoSizeFactor = oPalette.PieAutoSizeFactor
                .ColumnsGap = oPalette.ColumnsGap
                .ChartLineThickness = oPalette.ChartLineThickness
                .ChartDataLabelSettings = oPalette.ChartDataLabelSettings
                .ChartAxisLabelSettings = oPalette.ChartAxisLabelSettings
                Dim sColors() As String = CType(.SubgroupFillStyle.Clone(), String())
                For i As Integer = 0 To Math.Min(sColors.Length, oPalette.SubgroupFillStyle.Length) - 1
                    sColors(i) = oPalette.SubgroupFillStyle(i)
                Next
                .SubgroupFillStyle = sColors
            End With
        End Sub

        ''' <summary>Gives a dot-density theme the dot settings of a dot palette file (.pld).</summary>
        Public Sub UpdateDotThemeSettings(ByVal theme As Theme, ByVal paletteFile As String)
            Dim oPalette As Theme = Theme.LoadPalette(paletteFile)
            With theme
                .DotSize = oPalette.DotSize
                .DotColor = oPalette.DotColor
                .DotValue = oPalette.DotValue
                .DotStyle = oPalette.DotStyle
                .DotFont = oPalette.DotFont
                .DotChar = oPalette.DotChar
            End With
        End Sub

#End Region

#Region " Chart series "

        ''' <summary>The subgroups (Subgroup_Val, Subgroup_Val_NId) the data view has for an indicator and unit.</summary>
        Public Function GetSubgroupsNIDsBy_IndicatorUnit(ByVal indicatorNId As String, ByVal unitNId As String) As DataTable
            Dim oView As New DataView(moDIDataView.MainDataTable)
            oView.RowFilter = "Indicator_NId = " & CInt(indicatorNId) & " AND Unit_NId = " & CInt(unitNId)
            Return oView.ToTable(True, "Subgroup_Val", "Subgroup_Val_NId")
        End Function

        ''' <summary>The subgroup whose sources a chart theme shows.</summary>
        Public Function GetSubgroupNameUsedInChartTheme(ByVal theme As Theme) As String
            If theme.SubgroupName.Length = 0 Then Return String.Empty
            Return theme.SubgroupName(0)
        End Function

        ''' <summary>Makes the series of a chart theme its subgroups.</summary>
        Public Sub UpdateChartForMultipleSubgroups(ByVal theme As Theme)
            Throw New NotImplementedException()
        End Sub

        ''' <summary>Makes the series of a chart theme the sources of one subgroup.</summary>
        Public Sub UpdateChartForMultipleSource(ByVal subgroupValNId As String, ByVal theme As Theme)
            Throw New NotImplementedException()
        End Sub

#End Region

#Region " Data view lists "

        ''' <summary>The indicator, unit and subgroup combinations of the data view: Indicator_NId,
        ''' Indicator_Name, Unit_NId, Unit_Name, Subgroup_Val_NId, Subgroup_Val.</summary>
        Public Function GetIUSDataView() As DataView
            Return moDIDataView.MainDataTable.DefaultView.ToTable(True, "Indicator_NId", "Indicator_Name", "Unit_NId", "Unit_Name", "Subgroup_Val_NId", "Subgroup_Val").DefaultView
        End Function

        ''' <summary>The time periods (TimePeriod_NId, TimePeriod) of the data view.</summary>
        Public Function GetTimePeriodsForThemes() As DataView
            Return moDIDataView.GetPresentationData().ToTable(True, "TimePeriod_NId", "TimePeriod").DefaultView
        End Function

        ''' <summary>Area levels (Area_Level, Area_Level_Name): those of the data view's areas, or with
        ''' allLevels every level of the database.</summary>
        Public Function GetAreaLevels(Optional ByVal allLevels As Boolean = False) As DataView
            Dim sSql As String
            If allLevels Then
                sSql = moDIQueries.Area.GetAreaLevel(FilterFieldType.None, String.Empty)
            Else
                Dim oLevels As New List(Of String)
                For Each oRow As DataRow In moDIDataView.GetPresentationData().ToTable(True, "Area_Level").Rows
                    oLevels.Add(oRow("Area_Level").ToString())
                Next
                If oLevels.Count = 0 Then Return Nothing
                sSql = moDIQueries.Area.GetAreaLevel(FilterFieldType.NId, String.Join(",", oLevels.ToArray()))
            End If
            Return moDIConnection.ExecuteDataTable(sSql).DefaultView
        End Function

#End Region

    End Class

End Namespace
