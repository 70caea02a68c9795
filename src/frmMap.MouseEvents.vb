' Handles the mouse, wheel and paint events of the map picture box and keeps the map, its drag
' overlay and the overview control in step. MouseDown stores the press point in
' mi_MouseX/mi_MouseY and prepares lblDrag for the current meMapAction. MouseMove moves that
' overlay and updates the coordinate readout and hover state. MouseUp applies the action to mo_Map
' and resets the overlay. Paint redraws the map and any buffer points, and stores mi_Distance for
' the readout. Zooming and panning push the new extent to the overview control, and extent changes
' from the overview are pushed back to the map.
Imports GaltaRio.Lib.DI_LibBAL.Utility
Imports GaltaRio.Lib.DI_LibBAL.UI.Forms
Imports GaltaRio.Lib.DI_LibBAL.UI.Presentations
Imports GaltaRio.Lib.DI_LibBAL.UI.Presentations.OLAP
Imports GaltaRio.Lib.DI_LibBAL.UI.Presentations.Map
Imports GaltaRio.Lib.DI_LibBAL.UI.UserPreference.Adaptation
Imports GaltaRio.Lib.DI_LibDAL.Connection
Imports GaltaRio.Lib.DI_LibDAL.Metadata
Imports GaltaRio.Lib.DI_LibBAL.Collections
Imports GaltaRio.UC.DI_UCMapOverviewControl
Imports System.ComponentModel
Imports GaltaRio.UC.DI_UCRTLControl

Partial Public Class frmMap
    Inherits RTLForm

#Region " Windows Form Designer generated code "

#End Region

#Region " Class Member Declarations "
    ''' <summary>
    ''' Created on the first pan release from Pan_Up.cur in the map images folder, then reused for
    ''' every later pan.
    ''' </summary>
    Private mo_PanUpCursor As Cursor
#End Region

#Region "Form Events"

    Private Sub frmMap_MouseWheel(sender As Object, e As MouseEventArgs) Handles Me.MouseWheel
        ' The wheel works only once the form has loaded and painting is enabled.
        If Not mb_FormLoad OrElse Not mb_Paint Then Return
        Try
            ' A zero delta carries no rotation, so there is nothing to zoom.
            If e.Delta = 0 Then Return
            ' Only the pan, pointer and zoom-in/out modes let the wheel zoom, so the wheel does
            ' not disturb drags in the other modes.
            If meMapAction <> MapAction.Pan AndAlso meMapAction <> MapAction.Pointer AndAlso meMapAction <> MapAction.ZoomIn AndAlso meMapAction <> MapAction.ZoomOut Then Return

            ' If mapiewer not hovering over Map , do not zoom

            If Not IsHoveringOverMap OrElse HoveringCoordinates.X < 0 OrElse HoveringCoordinates.Y < 0 Then Return

            ' A negative delta (wheel toward the user) zooms by 0.8 and a positive one by 1.2.
            ' These factors differ from the 0.75 used by the ZoomOut click.
            If e.Delta < 0 Then
                mo_Map.zoom(0.8F)
                picMap.Refresh()
            Else
                mo_Map.zoom(1.2F)
                picMap.Refresh()
            End If
            ' The overview rectangle follows every wheel zoom.
            MapOverviewControl1.CurrentExtent = mo_Map.CurrentExtent()
        Catch
        End Try
    End Sub
#End Region

