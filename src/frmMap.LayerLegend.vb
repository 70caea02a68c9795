' Handles the theme-legend task box and the layer tree of the map form. The shared click handler
' edits the themes in mo_Map from the legend: visibility, the highlighted active theme,
' expand/collapse state, and border, colour, symbol or label styling; each change ends with a
' picMap refresh. Resize and expand/collapse handlers keep the legend panels sized. SetLayerLegend
' rebuilds the layer tree's first four root nodes from mo_Map.Layers and mo_Map.CFL through
' CreateLayerNode and the recursive AddLayerNodeInTree. GetThemesClone returns a deep copy of the
' themes.
Imports GaltaRio.Lib.DI_LibBAL.UI
Imports GaltaRio.Lib.DI_LibBAL.UI.Presentations
Imports GaltaRio.Lib.DI_LibBAL.UI.Presentations.Map
Imports GaltaRio.Lib.DI_LibDAL.DB
Imports GaltaRio.Lib.DI_LibBAL.Utility
Imports GaltaRio.Lib.DI_LibSDMX

Partial Public Class frmMap
    Inherits GaltaRio.UC.DI_UCRTLControl.RTLForm


#Region " Icon Button Click "

    ''' <summary>
    ''' One handler serves several control kinds and picks a branch by the sender's exact runtime
    ''' type name, so a subclass of these controls, except RTLPanel, matches no branch and only
    ''' clears ms_ActiveLayerId. m_ThemeLeg is set only in the panel/label highlight branch.
    ''' </summary>
    Private Sub xptbsThemeLegend_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles xptbsThemeLegend.Click
        Dim m_ThemeLeg As GaltaRio.UC.DI_UCRTLControl.RTLPanel   'xpg_Legend
        If sender.GetType().Name = "CheckBox" Then
            Dim lCheckBox As CheckBox = CType(sender, CheckBox)
            ' The theme index is everything after the first eight characters of the control name,
            ' so a name whose ninth character onward is "12" gives theme 12; a non-numeric suffix
            ' throws.
            Dim liIndex As Integer = CType(lCheckBox.Name.Substring(8), Integer)
            ' Visibility changes only while no inset is selected (SelIndex = -1), but the map is
            ' repainted either way.
            If mo_Map.Insets.SelIndex = -1 Then
                mo_Map.Themes(liIndex).Visible = lCheckBox.Checked
            End If
            lCheckBox = Nothing
            picMap.Refresh()
        ElseIf sender.GetType().Name = "RadioButton" Then
            Dim lRadioButton As System.Windows.Forms.RadioButton = CType(sender, System.Windows.Forms.RadioButton)
            Dim liIndex As Integer = CType(lRadioButton.Name.Substring(8), Integer)
            If mo_Map.Insets.SelIndex = -1 Then
                Dim lTheme As Theme
                ' Colour themes are made mutually exclusive: every colour theme is hidden before
                ' the chosen one is shown, and other theme types keep their visibility.
                For Each lTheme In mo_Map.Themes
                    If lTheme.Type = ThemeType.Color Then
                        lTheme.Visible = False
                    End If
                Next
                mo_Map.Themes(liIndex).Visible = True
            End If
            lRadioButton = Nothing
            ' The legend is rebuilt so it reflects the newly visible colour theme before the map
            ' repaints.
            SetThemeLegend()
            picMap.Refresh()
        ElseIf sender.GetType().Name = "RTLPanel" Or (sender.GetType().Name = "Label" AndAlso (CType(sender, System.Windows.Forms.Label).Name.Contains("lblTheme") Or CType(sender, System.Windows.Forms.Label).Name.Contains("lblLegendTitle") Or CType(sender, System.Windows.Forms.Label).Name.Contains("lblLegend"))) Then
            'to highlight the current theme

            '''''''for changing theme border...
            If sender.GetType().Name = "RTLPanel" Then    'Click on Theme panel container...
                ' A click on an inner pnlLegend panel is redirected to its parent theme panel, so
                ' any click inside a theme's area highlights that theme.
                If CType(sender, GaltaRio.UC.DI_UCRTLControl.RTLPanel).Name.Contains("pnlLegend") Then
                    m_ThemeLeg = CType(CType(sender, GaltaRio.UC.DI_UCRTLControl.RTLPanel).Parent, GaltaRio.UC.DI_UCRTLControl.RTLPanel)
                Else
                    m_ThemeLeg = CType(sender, GaltaRio.UC.DI_UCRTLControl.RTLPanel)
                End If
            ElseIf sender.GetType().Name = "Label" Then
                ' Legend labels sit two levels below the theme panel (label, legend panel, theme
                ' panel), while lblTheme labels sit directly in it. The lblLegendTitle test is
                ' listed first, though "lblLegend" matches both names.
                If CType(sender, System.Windows.Forms.Label).Name.Contains("lblLegendTitle") Or CType(sender, System.Windows.Forms.Label).Name.Contains("lblLegend") Then
                    m_ThemeLeg = CType(CType(CType(sender, System.Windows.Forms.Label).Parent, GaltaRio.UC.DI_UCRTLControl.RTLPanel).Parent, GaltaRio.UC.DI_UCRTLControl.RTLPanel)
                ElseIf CType(sender, System.Windows.Forms.Label).Name.Contains("lblTheme") Then
                    m_ThemeLeg = CType(CType(sender, System.Windows.Forms.Label).Parent, GaltaRio.UC.DI_UCRTLControl.RTLPanel)
                End If
            End If

            If Not IsNothing(m_ThemeLeg) Then
                With m_ThemeLeg
                    ' Acts only when the panel is not already highlighted, so clicking the active
                    ' theme again changes nothing.
                    If .BorderStyle = BorderStyle.None Then
                        Dim oCtrl As Control
                        ' Every pnlTheme panel in the first child container is reset before this
                        ' one gets the sunken border and grey background, so only one theme looks
                        ' active.
                        For Each oCtrl In xptbsThemeLegend.Controls(0).Controls
                            If oCtrl.Name.StartsWith("pnlTheme") Then
                                DirectCast(oCtrl, GaltaRio.UC.DI_UCRTLControl.RTLPanel).BorderStyle = BorderStyle.None
                                DirectCast(oCtrl, GaltaRio.UC.DI_UCRTLControl.RTLPanel).BackColor = Color.Transparent
                            End If
                        Next

                        .BorderStyle = BorderStyle.Fixed3D
                        .BackColor = ColorTranslator.FromHtml("#E8E8E8")
                        ' The active theme index is looked up from the panel's Tag, so each theme
                        ' panel's Tag must identify its theme in mo_Map.Themes.
                        mi_ActiveTheme = mo_Map.Themes.ItemIndex(m_ThemeLeg.Tag)
                    End If
                End With
            End If
            ''''''for expanding theme legend panel
        ElseIf sender.GetType().Name = "Button" Then
            Dim lButton As System.Windows.Forms.Button = DirectCast(sender, System.Windows.Forms.Button)
            Dim liIndex As Integer = CType(lButton.Name.Substring(8), Integer)
            lButton = Nothing
            ' Finds the theme panel whose name ends with the same index as the button, then
            ' toggles its height.
            For Each oCtrl As Control In xptbsThemeLegend.Controls(0).Controls
                If oCtrl.Name = "pnlTheme" & liIndex Then
                    ' A collapsed panel is cut off exactly at the top of its fourth child control,
                    ' and the full height is kept in the button's Tag. For example, with
                    ' Controls(3).Top = 40 and Tag = 120, each click switches the height between
                    ' 40 and 120.
                    If oCtrl.Height = oCtrl.Controls(3).Top Then
                        oCtrl.Height = CType(DirectCast(sender, System.Windows.Forms.Button).Tag, Integer)
                        mo_Map.Themes(liIndex).LegendIsExpanded = True
                        ' The button image is swapped only if the image file exists, so a missing
                        ' file leaves the old icon while the panel still toggles.
                        If IO.File.Exists(IO.Path.Combine(gsFldrCommonImages, "ThemeCollapse.png")) Then
                            SetButtonBackgroundImage(DirectCast(sender, System.Windows.Forms.Button), IO.Path.Combine(gsFldrCommonImages, "ThemeCollapse.png"))
                        End If
                    Else
                        oCtrl.Height = oCtrl.Controls(3).Top
                        mo_Map.Themes(liIndex).LegendIsExpanded = False
                        If IO.File.Exists(IO.Path.Combine(gsFldrCommonImages, "ThemeExpand.png")) Then
                            SetButtonBackgroundImage(DirectCast(sender, System.Windows.Forms.Button), IO.Path.Combine(gsFldrCommonImages, "ThemeExpand.png"))
                        End If
                    End If

                End If
            Next
        ElseIf sender.GetType().Name = "Label" Then     'Click on Theme Legend change border color
            Dim lbl As Label = CType(sender, Label)
            ' The label's Tag holds the theme index, so every border and colour label must carry
            ' it.
            Dim liThemeIndex As Integer = CType(lbl.Tag, Integer)
            ''''''for changing legend border color...
            Dim liIndexColor As Integer
            ' Border labels edit the whole theme's border colour; Cancel leaves both the theme and
            ' the label unchanged.
            If lbl.Name.StartsWith("lblBorder") Then
                ClrDlg.Color = lbl.BackColor
                If ClrDlg.ShowDialog <> Windows.Forms.DialogResult.Cancel Then
                    mo_Map.Themes(liThemeIndex).BorderColor = ClrDlg.Color
                    lbl.BackColor = ClrDlg.Color
                    picMap.Refresh()
                End If
            ElseIf lbl.Name.StartsWith("lblColor") Then   'Click on legend color label
                Dim lTheme As Theme = mo_Map.Themes(liThemeIndex)
                Dim lsIndLegend As String = ""
                Dim lLegend As Legend

                ' For multi-legend themes the name suffix holds "colourIndex:legendKey". For
                ' example, a suffix "2:abc" gives legend 2 in the collection stored under key
                ' "abc"; otherwise the suffix is a plain index into lTheme.Legends.
                If lTheme.MultiLegend Then
                    liIndexColor = lbl.Name.Substring(8).Split(CType(":", Char))(0)
                    lsIndLegend = lbl.Name.Substring(8).Split(CType(":", Char))(1)
                Else
                    liIndexColor = CType(lbl.Name.Substring(8), Integer)
                End If


                ' Symbol legends are edited in place by the modal symbol form, then the label's
                ' 16x13 swatch is redrawn from the edited legend.
                If lTheme.Type = ThemeType.Symbol Then
                    Try
                        If lsIndLegend = "" Then
                            lLegend = lTheme.Legends(liIndexColor)
                        Else
                            lLegend = CType(lTheme.MultiLegendCol(lsIndLegend), Legends)(liIndexColor)
                        End If

                        Dim frmSymbol As New frmMapSymbol(lLegend, frmMapSymbol.ObjectType.BreakLegend)
                        frmSymbol.DbUserPreference = mo_Map.UserPreference
                        frmSymbol.ShowDialog()
                        frmSymbol.Dispose()
                        frmSymbol = Nothing

                        'set Label Image in XpTaskBox
                        Dim lMapBitmap As New Bitmap(16, 13)
                        Dim g As Graphics = Graphics.FromImage(lMapBitmap)
                        Dim ms As New IO.MemoryStream

                        g.Clear(Color.Transparent)
                        ' With no symbol image path, or a path to a missing file, the swatch shows
                        ' the marker character in the legend's font and colour; otherwise it shows
                        ' the image scaled to 16x13.
                        If lLegend.SymbolImage = "" OrElse Not IO.File.Exists(lLegend.SymbolImage) Then
                            g.DrawString(CType(lLegend.MarkerChar, String), lLegend.MarkerFont, New SolidBrush(lLegend.Color), 0, 0)
                        Else
                            g.DrawImage(GetImage(lLegend.SymbolImage, 16, 13), 0, 0, 16, 13)
                        End If
                        ' The swatch goes through a PNG memory stream. The stream is deliberately
                        ' not closed, because an image created by Image.FromStream needs its
                        ' stream open for as long as the image is used.
                        lMapBitmap.Save(ms, System.Drawing.Imaging.ImageFormat.Png)
                        lbl.Image = System.Drawing.Image.FromStream(ms)

                        lMapBitmap.Dispose()
                        g.Dispose()
                        ms = Nothing

                        picMap.Refresh()

                    Catch ex As Exception
                        ' Errors from the symbol form or the drawing are shown to the user instead
                        ' of propagating out of the click handler.
                        ShowErrorMessage(ex)
                    End Try
                ElseIf lTheme.Type = ThemeType.Label Then
                    If lsIndLegend = "" Then
                        lLegend = lTheme.Legends(liIndexColor)
                    Else
                        lLegend = CType(lTheme.MultiLegendCol(lsIndLegend), Legends)(liIndexColor)
                    End If
                    ' Map painting is suspended while the modal label form is open: mb_Paint is
                    ' cleared and SetMapImage is called first. Afterwards picMap.Image is cleared
                    ' and painting is re-enabled.
                    mb_Paint = False
                    SetMapImage()

                    Dim frmLabel As frmMapLabel = New frmMapLabel(lLegend)
                    frmLabel.ShowDialog()
                    frmLabel.Dispose()
                    frmLabel = Nothing

                    picMap.Image = Nothing
                    mb_Paint = True

                    ' The label's back colour is updated from the legend after the label form may
                    ' have changed it.
                    lbl.BackColor = lLegend.Color
                    picMap.Refresh()
                Else
                    ' Every remaining theme type starts from a colour dialog seeded with the
                    ' label's current colour; nothing changes on Cancel.
                    ClrDlg.Color = lbl.BackColor
                    If ClrDlg.ShowDialog <> Windows.Forms.DialogResult.Cancel Then
                        If lTheme.Type = ThemeType.Color Then

                            If lsIndLegend = "" Then
                                lTheme.Legends(liIndexColor).Color = ClrDlg.Color
                            Else
                                CType(lTheme.MultiLegendCol(lsIndLegend), Legends)(liIndexColor).Color = ClrDlg.Color
                            End If
                            lbl.BackColor = ClrDlg.Color
                        ElseIf lTheme.Type = ThemeType.Hatch Then
                            If lsIndLegend = "" Then
                                lLegend = lTheme.Legends(liIndexColor)
                            Else
                                lLegend = CType(lTheme.MultiLegendCol(lsIndLegend), Legends)(liIndexColor)
                            End If
                            lLegend.Color = ClrDlg.Color

                            ' A hatch swatch is redrawn with the legend's fill style in the new
                            ' colour on a transparent background, using the same PNG-stream step
                            ' as symbols.
                            Dim hbrush As New Drawing2D.HatchBrush(lLegend.FillStyle, lLegend.Color, Color.Transparent)
                            Dim mLegBitmap As New Bitmap(16, 13)
                            Dim g As Graphics = Graphics.FromImage(mLegBitmap)
                            Dim ms As New IO.MemoryStream
                            g.Clear(Color.Transparent)
                            g.FillRectangle(hbrush, 0, 0, 16, 13)
                            mLegBitmap.Save(ms, System.Drawing.Imaging.ImageFormat.Png)
                            lbl.Image = System.Drawing.Image.FromStream(ms)
                            mLegBitmap.Dispose()
                            g.Dispose()
                            ms = Nothing
                            hbrush.Dispose()
                        ElseIf lTheme.Type = ThemeType.Chart Then
                            Dim Subgroups() As String
                            Dim acolor, bcolor As Color
                            ' Chart themes keep one subgroup colour per entry as a decimal ARGB
                            ' string. The index selects the entry, and the whole array is assigned
                            ' back to the property so the theme sees the change.
                            Subgroups = lTheme.SubgroupFillStyle

                            acolor = Color.FromArgb(CType(Subgroups(liIndexColor), Integer))
                            ' The old alpha is kept and only RGB comes from the dialog. For
                            ' example, a stored 0x80FFFFFF with red picked becomes 0x80FF0000,
                            ' stored as "-2130771968".
                            bcolor = Color.FromArgb(acolor.A, ClrDlg.Color)
                            Subgroups(liIndexColor) = bcolor.ToArgb.ToString
                            lTheme.SubgroupFillStyle = Subgroups
                            lbl.BackColor = bcolor

                        End If
                        picMap.Refresh()
                    End If
                End If
                lLegend = Nothing
                lTheme = Nothing
            End If
            lbl = Nothing
        End If
        ' Runs after every branch, so any click in the legend clears the active layer selection.
        ms_ActiveLayerId = ""
    End Sub


    Private Sub SetButtonBackgroundImage(ByVal btn As System.Windows.Forms.Button, ByVal path As String)
        Dim lOldImage As Image = btn.BackgroundImage
        ' The file image is copied into a new Bitmap and released at once, so the file is not held
        ' locked. The previous background image is disposed only after the new one is assigned.
        Using lFileImage As Image = Image.FromFile(path)
            btn.BackgroundImage = New Bitmap(lFileImage)
        End Using
        If lOldImage IsNot Nothing Then lOldImage.Dispose()
    End Sub

#Region " Make Panel Expand/Collapse "

    Private Sub xptbsThemeLegend_Collapsed(ByVal sender As Object, ByVal e As System.EventArgs) Handles xptbsThemeLegend.Collapsed

        ' Collapsing shrinks the step panel to a 40-pixel header and hides tbThemes; expanding
        ' restores 220 pixels and shows it again.
        pnlStep3ThemeLegend.Height = 40
        tbThemes.Visible = False

    End Sub

    Private Sub xptbsThemeLegend_Expanded(ByVal sender As Object, ByVal e As System.EventArgs) Handles xptbsThemeLegend.Expanded

        pnlStep3ThemeLegend.Height = 220
        tbThemes.Visible = True

    End Sub
#End Region

#End Region

    Private Sub xptbsThemeLegend_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles xptbsThemeLegend.Resize
        ' Does nothing until the task box has its inner container. The container fills the width
        ' and leaves 40 pixels of height for the header, and theme panels are kept 20 pixels
        ' narrower than the box.
        If xptbsThemeLegend.Controls.Count > 0 Then
            xptbsThemeLegend.Controls(0).Width = xptbsThemeLegend.Width
            xptbsThemeLegend.Controls(0).Height = xptbsThemeLegend.Height - 40

            For Each ctrl As Control In xptbsThemeLegend.Controls(0).Controls
                If ctrl.Name.StartsWith("pnlTheme") Then
                    ctrl.Width = xptbsThemeLegend.Width - 20
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Makes a deep copy by serializing mo_Map.Themes to memory and reading it back, so the copy
    ''' shares no objects with the live themes. This needs every object reachable from Themes to be
    ''' serializable. Any failure is swallowed and Nothing is returned, so callers must check for
    ''' Nothing.
    ''' </summary>
    Public Function GetThemesClone() As Object
        Dim loThemesClone As Object = Nothing
        Try
            Dim lFormatter As New System.Runtime.Serialization.Formatters.Binary.BinaryFormatter()
            Dim lStream As New System.IO.MemoryStream()
            lFormatter.Serialize(lStream, mo_Map.Themes)
            lStream.Position = 0
            loThemesClone = CType(lFormatter.Deserialize(lStream), Themes)
            lStream.Close()
            lStream.Dispose()
            lStream = Nothing

        Catch
        End Try
        Return loThemesClone
    End Function

#Region " create mapnode and layerdroncode function "


    ''' <summary>
    ''' Invoke marshals SetLayerLegend onto the form's UI thread and blocks the calling thread until
    ''' it finishes.
    ''' </summary>
    Private Sub ThreadProc()
        ' Use Invoke to invoke a method with no parameters.
        Me.Invoke(New MethodInvoker(AddressOf SetLayerLegend))
    End Sub


    Private Sub SetLayerLegend()
        Dim liCount As Integer
        Dim lCFL As CustomFeature
        Dim lLayer As Layer
        Dim liIndex As Integer
        Dim lsLayerId As String = ""

        ' Assumes the tree already has at least four root nodes: underlay layers, feature layers,
        ' custom features and buffers, in that order.
        tvLayers.Nodes(0).Nodes.Clear()
        tvLayers.Nodes(1).Nodes.Clear()
        tvLayers.Nodes(2).Nodes.Clear()
        tvLayers.Nodes(3).Nodes.Clear()

        ' The handler is removed before it is added, so repeated rebuilds do not attach duplicate
        ' Click handlers.
        RemoveHandler tvLayers.Click, AddressOf xptbsLayers_Click
        AddHandler tvLayers.Click, AddressOf xptbsLayers_Click
        tvLayers.ImageList = ilLayer

        Try

            Dim lTreeNode As TreeNode
            ' Layers are walked from last to first, so the tree lists them in reverse collection
            ' order. Layer types not named in the cases get no node.
            For liIndex = mo_Map.Layers.Count - 1 To 0 Step -1
                lLayer = mo_Map.Layers.Item(liIndex)
                Select Case lLayer.LayerType
                    Case ShapeType.Point, ShapeType.Polyline, ShapeType.Polygon, ShapeType.PointCustom, ShapeType.PolyLineCustom, ShapeType.PolygonCustom
                        'Add Underlay Layer Node
                        If Not lLayer.IsDrilledDown Then
                            AddLayerNodeInTree(tvLayers.Nodes(0), lLayer)
                        End If
                    Case ShapeType.Unknown, ShapeType.PointFeature, ShapeType.PolyLineFeature
                        lTreeNode = CreateLayerNode(lLayer)
                        tvLayers.Nodes(1).Nodes.Add(lTreeNode)
                    Case ShapeType.PolygonBuffer
                        lTreeNode = CreateLayerNode(lLayer)
                        tvLayers.Nodes(3).Nodes.Add(lTreeNode)
                End Select
                liCount += 1
            Next
            ' Custom features take their index in mo_Map.CFL as Tag and as the suffix of their
            ' node name, so the nodes must be rebuilt whenever that collection changes order.
            For liIndex = 0 To mo_Map.CFL.Count - 1
                lCFL = mo_Map.CFL.Item(liIndex)
                lTreeNode = New TreeNode
                lTreeNode.Name = "chkCFL" & liIndex
                lTreeNode.Checked = lCFL.Visible
                lTreeNode.Text = lCFL.Name
                lTreeNode.Tag = liIndex
                ' Node fonts are one point smaller than the user's preferred language font.
                lTreeNode.NodeFont = New Font(mo_Map.UserPreference.Language.FontName, mo_Map.UserPreference.Language.FontSize - 1, mo_Map.UserPreference.Language.FontStyle)
                lTreeNode.ToolTipText = lCFL.Name
                lTreeNode.SelectedImageIndex = ilLayer.Images.IndexOfKey("custom_feature.gif")
                lTreeNode.ImageIndex = ilLayer.Images.IndexOfKey("custom_feature.gif")
                tvLayers.Nodes(2).Nodes.Add(lTreeNode)
            Next

            Dim lNodeImgIndex
            ' The group nodes get the blank image so they do not show the tree's default layer
            ' icon.
            lNodeImgIndex = ilLayer.Images.IndexOfKey("Blank.png")
            tvLayers.Nodes(0).ImageIndex = lNodeImgIndex
            tvLayers.Nodes(0).SelectedImageIndex = lNodeImgIndex

            tvLayers.Nodes(1).ImageIndex = lNodeImgIndex
            tvLayers.Nodes(1).SelectedImageIndex = lNodeImgIndex

            tvLayers.Nodes(2).ImageIndex = lNodeImgIndex
            tvLayers.Nodes(2).SelectedImageIndex = lNodeImgIndex

            tvLayers.Nodes(3).ImageIndex = lNodeImgIndex
            tvLayers.Nodes(3).SelectedImageIndex = lNodeImgIndex

        Catch ex As Exception
            ' On error the tree may be left partly filled; the message is shown and the tree is
            ' still brought to front.
            ShowErrorMessage(ex)
        End Try
        tvLayers.BringToFront()

    End Sub

    ''' <summary>
    ''' Adds a layer node and, if the layer has drilled-down layers, an intermediate "&lt;ID&gt; -
    ''' SubNationals" node under it. The method then recurses for each child ID, so sub-layers can
    ''' nest to any depth. IDs not found in mo_Map.Layers are skipped.
    ''' </summary>
    Private Sub AddLayerNodeInTree(ByVal ParentNode As TreeNode, ByVal _layer As GaltaRio.Lib.DI_LibBAL.UI.Presentations.Map.Layer)
        Dim lMapNode As TreeNode = CreateLayerNode(_layer)
        ParentNode.Nodes.Add(lMapNode)

        If Not IsNothing(_layer.DrilledDownLayers) AndAlso _layer.DrilledDownLayers.Count > 0 Then
            Dim lTempNode As TreeNode = New TreeNode()
            lTempNode.Name = _layer.ID & "_SubNationals"
            lTempNode.Checked = True
            lTempNode.Text = _layer.ID & " - SubNationals"
            ' This grouping node's Tag is "<ID>_SubNationals", not a layer ID, so code that maps
            ' Tags to layers must handle it.
            lTempNode.Tag = _layer.ID & "_SubNationals"
            lTempNode.NodeFont = New Font(mo_Map.UserPreference.Language.FontName, mo_Map.UserPreference.Language.FontSize - 1, mo_Map.UserPreference.Language.FontStyle)
            lTempNode.ToolTipText = _layer.LayerName
            lTempNode.SelectedImageIndex = ilLayer.Images.IndexOfKey("Polygon.gif")
            lTempNode.ImageIndex = ilLayer.Images.IndexOfKey("Polygon.gif")
            lMapNode.Nodes.Add(lTempNode)

            For Each lCurLayerId As String In _layer.DrilledDownLayers
                Dim lCurLayer As Layer = mo_Map.Layers(lCurLayerId)
                If Not IsNothing(lCurLayer) Then
                    AddLayerNodeInTree(lTempNode, lCurLayer)
                End If
            Next
        End If
    End Sub


    ''' <summary>
    ''' Sets the checked state of all child nodes of ParentNode and the visibility of their layers.
    ''' </summary>
    ''' <param name="parentNode">Parent node.</param>
    ''' <param name="checked">True to check the child nodes and show their layers, otherwise false.</param>
    ''' <remarks>No Remarks.</remarks>
    Private Sub CheckAllChildNodes(ByVal parentNode As TreeNode, ByVal [checked] As Boolean)
        ' Walks every descendant depth-first. Each node's check state is set, and where its Tag
        ' names a layer, that layer's visibility and its entry in the active theme's
        ' LayerVisibility are set too. Each visited node needs a non-null Tag.
        If Not IsNothing(parentNode) AndAlso parentNode.Nodes.Count > 0 Then
            For Each lCurNode As TreeNode In parentNode.Nodes
                lCurNode.Checked = [checked]

                Dim lObjLayer As Layer = mo_Map.Layers.Item(lCurNode.Tag.ToString())
                If Not IsNothing(lObjLayer) Then
                    lObjLayer.Visible = [checked]
                    Dim lTheme As Theme = mo_Map.Themes.GetActiveTheme
                    If Not IsNothing(lTheme) Then
                        lTheme.LayerVisibility(lObjLayer.ID) = [checked]
                    End If
                End If

                CheckAllChildNodes(lCurNode, [checked])
            Next lCurNode

        End If
    End Sub

    ''' <summary>
    ''' Name and Tag both hold the layer ID so tree events can map a node back to its layer.
    ''' </summary>
    Private Function CreateLayerNode(ByVal layer As GaltaRio.Lib.DI_LibBAL.UI.Presentations.Map.Layer) As TreeNode
        Dim liImageIndex As String = ""

        Dim lNode As New TreeNode()
        lNode.Name = layer.ID
        lNode.Checked = layer.Visible
        lNode.Text = layer.LayerName
        lNode.Tag = layer.ID
        lNode.NodeFont = New Font(mo_Map.UserPreference.Language.FontName, mo_Map.UserPreference.Language.FontSize - 1, mo_Map.UserPreference.Language.FontStyle)
        lNode.ToolTipText = layer.LayerName
        Select Case layer.LayerType
            Case ShapeType.Point
                liImageIndex = "Point.gif"
            Case ShapeType.PointCustom
                liImageIndex = "Point_custom.gif"
            Case ShapeType.Polyline
                liImageIndex = "Line.gif"
            Case ShapeType.PolyLineCustom
                liImageIndex = "Line_custom.gif"
            Case ShapeType.Polygon
                liImageIndex = "Polygon.gif"
            Case ShapeType.PolygonCustom, ShapeType.PolygonBuffer
                liImageIndex = "Polygon_custom.gif"
        End Select
        ' Layer types with no case here keep an empty key. IndexOfKey then returns -1 and the node
        ' falls back to the tree's default image.
        lNode.SelectedImageIndex = ilLayer.Images.IndexOfKey(liImageIndex)
        lNode.ImageIndex = ilLayer.Images.IndexOfKey(liImageIndex)
        Return lNode
    End Function

#End Region
End Class
