' Edits the drawing style of one map layer, or the fill and border colours of a FeatureInfo, and
' shows layer changes on the map as they are made. The constructor that is called sets mi_Mode: in
' mode 0 the layer is read from the map by its id, and in mode 1 the FeatureInfo passed in is
' used. Load copies the current style into the snapshot fields and into the controls, and shows
' only the panel that fits the layer type. Each control handler then writes straight into the
' layer or FeatureInfo and, in mode 0, redraws the picture box. Cancel writes the snapshot back
' before closing, while OK keeps the edits; mb_FormLoad stops the numeric handlers from writing
' while Load is still filling the controls.
Imports GaltaRio.Lib.DI_LibBAL.UI.Presentations.Map

Public Class frmMapLayerSetting
    Inherits GaltaRio.UC.DI_UCRTLControl.RTLForm

    ''' <summary>
    ''' Key used in Load to look up the layer in mo_Map.Layers; btnApplyDefault_Click does nothing
    ''' when it is empty, as it is in mode 1.
    ''' </summary>
    Private ms_LayerId As String
    Private mo_CurrentLayer As Layer
    Private mo_Map As Map
    ''' <summary>
    ''' Map picture box; it is refreshed after each mode 0 change so the edit shows at once, and its
    ''' Graphics supplies the font family list.
    ''' </summary>
    Private mo_PicMap As PictureBox
    ''' <summary>
    ''' Set True only at the end of Load; until then the numeric ValueChanged and KeyUp handlers
    ''' return early, so filling the controls neither writes values back nor redraws.
    ''' </summary>
    Private mb_FormLoad As Boolean

    ''' <summary>
    ''' FeatureInfo edited in mode 1; only its fill colour, fill style and border settings are
    ''' touched.
    ''' </summary>
    Private mo_FI As FeatureInfo

    Private mi_Mode As Integer = 0  '0-Layer's color setting, 1-Base group Feature Info color setting

    ''' <summary>
    ''' Style values recorded by Load and written back by btnCancel_Click; the marker, line and
    ''' polygon groups are each filled only for the matching layer types.
    ''' </summary>
    Private mMarkerColor As Color
    Private mMarkerSize As Integer
    Private mMarkerStyle As MarkerStyle
    Private mCustomFont As Font
    Private mCustomCharacter As Char
    Private mLineBorderColor As Color
    Private mLineBorderStyle As Drawing2D.DashStyle
    Private mLineBorderSize As Single
    Private mPolyFillColor As Color
    Private mPolyFillStyle As FillStyle
    Private mPolyBorderColor As Color
    Private mPolyBorderStyle As Drawing2D.DashStyle
    Private mPolyBorderSize As Single


    ''' <summary>
    ''' Mode 0 constructor; the layer is looked up in Load rather than here, so LayerId must exist
    ''' in Map.Layers by the time the form loads.
    ''' </summary>
    Public Sub New(ByVal LayerId As String, ByRef Map As Map, ByRef PicMap As PictureBox)
        MyBase.New()

        ms_LayerId = LayerId
        mo_Map = Map
        mo_PicMap = PicMap
        mi_Mode = 0
        'This call is required by the Windows Form Designer.
        InitializeComponent()
        Mirrored = [Global].gbRTL

        'Add any initialization after the InitializeComponent() call
    End Sub

    ''' <summary>
    ''' Mode 1 constructor; no map or picture box is kept, so the mode 1 paths never redraw a map.
    ''' </summary>
    Public Sub New(ByRef oFI As FeatureInfo)
        MyBase.New()

        mo_FI = oFI
        mi_Mode = 1
        'This call is required by the Windows Form Designer.
        InitializeComponent()


        'Add any initialization after the InitializeComponent() call
        Mirrored = [Global].gbRTL
    End Sub

    ''' <summary>
    ''' Fills the controls from the current style and records the snapshot. btnApplyDefault_Click
    ''' also runs it after defaults are applied, which records the snapshot again, so a later Cancel
    ''' restores the defaults.
    ''' </summary>
    Private Sub frmMapLayerSetting_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim i As Integer
        Dim oFF As FontFamily
        Dim oFFArray() As FontFamily
        Dim lofs As FillStyle

        If mi_Mode = 0 Then
            mo_CurrentLayer = mo_Map.Layers(ms_LayerId)
            lblLayerName.Text = mo_CurrentLayer.LayerName

            ' Called only after mo_CurrentLayer is set, because it reads LayerType to choose the
            ' icon.
            ApplyLanguageSetings()

            ' Layer types 4, 8 and 9 get the polygon panel, 2 and 7 the line panel, and 0 and 6
            ' the point panel; any other type shows none of them.
            Select Case CInt(mo_CurrentLayer.LayerType)
                Case 4, 8, 9

                    pnlPolygon.BringToFront()
                    pnlPolygon.Visible = True

                    lblPolyColor.BackColor = mo_CurrentLayer.FillColor
                    mPolyFillColor = mo_CurrentLayer.FillColor

                    cboPolyFillStyle.Items.Clear()
                    ' 55 entries: entry 0 is solid, entry 1 is transparent, and entries 2 to 54
                    ' are hatch patterns 0 to 52, drawn by cboPolyFillStyle_DrawItem.
                    For i = 0 To 54
                        cboPolyFillStyle.Items.Add(i)
                    Next
                    mPolyFillStyle = mo_CurrentLayer.FillStyle
                    lofs = mo_CurrentLayer.FillStyle
                    ' Solid and Transparent are fixed to the first two entries and any other style
                    ' is shifted up by two, so FillStyle value 3 selects entry 5.
                    ' SelectedIndexChanged has no load guard, so this selection writes the same
                    ' style back.
                    If lofs = FillStyle.Solid Then
                        cboPolyFillStyle.SelectedIndex = 0
                    ElseIf lofs = FillStyle.Transparent Then
                        cboPolyFillStyle.SelectedIndex = 1
                    Else
                        cboPolyFillStyle.SelectedIndex = CInt(mo_CurrentLayer.FillStyle) + 2
                    End If
                    ' Alpha 0 to 255 becomes a percentage; for example, alpha 128 gives
                    ' 128/255*100 = 50.2, which rounds to 50.
                    nudPolyFillOpacity.Value = CInt(mPolyFillColor.A / 255 * 100)

                    mPolyBorderColor = mo_CurrentLayer.BorderColor
                    lblPolyBorderColor.BackColor = mo_CurrentLayer.BorderColor

                    cboPolyBorderStyle.Items.Clear()
                    ' Five entries, one for each DashStyle value from 0 to 4 (solid through
                    ' dash-dot-dot), so the list index and the enum value are the same number.
                    For i = 0 To 4
                        cboPolyBorderStyle.Items.Add(i)
                    Next
                    mPolyBorderStyle = mo_CurrentLayer.BorderStyle
                    cboPolyBorderStyle.SelectedIndex = CInt(mo_CurrentLayer.BorderStyle)

                    mPolyBorderSize = mo_CurrentLayer.BorderSize
                    nudPolyBorderSize.Value = mo_CurrentLayer.BorderSize

                Case 2, 7

                    pnlPolyline.BringToFront()
                    pnlPolyline.Visible = True

                    mLineBorderColor = mo_CurrentLayer.BorderColor
                    lblLineBorderColor.BackColor = mo_CurrentLayer.BorderColor

                    cboLineBorderStyle.Items.Clear()
                    For i = 0 To 4
                        cboLineBorderStyle.Items.Add(i)
                    Next
                    mLineBorderStyle = mo_CurrentLayer.BorderStyle
                    cboLineBorderStyle.SelectedIndex = CInt(mo_CurrentLayer.BorderStyle)

                    mLineBorderSize = mo_CurrentLayer.BorderSize
                    nudLineBorderSize.Value = mo_CurrentLayer.BorderSize

                Case 0, 6

                    pnlPoint.BringToFront()
                    pnlPoint.Visible = True

                    mMarkerColor = mo_CurrentLayer.FillColor
                    lblMarkerColor.BackColor = mo_CurrentLayer.FillColor

                    mMarkerSize = mo_CurrentLayer.MarkerSize
                    nudMarkerSize.Value = mo_CurrentLayer.MarkerSize

                    ' Entry positions equal MarkerStyle values, which cboMarkerStyle_DrawItem and
                    ' the selection handler rely on.
                    For i = 0 To 4
                        cboMarkerStyle.Items.Add(i)
                    Next
                    mMarkerStyle = mo_CurrentLayer.MarkerStyle
                    ' This selection fires cboMarkerStyle_SelectedIndexChanged, which enables the
                    ' font and character pickers only for Custom.
                    cboMarkerStyle.SelectedIndex = CInt(mo_CurrentLayer.MarkerStyle)

                    mCustomFont = mo_CurrentLayer.MarkerFont
                    ' Lists every font family for the picture box's graphics and selects the one
                    ' whose name matches the layer's marker font; if none matches, nothing is
                    ' selected.
                    oFFArray = FontFamily.GetFamilies(mo_PicMap.CreateGraphics())
                    For i = 0 To oFFArray.Length - 1
                        oFF = oFFArray(i)
                        cboCustomFont.Items.Add(oFF.Name)
                        If oFF.Name = mCustomFont.FontFamily.Name Then
                            cboCustomFont.SelectedIndex = i
                        End If
                    Next

                    ' Size 8 font of the marker family, so the character list shows its glyphs in
                    ' that font.
                    cboCustomCharacter.Font = New System.Drawing.Font(mo_CurrentLayer.MarkerFont.FontFamily, 8)
                    mCustomCharacter = mo_CurrentLayer.MarkerChar
                    ' Each entry's index equals its character code, so the layer's character is
                    ' found by comparing it with each Chr(i); Chr maps codes 128 to 255 through
                    ' the system code page.
                    For i = 0 To 255
                        cboCustomCharacter.Items.Add(Chr(i))
                        If mCustomCharacter = Chr(i) Then
                            cboCustomCharacter.SelectedIndex = i
                        End If
                    Next

            End Select

            ' The default-restore button is made visible only for DIB layers.
            If mo_CurrentLayer.IsDIB Then
                btnApplyDefault.Visible = True
            End If

        ElseIf mi_Mode = 1 Then
            ' Mode 1 has no layer type icon, so the caption label moves into its place.
            lblLayerType.Visible = False
            lblLayerName.Left = lblLayerType.Left

            lblLayerName.Text = mo_FI.Caption

            pnlPolygon.BringToFront()
            pnlPolygon.Visible = True

            lblPolyColor.BackColor = mo_FI.FillColor
            mPolyFillColor = mo_FI.FillColor

            cboPolyFillStyle.Items.Clear()
            For i = 0 To 54
                cboPolyFillStyle.Items.Add(i)
            Next
            mPolyFillStyle = mo_FI.FillStyle
            lofs = mo_FI.FillStyle
            If lofs = FillStyle.Solid Then
                cboPolyFillStyle.SelectedIndex = 0
            ElseIf lofs = FillStyle.Transparent Then
                cboPolyFillStyle.SelectedIndex = 1
            Else
                cboPolyFillStyle.SelectedIndex = CInt(mo_FI.FillStyle) + 2
            End If
            nudPolyFillOpacity.Value = CInt(mPolyFillColor.A / 255 * 100)

            mPolyBorderColor = mo_FI.BorderColor
            lblPolyBorderColor.BackColor = mo_FI.BorderColor

            cboPolyBorderStyle.Items.Clear()
            For i = 0 To 4
                cboPolyBorderStyle.Items.Add(i)
            Next
            mPolyBorderStyle = mo_FI.BorderStyle
            cboPolyBorderStyle.SelectedIndex = CInt(mo_FI.BorderStyle)

            mPolyBorderSize = mo_FI.BorderSize
            nudPolyBorderSize.Value = mo_FI.BorderSize

            ' In mode 1 the language settings run after the controls are filled, since no layer
            ' type is needed.
            ApplyLanguageSetings()

        End If

        ' From this point the numeric handlers apply changes.
        mb_FormLoad = True


    End Sub

    ''' <summary>
    ''' Owner-draws the fill style preview inside a rectangle inset by one pixel. Entry 1 uses a
    ''' transparent brush, so it looks empty, and any entry n from 2 up draws HatchStyle n-2 in
    ''' black; for example, entry 5 shows hatch 3.
    ''' </summary>
    Private Sub cboPolyFillStyle_DrawItem(ByVal sender As Object, ByVal e As System.Windows.Forms.DrawItemEventArgs) Handles cboPolyFillStyle.DrawItem
        Dim rc As RectangleF

        rc = New RectangleF(e.Bounds.X + 1, e.Bounds.Y + 1, e.Bounds.Width - 2, e.Bounds.Height - 2)
        Select Case e.Index
            Case -1
                'No image required
            Case 0
                e.Graphics.FillRectangle(Brushes.Black, rc)
            Case 1
                e.Graphics.FillRectangle(Brushes.Transparent, rc)
            Case Else
                e.Graphics.FillRectangle(New Drawing2D.HatchBrush(CType(e.Index - 2, Drawing2D.HatchStyle), Color.Black, Color.Transparent), rc)
        End Select
    End Sub


    ''' <summary>
    ''' Draws a 2-pixel black line across the item at its vertical middle, using the DashStyle equal
    ''' to the index; for bounds with top 30 and height 15 the line runs at y 37.5.
    ''' </summary>
    Private Sub cboPolyBorderStyle_DrawItem(ByVal sender As Object, ByVal e As System.Windows.Forms.DrawItemEventArgs) Handles cboPolyBorderStyle.DrawItem
        If e.Index = -1 Then
            Exit Sub
        End If

        Dim oPenB As New Pen(Color.Black, 2)
        oPenB.DashStyle = CType(e.Index, System.Drawing.Drawing2D.DashStyle)

        With e.Bounds
            e.Graphics.DrawLine(oPenB, 0, CSng(.Top + .Height / 2), .Width + 1, CSng(.Top + .Height / 2))
        End With
        oPenB.Dispose()
    End Sub

    ''' <summary>
    ''' The chosen RGB is joined with the current opacity; at 40 percent the alpha is 40*255/100 =
    ''' 102.
    ''' </summary>
    Private Sub lblPolyColor_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblPolyColor.Click
        clrDlg.Color = lblPolyColor.BackColor
        If clrDlg.ShowDialog <> DialogResult.Cancel Then
            lblPolyColor.BackColor = Color.FromArgb(CInt(nudPolyFillOpacity.Value * 255 / 100), clrDlg.Color)
            ' Only mode 0 redraws, because mode 1 holds no map.
            If mi_Mode = 0 Then
                mo_CurrentLayer.FillColor = Color.FromArgb(CInt(nudPolyFillOpacity.Value * 255 / 100), clrDlg.Color)
                mo_PicMap.Refresh()
            ElseIf mi_Mode = 1 Then
                mo_FI.FillColor = Color.FromArgb(CInt(nudPolyFillOpacity.Value * 255 / 100), clrDlg.Color)
            End If
        End If

    End Sub

    ''' <summary>
    ''' Reverses the Load mapping: entries 0 and 1 give Solid and Transparent, and entry n from 2
    ''' gives FillStyle n-2. Index -1 (no selection) leaves the style unchanged, but mode 0 still
    ''' redraws.
    ''' </summary>
    Private Sub cboPolyFillStyle_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboPolyFillStyle.SelectedIndexChanged
        If mi_Mode = 0 Then
            Select Case cboPolyFillStyle.SelectedIndex
                Case -1
                    'Do nothing.
                Case 0
                    mo_CurrentLayer.FillStyle = FillStyle.Solid
                Case 1
                    mo_CurrentLayer.FillStyle = FillStyle.Transparent
                Case Else
                    mo_CurrentLayer.FillStyle = CType(cboPolyFillStyle.SelectedIndex - 2, FillStyle)
            End Select
            mo_PicMap.Refresh()

        ElseIf mi_Mode <> 0 Then
            Select Case cboPolyFillStyle.SelectedIndex
                Case -1
                    'Do nothing
                Case 0
                    mo_FI.FillStyle = FillStyle.Solid
                Case 1
                    mo_FI.FillStyle = FillStyle.Transparent
                Case Else
                    mo_FI.FillStyle = CType(cboPolyFillStyle.SelectedIndex - 2, FillStyle)
            End Select
        End If

    End Sub

    ''' <summary>
    ''' Replaces only the alpha of the fill colour; 50 percent gives 50*255/100 = 127.5, which CInt
    ''' rounds to the even value 128.
    ''' </summary>
    Private Sub nudPolyFillOpacity_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles nudPolyFillOpacity.ValueChanged
        If Not mb_FormLoad Then
            Exit Sub
        End If

        If mi_Mode = 0 Then
            mo_CurrentLayer.FillColor = Color.FromArgb(CInt(nudPolyFillOpacity.Value * 255 / 100), _
                                                       mo_CurrentLayer.FillColor.R, _
                                                       mo_CurrentLayer.FillColor.G, _
                                                       mo_CurrentLayer.FillColor.B)
            lblPolyColor.BackColor = mo_CurrentLayer.FillColor
            mo_PicMap.Refresh()
        ElseIf mi_Mode = 1 Then
            mo_FI.FillColor = Color.FromArgb(CInt(nudPolyFillOpacity.Value * 255 / 100), _
                                             mo_FI.FillColor.R, _
                                             mo_FI.FillColor.G, _
                                             mo_FI.FillColor.B)
            lblPolyColor.BackColor = mo_FI.FillColor
        End If
    End Sub

    ''' <summary>
    ''' Repeats the ValueChanged update on each key release, so a typed value also reaches the fill
    ''' colour and the colour label.
    ''' </summary>
    Private Sub nudPolyFillOpacity_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles nudPolyFillOpacity.KeyUp
        If Not mb_FormLoad Then
            Exit Sub
        End If

        If mi_Mode = 0 Then
            mo_CurrentLayer.FillColor = Color.FromArgb(CInt(nudPolyFillOpacity.Value * 255 / 100), _
                                                       mo_CurrentLayer.FillColor.R, _
                                                       mo_CurrentLayer.FillColor.G, _
                                                       mo_CurrentLayer.FillColor.B)
            lblPolyColor.BackColor = mo_CurrentLayer.FillColor
            mo_PicMap.Refresh()
        ElseIf mi_Mode = 1 Then
            mo_FI.FillColor = Color.FromArgb(CInt(nudPolyFillOpacity.Value * 255 / 100), _
                                             mo_FI.FillColor.R, _
                                             mo_FI.FillColor.G, _
                                             mo_FI.FillColor.B)
            lblPolyColor.BackColor = mo_FI.FillColor
        End If

    End Sub

    Private Sub lblPolyBorderColor_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblPolyBorderColor.Click
        clrDlg.Color = lblPolyBorderColor.BackColor
        If clrDlg.ShowDialog <> DialogResult.Cancel Then
            lblPolyBorderColor.BackColor = clrDlg.Color
            If mi_Mode = 0 Then
                mo_CurrentLayer.BorderColor = clrDlg.Color
                mo_PicMap.Refresh()
            ElseIf mi_Mode = 1 Then
                mo_FI.BorderColor = clrDlg.Color
            End If
        End If
    End Sub

    ''' <summary>
    ''' The index maps straight to DashStyle because the list holds values 0 to 4. There is no
    ''' mb_FormLoad guard, so the selection made by Load writes the current style back.
    ''' </summary>
    Private Sub cboPolyBorderStyle_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboPolyBorderStyle.SelectedIndexChanged
        If mi_Mode = 0 Then
            mo_CurrentLayer.BorderStyle = CType(cboPolyBorderStyle.SelectedIndex, System.Drawing.Drawing2D.DashStyle)
            mo_PicMap.Refresh()
        ElseIf mi_Mode = 1 Then
            mo_FI.BorderStyle = CType(cboPolyBorderStyle.SelectedIndex, System.Drawing.Drawing2D.DashStyle)
        End If
    End Sub

    ''' <summary>
    ''' The Decimal value of the control is converted to Single for the border width.
    ''' </summary>
    Private Sub nudPolyBorderSize_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles nudPolyBorderSize.ValueChanged
        If Not mb_FormLoad Then
            Exit Sub
        End If

        If mi_Mode = 0 Then
            mo_CurrentLayer.BorderSize = CSng(nudPolyBorderSize.Value)
            mo_PicMap.Refresh()
        ElseIf mi_Mode = 1 Then
            mo_FI.BorderSize = CSng(nudPolyBorderSize.Value)
        End If

    End Sub

    Private Sub cboLineBorderStyle_DrawItem(ByVal sender As Object, ByVal e As System.Windows.Forms.DrawItemEventArgs) Handles cboLineBorderStyle.DrawItem
        If e.Index = -1 Then
            Exit Sub
        End If

        Dim oPenB As New Pen(Color.Black, 2)
        oPenB.DashStyle = CType(e.Index, System.Drawing.Drawing2D.DashStyle)

        With e.Bounds
            e.Graphics.DrawLine(oPenB, 0, CSng(.Top + .Height / 2), .Width + 1, CSng(.Top + .Height / 2))
        End With
        oPenB.Dispose()
    End Sub

    ''' <summary>
    ''' The line panel appears only in mode 0, so this writes to the layer directly; the map is
    ''' redrawn even when the colour dialog is cancelled.
    ''' </summary>
    Private Sub lblLineBorderColor_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblLineBorderColor.Click
        clrDlg.Color = lblLineBorderColor.BackColor
        If (clrDlg.ShowDialog() <> System.Windows.Forms.DialogResult.Cancel) Then
            lblLineBorderColor.BackColor = clrDlg.Color
            mo_CurrentLayer.BorderColor = clrDlg.Color
        End If
        mo_PicMap.Refresh()
    End Sub

    ''' <summary>
    ''' Uses the same direct index-to-DashStyle mapping as the polygon border list.
    ''' </summary>
    Private Sub cboLineBorderStyle_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboLineBorderStyle.SelectedIndexChanged
        mo_CurrentLayer.BorderStyle = CType(cboLineBorderStyle.SelectedIndex, System.Drawing.Drawing2D.DashStyle)
        mo_PicMap.Refresh()
    End Sub

    Private Sub nudLineBorderSize_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles nudLineBorderSize.ValueChanged
        If Not mb_FormLoad Then
            Exit Sub
        End If

        mo_CurrentLayer.BorderSize = CSng(nudLineBorderSize.Value)
        mo_PicMap.Refresh()
    End Sub

    ''' <summary>
    ''' Draws each marker shape in black, 40 pixels from the left and sized to the item height less
    ''' 5; with height 15 the shape is 10 pixels from y+2. Entry 2 is a triangle with its apex at
    ''' the top middle, entry 3 is a plus made of two 2-pixel lines, and entry 4 is the current
    ''' custom character in the preview font.
    ''' </summary>
    Private Sub cboMarkerStyle_DrawItem(ByVal sender As Object, ByVal e As System.Windows.Forms.DrawItemEventArgs) Handles cboMarkerStyle.DrawItem
        Dim iSize As Integer
        Dim iMargin As Integer
        Dim Points(2) As PointF

        iSize = e.Bounds.Height - 5
        iMargin = 40
        Select Case e.Index
            Case 0
                e.Graphics.FillEllipse(Brushes.Black, New Rectangle(iMargin, e.Bounds.Y + 2, iSize, iSize))
            Case 1
                e.Graphics.FillRectangle(Brushes.Black, New Rectangle(iMargin, e.Bounds.Y + 2, iSize, iSize))
            Case 2
                Points(0).X = iMargin
                Points(0).Y = e.Bounds.Bottom - 1
                Points(1).X = iMargin + iSize
                Points(1).Y = e.Bounds.Bottom - 1
                Points(2).X = iMargin + iSize / 2
                Points(2).Y = e.Bounds.Y + 2
                e.Graphics.FillPolygon(Brushes.Black, Points)
            Case 3
                Dim oPenB As New Pen(Color.Black, 2)
                e.Graphics.DrawLine(oPenB, iMargin, CSng(e.Bounds.Y + e.Bounds.Height / 2), iMargin + iSize, CSng(e.Bounds.Y + e.Bounds.Height / 2))
                e.Graphics.DrawLine(oPenB, CSng(iMargin + iSize / 2), e.Bounds.Y + 2, CSng(iMargin + iSize / 2), e.Bounds.Bottom - 1)
                oPenB.Dispose()
            Case 4
                e.Graphics.DrawString(cboCustomCharacter.Text, cboCustomCharacter.Font, Brushes.Black, iMargin, e.Bounds.Y)
        End Select
    End Sub

    ''' <summary>
    ''' The marker colour is stored in the layer's FillColor, the same property Load reads it from.
    ''' </summary>
    Private Sub lblMarkerColor_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblMarkerColor.Click
        clrDlg.Color = lblMarkerColor.BackColor
        If (clrDlg.ShowDialog() <> System.Windows.Forms.DialogResult.Cancel) Then
            lblMarkerColor.BackColor = clrDlg.Color
            mo_CurrentLayer.FillColor = clrDlg.Color
        End If
        mo_PicMap.Refresh()
    End Sub

    Private Sub nudMarkerSize_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles nudMarkerSize.ValueChanged
        If Not mb_FormLoad Then
            Exit Sub
        End If

        ' Only MarkerSize changes here; the marker font built in
        ' cboCustomFont_SelectedIndexChanged keeps the size it had when it was created.
        mo_CurrentLayer.MarkerSize = CType(nudMarkerSize.Value, Integer)
        mo_PicMap.Refresh()
    End Sub

    ''' <summary>
    ''' The index doubles as the MarkerStyle value; the font and character pickers are enabled only
    ''' for Custom.
    ''' </summary>
    Private Sub cboMarkerStyle_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboMarkerStyle.SelectedIndexChanged
        mo_CurrentLayer.MarkerStyle = CType(cboMarkerStyle.SelectedIndex, MarkerStyle)
        If cboMarkerStyle.SelectedIndex = MarkerStyle.Custom Then
            cboCustomFont.Enabled = True
            cboCustomCharacter.Enabled = True
        Else
            cboCustomFont.Enabled = False
            cboCustomCharacter.Enabled = False
        End If
        mo_PicMap.Refresh()
    End Sub

    Private Sub cboCustomFont_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboCustomFont.SelectedIndexChanged
        ' Builds a bold font of the chosen family at the layer's current marker size, then updates
        ' the size 8 preview font of the character list.
        mo_CurrentLayer.MarkerFont = New System.Drawing.Font(New FontFamily(cboCustomFont.Text), mo_CurrentLayer.MarkerSize, FontStyle.Bold)
        cboCustomCharacter.Font = New System.Drawing.Font(mo_CurrentLayer.MarkerFont.FontFamily, 8)
        mo_PicMap.Refresh()
    End Sub

    Private Sub cboCustomCharacter_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboCustomCharacter.SelectedIndexChanged
        ' Takes the first character of the selected entry's text.
        mo_CurrentLayer.MarkerChar = cboCustomCharacter.Text.Chars(0)
        mo_PicMap.Refresh()
    End Sub

    ''' <summary>
    ''' Writes back the values Load recorded, choosing the group by layer type in the same way as
    ''' Load, then closes; mode 1 only ever shows the polygon panel, so only that group is restored
    ''' to the FeatureInfo.
    ''' </summary>
    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        If mi_Mode = 0 Then
            Select Case CInt(mo_CurrentLayer.LayerType)
                Case 4, 8, 9
                    mo_CurrentLayer.FillColor = mPolyFillColor
                    mo_CurrentLayer.FillStyle = mPolyFillStyle
                    mo_CurrentLayer.BorderColor = mPolyBorderColor
                    mo_CurrentLayer.BorderStyle = mPolyBorderStyle
                    mo_CurrentLayer.BorderSize = mPolyBorderSize
                Case 2, 7
                    mo_CurrentLayer.BorderColor = mLineBorderColor
                    mo_CurrentLayer.BorderStyle = mLineBorderStyle
                    mo_CurrentLayer.BorderSize = mLineBorderSize
                Case 0, 6
                    mo_CurrentLayer.FillColor = mMarkerColor
                    mo_CurrentLayer.MarkerSize = mMarkerSize
                    mo_CurrentLayer.MarkerStyle = mMarkerStyle
                    mo_CurrentLayer.MarkerFont = mCustomFont
                    mo_CurrentLayer.MarkerChar = mCustomCharacter
            End Select
            mo_PicMap.Refresh()
        ElseIf mi_Mode = 1 Then
            mo_FI.FillColor = mPolyFillColor
            mo_FI.FillStyle = mPolyFillStyle
            mo_FI.BorderColor = mPolyBorderColor
            mo_FI.BorderStyle = mPolyBorderStyle
            mo_FI.BorderSize = mPolyBorderSize
        End If
        Me.Close()
    End Sub


    ''' <summary>
    ''' The edits are already on the layer or FeatureInfo, so OK only finishes up: mode 1 marks the
    ''' FeatureInfo's fill as set, and for a DIB layer the map's settings are saved to the settings
    ''' file in the disputed boundaries folder.
    ''' </summary>
    Private Sub btnOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOk.Click
        If mi_Mode = 1 Then
            mo_FI.FillSet = True
        End If

        If mi_Mode = 0 AndAlso Not IsNothing(mo_Map) Then
            If Not IsNothing(mo_CurrentLayer) AndAlso mo_CurrentLayer.IsDIB Then
                mo_Map.SaveDIBSettings(IO.Path.Combine([Global].DisputedBoundariesMapFolder, DIBSettings.DIBSettingFileName))
            End If
        End If

        Me.Close()
    End Sub

    ''' <summary>
    ''' Yes applies the default settings file to the whole map, No applies it to this layer only,
    ''' and Cancel does nothing. Afterwards Load runs again to show the restored values, and any
    ''' exception from these steps is caught and ignored.
    ''' </summary>
    Private Sub btnApplyDefault_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnApplyDefault.Click
        Try
            If Not String.IsNullOrEmpty(ms_LayerId) Then
                If Not IsNothing(mo_CurrentLayer) Then
                    Dim loRes As GaltaRio.UC.DI_UCMessageBoxControl.Msg_Buttons = GaltaRio.UC.DI_UCMessageBoxControl.MessageBoxControl.ShowMsg(GaltaRio.UC.DI_UCMessageBoxControl.DIMessage.msgQuestionApplyDefaultSettings, GaltaRio.UC.DI_UCMessageBoxControl.Msg_IconType.mbQuestion, GaltaRio.UC.DI_UCMessageBoxControl.Msg_ButtonType.btnYesNoCancel, True)
                    If loRes <> GaltaRio.UC.DI_UCMessageBoxControl.Msg_Buttons.btnCancel Then
                        If loRes = GaltaRio.UC.DI_UCMessageBoxControl.Msg_Buttons.btnYes Then
                            mo_Map.ApplyDIBSettings(IO.Path.Combine([Global].DisputedBoundariesMapFolder, DIBSettings.DIBDefaultFileName))
                        ElseIf loRes = GaltaRio.UC.DI_UCMessageBoxControl.Msg_Buttons.btnNo Then
                            mo_Map.ApplyDIBLayerSetting(mo_CurrentLayer, IO.Path.Combine([Global].DisputedBoundariesMapFolder, DIBSettings.DIBDefaultFileName))
                        End If

                        ' Runs again with mb_FormLoad already True, so the numeric handlers fire
                        ' and write the reloaded values back to the layer.
                        frmMapLayerSetting_Load(Nothing, New EventArgs)

                        mo_PicMap.Refresh()
                    End If
                End If
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Sets mirroring, right-to-left flags, the caption, the type icon, label texts and tooltips
    ''' from the language file; in mode 0, mo_CurrentLayer must already be set.
    ''' </summary>
    Private Sub ApplyLanguageSetings()
        Dim oLangDoc As System.Xml.XmlDocument = [Global].GetLanguageFile
        Dim iRTLComboDropBox As Integer
        Dim loToolTip As ToolTip

        pnlMain.Mirrored = [Global].gbRTL
        pnlPoint.Mirrored = [Global].gbRTL
        pnlPolygon.Mirrored = [Global].gbRTL
        pnlPolyline.Mirrored = [Global].gbRTL

        ' Negating a VB True (-1) gives 1, which Abs keeps, and False gives 0; as RightToLeft
        ' values these mean Yes and No.
        iRTLComboDropBox = Math.Abs(-([Global].gbRTL))

        cboCustomCharacter.RightToLeft = iRTLComboDropBox
        cboCustomFont.RightToLeft = iRTLComboDropBox
        cboLineBorderStyle.RightToLeft = iRTLComboDropBox
        cboMarkerStyle.RightToLeft = iRTLComboDropBox
        cboPolyBorderStyle.RightToLeft = iRTLComboDropBox
        cboPolyFillStyle.RightToLeft = iRTLComboDropBox
        nudLineBorderSize.RightToLeft = iRTLComboDropBox
        nudMarkerSize.RightToLeft = iRTLComboDropBox
        nudPolyBorderSize.RightToLeft = iRTLComboDropBox
        nudPolyFillOpacity.RightToLeft = iRTLComboDropBox

        'Set the Control Test value for caption variables.
        If (mi_Mode = 0) Then
            ' The window title depends on the mode: layer settings in mode 0, colour in mode 1.
            Me.Text = [Global].GetLngStringValue(oLangDoc, "LAYERSETTINGS")
        ElseIf (mi_Mode = 1) Then
            Me.Text = [Global].GetLngStringValue(oLangDoc, "COLOR")
        End If

        If mi_Mode = 0 Then
            ' Types 1, 3 and 5 get the plain point, line and polygon images, while the types that
            ' have settings panels get the custom images.
            Select Case CInt(mo_CurrentLayer.LayerType)
                Case 1
                    lblLayerType.BackgroundImage = System.Drawing.Image.FromFile([Global].gsFldrMapImages + "layer/point.gif")
                Case 0, 6
                    lblLayerType.BackgroundImage = System.Drawing.Image.FromFile([Global].gsFldrMapImages + "layer/point_custom.gif")
                Case 3
                    lblLayerType.BackgroundImage = System.Drawing.Image.FromFile([Global].gsFldrMapImages + "layer/line.gif")
                Case 2, 7
                    lblLayerType.BackgroundImage = System.Drawing.Image.FromFile([Global].gsFldrMapImages + "layer/line_custom.gif")
                Case 5
                    lblLayerType.BackgroundImage = System.Drawing.Image.FromFile([Global].gsFldrMapImages + "layer/polygon.gif")
                Case 4, 8, 9
                    lblLayerType.BackgroundImage = System.Drawing.Image.FromFile([Global].gsFldrMapImages + "layer/polygon_custom.gif")
            End Select
        ElseIf mi_Mode = 1 Then
            lblLayerType.BackgroundImage = System.Drawing.Image.FromFile([Global].gsFldrMapImages + "layer/polygon_custom.gif")
        End If

        lblMarkerStyle.Text = [Global].GetLngStringValue(oLangDoc, "MARKERSTYLE")
        lblCustomCharacter.Text = [Global].GetLngStringValue(oLangDoc, "CUSTOMCHARACTER")
        lblCustomFont.Text = [Global].GetLngStringValue(oLangDoc, "CUSTOMFONT")


        lblLineBorderStyle.Text = [Global].GetLngStringValue(oLangDoc, "BORDERSTYLE")

        lblPolyFillStyle.Text = [Global].GetLngStringValue(oLangDoc, "FILLSTYLE")
        lblPolyFillOpacity.Text = [Global].GetLngStringValue(oLangDoc, "OPACITY")
        lblPolyBorderStyle.Text = [Global].GetLngStringValue(oLangDoc, "BORDERSTYLE")


        loToolTip = New ToolTip()
        With loToolTip

            .SetToolTip(btnOk, [Global].GetLngStringValue(oLangDoc, "OK"))
            .SetToolTip(btnCancel, [Global].GetLngStringValue(oLangDoc, "CANCEL"))
            .SetToolTip(btnApplyDefault, [Global].GetLngStringValue(oLangDoc, "RESTORE_DEFAULT"))

        End With
        loToolTip = Nothing

        oLangDoc = Nothing

        GaltaRio.UC.Common.CommonUtility.ApplyFont(Me)

        btnApplyDefault.Width = 100
    End Sub
End Class
