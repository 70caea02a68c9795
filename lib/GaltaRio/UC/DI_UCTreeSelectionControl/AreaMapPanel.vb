Imports System.Drawing.Drawing2D
Imports GaltaRio.Lib.DI_LibBAL.UI.Presentations.Map

Namespace GaltaRio.UC.DI_UCTreeSelectionControl

    ''' <summary>
    ''' The area map of the area page: the shapes of one level's layers, fitted into the panel,
    ''' the selected areas filled in the selection colour. A click on an area reports its Area_NId.
    ''' </summary>
    Friend Class AreaMapPanel
        Inherits Panel

        ''' <summary>
        ''' Raised from OnMouseClick only when the click falls inside a loaded shape. The value is
        ''' the Area_NId that the areaNIds map of LoadLayers assigned to that shape.
        ''' </summary>
        Public Event AreaClicked(ByVal areaNId As String)

        ' Area_NId -> the shape's rings, in map coordinates.
        Private ReadOnly moShapes As New Dictionary(Of String, Shape)
        ''' <summary>
        ''' The Area_NIds drawn in the selection colour. SetSelection clears this list and adds the
        ''' items it is given, so it does not keep the caller's list.
        ''' </summary>
        Private ReadOnly moSelected As New List(Of String)
        ''' <summary>
        ''' The union of the extents of all loaded shapes, in map coordinates. It stays empty until
        ''' LoadLayers matches a shape, and while it is empty MapToPanel returns the identity
        ''' matrix.
        ''' </summary>
        Private moExtent As RectangleF
        Private moFillColor As Color = Color.LightBlue
        Private moSelectionColor As Color = Color.Orange
        Private ReadOnly tipArea As New ToolTip
        ''' <summary>
        ''' The Area_NId the tooltip currently describes. OnMouseMove compares against it so
        ''' SetToolTip is called only when the pointer moves to another area or off all areas.
        ''' </summary>
        Private msTipNId As String

        Public Sub New()
            ' Double buffering stops flicker while every shape is refilled. ResizeRedraw repaints
            ' on resize, because the fit in MapToPanel depends on ClientSize.
            Me.DoubleBuffered = True
            Me.ResizeRedraw = True
        End Sub

        ''' <summary>Reads the layers' shapefiles from the folder; areaNIds maps the shapes' area IDs to Area_NIds.</summary>
        Public Sub LoadLayers(ByVal folder As String, ByVal layerNames As List(Of String), ByVal areaNIds As Dictionary(Of String, String), ByVal canvasColor As Color, ByVal fillColor As Color)
            moShapes.Clear()
            moExtent = RectangleF.Empty
            Me.BackColor = canvasColor
            moFillColor = fillColor
            For Each sName As String In layerNames
                ' A layer without a .shp file in the folder is skipped without an error.
                If Not IO.File.Exists(IO.Path.Combine(folder, sName & ".shp")) Then Continue For
                For Each oShape As Shape In ShapeFileReader.ReadShapefile(folder, sName).Records.Values
                    Dim sNId As String = Nothing
                    ' Shapes whose AreaId is not a key of areaNIds are dropped, so only the areas
                    ' passed in are drawn. A later shape with the same Area_NId replaces the
                    ' earlier one.
                    If Not areaNIds.TryGetValue(oShape.AreaId, sNId) Then Continue For
                    moShapes(sNId) = oShape
                    ' The first extent is taken as it is, because a union with the empty rectangle
                    ' at (0,0) would stretch the extent to the origin.
                    moExtent = If(moExtent.IsEmpty, oShape.Extent, RectangleF.Union(moExtent, oShape.Extent))
                Next
            Next
            Me.Invalidate()
        End Sub

        Public Sub SetSelection(ByVal nids As List(Of String), ByVal selectionColor As Color)
            moSelected.Clear()
            moSelected.AddRange(nids)
            moSelectionColor = selectionColor
            Me.Invalidate()
        End Sub

        ''' <summary>Map coordinates to the panel: the extent fitted with a margin, latitude upwards.</summary>
        Private Function MapToPanel() As Matrix
            Dim oMatrix As New Matrix
            If moExtent.Width <= 0 OrElse moExtent.Height <= 0 Then Return oMatrix
            ' Leaves a 10-pixel margin on each side and keeps the aspect ratio. Example: a 220x120
            ' panel and a 10x5 extent give min(200/10, 100/5) = 20.
            Dim sScale As Single = Math.Min((Me.ClientSize.Width - 20) / moExtent.Width, (Me.ClientSize.Height - 20) / moExtent.Height)
            ' A panel smaller than its margins gives a scale of zero or less, and then the
            ' identity matrix is returned.
            If sScale <= 0 Then Return oMatrix
            ' Matrix calls prepend by default, so a point is first shifted by the last Translate,
            ' then scaled with Y flipped, then centred here. The extent's bottom Y lands at (H +
            ' h*s)/2 and its top at (H - h*s)/2.
            oMatrix.Translate((Me.ClientSize.Width - moExtent.Width * sScale) / 2, (Me.ClientSize.Height + moExtent.Height * sScale) / 2)
            oMatrix.Scale(sScale, -sScale)
            oMatrix.Translate(-moExtent.X, -moExtent.Y)
            Return oMatrix
        End Function

        Private Function ShapePath(ByVal shape As Shape, ByVal matrix As Matrix) As GraphicsPath
            ' With the alternate fill mode, a ring lying inside another ring of the same shape is
            ' left unfilled, as a hole.
            Dim oPath As New GraphicsPath(FillMode.Alternate)
            For Each oPart As PointF() In shape.Parts
                ' A ring of two points or fewer cannot form a polygon and is skipped.
                If oPart.Length > 2 Then oPath.AddPolygon(oPart)
            Next
            ' The path is converted to panel pixels, so IsVisible in AreaAt can test mouse points
            ' directly.
            oPath.Transform(matrix)
            Return oPath
        End Function

        Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
            MyBase.OnPaint(e)
            e.Graphics.SmoothingMode = SmoothingMode.AntiAlias
            Using oMatrix As Matrix = MapToPanel()
                For Each oEntry As KeyValuePair(Of String, Shape) In moShapes
                    Using oPath As GraphicsPath = ShapePath(oEntry.Value, oMatrix)
                        ' Membership is a linear Contains on the selected list, done once for each
                        ' shape on each paint.
                        Using oBrush As New SolidBrush(If(moSelected.Contains(oEntry.Key), moSelectionColor, moFillColor))
                            e.Graphics.FillPath(oBrush, oPath)
                        End Using
                        e.Graphics.DrawPath(Pens.Gray, oPath)
                    End Using
                Next
            End Using
        End Sub

        ''' <summary>The Area_NId of the area under a panel point, or Nothing.</summary>
        Private Function AreaAt(ByVal location As Point) As String
            ' Every path is rebuilt on each call. Where shapes overlap, the first in dictionary
            ' order wins.
            Using oMatrix As Matrix = MapToPanel()
                For Each oEntry As KeyValuePair(Of String, Shape) In moShapes
                    Using oPath As GraphicsPath = ShapePath(oEntry.Value, oMatrix)
                        If oPath.IsVisible(location) Then Return oEntry.Key
                    End Using
                Next
            End Using
            Return Nothing
        End Function

        Protected Overrides Sub OnMouseClick(ByVal e As MouseEventArgs)
            MyBase.OnMouseClick(e)
            Dim sNId As String = AreaAt(e.Location)
            If sNId IsNot Nothing Then RaiseEvent AreaClicked(sNId)
        End Sub

        ''' <summary>The name of the area under the mouse as a tip.</summary>
        Protected Overrides Sub OnMouseMove(ByVal e As MouseEventArgs)
            MyBase.OnMouseMove(e)
            Dim sNId As String = AreaAt(e.Location)
            ' In VB, = on strings treats Nothing as equal to an empty string. So moving between
            ' two points that are both off the map does no work.
            If sNId = msTipNId Then Exit Sub
            msTipNId = sNId
            ' Setting an empty text clears the tip when the pointer leaves all areas.
            tipArea.SetToolTip(Me, If(sNId Is Nothing, String.Empty, moShapes(sNId).AreaName))
        End Sub

    End Class

End Namespace
