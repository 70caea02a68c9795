Imports System.Globalization
Imports GaltaRio.Lib.DI_LibDAL.Queries
Imports GaltaRio.Lib.DI_LibBAL.UI.Presentations.Common

Namespace GaltaRio.Lib.DI_LibBAL.UI.Presentations.Map

    ' Themes: building and classifying them from the data view, legend palettes, chart series.
    Partial Public Class Map

#Region " Building and classification "

        ''' <summary>Builds a theme of the data view's values for an indicator, unit and subgroup ("-1" for
        ''' all), classifies them into legends and inserts it at index (-1: a colour theme on top, any
        ''' other at the end). Throws Exception("3") when the data view has no value for them and
        ''' Exception("5") when the map already has that theme.</summary>
        Public Function CreateTheme(ByVal indicatorNId As String, ByVal unitNId As String, ByVal subgroupValNId As String, ByVal themeType As ThemeType, Optional ByVal index As Integer = -1) As Theme
            Return CreateTheme(indicatorNId, unitNId, subgroupValNId, themeType, ChartType.Column, ChartSeriesType.Subgroup, index)
        End Function

        ''' <summary>As CreateTheme, for a chart theme of the given chart and series type.</summary>
        Public Function CreateTheme(ByVal indicatorNId As String, ByVal unitNId As String, ByVal subgroupValNId As String, ByVal themeType As ThemeType, ByVal chartType As ChartType, ByVal seriesType As ChartSeriesType, ByVal index As Integer) As Theme
            Dim oTheme As New Theme
            oTheme.Type = themeType
            oTheme.ChartType = chartType
            oTheme.IndicatorNId.Add(indicatorNId)
            oTheme.UnitNId = CInt(unitNId)
            oTheme.SubgroupNId.Add(subgroupValNId)
            oTheme.SubgroupSelectAll = (subgroupValNId = "-1")
            Dim oRows As List(Of DataRow) = GetThemeRows(oTheme)
            If oRows.Count = 0 Then Throw New Exception("3")
            For Each oOther As Theme In moThemes
                If oOther.Type = themeType AndAlso oOther.IndicatorNId(0) = indicatorNId AndAlso oOther.UnitNId = oTheme.UnitNId _
                   AndAlso oOther.SubgroupNId(0) = subgroupValNId AndAlso (themeType <> ThemeType.Chart OrElse oOther.ChartType = chartType) Then
                    Throw New Exception("5")
                End If
            Next
            SetThemeNames(oTheme, oRows)
            oTheme.Name = oTheme.IndicatorName(0)
            If moTemplateStyle IsNot Nothing Then
                oTheme.LegendFont = ToFont(moTemplateStyle.LegendTitle.FontTemplate)
                oTheme.LegendColor = moTemplateStyle.LegendTitle.FontTemplate.ForeColor
                oTheme.LegendBodyFont = ToFont(moTemplateStyle.Legends.FontTemplate)
                oTheme.LegendBodyColor = moTemplateStyle.Legends.FontTemplate.ForeColor
            End If
            If index = -1 Then
                If themeType = ThemeType.Color Then
                    For Each oOther As Theme In moThemes
                        If oOther.Type = ThemeType.Color Then oOther.Visible = False
                    Next
                    index = 0
                Else
                    index = moThemes.Count
                End If
            End If
            moThemes.Insert(index, oTheme)
            UpdateRenderingInfo(-1, -1, index)
            SetThemeBreaks(oTheme, GetRenderedValues(oTheme))
            BuildLegends(oTheme, GetRenderedValues(oTheme))
            Select Case themeType
                Case ThemeType.Chart
                    oTheme.ChartSeriestype = seriesType
                    SetChartSeries(oTheme, oRows, "Subgroup_Val")
                    SetSourceSeries(oTheme, oRows)
                    For Each sPeriod As String In GetDistinct(oRows, "TimePeriod")
                        oTheme.ChartTimePeriods(sPeriod) = True
                    Next
                Case ThemeType.DotDensity
                    Dim dMax As Decimal = 0
                    For Each oInfo As AreaInfo In oTheme.AreaIndexes.Values
                        dMax = Math.Max(dMax, oInfo.DataValue)
                    Next
                    oTheme.DotValue = Math.Max(1 / 10 ^ oTheme.Decimals, Math.Round(dMax / 20, oTheme.Decimals))
            End Select
            Return oTheme
        End Function

        ''' <summary>Points a theme at another indicator, unit and subgroup and classifies it again.</summary>
        Public Sub UpdateTheme(ByVal theme As Theme, ByVal indicatorNId As String, ByVal unitNId As String, ByVal subgroupValNId As String)
            theme.IndicatorNId = New List(Of String)(New String() {indicatorNId})
            theme.UnitNId = CInt(unitNId)
            theme.SubgroupNId = New List(Of String)(New String() {subgroupValNId})
            theme.SubgroupSelectAll = (subgroupValNId = "-1")
            Dim oRows As List(Of DataRow) = GetThemeRows(theme)
            If oRows.Count = 0 Then Exit Sub
            SetThemeNames(theme, oRows)
            theme.Name = theme.IndicatorName(0)
            If theme.Type = ThemeType.Chart Then
                SetChartSeries(theme, oRows, "Subgroup_Val")
                SetSourceSeries(theme, oRows)
            End If
            UpdateRenderingInfo(-1, -1, moThemes.IndexOf(theme))
            SetThemeBreaks(theme, GetRenderedValues(theme))
            BuildLegends(theme, GetRenderedValues(theme))
        End Sub

        ''' <summary>Sets each area's value in theme themeIndex for a time period (-1: most recent) and area
        ''' level (-1: all), and the areas of the data view that have no value.</summary>
        Public Sub UpdateRenderingInfo(ByVal timePeriodNId As Integer, ByVal areaLevel As Integer, ByVal themeIndex As Integer)
            Dim oTheme As Theme = moThemes(themeIndex)
            Dim oData As DataTable = GetData()
            Dim bLevels As Boolean = areaLevel <> -1 AndAlso oData.Columns.Contains("Area_Level")
            Dim oAreas As New List(Of String)
            oTheme.AreaIndexes.Clear()
            For Each oRow As DataRow In oData.Rows
                If bLevels AndAlso CInt(oRow("Area_Level")) <> areaLevel Then Continue For
                Dim sAreaId As String = oRow("Area_ID").ToString()
                If Not oAreas.Contains(sAreaId) Then oAreas.Add(sAreaId)
                Dim dValue As Decimal
                If Not IsThemeRow(oTheme, oRow) OrElse Not TryGetValue(oRow, dValue) Then Continue For
                If timePeriodNId <> -1 AndAlso CInt(oRow("TimePeriod_NId")) <> timePeriodNId Then Continue For
                Dim oInfo As AreaInfo = Nothing
                If oTheme.AreaIndexes.TryGetValue(sAreaId, oInfo) AndAlso String.Compare(oInfo.Time, oRow("TimePeriod").ToString()) >= 0 Then Continue For
                oInfo = New AreaInfo
                oInfo.AreaName = oRow("Area_Name").ToString()
                oInfo.Time = oRow("TimePeriod").ToString()
                oInfo.DataValue = dValue
                oTheme.AreaIndexes(sAreaId) = oInfo
            Next
            oTheme.MissingAreaIDs = oAreas.FindAll(Function(sAreaId) Not oTheme.AreaIndexes.ContainsKey(sAreaId))
            oTheme.UpdateLegendBreakCount()
        End Sub

        ''' <summary>Classifies theme themeIndex again over the values of all time periods (showTimePeriods)
        ''' or the most recent ones, at the area level (-1: all); keepBreaks keeps its minimum, maximum
        ''' and decimals, else they are taken from the values.</summary>
        Public Sub UpdateThemeLegend(ByVal showTimePeriods As Boolean, ByVal areaLevel As Integer, ByVal themeIndex As Integer, ByVal keepBreaks As Boolean)
            Dim oTheme As Theme = moThemes(themeIndex)
            Dim oValues As New List(Of Decimal)
            If showTimePeriods Then
                Dim bLevels As Boolean = areaLevel <> -1 AndAlso GetData().Columns.Contains("Area_Level")
                For Each oRow As DataRow In GetThemeRows(oTheme)
                    Dim dValue As Decimal
                    If bLevels AndAlso CInt(oRow("Area_Level")) <> areaLevel Then Continue For
                    If TryGetValue(oRow, dValue) Then oValues.Add(dValue)
                Next
            Else
                Dim oShown As New Dictionary(Of String, AreaInfo)(oTheme.AreaIndexes)
                Dim oMissing As List(Of String) = oTheme.MissingAreaIDs
                UpdateRenderingInfo(-1, areaLevel, themeIndex)
                oValues = GetRenderedValues(oTheme)
                oTheme.AreaIndexes = oShown
                oTheme.MissingAreaIDs = oMissing
            End If
            If Not keepBreaks Then SetThemeBreaks(oTheme, oValues)
            BuildLegends(oTheme, oValues)
        End Sub

        ''' <summary>Builds the legends of theme themeIndex from its break type, count, minimum, maximum and
        ''' decimals, over the values it shows.</summary>
        Public Sub setThemeRange(ByVal themeIndex As Integer)
            BuildLegends(moThemes(themeIndex), GetRenderedValues(moThemes(themeIndex)))
        End Sub

        ''' <summary>Minimum, maximum and decimals of a theme from its values: as many decimals as the
        ''' values are written with (at most 3), the minimum rounded down and the maximum up.</summary>
        Private Shared Sub SetThemeBreaks(ByVal theme As Theme, ByVal values As List(Of Decimal))
            If values.Count = 0 Then Exit Sub
            Dim iDecimals As Integer = 0
            For Each dValue As Decimal In values
                iDecimals = Math.Max(iDecimals, Math.Min(3, (Decimal.GetBits(dValue)(3) >> 16) And &HFF))
            Next
            Dim dFactor As Decimal = CDec(10 ^ iDecimals)
            theme.Decimals = iDecimals
            theme.Minimum = Math.Floor(values.Min() * dFactor) / dFactor
            theme.Maximum = Math.Ceiling(values.Max() * dFactor) / dFactor
        End Sub

        ''' <summary>BreakCount range classes from Minimum to Maximum, then the missing-value class: equal
        ''' counts of the values, or equal sizes (also the start of continuous and discontinuous ranges,
        ''' which are then edited by hand). The classes keep their colours while their number stays, else
        ''' they are graded through the map's four colours.</summary>
        Private Sub BuildLegends(ByVal theme As Theme, ByVal values As List(Of Decimal))
            Dim iCount As Integer = Math.Max(1, theme.BreakCount)
            Dim oOld As Legends = theme.Legends
            Dim bKeep As Boolean = (oOld.Count = iCount + 1)
            Dim dStep As Decimal = CDec(1 / 10 ^ theme.Decimals)
            Dim dMin As Decimal = theme.Minimum, dMax As Decimal = theme.Maximum
            Dim oSorted As List(Of Decimal) = values.FindAll(Function(dValue) dValue >= dMin AndAlso dValue <= dMax)
            oSorted.Sort()
            theme.Legends = New Legends
            For i As Integer = 0 To iCount - 1
                Dim oLegend As Legend = If(bKeep, oOld(i).Clone(), New Legend)
                If Not bKeep Then oLegend.Color = GetClassColor(i, iCount)
                If theme.BreakType = BreakType.EqualCount AndAlso oSorted.Count >= iCount Then
                    oLegend.RangeFrom = If(i = 0, dMin, oSorted(i * oSorted.Count \ iCount))
                    oLegend.RangeTo = If(i = iCount - 1, dMax, oSorted((i + 1) * oSorted.Count \ iCount) - dStep)
                Else
                    Dim dSize As Decimal = (dMax - dMin) / iCount
                    oLegend.RangeFrom = Math.Round(dMin + i * dSize, theme.Decimals)
                    oLegend.RangeTo = If(i = iCount - 1, dMax, Math.Round(dMin + (i + 1) * dSize, theme.Decimals) - dStep)
                End If
                If oLegend.RangeTo < oLegend.RangeFrom Then oLegend.RangeTo = oLegend.RangeFrom
                oLegend.Title = theme.FormatRange(oLegend)
                theme.Legends.Add(oLegend)
            Next
            Dim oMissing As Legend = If(bKeep, oOld(iCount).Clone(), New Legend)
            If Not bKeep Then
                oMissing.Color = theme.MissingColor
                oMissing.Caption = If(msMissingValue = "", "Missing", msMissingValue)
                oMissing.Title = oMissing.Caption
            End If
            theme.Legends.Add(oMissing)
            If Not bKeep Then SetLegendMarks(theme)
            theme.UpdateLegendBreakCount()
        End Sub

        ''' <summary>How the classes of a new symbol, hatch or label theme are drawn: growing symbols, a
        ''' black hatch pattern each, the data value as black label.</summary>
        Private Shared Sub SetLegendMarks(ByVal theme As Theme)
            Dim iHatches() As Integer = {3, 2, 5, 4, 0, 1, 21, 26, 32, 36}
            For i As Integer = 0 To theme.Legends.Count - 1
                Dim oLegend As Legend = theme.Legends(i)
                Select Case theme.Type
                    Case ThemeType.Symbol
                        Dim iSize As Integer = If(i < theme.Legends.Count - 1, 10 + i * 5, 10)
                        oLegend.MarkerType = MarkerStyle.WebdingsFont
                        oLegend.MarkerFont = New Font("Webdings", iSize)
                        oLegend.MarkerSize = iSize
                        oLegend.MarkerChar = "n"c
                    Case ThemeType.Hatch
                        ' Black lines (and black label text below): both are drawn over the colour fill,
                        ' whose class colours they would repeat.
                        oLegend.FillStyle = iHatches(i Mod iHatches.Length)
                        oLegend.Color = Color.Black
                    Case ThemeType.Label
                        oLegend.Color = Color.Black
                        oLegend.MarkerFont = New Font("Arial", 8)
                        oLegend.LabelVisible = True
                        oLegend.LabelField = "2"
                End Select
            Next
        End Sub

        ''' <summary>Colour of class index of count, graded through the map's four colours.</summary>
        Private Function GetClassColor(ByVal index As Integer, ByVal count As Integer) As Color
            Dim oColors() As Color = {moFirstColor, moSecondColor, moThirdColor, moFourthColor}
            If count = 1 Then Return oColors(0)
            Dim dPosition As Double = index * 3.0 / (count - 1)
            Dim iFrom As Integer = Math.Min(2, CInt(Math.Floor(dPosition)))
            Dim dPart As Double = dPosition - iFrom
            Dim oFrom As Color = oColors(iFrom), oTo As Color = oColors(iFrom + 1)
            Return Color.FromArgb(CInt(oFrom.R + (CInt(oTo.R) - oFrom.R) * dPart), CInt(oFrom.G + (CInt(oTo.G) - oFrom.G) * dPart), CInt(oFrom.B + (CInt(oTo.B) - oFrom.B) * dPart))
        End Function

        Private Shared Function GetRenderedValues(ByVal theme As Theme) As List(Of Decimal)
            Dim oValues As New List(Of Decimal)
            For Each oInfo As AreaInfo In theme.AreaIndexes.Values
                oValues.Add(oInfo.DataValue)
            Next
            Return oValues
        End Function

