' Event handlers for the map form's layers pane and insets pane. Clicking a label or tree node
' records the selection in the form's shared fields mi_ActiveLayer, ms_ActiveLayerId and
' me_ActiveLayerType. The context menu, toolbar and reorder handlers then act on those fields, and
' each reorder resets mi_ActiveLayer to -1 afterwards. Every path that opens a dialog follows the
' same order: clear mb_Paint, call SetMapImage, show the dialog, rebuild the legend with
' SetLayerLegend, clear picMap.Image, then restore mb_Paint. The insets pane lists the main map
' and each inset. Choosing an inset shows it as a static picture and disables the main toolbar
' until the main map row is chosen again.
Imports GaltaRio.Lib.DI_LibBAL.UI
Imports System.IO
Imports GaltaRio.Lib.DI_LibBAL.UI.Presentations
Imports System.Threading

Imports GaltaRio.Lib.DI_LibBAL.UI.Presentations.Map
Imports GaltaRio.Lib.DI_LibBAL.Utility
Imports GaltaRio.UC.DI_UCXPControl
Imports GaltaRio.UC.DI_UCRTLControl
Imports System.Drawing.Drawing2D

Partial Public Class frmMap
    Inherits GaltaRio.UC.DI_UCRTLControl.RTLForm

    ''' <summary>
    ''' Image loaded from disk for the inset now shown. It is held so it can be disposed when
    ''' another inset or the main map is selected. An image from Image.FromFile keeps its file
    ''' locked until it is disposed.
    ''' </summary>
    Private mo_InsetFileImage As Image

#Region "Layers Pane Click Events"

    ''' <summary>
    ''' Dispatches on the exact runtime type name of the sender, so a subclass with a different type
    ''' name matches no branch. A CheckBox Tag holds a layer ID. For layer types 0 to 5 the active
    ''' theme's visibility entry is updated too, so the theme and the layer agree; other types only
    ''' change the layer's own Visible flag.
    ''' </summary>
    Private Sub xptbsLayers_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles xptbsLayers.Click
        If sender.GetType().Name = "CheckBox" Then
            Dim lchkLayer As CheckBox = DirectCast(sender, CheckBox)
            Try
                Dim lTheme As Theme
                Select Case mo_Map.Layers.Item(lchkLayer.Tag.ToString()).LayerType
                    Case 0, 1, 2, 3, 4, 5
                        lTheme = mo_Map.Themes.GetActiveTheme()
                        If Not IsNothing(lTheme) Then
                            lTheme.LayerVisibility(lchkLayer.Tag.ToString()) = lchkLayer.Checked
                        End If
                End Select
                mo_Map.Layers.Item(lchkLayer.Tag.ToString()).Visible = lchkLayer.Checked
            Catch ex As Exception
                ShowErrorMessage(ex)
            End Try
            lchkLayer = Nothing
            picMap.Refresh()
        ElseIf sender.GetType.Name = "DI5_HoverGradientButton" Then
            Dim lHGB As DI5_HoverGradientButton = DirectCast(sender, DI5_HoverGradientButton)
            ' CStr of a missing Tag gives an empty string, so a button without a Tag opens no
            ' settings dialog.
            If CStr(lHGB.Tag) <> "" Then
                Dim sfrmLS As frmMapLayerSetting = New frmMapLayerSetting(lHGB.Tag.ToString(), mo_Map, picMap)
                sfrmLS.ShowDialog()
                sfrmLS.Dispose()
            End If
            lHGB = Nothing
        ElseIf sender.GetType.Name = "Label" Then
            Dim llbl As Label = DirectCast(sender, Label)
            ' Removes the highlight from the previously active label, found through the "lblLayer"
            ' name plus the old index, before highlighting the new one.
            If (mi_ActiveLayer > -1) Then
                Dim llblTemp As Control
                For Each llblTemp In llbl.Parent.Controls
                    If llblTemp.Name = "lblLayer" & mi_ActiveLayer Then
                        llblTemp.BackColor = System.Drawing.Color.Transparent
                    End If
                Next
            End If
            llbl.BackColor = Color.LightGray
            ms_ActiveLayerId = llbl.Tag.ToString()
            ' Strips the 8-character "lblLayer" prefix to get the layer index; for example
            ' "lblLayer3" gives 3. Labels must keep this naming or CInt throws.
            mi_ActiveLayer = CInt(llbl.Name.Substring(8))
            ' A layer type outside 0 to 9 leaves me_ActiveLayerType at its previous value.
            With mo_Map.Layers(mi_ActiveLayer)
                ' Types 0 to 5 are treated as base layers.
                Select Case .LayerType
                    Case 0, 1, 2, 3, 4, 5 'Single Layer
                        me_ActiveLayerType = LayerType.BaseLayer
                    Case 6, 7, 8, 9 'Multiple Layer
                        me_ActiveLayerType = LayerType.CustomLayer
                End Select
            End With
            llbl = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Root nodes (level 0) are ignored. CheckAllChildNodes changes children's Checked state, which
    ''' raises AfterCheck again; IsLayerNodeProcessing makes those nested events return at once, so
    ''' this handler only updates the node that raised the event.
    ''' </summary>
    Private Sub tvLayers_Checked(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles tvLayers.AfterCheck
        Dim lnd As TreeNode = e.Node
        If IsLayerNodeProcessing OrElse (IsNothing(lnd)) OrElse (lnd.Level <= 0) Then Exit Sub
        Try
            ' Children of the third root node are CFL entries whose Tag is a numeric index into
            ' mo_Map.CFL. Every other node's Tag is a layer ID. The CFL branch does not cascade to
            ' child nodes.
            If (lnd.Parent.Level = 0 AndAlso lnd.Parent.Index = 2) Then
                mo_Map.CFL(CInt(lnd.Tag.ToString())).Visible = lnd.Checked
            Else
                Dim lMapLayer As Layer = mo_Map.Layers(lnd.Tag.ToString())
                If Not IsNothing(lMapLayer) Then
                    Dim lTheme As Theme
                    Select Case mo_Map.Layers.Item(lnd.Tag.ToString()).LayerType
                        Case 0, 1, 2, 3, 4, 5
                            lTheme = mo_Map.Themes.GetActiveTheme()
                            If Not IsNothing(lTheme) Then
                                lTheme.LayerVisibility(lnd.Tag.ToString()) = lnd.Checked
                            End If
                    End Select
                    mo_Map.Layers.Item(lnd.Tag.ToString()).Visible = lnd.Checked
                End If
                IsLayerNodeProcessing = True
                CheckAllChildNodes(lnd, lnd.Checked)
                IsLayerNodeProcessing = False
            End If
        Catch ex As Exception
            ShowErrorMessage(ex)
        End Try

        picMap.Refresh()

    End Sub

    ''' <summary>
    ''' Left or right click first stores the selection. For a CFL node, mi_ActiveLayer and
    ''' ms_ActiveLayerId both hold the CFL index. For a layer node, the index comes from LayerIndex
    ''' on the ID; if the ID is not found, the previous index is left untouched.
    ''' </summary>
    Private Sub tvLayers_Clicked(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeNodeMouseClickEventArgs) Handles tvLayers.NodeMouseClick
        Dim lnd As TreeNode = e.Node
        If Not IsNothing(lnd) AndAlso (lnd.Level >= 1) Then
            If (lnd.Parent.Level = 0 AndAlso lnd.Parent.Index = 2) Then
                mi_ActiveLayer = CInt(lnd.Tag.ToString())
                ms_ActiveLayerId = lnd.Tag.ToString()
                me_ActiveLayerType = LayerType.CFL
            Else
                Dim lMapLayer As Layer
                ms_ActiveLayerId = lnd.Tag.ToString()
                lMapLayer = mo_Map.Layers(ms_ActiveLayerId)
                If Not IsNothing(lMapLayer) Then
                    mi_ActiveLayer = mo_Map.Layers.LayerIndex(ms_ActiveLayerId)
                    With lMapLayer
                        Select Case .LayerType
                            Case 0, 1, 2, 3, 4, 5 'Single Layer
                                me_ActiveLayerType = LayerType.BaseLayer
                            Case 6, 7, 8, 9 'Multiple Layer
                                me_ActiveLayerType = LayerType.CustomLayer
                        End Select
                    End With
                End If
            End If
            ' Right click opens cmLayer with items enabled by kind. A CFL node allows edit and
            ' delete only. Layer types 0 to 5 allow label settings and zoom, but not layer
            ' settings or delete. Types 6 to 9 allow all items except CFL edit. An unknown layer
            ' ID sets mi_ActiveLayer to -1 and shows no menu.
            If (e.Button = Windows.Forms.MouseButtons.Right) Then
                If (mi_ActiveLayer > -1) Then
                    If (lnd.Parent.Level = 0 AndAlso lnd.Parent.Index = 2) Then
                        ms_ActiveLayerId = lnd.Tag.ToString()
                        mi_ActiveLayer = CInt(lnd.Tag.ToString())
                        mnuLabelSettings.Enabled = False
                        mnuCFLEdit.Enabled = True
                        mnuZoomToLayer.Enabled = False
                        mnuLayerSettings.Enabled = False
                        mnuDelete.Enabled = True
                        me_ActiveLayerType = LayerType.CFL
                        Me.cmLayer.Show(CType(sender, Control), e.Location)
                    Else
                        Dim lMapLayer As Layer = mo_Map.Layers(lnd.Tag.ToString())
                        If Not IsNothing(lMapLayer) Then
                            mi_ActiveLayer = mo_Map.Layers.LayerIndex(lnd.Tag.ToString())
                            With lMapLayer
                                Select Case .LayerType
                                    Case 0, 1, 2, 3, 4, 5 'Single Layer
                                        mnuLabelSettings.Enabled = True
                                        mnuLayerSettings.Enabled = False
                                        mnuCFLEdit.Enabled = False
                                        mnuDelete.Enabled = False
                                        mnuZoomToLayer.Enabled = True
                                    Case 6, 7, 8, 9 'Multiple Layer
                                        mnuLabelSettings.Enabled = True
                                        mnuCFLEdit.Enabled = False
                                        mnuLayerSettings.Enabled = True
                                        mnuDelete.Enabled = True
                                        mnuZoomToLayer.Enabled = True
                                End Select
                            End With
                            Me.cmLayer.Show(CType(sender, Control), e.Location)
                        Else
                            mi_ActiveLayer = -1
                        End If
                    End If
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Shows the same context menu for the tree's currently selected node when the pane itself is
    ''' right-clicked. CFL selections are skipped here.
    ''' </summary>
    Private Sub xptbsLayers_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles xptbsLayers.MouseUp
        Dim lnd As TreeNode = Me.tvLayers.SelectedNode
        If Not IsNothing(lnd) AndAlso (lnd.Level > 0) AndAlso (mi_ActiveLayer > -1) AndAlso (me_ActiveLayerType <> LayerType.CFL) AndAlso (e.Button = Windows.Forms.MouseButtons.Right) Then
            Dim llblTemp As Control = DirectCast(sender, Control)
            With mo_Map.Layers(mi_ActiveLayer)

                Select Case .LayerType
                    Case 0, 1, 2, 3, 4, 5 'Single Layer
                        mnuLabelSettings.Enabled = True
                        mnuLayerSettings.Enabled = False
                        mnuDelete.Enabled = False
                        mnuZoomToLayer.Enabled = True

                    Case 6, 7, 8, 9 'Multiple Layer
                        mnuLabelSettings.Enabled = True
                        mnuLayerSettings.Enabled = True
                        mnuDelete.Enabled = True
                        mnuZoomToLayer.Enabled = True
                End Select
            End With
            ' The menu opens 5 pixels below the top and halfway across. CInt rounds halves to
            ' even, so a width of 201 gives 100.5, which becomes x = 100.
            Me.cmLayer.Show(CType(sender, Control), New System.Drawing.Point(CInt(llblTemp.Width / 2), 5))
            llblTemp = Nothing
        End If
    End Sub

    ''' <summary>
    ''' The first child is the legend panel. It is kept at the pane's width and 40 pixels shorter
    ''' than the pane, leaving room for the header strip.
    ''' </summary>
    Private Sub xptbsLayers_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles xptbsLayers.Resize
        If (Me.xptbsLayers.Controls.Count > 0) Then
            Me.xptbsLayers.Controls(0).Width = Me.xptbsLayers.Width
            Me.xptbsLayers.Controls(0).Height = Me.xptbsLayers.Height - 40
        End If
    End Sub

    Private Sub xptbsLayers_Collapsed(ByVal sender As Object, ByVal e As System.EventArgs) Handles xptbsLayers.Collapsed
        ' 40 pixels leaves only the header strip visible; the 210 set on expand restores room for
        ' the toolbars and legend.
        Me.pnlLayers.Height = 40
        Me.tbLayers1.Visible = False
        Me.tbLayers2.Visible = False
    End Sub

    Private Sub xptbsLayers_Expanded(ByVal sender As Object, ByVal e As System.EventArgs) Handles xptbsLayers.Expanded
        Me.pnlLayers.Height = 210
        Me.tbLayers1.Visible = True
        Me.tbLayers2.Visible = True
        ' The legend is built on a lowest-priority background thread, and only while the first
        ' root node still has no children, so it is built once rather than on every expand.
        If (Me.tvLayers.Nodes(0).Nodes.Count = 0) Then
            ThreadLayerLegend = New Threading.Thread(AddressOf ThreadProc)
            ThreadLayerLegend.Priority = ThreadPriority.Lowest
            ThreadLayerLegend.Start()
        End If
    End Sub

    ''' <summary>
    ''' Buttons are told apart by ImageIndex. Indexes 0 to 4 reuse the context menu handlers, which
    ''' reset mi_ActiveLayer to -1, so each move needs a fresh selection. Index 5 does nothing
    ''' inside the Select.
    ''' </summary>
    Private Sub tbLayers_ButtonClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolBarButtonClickEventArgs) Handles tbLayers1.ButtonClick
        If (mi_ActiveLayer > -1) Then
            Select Case e.Button.ImageIndex
                Case 0
                    Me.mnuUp_Click(Nothing, New EventArgs())
                Case 1
                    Me.mnuDown_Click(Nothing, New EventArgs())
                Case 2
                    Me.mnuTop_Click(Nothing, New EventArgs())
                Case 3
                    Me.mnuBottom_Click(Nothing, New EventArgs())
                Case 4
                    Me.mnuZoomToLayer_Click(Nothing, New EventArgs())
                Case 5
            End Select
            SetLayerLegend()
        End If
        ' Adding a CFL (image index 5) does not depend on a selection. It opens the same dialog
        ' with index -1, as tbbAddCFL does.
        If (e.Button.ImageIndex = 5) Then
            mb_Paint = False
            SetMapImage()
            Dim lfrmcfl As New frmMapCFL(mo_Map, -1)
            lfrmcfl.ShowDialog()
            lfrmcfl.Dispose()
            lfrmcfl = Nothing
            SetLayerLegend()
            picMap.Image = Nothing
            mb_Paint = True
            picMap.Refresh()
        End If
    End Sub

    ''' <summary>
    ''' Buttons are matched by name. Each branch wraps its dialog in the paint-suspend, SetMapImage,
    ''' SetLayerLegend, restore sequence.
    ''' </summary>
    Private Sub tbLayers2_ButtonClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolBarButtonClickEventArgs) Handles tbLayers2.ButtonClick
        Select Case e.Button.Name
            Case tbbAddLayer.Name
                mb_Paint = False
                SetMapImage()
                ' A normal layer is passed the checked state of the main toolbar's Layers button.
                ' A base layer always gets False.
                Dim lfrmlayer As New frmMapAddLayer(mo_Map, picMap, mb_Paint, Me.DI5_ToolBar1.Buttons.Item(UC.DI_UCToolbarControl.ButtonTypes.Layers).Checked)
                lfrmlayer.BaseLayer = False
                lfrmlayer.ShowDialog()
                lfrmlayer.Dispose()
                SetLayerLegend()
                picMap.Image = Nothing
                mb_Paint = True
            Case tbbAddBaseLayer.Name
                mb_Paint = False
                SetMapImage()
                Dim lfrmlayer As New frmMapAddLayer(mo_Map, picMap, mb_Paint, False)
                lfrmlayer.BaseLayer = True
                lfrmlayer.ShowDialog()
                lfrmlayer.Dispose()
                SetLayerLegend()
                picMap.Image = Nothing
                mb_Paint = True
            Case tbbAddBuffer.Name
                mb_Paint = False
                SetMapImage()
                ' Clears the previous radius and points first, so a cancelled dialog leaves no
                ' earlier buffer in effect.
                mfBufferRadius = 0.0!
                moBufferPts = Nothing
                Try
                    ' Any error while creating the buffer folder is ignored at this point.
                    If Not Directory.Exists(gsFldrStock & "Map\Buffer") Then
                        Directory.CreateDirectory(gsFldrStock & "Map\Buffer")
                    End If
                Catch exp As Exception

                End Try
                Dim lfrmBuffer As New frmMapBuffer(mo_Map)
                If (lfrmBuffer.ShowDialog() <> Windows.Forms.DialogResult.Cancel) Then
                    msBufferName = lfrmBuffer.txtName.Text
                    ' The dialog value is doubled; for example, a radius of 5 stores 10 in
                    ' mfBufferRadius.
                    mfBufferRadius = CType((lfrmBuffer.nudRadius.Value * 2), Single)
                    msBufferTargetId = lfrmBuffer.cboTargetLayerId.Text
                    ' The Custom option only stores the style and switches the form into the
                    ' Buffer map action. Otherwise a buffer layer is built immediately from the
                    ' chosen reference layer.
                    If (lfrmBuffer.rbCustom.Checked) Then
                        meBufferStyle = lfrmBuffer.cboStyle.SelectedIndex
                        meMapAction = frmMap.MapAction.Buffer
                    Else

                        Dim lrefLayer As Layer = mo_Map.Layers(lfrmBuffer.cboReferenceLayerId.Text)
                        Dim lNewLayer As Layer = mo_Map.CreateBufferLayer(lrefLayer, mfBufferRadius)
                        ' The ID joins the reference ID, its layer type number, the radius and
                        ' "_Buffer", then passes the result through GetValidFileName. For example,
                        ' ID "Roads", type 2 and radius 10 give "Roads210_Buffer" before cleaning.
                        lNewLayer.ID = DICommon.GetValidFileName(lrefLayer.ID & lrefLayer.LayerType & mfBufferRadius & "_Buffer")
                        ' Prepends "Copy Of " repeatedly until no shapefile with that ID exists in
                        ' the buffer folder.
                        While (System.IO.File.Exists(Path.Combine(gsFldrStock & "Map\Buffer", Path.GetFileName(lNewLayer.ID & ".shp"))) = True)
                            lNewLayer.ID = "Copy Of " & lNewLayer.ID
                        End While
                        lNewLayer.BufferTargetLayerId = msBufferTargetId
                        lNewLayer.LayerName = msBufferName
                        lNewLayer.LayerPath = gsFldrStock & "Map\Buffer"

                        ' Removes only the first existing layer whose ID matches
                        ' case-insensitively, so the new layer replaces it instead of adding a
                        ' duplicate.
                        For llLayerCounter As Integer = 0 To mo_Map.Layers.Count - 1
                            If (mo_Map.Layers(llLayerCounter).ID.ToUpper() = lNewLayer.ID.ToUpper()) Then
                                mo_Map.Layers.Remove(mo_Map.Layers(llLayerCounter))
                                Exit For
                            End If
                        Next
                        mo_Map.Layers.Add(lNewLayer)
                        ' The shapefile is written after the layer is added to the map, using the
                        ' final ID as the file name.
                        ShapeFileReader.CreateShapefile(lNewLayer, gsFldrStock & "Map\Buffer", lNewLayer.ID)


                        lNewLayer = Nothing
                    End If
                End If
                lfrmBuffer.Dispose()
                SetLayerLegend()
                picMap.Image = Nothing
                mb_Paint = True
            Case tbbAddCFL.Name
                mb_Paint = False
                SetMapImage()
                Dim lfrmcfl As New frmMapCFL(mo_Map, -1)
                lfrmcfl.ShowDialog()
                lfrmcfl.Dispose()
                lfrmcfl = Nothing
                SetLayerLegend()
                picMap.Image = Nothing
                mb_Paint = True
                picMap.Refresh()
        End Select
    End Sub

