Imports System.Drawing.Drawing2D
Imports System.Globalization
Imports GaltaRio.Lib.DI_LibBAL.UI.Presentations.Common

Namespace GaltaRio.Lib.DI_LibBAL.UI.Presentations.Map

    ' Drawing: layers with the colour or hatch theme, dot density, symbol, label and chart themes, custom
    ' feature layers, labels, north symbol, scale bar, title and legends.
    Partial Public Class Map

        ''' <summary>
        ''' Orange at alpha 110. It is laid over a polygon's own fill, so the fill stays visible
        ''' beneath it. It is also the marker colour of selected point shapes.
        ''' </summary>
        Private Shared ReadOnly moSelectionColor As Color = Color.FromArgb(110, 255, 128, 64)

        ''' <summary>What one drawing sees: the transform, the theme that fills polygons and, per area, the
        ''' topmost drawn shape that is not covered by a filled shape of a layer above it.</summary>
        Private Class DrawContext
            ''' <summary>
            ''' Map-to-pixel transform built once per drawing. Every position goes through ToPixels
            ''' with it, so all passes of one drawing agree on where an area is.
            ''' </summary>
            Public Matrix As Matrix
            ''' <summary>
            ''' First visible theme of kind Color, which shares value 0 with BaseTheme, Simple and
            ''' the other aliases. Only this theme fills polygons, in DrawLayer. When it is Nothing,
            ''' every layer keeps its own fill.
            ''' </summary>
            Public FillTheme As Theme
            ''' <summary>
            ''' Theme used by DrawLabels, both for the "labels only where data exists" filter and
            ''' for the values put into built labels.
            ''' </summary>
            Public ActiveTheme As Theme
            ''' <summary>
            ''' Layer index and shape of each polygon that got a fill, in drawing order. IsCovered
            ''' reads it, so it must be complete before SetShownShapes runs. Buffers and unfilled
            ''' polygons are never added.
            ''' </summary>
            Public Filled As New List(Of KeyValuePair(Of Integer, Shape))
            ''' <summary>
            ''' Area ID to the layer and shape that is seen for that area, filled by SetShownShapes.
            ''' Every theme, custom-feature and label pass loops over these values only, so each
            ''' area gets at most one mark per pass.
            ''' </summary>
            Public Shown As New Dictionary(Of String, KeyValuePair(Of Layer, Shape))
        End Class

#Region " Map "

        ''' <summary>Draws layers, themes, custom features, labels, the selection and the north symbol,
        ''' scale and title as set, at Width x Height for the current extent. fileName is not used: the
        ''' drawing goes to g.</summary>
        Public Sub DrawMap(ByVal fileName As String, ByVal g As Graphics)
            ' Set on g before anything is drawn, so every later shape and string, including charts
            ' and decorations, is antialiased.
            g.SmoothingMode = SmoothingMode.AntiAlias
            g.TextRenderingHint = Drawing.Text.TextRenderingHint.AntiAlias
            Dim oContext As New DrawContext
            oContext.Matrix = GetMatrix()
            oContext.ActiveTheme = moThemes.GetActiveTheme()
            ' Find returns the first match in theme order. With two visible colour themes, only
            ' the earlier one fills polygons.
            oContext.FillTheme = moThemes.Find(Function(oTheme) oTheme.Visible AndAlso oTheme.Type = ThemeType.Color)
            ' Layers are painted from index 0 up, so a later layer covers an earlier one. Hidden
            ' layers, and disputed-boundary layers while mbShowDIBLayers is off, add nothing to
            ' the context.
            For iLayer As Integer = 0 To moLayers.Count - 1
                If IsLayerShown(moLayers(iLayer)) Then DrawLayer(g, oContext, iLayer)
            Next
            ' Has to follow the layer loop: IsCovered needs every filled polygon of every higher
            ' layer in context.Filled before shapes can be chosen.
            SetShownShapes(oContext)
            ' Themes are drawn in list order, so a later theme's marks land on an earlier one's.
            ' Colour themes have no case here because DrawLayer already used them as fills.
            For Each oTheme As Theme In moThemes
                If Not oTheme.Visible Then Continue For
                Select Case oTheme.Type
                    Case ThemeType.Hatch : DrawHatches(g, oContext, oTheme)
                    Case ThemeType.DotDensity : DrawDots(g, oContext, oTheme)
                    ' Symbol and Label share one routine, which branches on theme.Type to draw
                    ' either the class marker or the class label.
                    Case ThemeType.Symbol, ThemeType.Label : DrawThemeMarks(g, oContext, oTheme)
                    Case ThemeType.Chart : DrawCharts(g, oContext, oTheme)
                End Select
            Next
            ' Custom features and then labels come after all themes, so labels sit above features,
            ' charts and symbols.
            DrawCustomFeatures(g, oContext)
            DrawLabels(g, oContext)
            ' Decorations are drawn last and in pixel coordinates, so they stay in place whatever
            ' the extent is.
            If mbNorthSymbol Then DrawNorthSymbol(g)
            If mbScale Then DrawScaleBar(g)
            If mbDisplayMapTitle Then DrawTitle(g, New RectangleF(0, 5, miWidth, miHeight))
        End Sub

        Private Function IsLayerShown(ByVal layer As Layer) As Boolean
            ' The single rule used by DrawMap and SetShownShapes, so a layer that is not drawn can
            ' never own an area's marks.
            Return layer.Visible AndAlso (Not layer.IsDIB OrElse mbShowDIBLayers)
        End Function

        Private Shared Function ToPixels(ByVal points() As PointF, ByVal matrix As Matrix) As PointF()
            ' TransformPoints rewrites the array in place. Without the copy, the shape's stored
            ' map coordinates would turn into pixels and be transformed again on the next draw.
            Dim oPixels() As PointF = CType(points.Clone(), PointF())
            matrix.TransformPoints(oPixels)
            Return oPixels
        End Function

        Private Shared Function ToPixel(ByVal point As PointF, ByVal matrix As Matrix) As PointF
            ' Wraps one point in an array so single points use the same transform path as rings.
            Return ToPixels(New PointF() {point}, matrix)(0)
        End Function

        Private Sub DrawLayer(ByVal g As Graphics, ByVal context As DrawContext, ByVal layerIndex As Integer)
            Dim oLayer As Layer = moLayers(layerIndex)
            ' A buffer layer keeps its own fill and border: no theme colours it.
            Dim oTheme As Theme = If(oLayer.LayerType <> ShapeType.PolygonBuffer AndAlso context.FillTheme IsNot Nothing AndAlso context.FillTheme.LayerVisibility(oLayer.ID), context.FillTheme, Nothing)
            ' The cases below are 5 for polygons and 3 for polylines, the shapefile codes also
            ' used in ShapeType; every other kind is drawn as point markers.
            Dim iKind As Integer = GetGeometryKind(oLayer.LayerType)
            ' When a theme fills the layer, its border colour, width and dash style replace the
            ' layer's own for every shape of the layer.
            Using oPen As New Pen(If(oTheme Is Nothing, oLayer.BorderColor, oTheme.BorderColor), If(oTheme Is Nothing, oLayer.BorderSize, oTheme.BorderWidth))
                oPen.DashStyle = If(oTheme Is Nothing, oLayer.BorderStyle, CType(oTheme.BorderStyle, DashStyle))
                For Each oShape As Shape In oLayer.Records.Values
                    ' SelectedArea is a list, so this is a linear search for each shape drawn.
                    Dim bSelected As Boolean = oLayer.SelectedArea.Contains(oShape.AreaId)
                    Select Case iKind
                        Case 5
                            ' Winding fills overlapping buffer circles as one region. Alternate
                            ' leaves nested rings empty, which is how the inner rings of a polygon
                            ' become holes.
                            Using oPath As New GraphicsPath(If(oLayer.LayerType = ShapeType.PolygonBuffer, FillMode.Winding, FillMode.Alternate))
                                For Each oRing As PointF() In oShape.Parts
                                    ' A ring of fewer than three points encloses nothing and is
                                    ' left out of the path.
                                    If oRing.Length > 2 Then oPath.AddPolygon(ToPixels(oRing, context.Matrix))
                                Next
                                ' Nothing comes back for a transparent layer or for an area the
                                ' theme does not cover. Such a shape gets no fill and is not
                                ' recorded, so it cannot hide areas of layers below it.
                                Using oBrush As Brush = GetFillBrush(oLayer, oTheme, oShape.AreaId)
                                    If oBrush IsNot Nothing Then
                                        g.FillPath(oBrush, oPath)
                                        ' Only filled, non-buffer polygons are recorded. Buffers
                                        ' lie over areas without taking their marks.
                                        If oLayer.LayerType <> ShapeType.PolygonBuffer Then context.Filled.Add(New KeyValuePair(Of Integer, Shape)(layerIndex, oShape))
                                    End If
                                End Using
                                ' The selection tint goes after the fill and before the border, so
                                ' the outline stays crisp over it.
                                If bSelected Then
                                    Using oBrush As New SolidBrush(moSelectionColor)
                                        g.FillPath(oBrush, oPath)
                                    End Using
                                End If
                                ' A width of 0 means no outline.
                                If oPen.Width > 0 Then g.DrawPath(oPen, oPath)
                            End Using
                        Case 3
                            For Each oPart As PointF() In oShape.Parts
                                ' DrawLines needs at least two points. Selected lines use the
                                ' shared 1-pixel OrangeRed pen instead of the layer pen.
                                If oPart.Length > 1 Then g.DrawLines(If(bSelected, Pens.OrangeRed, oPen), ToPixels(oPart, context.Matrix))
                            Next
                        Case Else
                            For Each oPart As PointF() In oShape.Parts
                                ' Each part's first point is the marker position, in the layer's
                                ' fill colour, or the selection colour when selected.
                                DrawMarker(g, ToPixel(oPart(0), context.Matrix), oLayer.MarkerStyle, oLayer.MarkerSize, If(bSelected, moSelectionColor, oLayer.FillColor), oLayer.MarkerFont, oLayer.MarkerChar)
                            Next
                    End Select
                Next
            End Using
        End Sub

        ''' <summary>The brush of a polygon: its class in the colour or hatch theme, the missing-value class
        ''' for an area of the data view without value, nothing for other areas; the layer's own fill
        ''' when no theme fills the layer.</summary>
        Private Function GetFillBrush(ByVal layer As Layer, ByVal theme As Theme, ByVal areaId As String) As Brush
            If theme Is Nothing Then
                ' Without a theme, the layer's FillStyle decides: Transparent gives no brush,
                ' Solid a solid brush.
                Select Case layer.FillStyle
                    Case FillStyle.Transparent : Return Nothing
                    Case FillStyle.Solid : Return New SolidBrush(layer.FillColor)
                    ' Any other value is read as a HatchStyle, drawn in FillColor over a
                    ' transparent background so lower layers show through the gaps.
                    Case Else : Return New HatchBrush(CType(layer.FillStyle, HatchStyle), layer.FillColor, Color.Transparent)
                End Select
            End If
            Dim oLegend As Legend
            Dim oInfo As AreaInfo = Nothing
            If theme.AreaIndexes.TryGetValue(areaId, oInfo) Then
                ' An area with a value gets the class that Theme.GetLegend picks for it.
                oLegend = theme.GetLegend(oInfo.DataValue)
            ElseIf theme.MissingAreaIDs.Contains(areaId) Then
                ' The last class is the missing-value class of Legends.
                oLegend = theme.Legends(theme.Legends.Count - 1)
            Else
                Return Nothing
            End If
            ' The colour theme always fills solid, even though a Legend also carries a hatch
            ' style. The caller disposes the brush.
            Return New SolidBrush(oLegend.Color)
        End Function

        ''' <summary>Per area, the shape of the topmost shown layer whose centre no filled polygon of a
        ''' layer above covers: the one seen, which gets the symbols, charts and labels. A buffer (its
        ''' circles keep the IDs of the areas they surround) lies over the areas and takes none.</summary>
        Private Sub SetShownShapes(ByVal context As DrawContext)
            ' Walks from the last layer, the one drawn on top, down to index 0. The first layer to
            ' claim an area ID is therefore the highest one whose shape is not hidden.
            For iLayer As Integer = moLayers.Count - 1 To 0 Step -1
                Dim oLayer As Layer = moLayers(iLayer)
                ' Buffers are skipped because their circles carry the IDs of the areas they
                ' surround and would otherwise steal those areas' marks.
                If Not IsLayerShown(oLayer) OrElse oLayer.LayerType = ShapeType.PolygonBuffer Then Continue For
                For Each oShape As Shape In oLayer.Records.Values
                    ' An area already claimed higher up is skipped. A shape whose centroid lies
                    ' under a filled polygon of a higher layer does not claim its ID, leaving it
                    ' to a lower layer whose centroid is uncovered.
                    If context.Shown.ContainsKey(oShape.AreaId) OrElse IsCovered(context, iLayer, oShape.Centroid) Then Continue For
                    context.Shown.Add(oShape.AreaId, New KeyValuePair(Of Layer, Shape)(oLayer, oShape))
                Next
            Next
        End Sub

        Private Shared Function IsCovered(ByVal context As DrawContext, ByVal layerIndex As Integer, ByVal point As PointF) As Boolean
            For Each oFilled As KeyValuePair(Of Integer, Shape) In context.Filled
                ' Only polygons of higher layers count, tested with the polygon kind 5. The test
                ' runs over all filled shapes for each candidate, so its cost grows with shapes
                ' times filled polygons.
                If oFilled.Key > layerIndex AndAlso IsHit(oFilled.Value, 5, point, 0) Then Return True
            Next
            Return False
        End Function

        ''' <summary>A point marker: circle, square, triangle, cross, or a character of the font (size: pixels).</summary>
        Private Shared Sub DrawMarker(ByVal g As Graphics, ByVal point As PointF, ByVal style As MarkerStyle, ByVal size As Single, ByVal color As Color, ByVal font As Font, ByVal character As Char)
            ' Square of the marker size centred on the point. For example, point (100, 50) with
            ' size 10 gives the box (95, 45, 10, 10).
            Dim oBox As New RectangleF(point.X - size / 2, point.Y - size / 2, size, size)
            ' The pen is a fifth of the size and at least 1 pixel, so a size-10 cross has 2-pixel
            ' strokes. The brush serves every filled style.
            Using oBrush As New SolidBrush(color), oPen As New Pen(color, Math.Max(1, size / 5))
                Select Case style
                    Case MarkerStyle.Circle : g.FillEllipse(oBrush, oBox)
                    Case MarkerStyle.Square : g.FillRectangle(oBrush, oBox)
                    ' MarkerStyle.Rectangle is drawn as a triangle: its base on the box bottom,
                    ' its apex at the top centre.
                    Case MarkerStyle.Rectangle : g.FillPolygon(oBrush, New PointF() {New PointF(oBox.Left, oBox.Bottom), New PointF(oBox.Right, oBox.Bottom), New PointF(point.X, oBox.Top)})
                    Case MarkerStyle.Cross
                        g.DrawLine(oPen, oBox.Left, point.Y, oBox.Right, point.Y)
                        g.DrawLine(oPen, point.X, oBox.Top, point.X, oBox.Bottom)
                    Case Else
                        ' GDI+ substitutes another family when the requested one is missing, so
                        ' Name then differs from OriginalFontName. The names are compared without
                        ' regard to case.
                        If font.OriginalFontName IsNot Nothing AndAlso String.Compare(font.Name, font.OriginalFontName, True) <> 0 Then
                            ' The symbol font is not installed: its character is drawn as a ringed disc.
                            g.FillEllipse(oBrush, oBox)
                            g.DrawEllipse(Pens.DimGray, oBox)
                        Else
                            ' Custom and Symbol styles, and any unlisted value, draw the font
                            ' character centred on the point.
                            DrawCentredText(g, character.ToString(), font, oBrush, point)
                        End If
                End Select
            End Using
        End Sub

        Private Shared Sub DrawCentredText(ByVal g As Graphics, ByVal text As String, ByVal font As Font, ByVal brush As Brush, ByVal point As PointF)
            Dim oSize As SizeF = g.MeasureString(text, font)
            ' Offsets by half the measured size. For example, text measuring 20 by 12 placed at
            ' (100, 50) is drawn from (90, 44).
            g.DrawString(text, font, brush, point.X - oSize.Width / 2, point.Y - oSize.Height / 2)
        End Sub

#End Region

#Region " Themes "

        ''' <summary>Hatch themes: the class hatch (style and colour) over each area seen, on top of its fill.</summary>
        Private Sub DrawHatches(ByVal g As Graphics, ByVal context As DrawContext, ByVal theme As Theme)
            ' Only the shapes that are seen are hatched, so each area gets one hatch, on its
            ' topmost visible polygon.
            For Each oShown As KeyValuePair(Of Layer, Shape) In context.Shown.Values
                Dim oShape As Shape = oShown.Value
                Dim oInfo As AreaInfo = Nothing
                ' Skips layers the theme does not cover, non-polygon layers and areas without a
                ' value. Unlike the colour fill, hatching draws no missing-value class.
                If Not theme.LayerVisibility(oShown.Key.ID) OrElse GetGeometryKind(oShown.Key.LayerType) <> 5 OrElse Not theme.AreaIndexes.TryGetValue(oShape.AreaId, oInfo) Then Continue For
                Dim oLegend As Legend = theme.GetLegend(oInfo.DataValue)
                ' The class FillStyle is cast to HatchStyle. The transparent background keeps the
                ' colour fill beneath visible between the hatch lines.
                Using oPath As New GraphicsPath(FillMode.Alternate), oBrush As New HatchBrush(CType(oLegend.FillStyle, HatchStyle), oLegend.Color, Color.Transparent)
                    For Each oRing As PointF() In oShape.Parts
                        If oRing.Length > 2 Then oPath.AddPolygon(ToPixels(oRing, context.Matrix))
                    Next
                    g.FillPath(oBrush, oPath)
                End Using
            Next
        End Sub

        ''' <summary>Value / DotValue dots, placed at random (the same for an area each time) inside each area.</summary>
        Private Sub DrawDots(ByVal g As Graphics, ByVal context As DrawContext, ByVal theme As Theme)
            ' A DotValue of zero or less would divide by zero or give nonsense counts, so no dots
            ' are drawn.
            If theme.DotValue <= 0 Then Exit Sub
            For Each oShown As KeyValuePair(Of Layer, Shape) In context.Shown.Values
                Dim oInfo As AreaInfo = Nothing
                Dim oShape As Shape = oShown.Value
                If Not theme.LayerVisibility(oShown.Key.ID) OrElse GetGeometryKind(oShown.Key.LayerType) <> 5 OrElse Not theme.AreaIndexes.TryGetValue(oShape.AreaId, oInfo) Then Continue For
                ' Seeded from the area ID's hash, so within one process the same area gets the
                ' same dots on every redraw and does not flicker as the map repaints.
                Dim oRandom As New Random(oShape.AreaId.GetHashCode())
                ' Value divided by DotValue, rounded down and capped at 5000. For example, 1234
                ' with DotValue 100 gives 12 dots. A negative value gives a negative count, so no
                ' dots are drawn.
                Dim iDots As Integer = CInt(Math.Min(5000, Math.Floor(oInfo.DataValue / CDec(theme.DotValue))))
                For i As Integer = 1 To iDots
                    ' Up to 50 random points in the shape's bounding box are tried for each dot.
                    ' If all of them miss the polygon, as can happen for thin or ring-shaped
                    ' areas, that dot is dropped.
                    For iTry As Integer = 1 To 50
                        Dim oPoint As New PointF(oShape.Extent.X + CSng(oRandom.NextDouble()) * oShape.Extent.Width, oShape.Extent.Y + CSng(oRandom.NextDouble()) * oShape.Extent.Height)
                        ' The test is done in map coordinates; the point is turned into pixels
                        ' only to draw it.
                        If IsHit(oShape, 5, oPoint, 0) Then
                            DrawMarker(g, ToPixel(oPoint, context.Matrix), theme.DotStyle, theme.DotSize, theme.DotColor, theme.DotFont, theme.DotChar)
                            Exit For
                        End If
                    Next
                Next
            Next
        End Sub

        ''' <summary>Symbol themes: the class symbol (or image) at each area; label themes: the class label
        ''' in the class colour. Both are moved by the theme's offsets (pixels).</summary>
        Private Sub DrawThemeMarks(ByVal g As Graphics, ByVal context As DrawContext, ByVal theme As Theme)
            For Each oShown As KeyValuePair(Of Layer, Shape) In context.Shown.Values
                Dim oShape As Shape = oShown.Value
                Dim oInfo As AreaInfo = Nothing
                Dim oLegend As Legend
                If Not theme.LayerVisibility(oShown.Key.ID) Then Continue For
                ' The class is chosen the same way as in GetFillBrush, so areas without a value
                ' still get the missing-value symbol or label.
                If theme.AreaIndexes.TryGetValue(oShape.AreaId, oInfo) Then
                    oLegend = theme.GetLegend(oInfo.DataValue)
                ElseIf theme.MissingAreaIDs.Contains(oShape.AreaId) Then
                    oLegend = theme.Legends(theme.Legends.Count - 1)
                Else
                    Continue For
                End If
                Dim oPoint As PointF = ToPixel(oShape.Centroid, context.Matrix)
                ' Pixel Y grows downward, so Y_Offset is subtracted: a positive offset moves the
                ' mark up.
                oPoint = New PointF(oPoint.X + theme.X_Offset, oPoint.Y - theme.Y_Offset)
                If theme.Type = ThemeType.Symbol Then
                    ' A missing image file falls back to the class marker. The file is opened
                    ' again for every area on every drawing.
                    If oLegend.SymbolImage <> "" AndAlso IO.File.Exists(oLegend.SymbolImage) Then
                        ' Image.FromStream needs its stream open while the image is used, so both
                        ' live in the same Using block.
                        Using oStream As IO.FileStream = IO.File.OpenRead(oLegend.SymbolImage), oImage As Image = Image.FromStream(oStream)
                            ' The image is scaled into a MarkerSize square centred on the point.
                            g.DrawImage(oImage, oPoint.X - oLegend.MarkerSize / 2.0F, oPoint.Y - oLegend.MarkerSize / 2.0F, oLegend.MarkerSize, oLegend.MarkerSize)
                        End Using
                    Else
                        DrawMarker(g, oPoint, oLegend.MarkerType, oLegend.MarkerSize, oLegend.Color, oLegend.MarkerFont, oLegend.MarkerChar)
                    End If
                ElseIf oLegend.LabelVisible Then
                    Dim sLabel As String = BuildLabel(oLegend.LabelField, oLegend.LabelMultiRow, oLegend.LabelIndented, LabelCase.Normal, oShape, theme)
                    Using oBrush As New SolidBrush(oLegend.Color)
                        DrawCentredText(g, sLabel, oLegend.MarkerFont, oBrush, oPoint)
                    End Using
                End If
            Next
        End Sub

        ''' <summary>Column, line or pie charts of the theme's shown series at each area not excluded; a
        ''' chart moved by hand is drawn where it was put, with a leader line when asked.</summary>
        Private Sub DrawCharts(ByVal g As Graphics, ByVal context As DrawContext, ByVal theme As Theme)
            Dim bSource As Boolean = (theme.ChartSeriestype = ChartSeriesType.Source)
            ' Series names and their "1" visibility flags are parallel arrays, picked by the
            ' series type.
            Dim sSeries() As String = If(bSource, theme.SourceName, theme.SubgroupName)
            Dim sVisible() As String = If(bSource, theme.SourceVisible, theme.SubgroupVisible)
            Dim oPeriods As New List(Of String)
            For Each oPeriod As KeyValuePair(Of String, Boolean) In theme.ChartTimePeriods
                If oPeriod.Value Then oPeriods.Add(oPeriod.Key)
            Next
            ' AndAlso binds tighter than OrElse. A single "" period is used when most-recent
            ' display is on for a chart that is not a line, or when no period is ticked. ""
            ' matches GetChartValues' "area|series|" key, which holds the latest value.
            If theme.DisplayChartMRD AndAlso theme.ChartType <> ChartType.Line OrElse oPeriods.Count = 0 Then oPeriods = New List(Of String)(New String() {""})
            Dim oValues As Dictionary(Of String, Decimal) = GetChartValues(theme, bSource)
            Dim dMax As Decimal = 0, dMaxSum As Decimal = 0
            ' Values are grouped by area, the key part before the first "|". dMax is the largest
            ' absolute single value and dMaxSum the largest per-area total of absolute values,
            ' both over every key of the area. Areas with 5 and -7 give 7 and 12, so all charts
            ' share one scale.
            For Each oArea As IGrouping(Of String, KeyValuePair(Of String, Decimal)) In oValues.GroupBy(Function(oValue) oValue.Key.Split("|"c)(0))
                dMax = Math.Max(dMax, oArea.Max(Function(oValue) Math.Abs(oValue.Value)))
                dMaxSum = Math.Max(dMaxSum, oArea.Sum(Function(oValue) Math.Abs(oValue.Value)))
            Next
            ' With no data or only zeros there is nothing to scale, and the divisions by max below
            ' would fail.
            If dMax = 0 Then Exit Sub
            ' The tallest bar or line peak is three times ChartSize in pixels: ChartSize 10 gives
            ' 30 pixels.
            Dim fHeight As Single = theme.ChartSize * 3
            For Each oShown As KeyValuePair(Of Layer, Shape) In context.Shown.Values
                Dim oShape As Shape = oShown.Value
                If Not theme.LayerVisibility(oShown.Key.ID) OrElse theme.ExcludeAreaIDs.Contains(oShape.AreaId) Then Continue For
                Dim oCentre As PointF = ToPixel(oShape.Centroid, context.Matrix)
                Dim oPoint As New PointF(oCentre.X + theme.X_Offset, oCentre.Y - theme.Y_Offset)
                Dim oMoved As PointF
                ' A moved chart is keyed by layer ID, "_" and area ID, and stored in map
                ' coordinates so it stays put on the map when zooming. The leader runs from the
                ' area centre, not from the offset point.
                If theme.ModifiedCharts.TryGetValue(oShown.Key.ID & "_" & oShape.AreaId, oMoved) Then
                    oPoint = ToPixel(oMoved, context.Matrix)
                    If theme.ChartLeaderVisible Then
                        Using oPen As New Pen(theme.ChartLeaderColor, theme.ChartLeaderWidth)
                            oPen.DashStyle = CType(theme.ChartLeaderStyle, DashStyle)
                            g.DrawLine(oPen, oCentre, oPoint)
                        End Using
                    End If
                End If
                Dim oBars As New List(Of KeyValuePair(Of Color, Decimal?()))
                ' Only series that have a colour in SubgroupFillStyle are charted. An index beyond
                ' sVisible's length counts as visible.
                For i As Integer = 0 To Math.Min(sSeries.Length, theme.SubgroupFillStyle.Length) - 1
                    If i < sVisible.Length AndAlso sVisible(i) <> "1" Then Continue For
                    ' A period without a value stays Nothing: no bar, point or label is drawn for it.
                    Dim dSeries(oPeriods.Count - 1) As Decimal?
                    Dim bAny As Boolean = False
                    For j As Integer = 0 To oPeriods.Count - 1
                        Dim dValue As Decimal
                        If oValues.TryGetValue(oShape.AreaId & "|" & sSeries(i) & "|" & oPeriods(j), dValue) Then
                            dSeries(j) = dValue
                            bAny = True
                        End If
                    Next
                    ' The colour is read as an ARGB integer. A series with no value in any period
                    ' is left out entirely.
                    If bAny Then oBars.Add(New KeyValuePair(Of Color, Decimal?())(Color.FromArgb(CInt(theme.SubgroupFillStyle(i))), dSeries))
                Next
                ' An area with no value in any series gets no chart.
                If oBars.Count = 0 Then Continue For
                Select Case theme.ChartType
                    ' Pies scale against the largest area total, columns and lines against the
                    ' largest single value.
                    Case ChartType.Pie : DrawPie(g, theme, oBars, oPoint, dMaxSum)
                    Case ChartType.Line : DrawLineChart(g, theme, oBars, oPoint, dMax, fHeight)
                    Case Else : DrawColumns(g, theme, oBars, oPoint, dMax, fHeight)
                End Select
            Next
        End Sub

        ''' <summary>"area|series|period" (and "area|series|" for the most recent period) to the value of a
        ''' chart theme's rows.</summary>
        Private Function GetChartValues(ByVal theme As Theme, ByVal bySource As Boolean) As Dictionary(Of String, Decimal)
            Dim oValues As New Dictionary(Of String, Decimal)
            Dim oLatest As New Dictionary(Of String, String)
            For Each oRow As DataRow In GetThemeRows(theme)
                Dim dValue As Decimal
                ' Rows that TryGetValue rejects are skipped. Source series need an IC_Name column;
                ' without one no values are collected and no chart is drawn.
                If Not TryGetValue(oRow, dValue) OrElse (bySource AndAlso Not oRow.Table.Columns.Contains("IC_Name")) Then Continue For
                ' Key prefix "area|series|". Adding the period makes the per-period key.
                Dim sKey As String = oRow("Area_ID").ToString() & "|" & oRow(If(bySource, "IC_Name", "Subgroup_Val")).ToString() & "|"
                Dim sPeriod As String = oRow("TimePeriod").ToString()
                ' A later row with the same area, series and period replaces an earlier one.
                oValues(sKey & sPeriod) = dValue
                Dim sLatest As String = Nothing
                ' Periods are compared as text with String.Compare, so "2011" wins over "2009".
                ' The latest value is kept under the bare prefix key.
                If Not oLatest.TryGetValue(sKey, sLatest) OrElse String.Compare(sPeriod, sLatest) > 0 Then
                    oLatest(sKey) = sPeriod
                    oValues(sKey) = dValue
                End If
            Next
            Return oValues
        End Function

        Private Shared Sub DrawColumns(ByVal g As Graphics, ByVal theme As Theme, ByVal bars As List(Of KeyValuePair(Of Color, Decimal?())), ByVal point As PointF, ByVal max As Decimal, ByVal height As Single)
            ' Every series array has one entry per period, so the first one gives the count.
            Dim iPeriods As Integer = bars(0).Value.Length
            Dim fWidth As Single = Math.Max(2, theme.ChartWidth)
            ' Total width is periods × series × bar width plus one gap between period groups. For
            ' example, 3 periods, 2 series, width 6 and gap 4 give 36 + 8 = 44, so drawing starts
            ' 22 pixels left of the point.
            Dim fTotal As Single = iPeriods * bars.Count * fWidth + (iPeriods - 1) * theme.ColumnsGap
            Dim fX As Single = point.X - fTotal / 2
            For j As Integer = 0 To iPeriods - 1
                For Each oBar As KeyValuePair(Of Color, Decimal?()) In bars
                    If oBar.Value(j).HasValue Then
                        ' Height scales with value / max. With max 200 and height 30, a value of
                        ' 100 gives 15 pixels up and -50 gives 7.5 pixels down from the baseline.
                        Dim fBar As Single = CSng(oBar.Value(j).Value / max) * height
                        Using oBrush As New SolidBrush(oBar.Key)
                            ' A positive bar's top is above the baseline; a negative bar starts on
                            ' the baseline and extends downward by its absolute height.
                            g.FillRectangle(oBrush, fX, point.Y - Math.Max(0, fBar), fWidth, Math.Abs(fBar))
                        End Using
                        ' The value label sits on top of a positive bar, or at the baseline for a
                        ' negative one, rounded to RoundDecimals.
                        If theme.DisplayChartData Then DrawChartLabel(g, theme.ChartDataLabelSettings, Math.Round(oBar.Value(j).Value, theme.RoundDecimals).ToString(), New PointF(fX + fWidth / 2, point.Y - Math.Max(0, fBar)))
                    End If
                    ' X advances even when the value is missing, so each series keeps its slot in
                    ' every period group.
                    fX += fWidth
                Next
                fX += theme.ColumnsGap
            Next
            If theme.ShowChartAxis Then
                Using oPen As New Pen(theme.ChartAxisColor)
                    ' The axis overhangs the bars by 2 pixels at each end.
                    g.DrawLine(oPen, point.X - fTotal / 2 - 2, point.Y, point.X + fTotal / 2 + 2, point.Y)
                End Using
            End If
        End Sub

        Private Shared Sub DrawLineChart(ByVal g As Graphics, ByVal theme As Theme, ByVal bars As List(Of KeyValuePair(Of Color, Decimal?())), ByVal point As PointF, ByVal max As Decimal, ByVal height As Single)
            Dim iPeriods As Integer = bars(0).Value.Length
            Dim fStep As Single = Math.Max(2, theme.ChartWidth)
            ' Points are centred on the area. For example, 5 periods with a step of 6 put the
            ' first point 12 pixels left of the point.
            Dim fLeft As Single = point.X - fStep * (iPeriods - 1) / 2
            For Each oBar As KeyValuePair(Of Color, Decimal?()) In bars
                ' Periods without a value break the line; a value standing alone is a small ring.
                Dim oPoints As New List(Of PointF)
                Using oPen As New Pen(oBar.Key, Math.Max(1, theme.ChartLineThickness))
                    ' The loop runs one past the last period so the last run of points is drawn in
                    ' the Else branch.
                    For j As Integer = 0 To iPeriods
                        If j < iPeriods AndAlso oBar.Value(j).HasValue Then
                            Dim oPoint As New PointF(fLeft + j * fStep, point.Y - CSng(oBar.Value(j).Value / max) * height)
                            oPoints.Add(oPoint)
                            If theme.DisplayChartData Then DrawChartLabel(g, theme.ChartDataLabelSettings, Math.Round(oBar.Value(j).Value, theme.RoundDecimals).ToString(), oPoint)
                        Else
                            ' Each unbroken run is drawn when a gap or the end is reached, and the
                            ' list is then cleared for the next run.
                            If oPoints.Count > 1 Then
                                g.DrawLines(oPen, oPoints.ToArray())
                            ElseIf oPoints.Count = 1 Then
                                g.DrawEllipse(oPen, oPoints(0).X - 2, oPoints(0).Y - 2, 4, 4)
                            End If
                            oPoints.Clear()
                        End If
                    Next
                End Using
            Next
            If theme.ShowChartAxis Then
                Using oPen As New Pen(theme.ChartAxisColor)
                    ' The X axis spans the periods; the Y axis, at the left, is the full chart
                    ' height.
                    g.DrawLine(oPen, fLeft - 2, point.Y, fLeft + fStep * (iPeriods - 1) + 2, point.Y)
                    g.DrawLine(oPen, fLeft - 2, point.Y, fLeft - 2, point.Y - height)
                End Using
            End If
        End Sub

        ''' <summary>A pie of the series' most recent values; its size grows with the area's total when
        ''' auto-sized, else PieSize pixels.</summary>
        Private Shared Sub DrawPie(ByVal g As Graphics, ByVal theme As Theme, ByVal bars As List(Of KeyValuePair(Of Color, Decimal?())), ByVal point As PointF, ByVal maxSum As Decimal)
            ' Pies use each series' first period only: the latest value when the single "" period
            ' is in use, otherwise the first ticked period.
            Dim dSum As Decimal = bars.Sum(Function(oBar) Math.Abs(oBar.Value(0).GetValueOrDefault()))
            ' An all-zero pie has nothing to divide into slices.
            If dSum = 0 Then Exit Sub
            ' Diameter grows with the square root of total / largest total, so the pie's area
            ' follows the total. For example, a total of 25 against 100, ChartSize 10 and factor 1
            ' gives 0.5 × 30 = 15 pixels.
            Dim fSize As Single = If(theme.PieAutoSize, CSng(Math.Sqrt(dSum / maxSum)) * theme.ChartSize * 3 * theme.PieAutoSizeFactor, theme.PieSize)
            ' The diameter is kept to at least 4 pixels.
            fSize = Math.Max(4, fSize)
            ' GDI+ measures angles clockwise from 3 o'clock, so -90 starts the first slice at 12
            ' o'clock.
            Dim fAngle As Single = -90
            For Each oBar As KeyValuePair(Of Color, Decimal?()) In bars
                If Not oBar.Value(0).HasValue Then Continue For
                ' The slice takes its share of the absolute total: 25 of 100 sweeps 90 degrees.
                Dim fSweep As Single = CSng(Math.Abs(oBar.Value(0).Value) / dSum) * 360
                Using oBrush As New SolidBrush(oBar.Key)
                    g.FillPie(oBrush, point.X - fSize / 2, point.Y - fSize / 2, fSize, fSize, fAngle, fSweep)
                End Using
                If theme.DisplayChartData Then
                    ' The label sits at the slice's middle angle, 0.7 × diameter from the centre,
                    ' which is 1.4 radii and so just outside the pie.
                    Dim dRadians As Double = (fAngle + fSweep / 2) * Math.PI / 180
                    DrawChartLabel(g, theme.ChartDataLabelSettings, Math.Round(oBar.Value(0).Value, theme.RoundDecimals).ToString(), New PointF(point.X + CSng(Math.Cos(dRadians)) * fSize * 0.7F, point.Y + CSng(Math.Sin(dRadians)) * fSize * 0.7F))
                End If
                fAngle += fSweep
            Next
        End Sub

        Private Shared Sub DrawChartLabel(ByVal g As Graphics, ByVal setting As CustomLabelSetting, ByVal text As String, ByVal point As PointF)
            ' The saved state lets the translate and rotate below be undone, so they do not move
            ' anything drawn afterwards.
            Dim oState As GraphicsState = g.Save()
            g.TranslateTransform(point.X, point.Y - setting.YOffset)
            ' GDI+ rotates clockwise, so the angle is negated: a positive TextOrientationAngle
            ' turns the text counter-clockwise, and 90 reads upward.
            g.RotateTransform(-setting.TextOrientationAngle)
            Dim oSize As SizeF = g.MeasureString(text, setting.LabelFont)
            Using oBrush As New SolidBrush(setting.LabelColor)
                ' Centred horizontally with its bottom on the anchor, so the label sits above the
                ' bar, point or slice position.
                g.DrawString(text, setting.LabelFont, oBrush, -oSize.Width / 2, -oSize.Height)
            End Using
            g.Restore(oState)
        End Sub

#End Region

#Region " Custom feature layers "

        ''' <summary>The fill, symbol and label of each feature of the visible custom feature layers, on
        ''' the areas whose data (or area ID) has the feature's value.</summary>
        Private Sub DrawCustomFeatures(ByVal g As Graphics, ByVal context As DrawContext)
            If moCFL.Count = 0 Then Exit Sub
            ' A cache of column values per area, created only when a layer that needs data values
            ' is visible, and shared by all feature layers of this drawing.
            Dim oAreaValues As Dictionary(Of String, List(Of String)) = Nothing
            For Each oCFL As CustomFeature In moCFL
                If Not oCFL.Visible Then Continue For
                Dim sColumn As String = GetFeatureColumn(oCFL)
                For Each oShown As KeyValuePair(Of Layer, Shape) In context.Shown.Values
                    Dim oShape As Shape = oShown.Value
                    Dim oKeys As New List(Of String)
                    ' Area layers match on the lower-cased area ID. The Hashtable compares keys
                    ' with case, so FeatureCol keys must be lower case to match.
                    If oCFL.FeatureType = CustomFeature.FeatureField.area_ID Then
                        oKeys.Add(oShape.AreaId.ToLower())
                    Else
                        If oAreaValues Is Nothing Then oAreaValues = New Dictionary(Of String, List(Of String))
                        ' Other layers match every distinct value the area has in the column, so
                        ' one area can draw several features, in the order its values were found.
                        oKeys = GetAreaColumnValues(oAreaValues, sColumn, oShape.AreaId)
                    End If
                    For Each sKey As String In oKeys
                        If oCFL.FeatureCol.Contains(sKey) Then DrawFeature(g, context, oShown.Key, oShape, CType(oCFL.FeatureCol(sKey), FeatureInfo))
                    Next
                Next
            Next
        End Sub

        ''' <summary>The data view column a custom feature layer's keys come from.</summary>
        Private Shared Function GetFeatureColumn(ByVal cfl As CustomFeature) As String
            Select Case cfl.FeatureType
                Case CustomFeature.FeatureField.IC_GID : Return "IC_Name"
                Case CustomFeature.FeatureField.Indicator_GID : Return "Indicator_GId"
                Case CustomFeature.FeatureField.unit_Gid : Return "Unit_GId"
                Case CustomFeature.FeatureField.Subgroup_val_GNId : Return "Subgroup_Val_GId"
                Case CustomFeature.FeatureField.Time_Period : Return "TimePeriod"
                ' Every other type, IND_CLS and MetadataField included, uses the column named by
                ' MetadataField. For area_ID the result is not used.
                Case Else : Return cfl.MetadataField
            End Select
        End Function

        ''' <summary>The distinct values (lower case) of a data view column in the rows of an area.</summary>
        Private Function GetAreaColumnValues(ByVal cache As Dictionary(Of String, List(Of String)), ByVal column As String, ByVal areaId As String) As List(Of String)
            Dim oValues As List(Of String) = Nothing
            ' The key is column "|" area, so each column is scanned only once per area in a
            ' drawing.
            If cache.TryGetValue(column & "|" & areaId, oValues) Then Return oValues
            oValues = New List(Of String)
            ' A column missing from the data gives an empty list, which is cached too, so that
            ' layer draws nothing.
            If GetData().Columns.Contains(column) Then
                For Each oRow As DataRow In GetData().Rows
                    ' Scans all rows for each new area and column, matching Area_ID exactly. Cost
                    ' is rows times areas on first use.
                    If oRow("Area_ID").ToString() = areaId AndAlso Not oValues.Contains(oRow(column).ToString().ToLower()) Then oValues.Add(oRow(column).ToString().ToLower())
                Next
            End If
            cache.Add(column & "|" & areaId, oValues)
            Return oValues
        End Function

        Private Shared Sub DrawFeature(ByVal g As Graphics, ByVal context As DrawContext, ByVal layer As Layer, ByVal shape As Shape, ByVal feature As FeatureInfo)
            Dim oPoint As PointF = ToPixel(shape.Centroid, context.Matrix)
            ' Fills apply only to polygon layers; symbols and labels go on every kind.
            If feature.FillSet AndAlso GetGeometryKind(layer.LayerType) = 5 Then
                Using oPath As New GraphicsPath(FillMode.Alternate), oPen As New Pen(feature.BorderColor, feature.BorderSize)
                    For Each oRing As PointF() In shape.Parts
                        If oRing.Length > 2 Then oPath.AddPolygon(ToPixels(oRing, context.Matrix))
                    Next
                    oPen.DashStyle = feature.BorderStyle
                    ' Solid fills solid, Transparent fills nothing, and any other value is a hatch
                    ' over a transparent background.
                    If feature.FillStyle = FillStyle.Solid Then
                        Using oBrush As New SolidBrush(feature.FillColor)
                            g.FillPath(oBrush, oPath)
                        End Using
                    ElseIf feature.FillStyle <> FillStyle.Transparent Then
                        Using oBrush As New HatchBrush(CType(feature.FillStyle, HatchStyle), feature.FillColor, Color.Transparent)
                            g.FillPath(oBrush, oPath)
                        End Using
                    End If
                    ' The border is drawn whenever the fill is set, even when the fill is
                    ' transparent.
                    g.DrawPath(oPen, oPath)
                End Using
            End If
            If feature.SymbolSet Then
                If feature.SymbolImage IsNot Nothing Then
                    ' The image is scaled into a SymbolSize square centred on the area.
                    g.DrawImage(feature.SymbolImage, oPoint.X - feature.SymbolSize / 2.0F, oPoint.Y - feature.SymbolSize / 2.0F, feature.SymbolSize, feature.SymbolSize)
                Else
                    Using oBrush As New SolidBrush(feature.SymbolColor)
                        DrawCentredText(g, feature.SymbolChar.ToString(), feature.SymbolFont, oBrush, oPoint)
                    End Using
                End If
            End If
            If feature.LabelSet Then
                Using oBrush As New SolidBrush(feature.LabelColor)
                    ' The caption is placed SymbolSize pixels below the centre, even when no
                    ' symbol is set.
                    DrawCentredText(g, feature.Caption, feature.LabelFont, oBrush, New PointF(oPoint.X, oPoint.Y + feature.SymbolSize))
                End Using
            End If
        End Sub

#End Region

#Region " Labels "

        ''' <summary>The labels of the layers that show them, on the areas seen (with data only, when asked),
        ''' at their centre or where they were moved; with leader lines and the label effect.</summary>
        Private Sub DrawLabels(ByVal g As Graphics, ByVal context As DrawContext)
            For Each oShown As KeyValuePair(Of Layer, Shape) In context.Shown.Values
                Dim oLayer As Layer = oShown.Key, oShape As Shape = oShown.Value
                If Not oLayer.LabelVisible Then Continue For
                ' With "labels only where data exists" set, areas the active theme has no value
                ' for are skipped. With no active theme the option has no effect.
                If mbShowLabelWhereDataExists AndAlso context.ActiveTheme IsNot Nothing AndAlso Not context.ActiveTheme.AreaIndexes.ContainsKey(oShape.AreaId) Then Continue For
                Dim oCentre As PointF = ToPixel(oShape.Centroid, context.Matrix)
                Dim oCustom As CustomLabel = Nothing
                If oLayer.ModifiedLabels.TryGetValue(oShape.AreaId, oCustom) Then
                    If Not oCustom.Visible Then Continue For
                    ' A DrawPoint of (0, 0) counts as unset, so the label stays at the area
                    ' centre.
                    Dim oPoint As PointF = If(oCustom.DrawPoint.IsEmpty, oCentre, ToPixel(oCustom.DrawPoint, context.Matrix))
                    ' A leader line is drawn only for a moved label, from the area centre to the
                    ' label.
                    If oCustom.LeaderVisible AndAlso Not oCustom.DrawPoint.IsEmpty Then
                        Using oPen As New Pen(oCustom.LeaderColor, oCustom.LeaderWidth)
                            oPen.DashStyle = CType(oCustom.LeaderStyle, DashStyle)
                            g.DrawLine(oPen, oCentre, oPoint)
                        End Using
                    End If
                    ' A moved label uses its own caption, spacing, font and colour, but the
                    ' layer's or the map's effect.
                    DrawLabel(g, Space(oCustom.Caption, oCustom.LabelCharacterSpacing), oCustom.LabelFont, oCustom.ForeColor, oPoint, oLayer)
                Else
                    ' Labels that were not moved are built from the layer's fields with the active
                    ' theme's values.
                    Dim sLabel As String = BuildLabel(oLayer.LabelField, oLayer.LabelMultirow, oLayer.LabelIndented, oLayer.LabelCase, oShape, context.ActiveTheme)
                    DrawLabel(g, Space(sLabel, oLayer.LabelCharacterSpacing), oLayer.LabelFont, oLayer.LabelColor, oCentre, oLayer)
                End If
            Next
        End Sub

        Private Shared Function Space(ByVal text As String, ByVal spacing As Integer) As String
            If spacing <= 0 Then Return text
            ' Puts spacing blanks between letters: "Abc" with 2 becomes "A  b  c".
            Return String.Join(New String(" "c, spacing), Array.ConvertAll(text.ToCharArray(), Function(cLetter) cLetter.ToString()))
        End Function

        ''' <summary>A label centred on a point, with the shadow, emboss or halo of the layer or the map.</summary>
        Private Sub DrawLabel(ByVal g As Graphics, ByVal text As String, ByVal font As Font, ByVal color As Color, ByVal point As PointF, ByVal layer As Layer)
            ' The layer's own effect is used when it enables one, otherwise the map-wide effect
            ' when that is on. If the layer enables effects but has no settings, no effect is
            ' drawn.
            Dim oEffect As LabelEffectSetting = If(layer.ShowLabelEffects, layer.LabelEffectSettings, If(mbShowLabelEffects, moLabelEffectSettings, Nothing))
            If oEffect IsNot Nothing Then
                Using oBrush As New SolidBrush(oEffect.EffectColor)
                    Dim iDepth As Integer = Math.Max(1, oEffect.Depth)
                    Select Case oEffect.Effect
                        Case LabelEffect.Shadow
                            DrawCentredText(g, text, font, oBrush, New PointF(point.X + iDepth, point.Y + iDepth))
                        Case LabelEffect.Emboss
                            ' Emboss draws a white copy 1 pixel up and left and an effect-coloured
                            ' copy Depth pixels down and right.
                            DrawCentredText(g, text, font, Brushes.White, New PointF(point.X - 1, point.Y - 1))
                            DrawCentredText(g, text, font, oBrush, New PointF(point.X + iDepth, point.Y + iDepth))
                        Case Else
                            ' Halo draws (2 × Depth + 1)² copies around the point: 9 for depth 1,
                            ' 49 for depth 3.
                            For iX As Integer = -iDepth To iDepth
                                For iY As Integer = -iDepth To iDepth
                                    DrawCentredText(g, text, font, oBrush, New PointF(point.X + iX, point.Y + iY))
                                Next
                            Next
                    End Select
                End Using
            End If
            ' The text itself goes last, over its effect.
            Using oBrush As New SolidBrush(color)
                DrawCentredText(g, text, font, oBrush, point)
            End Using
        End Sub

