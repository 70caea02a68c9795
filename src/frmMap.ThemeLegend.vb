' Builds the theme legend tab from scratch each time it runs, with one collapsible panel per map
' theme. Each panel holds a visibility toggle, an expand/collapse button, the theme name and a
' legend area whose contents depend on the theme type. AddBreakLegend draws the swatch rows for
' break-based themes. The handlers read the theme index stored in a control's Tag and write the
' border width or dash style straight back into mo_Map.Themes before repainting picMap. Nearly
' every created control also routes its Click to xptbsThemeLegend_Click, which is called once at
' the end to select a theme.
Imports GaltaRio.Lib.DI_LibBAL.UI.Presentations.Map

Partial Public Class frmMap
    Inherits UC.DI_UCRTLControl.RTLForm

#Region " Windows Form Designer generated code "

#End Region

    Private Sub SetThemeLegend()
        Dim i, j As Integer
        Dim mi_Offset As Integer = 2
        Dim ms_ActiveTheme As String
        Dim ms_Names() As String
        Dim mo_ThemePanel As Panel
        Dim mo_Inset As [Lib].DI_LibBAL.UI.Presentations.Map.Inset
        Dim mo_Theme As [Lib].DI_LibBAL.UI.Presentations.Map.Theme
        Dim mi_SubGroupVisible() As String
        Dim mi_SubGroupCount As Integer

        Dim mi_ActiveInset As Integer
        Dim mb_ActiveSet As Boolean = False

        Dim mo_Label As Windows.Forms.Label
        Dim mo_Button As Windows.Forms.Button
        Dim mo_ThemeTitlePanel, mo_ThemeLegendPanel As UC.DI_UCRTLControl.RTLPanel
        Dim mo_RadioButton As Windows.Forms.RadioButton
        Dim mo_CheckBox As Windows.Forms.CheckBox
        Dim mo_MultiLegendLabel As Windows.Forms.Label

        Dim e As IDictionaryEnumerator
        Dim mi_Count As Integer

        Dim mo_BorderSize As Windows.Forms.NumericUpDown
        Dim mi As Integer
        Dim mo_Label2, mo_Label3 As Windows.Forms.Label
        Dim mo_Border As Windows.Forms.Label
        Dim mo_BorderStyle As Windows.Forms.ComboBox

        ' Clearing first lets the method rebuild the whole legend again without stacking duplicate
        ' panels.
        xptbsThemeLegend.Controls.Clear()

        ' This scrolling host sits 40 pixels below the top of the tab and fills the rest of its
        ' height, so tall legends scroll inside it.
        mo_ThemePanel = New Panel
        mo_ThemePanel.Name = "pnlThemeLegend"
        mo_ThemePanel.Top = 40
        mo_ThemePanel.Height = xptbsThemeLegend.Height - 40
        mo_ThemePanel.Width = xptbsThemeLegend.Width
        mo_ThemePanel.BackColor = Color.Transparent
        mo_ThemePanel.AutoScroll = True

        ' A selected inset (SelIndex above -1) suppresses the initial checked state of every theme
        ' toggle below; with no inset the toggles mirror each theme's Visible flag.
        mi_ActiveInset = mo_Map.Insets.SelIndex
        If mi_ActiveInset > -1 Then
            mo_Inset = mo_Map.Insets(mi_ActiveInset)
        End If

        ' Themes are walked from last to first. Every title panel is docked Top, and WinForms
        ' stacks later-added docked panels above earlier ones, so theme 0 ends up at the top.
        For i = mo_Map.Themes.Count - 1 To 0 Step -1
            mo_Theme = mo_Map.Themes.Item(i)

            mo_ThemeTitlePanel = New UC.DI_UCRTLControl.RTLPanel
            mo_ThemeTitlePanel.Mirrored = gbRTL
            mo_ThemeTitlePanel.Cursor = Cursors.Hand

            mo_Button = New Windows.Forms.Button
            mo_Label = New Windows.Forms.Label

            mo_ThemeLegendPanel = New UC.DI_UCRTLControl.RTLPanel
            mo_ThemeLegendPanel.Mirrored = gbRTL

            ' Value mapping themes get radio buttons and all other types get check boxes.
            If mo_Theme.Type = ThemeType.ValueMapping Then
                mo_RadioButton = New RadioButton
                mo_RadioButton.Name = "chkTheme" & i

                ' Only one radio button may start checked. This is the first visible value mapping
                ' theme met in this reverse walk, meaning the one with the highest index, and only
                ' when no inset is active.
                If mi_ActiveInset = -1 AndAlso Not mb_ActiveSet Then
                    mo_RadioButton.Checked = mo_Theme.Visible

                    If mo_Theme.Visible = True Then
                        mb_ActiveSet = True
                    End If
                End If

                mo_RadioButton.Left = 5
                mo_RadioButton.Width = 15
                mo_RadioButton.ImageAlign = ContentAlignment.MiddleLeft
                mo_RadioButton.TabStop = False
                AddHandler mo_RadioButton.Click, AddressOf xptbsThemeLegend_Click
                mo_ThemeTitlePanel.Controls.Add(mo_RadioButton)
            Else
                mo_CheckBox = New CheckBox
                mo_CheckBox.Name = "chkTheme" & i
                ' Check boxes are independent of each other, so every one mirrors its theme's
                ' visibility when no inset is active.
                If mi_ActiveInset = -1 Then
                    mo_CheckBox.Checked = mo_Theme.Visible
                End If
                mo_CheckBox.Left = 5
                mo_CheckBox.Width = 15
                mo_CheckBox.ImageAlign = ContentAlignment.MiddleLeft
                AddHandler mo_CheckBox.Click, AddressOf xptbsThemeLegend_Click
                mo_ThemeTitlePanel.Controls.Add(mo_CheckBox)
            End If

            ' Each control name carries the theme index i, so controls stay distinct across
            ' themes. For example theme 2 yields btnTheme2, lblTheme2 and pnlLegend2.
            mo_Button.Name = "btnTheme" & i
            mo_Button.ImageAlign = ContentAlignment.BottomRight

            ' The button image shows the action available: collapse when expanded, expand when
            ' collapsed. If the image file is missing, the button simply has no background image.
            If mo_Theme.LegendIsExpanded = True Then
                If System.IO.File.Exists(System.IO.Path.Combine(gsFldrCommonImages, "ThemeCollapse.png")) = True Then
                    mo_Button.BackgroundImage = System.Drawing.Image.FromFile(System.IO.Path.Combine(gsFldrCommonImages, "ThemeCollapse.png"))
                End If
            Else
                If System.IO.File.Exists(System.IO.Path.Combine(gsFldrCommonImages, "ThemeExpand.png")) = True Then
                    mo_Button.BackgroundImage = System.Drawing.Image.FromFile(System.IO.Path.Combine(gsFldrCommonImages, "ThemeExpand.png"))
                End If
            End If

            mo_Button.Left = 20
            mo_Button.Top = 3
            mo_Button.Height = 16
            mo_Button.Width = 16
            mo_Button.Cursor = Cursors.Hand
            AddHandler mo_Button.Click, AddressOf xptbsThemeLegend_Click


            mo_Label.Name = "lblTheme" & i
            mo_Label.Tag = mo_Theme.ID
            mo_Label.Text = mo_Theme.Name

            mo_Label.TextAlign = ContentAlignment.BottomLeft
            mo_Label.AutoSize = True
            mo_Label.Left = 45
            mo_Label.Top = 2
            mo_Label.Cursor = Cursors.Hand
            oToolTip.SetToolTip(mo_Label, mo_Theme.Name)
            AddHandler mo_Label.Click, AddressOf xptbsThemeLegend_Click

            ' The legend area starts 25 pixels down, below the title row. Collapsing shrinks the
            ' title panel to exactly this offset.
            mo_ThemeLegendPanel.Name = "pnlLegend" & i
            mo_ThemeLegendPanel.Top = 25
            mo_ThemeLegendPanel.AutoSize = True

            mo_ThemeLegendPanel.Cursor = Cursors.Hand

            AddHandler mo_ThemeLegendPanel.Click, AddressOf xptbsThemeLegend_Click

            Select Case mo_Theme.Type
                Case ThemeType.ValueMapping, ThemeType.PatternMapping, ThemeType.SymbolMapping, ThemeType.SizeMapping
                    ' There is one 15-pixel row per legend plus one for the title row, plus a
                    ' 2-pixel offset. With 4 legends that gives (4+1)*15+2 = 77.
                    mo_ThemeLegendPanel.Height = (mo_Theme.Legends.Count + 1) * 15 + mi_Offset

                    If mo_Theme.Type = ThemeType.ValueMapping OrElse mo_Theme.Type = ThemeType.PatternMapping Then
                        ' Value and pattern themes need 30 more pixels for the border row added
                        ' below. With 4 legends the height becomes 107.
                        mo_ThemeLegendPanel.Height += 30
                    End If

                    mo_MultiLegendLabel = New Windows.Forms.Label
                    mo_MultiLegendLabel.Name = "lblLegend" & i
                    mo_MultiLegendLabel.Text = mo_Theme.LegendTitle
                    mo_MultiLegendLabel.Left = 5
                    mo_MultiLegendLabel.Top = 0
                    mo_MultiLegendLabel.AutoSize = True
                    mo_MultiLegendLabel.Height = 14
                    mo_MultiLegendLabel.Cursor = Cursors.Hand
                    AddHandler mo_MultiLegendLabel.Click, AddressOf xptbsThemeLegend_Click
                    mo_ThemeLegendPanel.Controls.Add(mo_MultiLegendLabel)

                    ' In multi-legend mode each entry of MultiLegendCol becomes its own column of
                    ' swatches. j is the column index, taken in the collection's enumeration
                    ' order. The theme's own Legends are passed so the last column can take its
                    ' row titles from them.
                    If mo_Theme.MultiLegend = True Then
                        e = mo_Theme.MultiLegendCol.GetEnumerator
                        j = 0
                        While e.MoveNext
                            AddBreakLegend(e.Value, _
                                                mo_Theme.Type, _
                                                i, _
                                                mo_ThemeLegendPanel, _
                                                e.Key, j, mo_Theme.MultiLegendCol.Count, mo_Theme.Legends)
                            j = j + 1
                        End While
                    Else
                        AddBreakLegend(mo_Theme.Legends, _
                                            mo_Theme.Type, _
                                            i, _
                                            mo_ThemeLegendPanel)
                    End If

                    Select Case mo_Theme.Type
                        Case ThemeType.ValueMapping, ThemeType.PatternMapping
                            ' The border controls sit one row past the legend rows, with a
                            ' 10-pixel gap. With 4 legends their top is (4+1)*15+10 = 85.
                            mi_Count = (mo_Theme.Legends.Count + 1) * 15 + 10

                            mo_Border = New Windows.Forms.Label
                            With mo_Border
                                .Name = "lblBorder" & i
                                .BackColor = mo_Theme.BorderColor
                                .Left = 5
                                .Top = mi_Count
                                .Width = 16
                                .Height = 13
                                .Cursor = Cursors.Hand
                                ' The Tag holds the theme index, so the border handlers can find
                                ' the theme to update.
                                .Tag = i
                                AddHandler mo_Border.Click, AddressOf xptbsThemeLegend_Click
                            End With

                            mo_ThemeLegendPanel.Controls.Add(mo_Border)


                            mo_BorderStyle = New Windows.Forms.ComboBox
                            With mo_BorderStyle
                                .Name = "cboBorderStyle" & i
                                .Tag = i
                                .DrawMode = DrawMode.OwnerDrawFixed
                                .DropDownStyle = ComboBoxStyle.DropDownList
                                .IntegralHeight = True
                                .ItemHeight = 11
                                .Left = 25
                                .Top = mi_Count
                                .Width = 60
                                .Height = 15

                                ' The five items are the indexes 0 to 4, which
                                ' cboBorderStyle_DrawItem and cboBorderStyle_SelectedIndexChanged
                                ' treat as DashStyle values.
                                For mi = 0 To 4
                                    .Items.Add(mi)
                                Next

                                ' The theme's BorderStyle must convert to a value from 0 to 4, or
                                ' setting SelectedIndex throws. The handler is attached only
                                ' afterwards, so this initial selection does not write back into
                                ' the theme.
                                .SelectedIndex = CInt(mo_Theme.BorderStyle)
                                AddHandler mo_BorderStyle.DrawItem, AddressOf cboBorderStyle_DrawItem
                                AddHandler mo_BorderStyle.SelectedIndexChanged, AddressOf cboBorderStyle_SelectedIndexChanged
                            End With

                            mo_ThemeLegendPanel.Controls.Add(mo_BorderStyle)

                            mo_BorderSize = New Windows.Forms.NumericUpDown
                            With mo_BorderSize
                                .Name = "nudBorderSize" & i
                                .Tag = i
                                .Left = 90
                                .Top = mi_Count
                                .Width = 50
                                .Height = 15
                                ' The width is limited to 0 through 10 with two decimals. The
                                ' theme's BorderWidth must already lie in that range, or setting
                                ' Value throws.
                                .Minimum = 0
                                .Maximum = 10
                                .DecimalPlaces = 2
                                .TextAlign = HorizontalAlignment.Center
                                .Value = CDec(mo_Theme.BorderWidth)
                                ' Both handlers are attached after the initial Value is set, so
                                ' building the legend does not trigger a write-back or repaint.
                                ' ValueChanged and Leave both store the current value.
                                AddHandler mo_BorderSize.ValueChanged, AddressOf nudBorderSize_Changed
                                AddHandler mo_BorderSize.Leave, AddressOf nudBorderSize_Changed
                            End With
                            mo_ThemeLegendPanel.Controls.Add(mo_BorderSize)

                        Case ThemeType.SymbolMapping, ThemeType.SizeMapping
                    End Select

                Case ThemeType.DotDensity
                    ' A dot density legend is one fixed 25-pixel row: a sample dot on the left and
                    ' the theme's DotValue text beside it.
                    mo_ThemeLegendPanel.Height = 25

                    Dim ms_DotKey As New Windows.Forms.Label

                    ' Built-in marker styles are shown as a fixed glyph from a symbol or text font
                    ' at DotSize. Custom uses the theme's own font and character.
                    Select Case mo_Theme.DotStyle
                        Case MarkerStyle.Rectangle
                            With ms_DotKey
                                .Font = New Font("Webdings", mo_Theme.DotSize, FontStyle.Regular)
                                .Text = "="
                            End With
                        Case MarkerStyle.Square
                            With ms_DotKey
                                .Font = New Font("Webdings", mo_Theme.DotSize, FontStyle.Regular)
                                .Text = "<"
                            End With
                        Case MarkerStyle.Circle
                            With ms_DotKey
                                .Font = New Font("Webdings", mo_Theme.DotSize, FontStyle.Regular)
                                .Text = "5"
                            End With
                        Case MarkerStyle.Cross
                            With ms_DotKey
                                .Font = New Font("Arial", mo_Theme.DotSize, FontStyle.Regular)
                                .Text = "+"
                            End With
                        Case MarkerStyle.Custom
                            With ms_DotKey
                                .Font = mo_Theme.DotFont
                                .Text = mo_Theme.DotChar
                            End With
                    End Select

                    With ms_DotKey
                        .ForeColor = mo_Theme.DotColor
                        .Name = "lblLegend" & 0
                        .TextAlign = ContentAlignment.MiddleCenter

                        .Left = 5
                        .Width = 30
                        .Height = 14

                        mo_ThemeLegendPanel.Controls.Add(ms_DotKey)
                    End With

                    Dim ms_DotLabel As New Windows.Forms.Label
                    With ms_DotLabel
                        .Left = 40
                        .Height = 14
                        .Text = mo_Theme.DotValue
                        .AutoSize = True
                        .TextAlign = ContentAlignment.MiddleCenter
                        mo_ThemeLegendPanel.Controls.Add(ms_DotLabel)
                    End With

                Case ThemeType.ChartMapping
                    Select Case mo_Theme.ChartSeriestype
                        Case ChartSeriesType.Subgroup
                            ' Chart legends list either subgroups or sources, depending on the
                            ' series type. The names and visibility flags are read from the
                            ' matching pair of arrays.
                            ms_Names = mo_Theme.SubgroupName
                            mi_SubGroupVisible = mo_Theme.SubgroupVisible
                        Case ChartSeriesType.Source
                            ms_Names = mo_Theme.SourceName
                            mi_SubGroupVisible = mo_Theme.SourceVisible
                    End Select

                    mi_SubGroupCount = 0
                    ' Only entries whose visibility flag equals 1 count toward the panel height.
                    For j = 0 To mi_SubGroupVisible.Length - 1
                        If mi_SubGroupVisible(j) = 1 Then
                            mi_SubGroupCount = mi_SubGroupCount + 1
                        End If
                    Next

                    ' For example, flags {1,0,1} give 2 visible entries and a height of (2+1)*15+2
                    ' = 47.
                    mo_ThemeLegendPanel.Height = (mi_SubGroupCount + 1) * 15 + mi_Offset

                    Dim mo_ChartLegendTitle As New Windows.Forms.Label

                    With mo_ChartLegendTitle
                        .Name = "lblLegend" & i
                        .Text = mo_Theme.LegendTitle
                        AddHandler mo_ChartLegendTitle.Click, AddressOf xptbsThemeLegend_Click
                        .Left = 5
                        .Top = 0
                        .AutoSize = True
                        .Height = 14

                        mo_ThemeLegendPanel.Controls.Add(mo_ChartLegendTitle)
                    End With

                    ' The counter is reused as the row position, so hidden entries leave no gaps.
                    ' With flags {1,0,1}, entries 0 and 2 land at tops 17 and 32.
                    mi_SubGroupCount = 0

                    ' The loop runs over the fill style array but indexes the visibility and name
                    ' arrays with the same j, so both of those must be at least as long.
                    For j = 0 To mo_Theme.SubgroupFillStyle.Length - 1
                        If mi_SubGroupVisible(j) = 1 Then

                            mo_Label2 = New Windows.Forms.Label
                            With mo_Label2
                                .Name = "lblColor" & j
                                ' Each fill style is converted to an integer and read as a packed
                                ' ARGB color value.
                                .BackColor = Drawing.Color.FromArgb(CInt(mo_Theme.SubgroupFillStyle(j)))
                                .Left = 5
                                .Top = (mi_SubGroupCount + 1) * 15 + mi_Offset
                                .Width = 16
                                .Height = 13
                                .Cursor = Cursors.Hand
                                .Tag = i

                                AddHandler mo_Label2.Click, AddressOf xptbsThemeLegend_Click
                                AddHandler mo_Label2.MouseHover, AddressOf lblLegendColor_MouseOver
                                AddHandler mo_Label2.MouseLeave, AddressOf lblLegendColor_MouseLeave

                                mo_ThemeLegendPanel.Controls.Add(mo_Label2)
                            End With

                            mo_Label3 = New Windows.Forms.Label
                            With mo_Label3
                                .Left = 25
                                .Top = (mi_SubGroupCount + 1) * 15 + mi_Offset
                                .Height = 14

                                .Text = ms_Names(j)

                                .Name = "lblLegendTitle_" & i
                                AddHandler mo_Label3.Click, AddressOf xptbsThemeLegend_Click

                                .AutoSize = True
                                .TextAlign = ContentAlignment.MiddleCenter

                                mo_ThemeLegendPanel.Controls.Add(mo_Label3)
                            End With

                            mi_SubGroupCount = mi_SubGroupCount + 1
                        End If
                    Next
            End Select

            mo_ThemeTitlePanel.Name = "pnlTheme" & i
            mo_ThemeTitlePanel.Tag = mo_Theme.ID
            mo_ThemeTitlePanel.Dock = DockStyle.Top
            ' The expanded height is the 30-pixel title row plus the legend area. For a 107-pixel
            ' legend that is 137.
            mo_ThemeTitlePanel.Height = 30 + mo_ThemeLegendPanel.Height
            mo_ThemeTitlePanel.Width = xptbsThemeLegend.Width - 10
            ' The full expanded height is kept in the button's Tag, so it is still available after
            ' the panel has been collapsed to its title row.
            mo_Button.Tag = mo_ThemeTitlePanel.Height

            If mo_Theme.LegendIsExpanded = False Then
                ' Collapsed, the title panel is only as tall as the legend's top offset (25),
                ' which hides the legend area while keeping it built.
                mo_ThemeTitlePanel.Height = mo_ThemeLegendPanel.Top
            End If

            mo_ThemeTitlePanel.BackColor = Color.Transparent
            AddHandler mo_ThemeTitlePanel.Click, AddressOf xptbsThemeLegend_Click

            mo_ThemeTitlePanel.Controls.Add(mo_Button)
            mo_ThemeTitlePanel.Controls.Add(mo_Label)
            mo_ThemeTitlePanel.Controls.Add(mo_ThemeLegendPanel)

            mo_ThemePanel.Controls.Add(mo_ThemeTitlePanel)
        Next

        xptbsThemeLegend.Controls.Add(mo_ThemePanel)

        ' The saved active theme index is used only when it names an existing theme. Otherwise the
        ' first theme's panel is chosen.
        If mi_ActiveTheme >= 0 AndAlso mo_Map.Themes.Count >= mi_ActiveTheme + 1 Then
            ms_ActiveTheme = "pnlTheme" & mi_ActiveTheme
        Else
            ms_ActiveTheme = "pnlTheme0"
        End If
        ' The chosen title panel is looked up by its name and passed to the shared click handler,
        ' as if the user had clicked it.
        xptbsThemeLegend_Click(mo_ThemePanel.Controls.Item(ms_ActiveTheme), New EventArgs)
    End Sub

    ''' <summary>
    ''' Adds one swatch per legend item to pnlLegend. Without a multi-legend index it also adds one
    ''' title per row. With an index, the swatches form column _MultiLegendIndex, and only the last
    ''' of the _MultiLegendCount columns adds titles, read from _SrcLegends.
    ''' </summary>
    Private Sub AddBreakLegend(ByRef _Legends As Legends, ByVal _ThemeType As ThemeType, ByVal _ThemeIndex As Integer, _
                                 ByRef pnlLegend As UC.DI_UCRTLControl.RTLPanel, Optional ByVal _MultiLegendKey As String = "", Optional ByVal _MultiLegendIndex As Integer = -1, Optional ByVal _MultiLegendCount As Integer = 0, _
                                 Optional ByRef _SrcLegends As Legends = Nothing)

        Dim mi_Offset As Integer = 2

        ' The swatch images are drawn onto one shared 16x13 bitmap. Each label receives its own
        ' copy through New Bitmap, so the shared bitmap can be redrawn for the next item and
        ' disposed at the end.
        Dim hb As New System.Drawing.Drawing2D.HatchBrush(System.Drawing.Drawing2D.HatchStyle.BackwardDiagonal, System.Drawing.Color.Black)

        'Create a bitmap
        Dim myBitmap As New Bitmap(16, 13)

        'Create a graphics object from the bitmap
        Dim myGraphics As System.Drawing.Graphics = System.Drawing.Graphics.FromImage(myBitmap)
        Dim i As Integer
        Dim ms As New System.IO.MemoryStream
        Dim oToolTip As New ToolTip

        With _Legends
            For i = 0 To .Count - 1
                With .Item(i)
                    Dim _Legend As New Windows.Forms.Label
                    ' Multi-legend swatches append ":" and the column key, so the same row index
                    ' in different columns keeps distinct names, such as lblColor0:key.
                    _Legend.Name = "lblColor" & i & IIf(_MultiLegendKey = "", "", ":" & _MultiLegendKey)

                    'Handle legend color for all types of data
                    If _ThemeType = ThemeType.PatternMapping Then

                        ' A pattern swatch uses the legend's FillStyle as the hatch style, its
                        ' Color as the foreground and a transparent background.
                        hb = New System.Drawing.Drawing2D.HatchBrush(.FillStyle, .Color, Color.Transparent)
                        myGraphics.Clear(Color.Transparent)
                        myGraphics.FillRectangle(hb, 0, 0, 16, 13)
                        _Legend.Image = New Bitmap(myBitmap)

                    ElseIf _ThemeType = ThemeType.SymbolMapping Then

                        myGraphics.Clear(Color.Transparent)

                        ' A symbol swatch falls back to drawing the legend's marker character when
                        ' there is no image path or the file does not exist.
                        If .SymbolImage = "" OrElse Not System.IO.File.Exists(.SymbolImage) Then
                            myGraphics.DrawString(.MarkerChar, .MarkerFont, New SolidBrush(.Color), 0, 0)
                        Else
                            myGraphics.DrawImage(GetImage(.SymbolImage, 16, 13), 0, 0, 16, 13)
                        End If

                        _Legend.Image = New Bitmap(myBitmap)

                    ElseIf _ThemeType = ThemeType.SizeMapping Then
                        ' Size and value swatches need no image; a solid back color is enough.
                        _Legend.BackColor = .Color

                    ElseIf _ThemeType = ThemeType.ValueMapping Then
                        _Legend.BackColor = .Color

                    End If


                    If _MultiLegendIndex = -1 Then
                        _Legend.Left = 5
                    Else
                        ' Columns are 20 pixels apart. Column 2 starts at 5 + 20*2 = 45, and the
                        ' tooltip names the column's key.
                        _Legend.Left = 5 + (20 * _MultiLegendIndex)
                        oToolTip.SetToolTip(_Legend, _MultiLegendKey)
                    End If

                    ' Rows start one 15-pixel step below the legend title. Item 0 sits at 17 and
                    ' item 3 at 62.
                    _Legend.Top = (i + 1) * 15 + mi_Offset
                    _Legend.Width = 16
                    _Legend.Height = 13

                    _Legend.Cursor = Cursors.Hand
                    ' The theme index in the Tag ties each swatch back to its theme.
                    _Legend.Tag = _ThemeIndex

                    AddHandler _Legend.MouseHover, AddressOf lblLegendColor_MouseOver
                    AddHandler _Legend.MouseLeave, AddressOf lblLegendColor_MouseLeave
                    AddHandler _Legend.Click, AddressOf xptbsThemeLegend_Click

                    pnlLegend.Controls.Add(_Legend)

                    If _MultiLegendIndex = -1 Then
                        'Handle legend titles for all types of data
                        Dim _LegendTitle As New Windows.Forms.Label
                        _LegendTitle.Name = "lblLegendTitle" & i
                        _LegendTitle.Left = 25
                        _LegendTitle.Top = (i + 1) * 15 + mi_Offset
                        _LegendTitle.Height = 14

                        ' In a single column, every row except the last shows its Title and the
                        ' last row shows its Caption.
                        If i < _Legends.Count - 1 Then
                            _LegendTitle.Text = .Title
                        Else
                            _LegendTitle.Text = .Caption
                        End If

                        _LegendTitle.AutoSize = True
                        _LegendTitle.TextAlign = ContentAlignment.MiddleCenter

                        AddHandler _LegendTitle.Click, AddressOf xptbsThemeLegend_Click

                        pnlLegend.Controls.Add(_LegendTitle)
                    ElseIf _MultiLegendIndex = _MultiLegendCount - 1 Then
                        'Handle legend titles for all types of data
                        Dim _LegendTitle As New Windows.Forms.Label
                        _LegendTitle.Name = "lblLegendTitle" & i
                        ' Titles follow the last column, 20 pixels to the right of its swatch.
                        ' With three columns that is 45 + 20 = 65.
                        _LegendTitle.Left = _Legend.Left + 20
                        _LegendTitle.Top = (i + 1) * 15 + mi_Offset
                        _LegendTitle.Height = 14

                        ' _SrcLegends must contain at least as many items as this column's
                        ' legends.
                        _LegendTitle.Text = _SrcLegends(i).Title

                        _LegendTitle.AutoSize = True
                        _LegendTitle.TextAlign = ContentAlignment.MiddleCenter

                        AddHandler _LegendTitle.Click, AddressOf xptbsThemeLegend_Click

                        pnlLegend.Controls.Add(_LegendTitle)
                    End If
                End With
            Next
        End With

        myBitmap.Dispose()
        myBitmap = Nothing
        myGraphics.Dispose()
        myGraphics = Nothing
        ms.Dispose()
        ms = Nothing
        hb.Dispose()
        hb = Nothing
    End Sub

    ''' <summary>
    ''' The Tag set when the legend was built is the theme index. The Decimal value is narrowed to
    ''' Single for the theme's BorderWidth, then the map is repainted.
    ''' </summary>
    Private Sub nudBorderSize_Changed(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim ms_Value As Windows.Forms.NumericUpDown = CType(sender, Windows.Forms.NumericUpDown)
        Dim mi_Theme As Integer = ms_Value.Tag

        mo_Map.Themes(mi_Theme).BorderWidth = CType(ms_Value.Value, Single)
        ms_Value = Nothing

        picMap.Refresh()
    End Sub

    ''' <summary>
    ''' The combo's item index is stored directly as the theme's DashStyle. Indexes 0 to 4 match
    ''' Solid, Dash, Dot, DashDot and DashDotDot.
    ''' </summary>
    Private Sub cboBorderStyle_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim ms_Value As Windows.Forms.ComboBox = CType(sender, Windows.Forms.ComboBox)
        Dim mi_Theme As Integer = ms_Value.Tag

        mo_Map.Themes(mi_Theme).BorderStyle = CType(ms_Value.SelectedIndex, Drawing2D.DashStyle)
        ms_Value = Nothing

        picMap.Refresh()
    End Sub

    ''' <summary>
    ''' A hovered swatch gets a single-line border, and lblLegendColor_MouseLeave removes it again.
    ''' </summary>
    Private Sub lblLegendColor_MouseOver(ByVal sender As Object, ByVal e As System.EventArgs)
        If IsNothing(sender) Then
            Exit Sub
        End If

        Dim ms_Label As Windows.Forms.Label = CType(sender, Windows.Forms.Label)

        ms_Label.BorderStyle = Windows.Forms.BorderStyle.FixedSingle

        ms_Label = Nothing
    End Sub

    Private Sub lblLegendColor_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs)
        If IsNothing(sender) Then
            Exit Sub
        End If

        Dim ms_Label As Windows.Forms.Label = CType(sender, Windows.Forms.Label)

        ms_Label.BorderStyle = Windows.Forms.BorderStyle.None

        ms_Label = Nothing
    End Sub

    Private Sub cboBorderStyle_DrawItem(ByVal sender As Object, ByVal e As System.Windows.Forms.DrawItemEventArgs) Handles cboBorderStyle.DrawItem
        ' An index of -1 means there is no item to draw.
        If e.Index = -1 Then
            Exit Sub
        End If
        Dim apen As New Pen(System.Drawing.Color.Black, 2)
        ' Each item is drawn as a 2-pixel black line in the dash style equal to its index,
        ' centered vertically. For a bounds top of 11 and height of 11, the middle 16.5 becomes 16
        ' through CInt rounding.
        apen.DashStyle = CType(e.Index, Drawing2D.DashStyle)
        With e.Bounds
            e.Graphics.DrawLine(apen, 0, CInt(.Top + .Height() / 2), _
                                        .Width + 1, CInt(.Top + .Height() / 2))
        End With
        apen.Dispose()
    End Sub

End Class