#Region " diMapEX Events "
    ''' <summary>
    ''' Starts the drag that MouseMove follows and MouseUp ends: the press point, the rubber band, the
    ''' pan picture, the label or chart under the cursor to nudge; in buffer mode a left click adds a
    ''' buffer point and a right click makes the buffer layer of the points.
    ''' </summary>
    Private Sub picMap_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles picMap.MouseDown
        ' Nothing happens while an inset is selected (SelIndex is not -1); MouseMove and MouseUp
        ' make the same check. The press point is kept for both of them.
        If IsNothing(mo_Map) OrElse mo_Map.Insets.SelIndex <> -1 Then Exit Sub
        mi_MouseX = e.X
        mi_MouseY = e.Y
        Select Case meMapAction
            Case MapAction.ZoomToRectangle
                lblDrag.Image = Nothing
                ' The rubber band starts with zero size at the press point and is grown by
                ' MouseMove.
                lblDrag.SetBounds(e.X, e.Y, 0, 0)
                lblDrag.Visible = True
            Case MapAction.Pan
                ' The visible map is copied into a bitmap shown on lblDrag, so a pan drag moves
                ' this picture instead of redrawing the map on each move.
                Dim oImage As New Bitmap(picMap.Width, picMap.Height)
                picMap.DrawToBitmap(oImage, New Rectangle(0, 0, picMap.Width, picMap.Height))
                lblDrag.Image = oImage
                lblDrag.BorderStyle = BorderStyle.None
                lblDrag.SetBounds(0, 0, picMap.Width, picMap.Height)
                lblDrag.Visible = True
            Case MapAction.LabelNudging
                ' GetArea's element 0 is used as the layer key and element 1 as the area key. An
                ' empty area key means no area is under the cursor, so no nudge starts.
                Dim sArea() As String = mo_Map.GetArea(e.X, e.Y)
                If sArea(1) = "" Then Exit Sub
                Dim oLayer As Layer = mo_Map.Layers(sArea(0))
                Dim oTheme As Theme = mo_Map.Themes.GetActiveTheme
                ms_LableLayerId = sArea(0)
                ms_LabelAreaId = sArea(1)
                ' An active Chart theme wins: the drag moves that theme's chart. Otherwise the
                ' area's label is moved, and only if the layer shows labels.
                If Not IsNothing(oTheme) AndAlso oTheme.Type = ThemeType.Chart Then
                    mb_ChartNudging = True
                    ms_ThemeId = oTheme.ID
                    ' MouseMove lifts the 20x20 box by this buffer. Pressing at (100,100) places
                    ' the box at (90,80), and moving to (100,100) keeps it at 90 and 100-10-10=80.
                    mi_ChartLabelBuffer = 10
                    lblDrag.AutoSize = False
                    lblDrag.SetBounds(e.X - 10, e.Y - 20, 20, 20)
                ElseIf oLayer.LabelVisible Then
                    mb_LabelNudging = True
                    lblDrag.AutoSize = True
                    lblDrag.Font = oLayer.LabelFont
                    lblDrag.ForeColor = oLayer.LabelColor
                    ' AutoSize is switched on before the text is set, so the label's Width and
                    ' Height fit the text when it is centred on the cursor.
                    lblDrag.Text = mo_Map.GetLabel(oLayer, oLayer.Records(sArea(1)), oTheme)
                    lblDrag.Location = New Point(e.X - lblDrag.Width \ 2, e.Y - lblDrag.Height \ 2)
                Else
                    Exit Sub
                End If
                lblDrag.Image = Nothing
                lblDrag.Visible = True
            Case MapAction.Buffer
                ' A right click with points already collected turns them into a buffer layer and
                ' clears them. A left click, or a right click with no points, adds the press
                ' point.
                If e.Button = MouseButtons.Right AndAlso Not IsNothing(moBufferPts) Then
                    CreateBufferLayer()
                    moBufferPts = Nothing
                    SetLayerLegend()
                Else
                    If IsNothing(moBufferPts) Then moBufferPts = New PointF() {}
                    ' ReDim Preserve grows the array by one and keeps earlier points. The first
                    ' click starts from an empty array, so it ends with one point.
                    ReDim Preserve moBufferPts(moBufferPts.Length)
                    moBufferPts(moBufferPts.Length - 1) = New PointF(e.X, e.Y)
                End If
                ' The repaint lets picMap_Paint draw the collected points.
                picMap.Refresh()
        End Select
    End Sub

    Private Sub picMap_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles picMap.MouseMove
        If Not IsNothing(mo_Map) Then
            If mo_Map.Insets.SelIndex <> -1 Then Return
            If meMapAction = MapAction.ZoomToRectangle Then
                ' The band spans the press point and the current point in any drag direction.
                ' Pressing at (50,40) and moving to (20,70) gives Left 20, Top 40, Width 30 and
                ' Height 30.
                If e.X < mi_MouseX Then
                    lblDrag.Left = e.X
                Else
                    lblDrag.Left = mi_MouseX
                End If
                If e.Y < mi_MouseY Then
                    lblDrag.Top = e.Y
                Else
                    lblDrag.Top = mi_MouseY
                End If
                lblDrag.Width = Math.Abs(e.X - mi_MouseX)
                lblDrag.Height = Math.Abs(e.Y - mi_MouseY)
            ElseIf meMapAction = MapAction.LabelNudging Then
                If mb_LabelNudging Then
                    ' Width / 2 gives a Double, which VB rounds when it is stored in the Integer
                    ' Left.
                    lblDrag.Left = e.X - lblDrag.Width / 2
                    lblDrag.Top = e.Y - lblDrag.Height / 2
                ElseIf mb_ChartNudging Then
                    lblDrag.Left = e.X - lblDrag.Width / 2
                    lblDrag.Top = e.Y - lblDrag.Height / 2 - mi_ChartLabelBuffer
                End If
            ElseIf meMapAction = MapAction.Pan Then
                ' The snapshot is offset from picMap's own position by the drag distance from the
                ' press point.
                lblDrag.Left = picMap.Left + (e.X - mi_MouseX)
                lblDrag.Top = picMap.Top + (e.Y - mi_MouseY)
            ElseIf meMapAction = MapAction.Buffer Then
            End If

            Dim oPoint As PointF
            ' The pixel is converted to map coordinates. A NaN X leaves the readout unchanged. An
            ' X above 180 is shown minus 360, so 190 reads as -170, followed by the extent width
            ' from the last paint.
            oPoint = mo_Map.PointToClient(e.X, e.Y)
            If Not Single.IsNaN(oPoint.X) Then lblCoords.Text = IIf(oPoint.X > 180, oPoint.X - 360, oPoint.X) & " , " & oPoint.Y & "   " & mi_Distance & " Km"

            ' Get hovering coordinates for implementing Mouse wheel operation

            IsHoveringOverMap = True
            ' MouseWheel reads this flag and location to decide whether to zoom.
            HoveringCoordinates = e.Location

        End If
    End Sub

    Private Sub picMap_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles picMap.MouseUp
        ' The same inset check as MouseDown, so a drag started on an inset is not applied to the
        ' map.
        If mo_Map.Insets.SelIndex <> -1 Then Exit Sub

        Select Case meMapAction
            Case MapAction.ZoomToRectangle
                ' Clearing the image and enabling painting makes the refresh draw the map again.
                picMap.Image = Nothing
                mb_Paint = True

                lblDrag.Visible = False
                lblDrag.Width = 0
                lblDrag.Height = 0

                ' Zooms to the rectangle between the press point and the release point.
                mo_Map.zoom(mi_MouseX, mi_MouseY, e.X, e.Y)
                picMap.Refresh()

                MapOverviewControl1.CurrentExtent = mo_Map.CurrentExtent()

            Case MapAction.ZoomIn
                ' A click zooms by a fixed factor; the click position is not passed to zoom.
                mo_Map.zoom(1.2F)
                picMap.Refresh()
                MapOverviewControl1.CurrentExtent = mo_Map.CurrentExtent()

            Case MapAction.ZoomOut
                mo_Map.zoom(0.75F)
                picMap.Refresh()
                MapOverviewControl1.CurrentExtent = mo_Map.CurrentExtent()

            Case MapAction.Pan
                lblDrag.Visible = False
                lblDrag.Width = 0
                lblDrag.Height = 0
                lblDrag.Image = Nothing
                ' Restores the border that the zoom rubber band draws, which the pan drag turned
                ' off.
                lblDrag.BorderStyle = BorderStyle.FixedSingle
                mb_Paint = True

                ' Shifts the map by the vector from the press point to the release point.
                mo_Map.Pan(mi_MouseX, mi_MouseY, e.X, e.Y)
                If IsNothing(mo_PanUpCursor) Then mo_PanUpCursor = New Cursor(gsFldrMapImages & "\Pan_Up.cur")
                picMap.Cursor = mo_PanUpCursor
                picMap.Refresh()
                MapOverviewControl1.CurrentExtent = mo_Map.CurrentExtent()

            Case MapAction.Identify
                ' Any earlier info window is closed and its selection cleared before the new click
                ' is handled.
                Dim stArea() As String = mo_Map.GetArea(e.X, e.Y)
                If Not IsNothing(mo_frmMapIdentify) Then
                    mo_frmMapIdentify.Close()
                    mo_Map.ClearSelection()
                End If
                ' Clicking outside every area only closes the old window.
                If stArea(1) <> "" Then

                    mo_Map.ClearSelection()
                    mo_Map.SetSelection(e.X, e.Y)

                    picMap.Refresh()

                    ' In PDF mode the profile folder is searched for the area's document. With no
                    ' match, or if opening fails, the usual info window appears instead.
                    If goAdaptation.General.MapInformation = GeneralSettings.MapInfo.PDF Then
                        Try
                            Dim arrFiles As String()
                            ' Matches PDFs whose names start with the area id followed by a
                            ' space. The first match opens in its associated application; if
                            ' that fails, the info window is shown instead.
                            arrFiles = System.IO.Directory.GetFiles(gsFldrProfile, stArea(1) + " *.pdf")
                            If (arrFiles.Length > 0) Then
                                System.Diagnostics.Process.Start(arrFiles(0), String.Empty)
                            Else
                                mo_frmMapIdentify = New frmMapIdentify(mo_Map)
                                mo_frmMapIdentify.SetInfo(stArea)
                                mo_frmMapIdentify.Show(Me)
                                mo_frmMapIdentify.BringToFront()
                            End If
                        Catch ex As System.Exception
                            mo_frmMapIdentify = New frmMapIdentify(mo_Map)
                            mo_frmMapIdentify.SetInfo(stArea)
                            mo_frmMapIdentify.Show(Me)
                            mo_frmMapIdentify.BringToFront()
                        End Try
                    Else

                        mo_frmMapIdentify = New frmMapIdentify(mo_Map)
                        mo_frmMapIdentify.SetInfo(stArea)
                        mo_frmMapIdentify.Show(Me)
                        mo_frmMapIdentify.BringToFront()
                    End If

                End If
            Case MapAction.Select
                mo_Map.SetSelection(e.X, e.Y)
                picMap.Refresh()

            Case MapAction.LabelNudging
                If mb_LabelNudging Then

                    If ms_LableLayerId <> "" And ms_LabelAreaId <> "" Then
                        Dim oRec As New RectangleF
                        Dim oPt As PointF
                        ' Converts the label's pixel box to map coordinates. If the top-left maps
                        ' to (10,50) and the bottom-right to (14,47), then Width is 4, Height is 3
                        ' and Y becomes 47, the lower map edge.
                        oPt = mo_Map.PointToClient(lblDrag.Left, lblDrag.Top)
                        oRec.X = oPt.X
                        oRec.Y = oPt.Y
                        oPt = mo_Map.PointToClient(lblDrag.Left + lblDrag.Width, lblDrag.Top + lblDrag.Height)
                        oRec.Width = Math.Abs(oRec.X - oPt.X)
                        oRec.Height = Math.Abs(oRec.Y - oPt.Y)
                        oRec.Y = oRec.Y - oRec.Height

                        Dim oLayer As Layer
                        oLayer = mo_Map.Layers.Item(ms_LableLayerId)
                        ' A label nudged before keeps its stored settings; only its box and centre
                        ' draw point move.
                        If oLayer.ModifiedLabels.ContainsKey(ms_LabelAreaId) Then
                            With CType(oLayer.ModifiedLabels(ms_LabelAreaId), CustomLabel)
                                .PlaceHolder = oRec
                                .DrawPoint = New PointF(oRec.X + oRec.Width / 2, oRec.Y + oRec.Height / 2)
                            End With
                        Else
                            ' A first nudge builds the custom label from the layer's label
                            ' settings plus the dragged text, font and colour, and shows a leader.
                            Dim oCustomLabel As New CustomLabel
                            Dim oTheme As Theme
                            oTheme = mo_Map.Themes.GetActiveTheme
                            With oCustomLabel
                                .AreaId = ms_LabelAreaId
                                .Caption = lblDrag.Text
                                .LabelField = oLayer.LabelField
                                .MultiRow = oLayer.LabelMultirow
                                .Indent = oLayer.LabelIndented
                                .PlaceHolder = oRec
                                .DrawPoint = New PointF(oRec.X + oRec.Width / 2, oRec.Y + oRec.Height / 2)
                                .LabelFont = lblDrag.Font
                                .ForeColor = lblDrag.ForeColor
                                .LeaderVisible = True
                            End With
                            oLayer.ModifiedLabels.Add(ms_LabelAreaId, oCustomLabel)
                        End If
                    End If
                ElseIf mb_ChartNudging Then
                    If ms_ThemeId <> "" And ms_LableLayerId <> "" And ms_LabelAreaId <> "" Then
                        Dim oCoord As PointF
                        Dim oTheme As Theme
                        oTheme = mo_Map.Themes.Item(ms_ThemeId)
                        If Not IsNothing(oTheme) Then
                            ' Pie and simple bar charts are anchored at the box's bottom-left
                            ' corner, and multibar charts at its centre.
                            If oTheme.ChartType = ChartType.SimplePie Or oTheme.ChartType = ChartType.SimpleBar Then
                                oCoord = mo_Map.PointToClient(lblDrag.Left, lblDrag.Top + lblDrag.Height)
                            ElseIf oTheme.ChartType = ChartType.MultibarChart Then
                                oCoord = mo_Map.PointToClient(lblDrag.Left + lblDrag.Width / 2, lblDrag.Top + lblDrag.Height / 2)
                            End If
                            With oTheme
                                ' Chart offsets are keyed by layer key, "_" and area key. A
                                ' repeated nudge overwrites the stored point.
                                If .ModifiedCharts.ContainsKey(ms_LableLayerId + "_" + ms_LabelAreaId) Then
                                    .ModifiedCharts(ms_LableLayerId + "_" + ms_LabelAreaId) = oCoord
                                Else
                                    .ModifiedCharts.Add(ms_LableLayerId + "_" + ms_LabelAreaId, oCoord)
                                End If
                            End With
                        End If
                    End If
                End If

                ' The overlay and both nudge flags are reset whatever branch ran, so the next
                ' MouseDown starts clean.
                lblDrag.Text = ""
                lblDrag.Visible = False
                lblDrag.AutoSize = False
                mb_LabelNudging = False
                mb_ChartNudging = False
                picMap.Image = Nothing
                mb_Paint = True
            Case MapAction.Buffer
                ' After a right click has built the layer and cleared the points, the release
                ' returns to Pointer mode. After a left click the mode stays on Buffer to collect
                ' more points.
                If IsNothing(moBufferPts) Then meMapAction = MapAction.Pointer
        End Select

    End Sub

    Private Sub picMap_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles picMap.Paint
        ' Paints only after load and while painting is enabled; until then the picture box keeps
        ' what it shows.
        If mb_FormLoad And mb_Paint Then
            Try
                ' The map is sized to the picture box before each draw, so a resized form draws at
                ' the new size.
                mo_Map.Height = picMap.Height
                mo_Map.Width = picMap.Width

                e.Graphics.Clear(Color.White)
                mo_Map.DrawMap("", e.Graphics)
                If meMapAction = MapAction.Buffer And Not IsNothing(moBufferPts) Then
                    If meBufferStyle = BufferStyle.Buffers Then
                        Dim oCurrExt As RectangleF = mo_Map.CurrentExtent
                        ' Converts mfBufferRadius to pixels as radius times pixel width over the
                        ' extent's width distance. For example, 50 times 800 px over 400 km gives
                        ' 100 px. A taller-than-wide extent scales this by the box's height/width
                        ' ratio.
                        Dim iDiamter As Single = mfBufferRadius * picMap.Width / mo_Map.GetDistance(oCurrExt.X, oCurrExt.Y, oCurrExt.X + oCurrExt.Width, oCurrExt.Y)
                        If (oCurrExt.Height / oCurrExt.Width) > 1 Then
                            iDiamter = iDiamter * (picMap.Height / picMap.Width)
                        End If
                        Dim oBuffer() As PointF
                        For i As Integer = 0 To moBufferPts.Length - 1
                            oBuffer = mo_Map.GetPointBuffer(moBufferPts(i), mfBufferRadius)
                            ' A circle of that size is centred on each collected point.
                            e.Graphics.DrawEllipse(Pens.Red, moBufferPts(i).X - iDiamter / 2, moBufferPts(i).Y - iDiamter / 2, iDiamter, iDiamter)
                        Next
                    Else
                        ' Line style draws a polyline through the points once at least two exist,
                        ' since DrawLines needs two points.
                        If moBufferPts.Length > 1 Then
                            e.Graphics.DrawLines(Pens.Black, moBufferPts)
                        End If
                    End If
                End If

                If Not mo_Map Is Nothing Then
                    Dim ofCurrExt As RectangleF
                    ofCurrExt = mo_Map.CurrentExtent
                    ' The width of the current extent is kept for the distance shown in the
                    ' MouseMove readout.
                    mi_Distance = mo_Map.GetDistance(ofCurrExt.X(), ofCurrExt.Y(), ofCurrExt.X + ofCurrExt.Width, ofCurrExt.Y)
                End If

            Catch ex As Exception
                ' A drawing error is written to the console and the rest of the paint is skipped.
                Console.Write(ex.Message)
            End Try

        End If
    End Sub

    Private Sub picMap_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles picMap.MouseLeave
        IsHoveringOverMap = False
    End Sub

    Private Sub picMap_MouseHover(ByVal sender As Object, ByVal e As System.EventArgs) Handles picMap.MouseHover
        IsHoveringOverMap = True
    End Sub

    Private Sub chartColorGrid_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles dgvColorLegend.Resize
        ' The legend is rebuilt for the theme picked in cboTheme only when that index exists in
        ' the map's themes.
        If Not IsNothing(mo_Map) AndAlso mo_Map.Themes.Count > 0 AndAlso cboTheme.SelectedIndex >= 0 AndAlso cboTheme.SelectedIndex < mo_Map.Themes.Count Then
            Dim oTheme As Theme = mo_Map.Themes(cboTheme.SelectedIndex)
            If Not IsNothing(oTheme) Then
                SetColorLegends(oTheme)
            End If
        End If
    End Sub
    Private Sub MapOverviewControl_CurrentExtentChanged(ByVal currentExtent As System.Drawing.RectangleF) Handles MapOverviewControl1.CurrentExtentChanged
        ' The map takes the extent chosen in the overview, the reverse of the zoom and pan
        ' handlers.
        mo_Map.CurrentExtent = currentExtent
        picMap.Refresh()

    End Sub

    Private Sub Map_MapTitleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles mo_Map.MapTitleChanged
        ' Title changes are mirrored only when the map has a non-empty title. The presentation
        ' name comes from the active theme's name, or from the title if no theme is active, made
        ' safe as a file name.
        If Not IsNothing(mo_Map) AndAlso Not String.IsNullOrEmpty(mo_Map.Title) Then
            txtTitle.Text = mo_Map.Title
            txtSubtitle.Text = mo_Map.Subtitle

            Dim oTheme As Theme = mo_Map.Themes.GetActiveTheme
            If Not IsNothing(oTheme) Then
                txtPresentation.Text = DICommon.GetValidFileName(oTheme.Name)
            Else
                txtPresentation.Text = DICommon.GetValidFileName(mo_Map.Title)
            End If
        End If
    End Sub
#End Region

End Class