#End Region

#Region " North symbol, scale, title "

        Private Sub DrawNorthSymbol(ByVal g As Graphics)
            ' Anchored 30 pixels from the right edge and 15 from the top, so it follows resizing.
            Dim fX As Single = miWidth - 30, fY As Single = 15
            ' The right half of the arrow is filled and the left half outlined, with the "N"
            ' placed below the tip.
            g.FillPolygon(Brushes.Black, New PointF() {New PointF(fX, fY), New PointF(fX + 8, fY + 28), New PointF(fX, fY + 22)})
            g.DrawPolygon(Pens.Black, New PointF() {New PointF(fX, fY), New PointF(fX - 8, fY + 28), New PointF(fX, fY + 22)})
            Using oFont As New Font("Arial", 9, FontStyle.Bold)
                DrawCentredText(g, "N", oFont, Brushes.Black, New PointF(fX, fY + 38))
            End Using
        End Sub

        ''' <summary>A scale bar of a round number of km, about a fifth of the map wide, bottom left.</summary>
        Private Sub DrawScaleBar(ByVal g As Graphics)
            Dim fY As Single = miHeight - 20
            ' Two points 20 pixels above the bottom, a fifth of the map width apart, are mapped to
            ' the map, and GetDistance gives the ground distance between them.
            Dim oLeft As PointF = PointToClient(10, fY), oRight As PointF = PointToClient(10 + miWidth / 5.0F, fY)
            Dim fKm As Single = GetDistance(oLeft.X, oLeft.Y, oRight.X, oRight.Y)
            ' A zero or NaN distance leaves out the bar.
            If fKm <= 0 OrElse Single.IsNaN(fKm) Then Exit Sub
            ' Rounds down to one significant digit. For example, 347 km gives a step of 100 and a
            ' bar of 300 km; at width 800 that is 160 × 300 / 347 ≈ 138 pixels.
            Dim dRound As Double = 10 ^ Math.Floor(Math.Log10(fKm))
            Dim dKm As Double = Math.Floor(fKm / dRound) * dRound
            Dim fLength As Single = CSng(miWidth / 5.0 * dKm / fKm)
            g.FillRectangle(Brushes.Black, 10, fY, fLength, 4)
            g.DrawRectangle(Pens.Black, 10, fY, fLength, 4)
            Using oFont As New Font("Arial", 8)
                ' msScaleUnitText replaces "km" as the label only; the number stays in kilometres.
                g.DrawString(dKm.ToString(CultureInfo.CurrentCulture) & " " & If(msScaleUnitText = "", "km", msScaleUnitText), oFont, Brushes.Black, 10, fY - 14)
            End Using
        End Sub

        ''' <summary>Title and subtitle centred at the top of the box, in the template's fonts; returns the height used.</summary>
        Private Function DrawTitle(ByVal g As Graphics, ByVal box As RectangleF) As Single
            Dim fTop As Single = box.Top
            Dim oFormat As New StringFormat With {.Alignment = StringAlignment.Center}
            ' Title, then subtitle, in the template fonts when a template style is set, otherwise
            ' Arial bold 12 and Arial 10.
            For Each oText As KeyValuePair(Of String, FontSetting) In New KeyValuePair(Of String, FontSetting)() { _
                    New KeyValuePair(Of String, FontSetting)(msTitle, If(moTemplateStyle Is Nothing, New FontSetting("Arial", FontStyle.Bold, 12, Color.Black, Color.White, StringAlignment.Center), moTemplateStyle.TitleSetting.FontTemplate)), _
                    New KeyValuePair(Of String, FontSetting)(msSubtitle, If(moTemplateStyle Is Nothing, New FontSetting("Arial", FontStyle.Regular, 10, Color.Black, Color.White, StringAlignment.Center), moTemplateStyle.SubTitleSetting.FontTemplate))}
                ' Empty texts take no height.
                If String.IsNullOrEmpty(oText.Key) Then Continue For
                Using oFont As Font = ToFont(oText.Value), oBrush As New SolidBrush(oText.Value.ForeColor)
                    ' Measured wrapped at the box width, so a long title takes several lines and
                    ' pushes the subtitle down.
                    Dim oSize As SizeF = g.MeasureString(oText.Key, oFont, CInt(box.Width), oFormat)
                    g.DrawString(oText.Key, oFont, oBrush, New RectangleF(box.Left, fTop, box.Width, oSize.Height), oFormat)
                    fTop += oSize.Height + 2
                End Using
            Next
            ' Returns the height used, 0 when both texts are empty.
            Return fTop - box.Top
        End Function