#End Region

#Region "Insets Pane Events"

    ''' <summary>
    ''' Draws the whole map onto a bitmap the size of picMap, encodes it as PNG into memory and
    ''' loads picMap.Image from that stream. The stream is not disposed here, because an image from
    ''' Image.FromStream needs its stream for the image's lifetime.
    ''' </summary>
    Private Sub SetInsetImage(ByVal Index As Integer)
        Dim lmsImage As New MemoryStream()
        Dim lbm As Bitmap = New Bitmap(picMap.Width, picMap.Height)
        Dim lg As Graphics = Graphics.FromImage(lbm)
        mo_Map.DrawMap("", lg)
        lbm.Save(lmsImage, Drawing.Imaging.ImageFormat.Png)
        picMap.Image = Image.FromStream(lmsImage)
        lbm.Dispose()
        lg.Dispose()
        lmsImage = Nothing
    End Sub

    ''' <summary>
    ''' Rebuilds the inset legend from scratch. Row -1 stands for the main map and has a radio
    ''' button and label but no checkbox. Each inset row adds a visibility checkbox. Rows are 25
    ''' pixels apart: the third row (lliCount 2) puts its radio at 50, checkbox at 53 and label at
    ''' 52. With no insets the pane is left empty, without even the main map row.
    ''' </summary>
    Private Sub SetInsetLegend()
        With Me.xptbsInsets
            .Controls.Clear()
            If (mo_Map.Insets.Count = 0) Then Return
            Dim lLegend As RTLPanel = New RTLPanel()
            lLegend.Mirrored = gbRTL
            lLegend.Name = "pnlInsetLegend"
            lLegend.Top = 40
            lLegend.Height = .Height - 40
            lLegend.Width = .Width
            lLegend.BackColor = Color.Transparent
            lLegend.AutoScroll = True
            Dim lliCount As Integer = 0
            For lliIndex As Integer = -1 To mo_Map.Insets.Count - 1
                ' lInset is assigned only for real insets and read only in the branch for index
                ' above -1.
                Dim lInset As Inset
                If lliIndex > -1 Then
                    lInset = mo_Map.Insets(lliIndex)
                End If
                Dim lrb As RadioButton = New RadioButton()
                lrb.Name = "rbInset" & lliIndex

                ' SelIndex -1 means the main map, so the main map row starts checked when no inset
                ' is selected.
                If (mo_Map.Insets.SelIndex = lliIndex) Then
                    lrb.Checked = True
                End If
                lrb.TextAlign = ContentAlignment.BottomLeft
                lrb.Left = 5
                lrb.Width = 15
                lrb.Top = lliCount * 25
                ' The Tag carries the row's index (-1 for the main map), which the click handler
                ' reads back.
                lrb.Tag = lliIndex
                AddHandler lrb.Click, AddressOf xptbsInsets_Click

                Dim lchk As CheckBox = New CheckBox()
                lchk.Name = "chkInset" & lliIndex
                lchk.Left = 20
                lchk.Top = 3 + lliCount * 25
                lchk.Height = 16
                lchk.Width = 16
                lchk.Tag = lliIndex
                AddHandler lchk.Click, AddressOf xptbsInsets_Click


                Dim llblLayer As Label = New Label()
                llblLayer.Name = "lblInset" & lliIndex
                If lliIndex = -1 Then
                    llblLayer.Text = GetLngStringValue(GetLanguageFile, "MAP")
                    oToolTip.SetToolTip(llblLayer, "Default")
                Else
                    lchk.Checked = lInset.Visible
                    llblLayer.Text = lInset.Name
                    oToolTip.SetToolTip(llblLayer, lInset.Name)
                End If
                llblLayer.TextAlign = ContentAlignment.BottomLeft
                llblLayer.AutoSize = True
                llblLayer.Left = 35
                llblLayer.Top = 2 + lliCount * 25

                lLegend.Controls.Add(lrb)
                If lliIndex > -1 Then lLegend.Controls.Add(lchk)
                lLegend.Controls.Add(llblLayer)
                lliCount = lliCount + 1
            Next
            .Controls.Add(lLegend)
        End With
    End Sub

    ''' <summary>
    ''' Selecting the main map row restores the full extent, disposes any inset file image, resumes
    ''' painting at normal size and re-enables the toolbar. Selecting an inset stops painting,
    ''' stretches a static image and disables the toolbar.
    ''' </summary>
    Private Sub xptbsInsets_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles xptbsInsets.Click
        If sender.GetType().Name = "RadioButton" Then
            Dim lrb As RadioButton = CType(sender, RadioButton)
            mo_Map.Insets.SelIndex = CInt(lrb.Tag)
            If CInt(lrb.Tag) = -1 Then
                mo_Map.Insets.SelIndex = -1
                mo_Map.SetFullExtent()
                picMap.Image = Nothing
                If Not IsNothing(mo_InsetFileImage) Then
                    mo_InsetFileImage.Dispose()
                    mo_InsetFileImage = Nothing
                End If
                mb_Paint = True
                picMap.SizeMode = PictureBoxSizeMode.Normal
                picMap.Refresh()
                DI5_ToolBar1.Enabled = True
                EnableDI5_ToolBar1_AllButtons(True)
            Else
                mb_Paint = False
                picMap.SizeMode = PictureBoxSizeMode.StretchImage
                Dim lInset As Inset = mo_Map.Insets(CInt(lrb.Tag))
                ' The old file image is disposed only after picMap has been given its replacement,
                ' so the picture box never refers to a disposed image.
                Dim lOldImage As Image = mo_InsetFileImage
                mo_InsetFileImage = Nothing
                If IsNothing(lInset.InsetImage) Then
                    ' An inset without its own InsetImage uses a cached EMF in the temp folder,
                    ' named from the inset name and index, and renders it at the map's size only
                    ' if that file is missing. An existing file is reused as it is.
                    Dim lImage = gsFldrStock & "Temp/Inset" & lInset.Name & CInt(lrb.Tag) & ".emf"
                    If Not System.IO.File.Exists(lImage) Then
                        mo_Map.GetInsetImage(gsFldrStock & "Temp", "emf", CInt(mo_Map.Width), CInt(mo_Map.Height), CInt(lrb.Tag), "Inset" & lInset.Name)
                    End If
                    mo_InsetFileImage = Image.FromFile(lImage)
                    picMap.Image = mo_InsetFileImage
                Else
                    picMap.Image = lInset.InsetImage
                End If
                If Not IsNothing(lOldImage) Then lOldImage.Dispose()


                DI5_ToolBar1.Enabled = False
                EnableDI5_ToolBar1_AllButtons(False)
            End If
            lrb = Nothing
        ElseIf sender.GetType().Name = "CheckBox" Then
            Dim llchk As CheckBox = CType(sender, CheckBox)
            ' A checkbox Tag is an inset index, so toggling it changes that inset's Visible flag
            ' directly.
            mo_Map.Insets.Item(CInt(llchk.Tag)).Visible = llchk.Checked
            llchk = Nothing
        ElseIf sender.GetType().Name = "Button" Then
        End If
    End Sub

    Private Sub xptbsInsets_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles xptbsInsets.Resize
        ' Keeps the inset legend panel filling the pane below the 40-pixel header, as the layers
        ' pane does.
        If (Me.xptbsInsets.Controls.Count > 0) Then
            Me.xptbsInsets.Controls(0).Width = Me.xptbsInsets.Width
            Me.xptbsInsets.Controls(0).Height = Me.xptbsInsets.Height - 40
        End If
    End Sub

