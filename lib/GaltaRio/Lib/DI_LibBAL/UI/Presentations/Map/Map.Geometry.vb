Imports System.Drawing.Drawing2D

Namespace GaltaRio.Lib.DI_LibBAL.UI.Presentations.Map

    ' Map <-> pixel transform, zoom and pan, hit test and selection, distances and buffers.
    Partial Public Class Map

        Private Const EARTH_RADIUS_KM As Double = 6371.0
        Private Const BUFFER_POINTS As Integer = 36
        Private Const HIT_TOLERANCE_PIXELS As Single = 4

#Region " Transform "

        ''' <summary>The map-to-pixel affine transform as the six elements of a Drawing2D.Matrix: the current
        ''' extent fitted, centred and at one scale for both axes, into Width x Height (north up).</summary>
        Public ReadOnly Property TransMatrix() As Single()
            Get
                Dim fScale As Single = GetScale()
                Dim fCentreX As Single = moCurrentExtent.X + moCurrentExtent.Width / 2
                Dim fCentreY As Single = moCurrentExtent.Y - moCurrentExtent.Height / 2
                Return New Single() {fScale, 0, 0, -fScale, miWidth / 2.0F - fCentreX * fScale, miHeight / 2.0F + fCentreY * fScale}
            End Get
        End Property

        ''' <summary>Pixels per degree at the current extent.</summary>
        Private Function GetScale() As Single
            If moCurrentExtent.Width <= 0 OrElse moCurrentExtent.Height <= 0 Then Return 1
            Return Math.Min(miWidth / moCurrentExtent.Width, miHeight / moCurrentExtent.Height)
        End Function

        Private Function GetMatrix() As Matrix
            Dim fMatrix() As Single = TransMatrix
            Return New Matrix(fMatrix(0), fMatrix(1), fMatrix(2), fMatrix(3), fMatrix(4), fMatrix(5))
        End Function

        ''' <summary>The map point (longitude, latitude) under the pixel x, y of the drawn map.</summary>
        Public Function PointToClient(ByVal x As Single, ByVal y As Single) As PointF
            Dim fScale As Single = GetScale()
            Return New PointF(moCurrentExtent.X + moCurrentExtent.Width / 2 + (x - miWidth / 2.0F) / fScale, _
                              moCurrentExtent.Y - moCurrentExtent.Height / 2 - (y - miHeight / 2.0F) / fScale)
        End Function

#End Region