#End Region

#Region " Data view rows "

        <NonSerialized()> Private moData As DataTable

        ''' <summary>The data view's rows for the presentations, read once per data view.</summary>
        Private Function GetData() As DataTable
            If moData Is Nothing Then moData = moDIDataView.GetPresentationData().ToTable()
            Return moData
        End Function

        ''' <summary>The rows of the theme's indicator, unit and subgroup (-1: any unit or subgroup).</summary>
        Private Function GetThemeRows(ByVal theme As Theme) As List(Of DataRow)
            Dim oRows As New List(Of DataRow)
            For Each oRow As DataRow In GetData().Rows
                If IsThemeRow(theme, oRow) Then oRows.Add(oRow)
            Next
            Return oRows
        End Function

        Private Shared Function IsThemeRow(ByVal theme As Theme, ByVal row As DataRow) As Boolean
            Return row("Indicator_NId").ToString() = theme.IndicatorNId(0) _
                AndAlso (theme.UnitNId = -1 OrElse row("Unit_NId").ToString() = theme.UnitNId.ToString()) _
                AndAlso (theme.SubgroupNId(0) = "-1" OrElse row("Subgroup_Val_NId").ToString() = theme.SubgroupNId(0))
        End Function

        ''' <summary>The numeric data value of a row; False for a text value.</summary>
        Private Shared Function TryGetValue(ByVal row As DataRow, ByRef value As Decimal) As Boolean
            Return Decimal.TryParse(Convert.ToString(row("Data_Value"), CultureInfo.InvariantCulture), NumberStyles.Float, CultureInfo.InvariantCulture, value)
        End Function

        Private Shared Function GetDistinct(ByVal rows As List(Of DataRow), ByVal column As String) As List(Of String)
            Dim oValues As New List(Of String)
            For Each oRow As DataRow In rows
                If Not oValues.Contains(oRow(column).ToString()) Then oValues.Add(oRow(column).ToString())
            Next
            oValues.Sort()
            Return oValues
        End Function

        ''' <summary>Indicator, unit and subgroup names of a theme, and its legend title.</summary>
        Private Shared Sub SetThemeNames(ByVal theme As Theme, ByVal rows As List(Of DataRow))
            theme.IndicatorName = New String() {rows(0)("Indicator_Name").ToString()}
            theme.UnitName = rows(0)("Unit_Name").ToString()
            If rows(0).Table.Columns.Contains("IUSNId") AndAlso Not IsDBNull(rows(0)("IUSNId")) Then
                ' One indicator, unit and subgroup: the id of that combination (the change-indicator list keys on it).
                theme.IUSNid = If(GetDistinct(rows, "IUSNId").Count = 1, CInt(rows(0)("IUSNId")), -1)
            End If
            theme.SubgroupName = GetDistinct(rows, "Subgroup_Val").ToArray()
            If theme.SubgroupSelectAll Then
                theme.SetLegendTitle(theme.IndicatorName(0), theme.UnitName, theme.IndicatorName(0) & " - " & theme.UnitName)
            Else
                theme.SetLegendTitle(theme.IndicatorName(0), theme.UnitName, theme.SubgroupName(0))
            End If
        End Sub

        Private Shared Function ToFont(ByVal setting As FontSetting) As Font
            Return New Font(setting.FontName, setting.FontSize, setting.FontStyle)
        End Function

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

        ''' <summary>Makes the series of a chart theme the subgroups of its indicator and unit.</summary>
        Public Sub UpdateChartForMultipleSubgroups(ByVal theme As Theme)
            theme.SubgroupNId = New List(Of String)(New String() {"-1"})
            theme.SubgroupSelectAll = True
            Dim oRows As List(Of DataRow) = GetThemeRows(theme)
            If oRows.Count = 0 Then Exit Sub
            SetChartSeries(theme, oRows, "Subgroup_Val")
            theme.ChartSeriestype = ChartSeriesType.Subgroup
        End Sub

        ''' <summary>Makes the series of a chart theme the sources of one subgroup.</summary>
        Public Sub UpdateChartForMultipleSource(ByVal subgroupValNId As String, ByVal theme As Theme)
            theme.SubgroupNId = New List(Of String)(New String() {subgroupValNId})
            theme.SubgroupSelectAll = False
            Dim oRows As List(Of DataRow) = GetThemeRows(theme)
            If oRows.Count = 0 Then Exit Sub
            theme.SubgroupName = GetDistinct(oRows, "Subgroup_Val").ToArray()
            SetChartSeries(theme, oRows, "IC_Name")
            theme.ChartSeriestype = ChartSeriesType.Source
        End Sub

        ''' <summary>One series per distinct value of the column (Subgroup_Val or IC_Name), all shown, in the
        ''' colours of a fixed palette.</summary>
        Private Shared Sub SetChartSeries(ByVal theme As Theme, ByVal rows As List(Of DataRow), ByVal column As String)
            Dim oPalette() As Color = {Color.SteelBlue, Color.OrangeRed, Color.SeaGreen, Color.Goldenrod, Color.MediumPurple, Color.Sienna, Color.DeepPink, Color.Gray}
            Dim sNames() As String = GetDistinct(rows, column).ToArray()
            Dim sColors(sNames.Length - 1) As String, sVisible(sNames.Length - 1) As String
            For i As Integer = 0 To sNames.Length - 1
                sColors(i) = oPalette(i Mod oPalette.Length).ToArgb().ToString()
                sVisible(i) = "1"
            Next
            If column = "IC_Name" Then
                theme.SourceName = sNames
                theme.SourceVisible = sVisible
            Else
                theme.SubgroupName = sNames
                theme.SubgroupVisible = sVisible
            End If
            theme.SubgroupFillStyle = sColors
        End Sub

        Private Shared Sub SetSourceSeries(ByVal theme As Theme, ByVal rows As List(Of DataRow))
            If Not rows(0).Table.Columns.Contains("IC_Name") Then Exit Sub
            theme.SourceName = GetDistinct(rows, "IC_Name").ToArray()
            theme.SourceVisible = Array.ConvertAll(theme.SourceName, Function(sName) "1")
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
            Return GetData().DefaultView.ToTable(True, "TimePeriod_NId", "TimePeriod").DefaultView
        End Function

        ''' <summary>Area levels (Area_Level, Area_Level_Name): those of the data view's areas, or with
        ''' allLevels every level of the database.</summary>
        Public Function GetAreaLevels(Optional ByVal allLevels As Boolean = False) As DataView
            Dim sSql As String
            If allLevels Then
                sSql = moDIQueries.Area.GetAreaLevel(FilterFieldType.None, String.Empty)
            Else
                Dim oLevels As New List(Of String)
                For Each oRow As DataRow In GetData().DefaultView.ToTable(True, "Area_Level").Rows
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