#End Region

#Region " Legends and composite image "

        ''' <summary>The legends of the visible themes, one under the other from the top left of g; returns
        ''' their size. With measureOnly nothing is drawn.</summary>
        Private Function DrawLegends(ByVal g As Graphics, ByVal left As Single, ByVal top As Single, ByVal measureOnly As Boolean) As SizeF
            Dim fY As Single = top, fWidth As Single = 0
            ' Without a template style, captions, ranges and the missing-value class are all
            ' shown.
            Dim bCaption As Boolean = True, bRange As Boolean = True, bMissing As Boolean = True
            If moTemplateStyle IsNot Nothing Then
                bCaption = moTemplateStyle.Legends.ShowCaption : bRange = moTemplateStyle.Legends.ShowRange : bMissing = moTemplateStyle.Legends.ShowMissingLegend
            End If
            For Each oTheme As Theme In moThemes
                If Not oTheme.Visible Then Continue For
                Dim oRows As New List(Of KeyValuePair(Of String, Action(Of RectangleF)))
                ' Copied so that each row's drawing lambda keeps this theme rather than the loop
                ' variable.
                Dim oCurrent As Theme = oTheme
                Select Case oTheme.Type
                    Case ThemeType.Chart
                        Dim bSource As Boolean = (oTheme.ChartSeriestype = ChartSeriesType.Source)
                        Dim sNames() As String = If(bSource, oTheme.SourceName, oTheme.SubgroupName)
                        ' Chart legends list every coloured series, including ones hidden on the
                        ' map.
                        For i As Integer = 0 To Math.Min(sNames.Length, oTheme.SubgroupFillStyle.Length) - 1
                            Dim oColor As Color = Color.FromArgb(CInt(oTheme.SubgroupFillStyle(i)))
                            oRows.Add(New KeyValuePair(Of String, Action(Of RectangleF))(sNames(i), Sub(oBox) FillSwatch(g, oBox, oColor)))
                        Next
                    Case ThemeType.DotDensity
                        ' Dot density has one row: a sample dot and "= DotValue".
                        oRows.Add(New KeyValuePair(Of String, Action(Of RectangleF))("= " & oTheme.DotValue.ToString(), Sub(oBox) DrawMarker(g, New PointF(oBox.X + oBox.Width / 2, oBox.Y + oBox.Height / 2), oCurrent.DotStyle, oCurrent.DotSize, oCurrent.DotColor, oCurrent.DotFont, oCurrent.DotChar)))
                    Case Else
                        For i As Integer = 0 To oTheme.Legends.Count - 1
                            Dim oLegend As Legend = oTheme.Legends(i)
                            Dim bLast As Boolean = (i = oTheme.Legends.Count - 1)
                            ' The last class is the missing-value class; it is dropped when the
                            ' template hides it.
                            If bLast AndAlso Not bMissing Then Continue For
                            ' The missing-value row shows its caption only. Other rows show the
                            ' range and/or caption, for example "10 - 20 Low", then the area
                            ' count: "10 - 20 Low (4)".
                            Dim sText As String = If(bLast, oLegend.Caption, (If(bRange, oLegend.Title, "") & If(bCaption AndAlso oLegend.Caption <> "", " " & oLegend.Caption, "")).Trim())
                            oRows.Add(New KeyValuePair(Of String, Action(Of RectangleF))(sText & " (" & oLegend.ShapeCount & ")", Sub(oBox) DrawLegendSwatch(g, oBox, oCurrent, oLegend)))
                        Next
                End Select
                ' The title wraps at 260 pixels, the same width it is drawn in.
                Dim oTitleSize As SizeF = g.MeasureString(oTheme.LegendTitle, oTheme.LegendFont, 260)
                If Not measureOnly Then
                    Using oBrush As New SolidBrush(oTheme.LegendColor)
                        g.DrawString(oTheme.LegendTitle, oTheme.LegendFont, oBrush, New RectangleF(left, fY, 260, oTitleSize.Height))
                    End Using
                End If
                fWidth = Math.Max(fWidth, oTitleSize.Width)
                fY += oTitleSize.Height + 2
                For Each oRow As KeyValuePair(Of String, Action(Of RectangleF)) In oRows
                    Dim oSize As SizeF = g.MeasureString(oRow.Key, oTheme.LegendBodyFont)
                    ' Each row is at least 16 pixels tall, enough for its 12-pixel swatch.
                    Dim fRow As Single = Math.Max(16, oSize.Height)
                    If Not measureOnly Then
                        ' The 18 × 12 swatch is centred vertically in the row; the text starts at
                        ' 24 pixels.
                        oRow.Value.Invoke(New RectangleF(left, fY + (fRow - 12) / 2, 18, 12))
                        Using oBrush As New SolidBrush(oTheme.LegendBodyColor)
                            g.DrawString(oRow.Key, oTheme.LegendBodyFont, oBrush, left + 24, fY + (fRow - oSize.Height) / 2)
                        End Using
                    End If
                    fWidth = Math.Max(fWidth, 24 + oSize.Width)
                    fY += fRow
                Next
                fY += 10
            Next
            ' The same layout runs with or without drawing, so a measured size matches the later
            ' drawn one exactly.
            Return New SizeF(fWidth, fY - top)
        End Function

        Private Shared Sub FillSwatch(ByVal g As Graphics, ByVal box As RectangleF, ByVal color As Color)
            Using oBrush As New SolidBrush(color)
                g.FillRectangle(oBrush, box)
            End Using
            g.DrawRectangle(Pens.Gray, box.X, box.Y, box.Width, box.Height)
        End Sub

        Private Shared Sub DrawLegendSwatch(ByVal g As Graphics, ByVal box As RectangleF, ByVal theme As Theme, ByVal legend As Legend)
            Dim oCentre As New PointF(box.X + box.Width / 2, box.Y + box.Height / 2)
            Select Case theme.Type
                Case ThemeType.Hatch
                    ' Hatch swatches use a white background so the hatch shows on the legend.
                    Using oBrush As New HatchBrush(CType(legend.FillStyle, HatchStyle), legend.Color, Color.White)
                        g.FillRectangle(oBrush, box)
                    End Using
                    g.DrawRectangle(Pens.Gray, box.X, box.Y, box.Width, box.Height)
                Case ThemeType.Symbol
                    ' The symbol is capped at 11 points and 12 pixels so it fits the 18 × 12
                    ' swatch.
                    Using oFont As New Font(legend.MarkerFont.FontFamily, Math.Min(legend.MarkerFont.Size, 11))
                        DrawMarker(g, oCentre, legend.MarkerType, Math.Min(legend.MarkerSize, 12), legend.Color, oFont, legend.MarkerChar)
                    End Using
                Case ThemeType.Label
                    Using oBrush As New SolidBrush(legend.Color), oFont As New Font("Arial", 8, FontStyle.Bold)
                        DrawCentredText(g, "Aa", oFont, oBrush, oCentre)
                    End Using
                Case Else
                    FillSwatch(g, box, legend.Color)
            End Select
        End Sub

        ''' <summary>The map image with, as asked, the title above, the legends at the right and a caption
        ''' (a time period) and the disclaimer below.</summary>
        Private Function GetCompositeImage(ByVal withDecorations As Boolean, ByVal caption As String, ByVal includeLegends As Boolean, ByVal includeTitle As Boolean) As Bitmap
            ' The title is drawn separately above the map, so it is switched off for the map
            ' image. North symbol and scale bar are turned off when decorations are not wanted.
            Dim bTitle As Boolean = mbDisplayMapTitle
            mbDisplayMapTitle = False
            Dim bNorth As Boolean = mbNorthSymbol, bScale As Boolean = mbScale
            If Not withDecorations Then mbNorthSymbol = False : mbScale = False
            Dim oMap As Bitmap
            Try
                oMap = DrawImage(miWidth, miHeight, moCurrentExtent)
            Finally
                ' The flags are restored in Finally, so a failure in DrawImage cannot leave them
                ' turned off.
                mbDisplayMapTitle = bTitle : mbNorthSymbol = bNorth : mbScale = bScale
            End Try
            Using oMap
                Dim fTitle As Single = 0, oLegends As SizeF = SizeF.Empty, fBottom As Single = 0
                ' A 1 × 1 scratch bitmap gives a Graphics for measuring before the final size is
                ' known.
                Using oMeasure As New Bitmap(1, 1), g As Graphics = Graphics.FromImage(oMeasure)
                    If includeTitle Then fTitle = DrawTitleHeight(g)
                    If includeLegends Then oLegends = DrawLegends(g, 0, 0, True)
                    Using oFont As New Font("Arial", 8)
                        If caption <> "" Then fBottom += g.MeasureString(caption, oFont).Height + 4
                        If msDisclaimer <> "" Then fBottom += g.MeasureString(msDisclaimer, oFont, oMap.Width).Height + 4
                    End Using
                End Using
                ' Legends add their width plus 20: a 10-pixel gap before them and 10 after.
                Dim iWidth As Integer = oMap.Width + If(includeLegends, CInt(oLegends.Width) + 20, 0)
                ' Height is title + the taller of map and legends (+10) + caption and disclaimer.
                ' A 600 × 400 map with 150 × 500 legends gives 770 wide and title + 510 + bottom
                ' high.
                Dim iHeight As Integer = CInt(fTitle) + Math.Max(oMap.Height, CInt(oLegends.Height) + 10) + CInt(fBottom)
                Dim oImage As New Bitmap(iWidth, iHeight)
                Using g As Graphics = Graphics.FromImage(oImage)
                    g.Clear(Color.White)
                    g.TextRenderingHint = Drawing.Text.TextRenderingHint.AntiAlias
                    If includeTitle Then DrawTitle(g, New RectangleF(0, 0, iWidth, fTitle))
                    g.DrawImage(oMap, 0, fTitle, oMap.Width, oMap.Height)
                    If includeLegends Then DrawLegends(g, oMap.Width + 10, fTitle + 10, False)
                    ' Caption and disclaimer start below whichever is taller, map or legends.
                    Dim fY As Single = fTitle + Math.Max(oMap.Height, oLegends.Height + 10)
                    Using oFont As New Font("Arial", 8)
                        If caption <> "" Then
                            g.DrawString(caption, oFont, Brushes.Black, 5, fY + 2)
                            fY += g.MeasureString(caption, oFont).Height + 4
                        End If
                        ' The disclaimer wraps at the map width and gets the rest of the height.
                        If msDisclaimer <> "" Then g.DrawString(msDisclaimer, oFont, Brushes.DimGray, New RectangleF(5, fY + 2, oMap.Width, iHeight - fY))
                    End Using
                End Using
                Return oImage
            End Using
        End Function

        Private Function DrawTitleHeight(ByVal g As Graphics) As Single
            ' Measures on its own scratch bitmap, not on g. The 1000-pixel-tall box keeps the
            ' height from being capped, and 6 pixels of margin are added only when there is text.
            Using oScratch As New Bitmap(1, 1), gScratch As Graphics = Graphics.FromImage(oScratch)
                Return DrawTitle(gScratch, New RectangleF(0, 0, miWidth, 1000)) + If(msTitle = "" AndAlso msSubtitle = "", 0, 6)
            End Using
        End Function

        ''' <summary>The legends alone, for a Google Earth screen overlay.</summary>
        Private Function GetLegendImage() As Bitmap
            Dim oSize As SizeF
            Using oMeasure As New Bitmap(1, 1), g As Graphics = Graphics.FromImage(oMeasure)
                oSize = DrawLegends(g, 0, 0, True)
            End Using
            ' Bitmap needs a positive size, hence at least 1 × 1; 10 pixels of margin on every
            ' side.
            Dim oImage As New Bitmap(Math.Max(1, CInt(oSize.Width) + 20), Math.Max(1, CInt(oSize.Height) + 20))
            Using g As Graphics = Graphics.FromImage(oImage)
                g.Clear(Color.White)
                DrawLegends(g, 10, 10, False)
            End Using
            Return oImage
        End Function

#End Region

    End Class

End Namespace