#Region " Extent "

        ''' <summary>Sets the full extent to the box of all layers and shows it.</summary>
        Public Sub SetFullExtent()
            Dim oBox As RectangleF = RectangleF.Empty
            Dim bFirst As Boolean = True
            For Each oLayer As Layer In moLayers
                If oLayer.Records.Count = 0 Then Continue For
                oBox = If(bFirst, oLayer.Extent, RectangleF.Union(oBox, oLayer.Extent))
                bFirst = False
            Next
            If bFirst Then Exit Sub
            moFullExtent = ToMapExtent(oBox)
            moCurrentExtent = moFullExtent
        End Sub

        Public Sub ZoomFullExtent()
            moCurrentExtent = moFullExtent
        End Sub

        Public Sub ZoomToLayer(ByVal index As Integer)
            If index < 0 OrElse index >= moLayers.Count OrElse moLayers(index).Records.Count = 0 Then Exit Sub
            moCurrentExtent = ToMapExtent(moLayers(index).Extent)
        End Sub

        ''' <summary>Shows the selected areas of all layers.</summary>
        Public Sub ZoomToSelection()
            Dim oBox As RectangleF
            Dim bFirst As Boolean = True
            For Each oLayer As Layer In moLayers
                For Each sAreaId As String In oLayer.SelectedArea
                    Dim oShape As Shape = Nothing
                    If Not oLayer.Records.TryGetValue(sAreaId, oShape) Then Continue For
                    oBox = If(bFirst, oShape.Extent, RectangleF.Union(oBox, oShape.Extent))
                    bFirst = False
                Next
            Next
            If Not bFirst Then moCurrentExtent = ToMapExtent(oBox)
        End Sub

        ''' <summary>Zooms about the centre by a magnification: above 1 zooms in (1.2 shows 1/1.2 of the
        ''' width), below 1 zooms out.</summary>
        Public Sub zoom(ByVal factor As Single)
            Dim fWidth As Single = moCurrentExtent.Width / factor, fHeight As Single = moCurrentExtent.Height / factor
            moCurrentExtent = New RectangleF(moCurrentExtent.X + (moCurrentExtent.Width - fWidth) / 2, _
                                             moCurrentExtent.Y - (moCurrentExtent.Height - fHeight) / 2, fWidth, fHeight)
        End Sub

        ''' <summary>Zooms to the rectangle dragged between two pixels; a click without a drag zooms in about it.</summary>
        Public Sub zoom(ByVal x1 As Single, ByVal y1 As Single, ByVal x2 As Single, ByVal y2 As Single)
            Dim oCorner1 As PointF = PointToClient(x1, y1), oCorner2 As PointF = PointToClient(x2, y2)
            If Math.Abs(x2 - x1) < 3 OrElse Math.Abs(y2 - y1) < 3 Then
                moCurrentExtent = New RectangleF(oCorner1.X - moCurrentExtent.Width / 4, oCorner1.Y + moCurrentExtent.Height / 4, _
                                                 moCurrentExtent.Width / 2, moCurrentExtent.Height / 2)
            Else
                moCurrentExtent = New RectangleF(Math.Min(oCorner1.X, oCorner2.X), Math.Max(oCorner1.Y, oCorner2.Y), _
                                                 Math.Abs(oCorner2.X - oCorner1.X), Math.Abs(oCorner2.Y - oCorner1.Y))
            End If
        End Sub

        ''' <summary>Moves the map with the mouse, from pixel x1, y1 to pixel x2, y2.</summary>
        Public Sub Pan(ByVal x1 As Single, ByVal y1 As Single, ByVal x2 As Single, ByVal y2 As Single)
            Dim fScale As Single = GetScale()
            moCurrentExtent.Offset(-(x2 - x1) / fScale, (y2 - y1) / fScale)
        End Sub

        ''' <summary>A box with Y the smallest latitude as a map extent with Y the north edge.</summary>
        Private Shared Function ToMapExtent(ByVal box As RectangleF) As RectangleF
            Return New RectangleF(box.X, box.Y + box.Height, box.Width, box.Height)
        End Function

#End Region

#Region " Hit test and selection "

        ''' <summary>{layer ID, area ID, area name} of the topmost visible area under pixel x, y; three
        ''' empty strings when there is none.</summary>
        Public Function GetArea(ByVal x As Single, ByVal y As Single) As String()
            Dim oPoint As PointF = PointToClient(x, y)
            Dim fTolerance As Single = HIT_TOLERANCE_PIXELS / GetScale()
            For iLayer As Integer = moLayers.Count - 1 To 0 Step -1
                Dim oLayer As Layer = moLayers(iLayer)
                If Not oLayer.Visible OrElse (oLayer.IsDIB AndAlso Not mbShowDIBLayers) Then Continue For
                For Each oShape As Shape In oLayer.Records.Values
                    If IsHit(oShape, GetGeometryKind(oLayer.LayerType), oPoint, fTolerance) Then
                        Return New String() {oLayer.ID, oShape.AreaId, oShape.AreaName}
                    End If
                Next
            Next
            Return New String() {"", "", ""}
        End Function

        ''' <summary>Adds the area under pixel x, y to its layer's selection, or removes it when already selected.</summary>
        Public Sub SetSelection(ByVal x As Single, ByVal y As Single)
            Dim sArea() As String = GetArea(x, y)
            If sArea(0) = "" Then Exit Sub
            Dim oSelected As List(Of String) = moLayers(sArea(0)).SelectedArea
            If oSelected.Contains(sArea(1)) Then
                oSelected.Remove(sArea(1))
            Else
                oSelected.Add(sArea(1))
            End If
        End Sub

        Public Sub ClearSelection()
            For Each oLayer As Layer In moLayers
                oLayer.SelectedArea.Clear()
            Next
        End Sub

        ''' <summary>1 for point layers, 3 for line layers, 5 for polygon layers (the shapefile codes).</summary>
        Friend Shared Function GetGeometryKind(ByVal layerType As ShapeType) As Integer
            Select Case layerType
                Case ShapeType.Unknown, ShapeType.Point, ShapeType.PointCustom : Return 1
                Case ShapeType.PolyLineFeature, ShapeType.Polyline, ShapeType.PolyLineCustom : Return 3
                Case Else : Return 5
            End Select
        End Function

        Private Shared Function IsHit(ByVal shape As Shape, ByVal kind As Integer, ByVal point As PointF, ByVal tolerance As Single) As Boolean
            Dim oBox As RectangleF = shape.Extent
            oBox.Inflate(tolerance, tolerance)
            If Not oBox.Contains(point) Then Return False
            If kind = 5 Then
                Dim bInside As Boolean = False
                For Each oRing As PointF() In shape.Parts
                    Dim j As Integer = oRing.Length - 1
                    For i As Integer = 0 To oRing.Length - 1
                        If (oRing(i).Y > point.Y) <> (oRing(j).Y > point.Y) AndAlso _
                           point.X < (oRing(j).X - oRing(i).X) * (point.Y - oRing(i).Y) / (oRing(j).Y - oRing(i).Y) + oRing(i).X Then
                            bInside = Not bInside
                        End If
                        j = i
                    Next
                Next
                Return bInside
            End If
            For Each oPart As PointF() In shape.Parts
                For i As Integer = 0 To oPart.Length - 1
                    Dim oEnd As PointF = If(kind = 3 AndAlso i > 0, oPart(i - 1), oPart(i))
                    If DistanceToSegment(point, oPart(i), oEnd) <= tolerance Then Return True
                Next
            Next
            Return False
        End Function

        Private Shared Function DistanceToSegment(ByVal point As PointF, ByVal a As PointF, ByVal b As PointF) As Double
            Dim dX As Double = b.X - a.X, dY As Double = b.Y - a.Y
            Dim dT As Double = 0
            If dX <> 0 OrElse dY <> 0 Then dT = Math.Max(0, Math.Min(1, ((point.X - a.X) * dX + (point.Y - a.Y) * dY) / (dX * dX + dY * dY)))
            Return Math.Sqrt((a.X + dT * dX - point.X) ^ 2 + (a.Y + dT * dY - point.Y) ^ 2)
        End Function

#End Region

#Region " Distance and buffers "

        ''' <summary>Great-circle distance in km between two map points.</summary>
        Public Function GetDistance(ByVal x1 As Single, ByVal y1 As Single, ByVal x2 As Single, ByVal y2 As Single) As Single
            Dim dLat1 As Double = y1 * Math.PI / 180, dLat2 As Double = y2 * Math.PI / 180
            Dim dH As Double = Math.Sin((dLat2 - dLat1) / 2) ^ 2 + Math.Cos(dLat1) * Math.Cos(dLat2) * Math.Sin((x2 - x1) * Math.PI / 360) ^ 2
            Return CSng(2 * EARTH_RADIUS_KM * Math.Asin(Math.Min(1, Math.Sqrt(dH))))
        End Function

        ''' <summary>A circle of the given size in km (its diameter: the map window passes twice the radius
        ''' typed) around a map point, as a closed ring of map points.</summary>
        Public Function GetPointBuffer(ByVal point As PointF, ByVal radius As Single) As PointF()
            Dim oRing(BUFFER_POINTS) As PointF
            Dim dLatRadius As Double = radius / 2 / EARTH_RADIUS_KM * 180 / Math.PI
            Dim dLonRadius As Double = dLatRadius / Math.Max(0.01, Math.Cos(point.Y * Math.PI / 180))
            For i As Integer = 0 To BUFFER_POINTS
                Dim dAngle As Double = 2 * Math.PI * i / BUFFER_POINTS
                oRing(i) = New PointF(CSng(point.X + dLonRadius * Math.Cos(dAngle)), CSng(point.Y + dLatRadius * Math.Sin(dAngle)))
            Next
            Return oRing
        End Function

        ''' <summary>A buffer layer around the points clicked on the drawn map (pixels): a circle of the size
        ''' (km, as GetPointBuffer) around each point, or with a line style circles along the line through them.</summary>
        Public Function CreateBufferLayer(ByVal points() As PointF, ByVal radius As Single, ByVal style As BufferStyle, ByVal name As String) As Layer
            Dim oLayer As Layer = NewBufferLayer(name)
            Dim oCentres As New List(Of PointF)
            For i As Integer = 0 To points.Length - 1
                oCentres.Add(PointToClient(points(i).X, points(i).Y))
                If style <> BufferStyle.Buffers AndAlso i > 0 Then
                    Dim oFrom As PointF = PointToClient(points(i - 1).X, points(i - 1).Y), oTo As PointF = oCentres(oCentres.Count - 1)
                    Dim iSteps As Integer = CInt(Math.Ceiling(4 * GetDistance(oFrom.X, oFrom.Y, oTo.X, oTo.Y) / Math.Max(0.001, radius)))
                    For j As Integer = 1 To iSteps - 1
                        oCentres.Insert(oCentres.Count - 1, New PointF(oFrom.X + (oTo.X - oFrom.X) * j / iSteps, oFrom.Y + (oTo.Y - oFrom.Y) * j / iSteps))
                    Next
                End If
            Next
            If style = BufferStyle.Buffers Then
                For i As Integer = 0 To oCentres.Count - 1
                    AddBuffer(oLayer, (i + 1).ToString(), name, New PointF() {oCentres(i)}, radius)
                Next
            Else
                AddBuffer(oLayer, "1", name, oCentres.ToArray(), radius)
            End If
            FinishBufferLayer(oLayer)
            Return oLayer
        End Function

        ''' <summary>A buffer layer of circles of the given size (km, as GetPointBuffer) around each area of the reference layer.</summary>
        Public Function CreateBufferLayer(ByVal referenceLayer As Layer, ByVal radius As Single) As Layer
            Dim oLayer As Layer = NewBufferLayer(referenceLayer.LayerName)
            For Each oShape As Shape In referenceLayer.Records.Values
                AddBuffer(oLayer, oShape.AreaId, oShape.AreaName, New PointF() {oShape.Centroid}, radius)
            Next
            FinishBufferLayer(oLayer)
            Return oLayer
        End Function

        Private Function NewBufferLayer(ByVal name As String) As Layer
            Dim oLayer As New Layer
            oLayer.LayerName = name
            oLayer.LayerType = ShapeType.PolygonBuffer
            oLayer.FillColor = Color.FromArgb(80, Color.SteelBlue)
            oLayer.BorderColor = Color.SteelBlue
            Return oLayer
        End Function

        Private Sub AddBuffer(ByVal layer As Layer, ByVal areaId As String, ByVal areaName As String, ByVal centres() As PointF, ByVal radius As Single)
            Dim oShape As New Shape
            oShape.AreaId = areaId
            oShape.AreaName = areaName
            For Each oCentre As PointF In centres
                oShape.Parts.Add(GetPointBuffer(oCentre, radius))
            Next
            ShapeFileReader.SetShapeBounds(oShape)
            layer.Records(areaId) = oShape
        End Sub

        Private Shared Sub FinishBufferLayer(ByVal layer As Layer)
            Dim bFirst As Boolean = True
            For Each oShape As Shape In layer.Records.Values
                layer.Extent = If(bFirst, oShape.Extent, RectangleF.Union(layer.Extent, oShape.Extent))
                bFirst = False
            Next
        End Sub

#End Region

    End Class

End Namespace