#End Region

#Region "Context Menu Click - Up / Top / Down / Bottom"

    ''' <summary>
    ''' For CFL entries, "top" means index 0. For example, with [A,B,C,D] and C active, Insert(0,C)
    ''' gives [C,A,B,C,D], and removing index 3 leaves [C,A,B,D]. Map layers use MoveToBottom for
    ''' this item instead.
    ''' </summary>
    Private Sub mnuTop_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuTop.Click
        If (me_ActiveLayerType = LayerType.CFL) Then
            If (mi_ActiveLayer > 0) Then
                mo_Map.CFL.Insert(0, mo_Map.CFL(mi_ActiveLayer))
                mo_Map.CFL.RemoveAt(mi_ActiveLayer + 1)
            End If
        Else
            mo_Map.Layers.MoveToBottom(mi_ActiveLayer)
        End If
        Me.SetLayerLegend()
        Me.picMap.Refresh()
        mi_ActiveLayer = -1
    End Sub

    Private Sub mnuUp_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuUp.Click
        If (me_ActiveLayerType = LayerType.CFL) Then
            If (mi_ActiveLayer > 0) Then
                ' With [A,B,C,D] and index 2, Insert(1,C) gives [A,C,B,C,D]. The old copy has
                ' shifted to index 3, so RemoveAt(3) leaves [A,C,B,D].
                mo_Map.CFL.Insert(mi_ActiveLayer - 1, mo_Map.CFL(mi_ActiveLayer))
                mo_Map.CFL.RemoveAt(mi_ActiveLayer + 1)
            End If
        Else
            ' Map layers move with MoveDown for this item, while CFL entries move toward index 0.
            mo_Map.Layers.MoveDown(mi_ActiveLayer)
        End If
        Me.SetLayerLegend()
        Me.picMap.Refresh()
        mi_ActiveLayer = -1
    End Sub

    Private Sub mnuDown_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuDown.Click
        If (me_ActiveLayerType = LayerType.CFL) Then
            ' The guard keeps the Insert index no greater than Count. With [A,B,C,D] and index 1,
            ' Insert(3,B) gives [A,B,C,B,D], and RemoveAt(1) leaves [A,C,B,D].
            If (mi_ActiveLayer < mo_Map.CFL.Count - 1) Then
                mo_Map.CFL.Insert(mi_ActiveLayer + 2, mo_Map.CFL(mi_ActiveLayer))
                mo_Map.CFL.RemoveAt(mi_ActiveLayer)
            End If
        Else
            ' Map layers move with MoveUp for this item, while CFL entries move toward the end of
            ' the list.
            mo_Map.Layers.MoveUp(mi_ActiveLayer)
        End If
        Me.SetLayerLegend()
        Me.picMap.Refresh()
        mi_ActiveLayer = -1
    End Sub

    Private Sub mnuBottom_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuBottom.Click
        If (me_ActiveLayerType = LayerType.CFL) Then
            ' Appends a copy, then removes the original, whose index has not shifted. With
            ' [A,B,C,D] and index 1 the result is [A,C,D,B]. The last entry is left in place.
            If (mi_ActiveLayer < mo_Map.CFL.Count - 1) Then
                mo_Map.CFL.Add(mo_Map.CFL(mi_ActiveLayer))
                mo_Map.CFL.RemoveAt(mi_ActiveLayer)
            End If
        Else
            ' Map layers use MoveToTop for this item.
            mo_Map.Layers.MoveToTop(mi_ActiveLayer)
        End If
        Me.SetLayerLegend()
        Me.picMap.Refresh()
        ' Each reorder clears the selection, so mnuUp, mnuDown, mnuTop and mnuBottom act only once
        ' per selection.
        mi_ActiveLayer = -1
    End Sub

#End Region

End Class
