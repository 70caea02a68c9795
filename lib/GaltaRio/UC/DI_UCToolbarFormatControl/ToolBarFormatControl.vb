Imports GaltaRio.Lib.DI_LibBAL.UI.Presentations.Common

Namespace GaltaRio.UC.DI_UCToolbarFormatControl

    ''' <summary>
    ''' A formatting strip (font name and size, bold/italic/underline/strike-out, text and
    ''' background colours, alignment, cell border) with a preview of the result. What the user
    ''' picks is read back from the properties.
    ''' </summary>
    Public Class ToolBarFormatControl
        Inherits UserControl

        ''' <summary>The buttons of the strip. Callers name one button in several ways: those names share a value.</summary>
        Public Enum FormatButtonType
            ''' <summary>
            ''' Controls are stored by numeric value, so alias names reach the same item. For
            ''' example, DisableFormattingButton(ColorPad) disables the "A" button, and Border,
            ''' BorderStyle and CellBorderStyle all reach "[]". Values with no item on the strip,
            ''' such as TopBorder or the NotuseinTab entries, are simply ignored by Enable and
            ''' Disable.
            ''' </summary>
            FontName = 0
            Boldbutton = 1
            ItalicButton = 2
            UnderLineButton = 3
            StrikeOutButton = 4
            FontColor = 5
            ForeColor = 5
            ColorPad = 5
            HighlightColor = 6
            HightlightColor = 6
            BgColorPad = 6
            LeftAlign = 7
            Center = 8
            RightAlign = 9
            Border = 10
            BorderStyle = 10
            CellBorderStyle = 10
            BorderColor = 11
            AllBorder = 12
            TopBorder = 13
            BottomBorder = 14
            ShowChartTypeIcon = 15
            NotuseinTab_1 = 16
            NotuseinTab_2 = 17
            NotuseinTab_3 = 18
            NotuseinTab_4 = 19
            NotuseinTab_5 = 20
        End Enum

        ''' <summary>The user chose another font name.</summary>
        Public Shadows Event FontChanged()
        ''' <summary>
        ''' Like FontChanged, this is raised only from user edits in the strip. The property setters
        ''' refresh the display without raising anything.
        ''' </summary>
        Public Event FontSizeChanged()
        Public Event FontStyleChanged()
        ''' <summary>
        ''' Raised only for a new text colour. Highlight and border colour picks raise no event.
        ''' </summary>
        Public Event FontColorChanged()

        Private ReadOnly tsFormat As New ToolStrip
        Private WithEvents cboFontName As New ToolStripComboBox
        Private WithEvents cboFontSize As New ToolStripComboBox
        Private ReadOnly lblPreview As New Label
        ''' <summary>
        ''' Maps each button type to its strip item so EnableFormattingButton and
        ''' DisableFormattingButton can reach it. The size combo is never added, so it cannot be
        ''' switched this way.
        ''' </summary>
        Private ReadOnly moItems As New Dictionary(Of FormatButtonType, ToolStripItem)
        Private msFontName As String = "Arial"
        ''' <summary>
        ''' 8.25 matches the usual default control font size, so the preview starts out at ordinary
        ''' text size.
        ''' </summary>
        Private msngFontSize As Single = 8.25F
        Private meFontStyle As FontStyle = FontStyle.Regular
        Private moFontColor As Color = Color.Black
        Private moHighlightColor As Color = Color.White
        Private meTextAlignment As StringAlignment = StringAlignment.Near
        Private moBorderColor As Color = Color.Black
        Private meCellBorderStyle As FontSetting.CellBorderStyle = FontSetting.CellBorderStyle.None
        Private miBorderSize As Integer = 1
        ''' <summary>
        ''' This flag is true while code writes the combo boxes. The TextChanged handlers check it,
        ''' so those writes are not taken as user choices.
        ''' </summary>
        Private mbLoading As Boolean

        Public Sub New()
            tsFormat.Dock = DockStyle.Top
            tsFormat.GripStyle = ToolStripGripStyle.Hidden
            ' The guard is raised while the lists are filled, so the combo handlers do not react
            ' to this setup.
            mbLoading = True
            For Each oFamily As FontFamily In FontFamily.Families
                cboFontName.Items.Add(oFamily.Name)
            Next
            For Each iSize As Integer In New Integer() {6, 7, 8, 9, 10, 11, 12, 14, 16, 18, 20, 24, 28, 36}
                cboFontSize.Items.Add(iSize.ToString())
            Next
            cboFontSize.Width = 45
            mbLoading = False
            tsFormat.Items.Add(cboFontName)
            ' The name combo is registered under FontName so it can be enabled or disabled like a
            ' button.
            moItems.Add(FormatButtonType.FontName, cboFontName)
            tsFormat.Items.Add(cboFontSize)
            AddButton(FormatButtonType.Boldbutton, "B")
            AddButton(FormatButtonType.ItalicButton, "I")
            AddButton(FormatButtonType.UnderLineButton, "U")
            AddButton(FormatButtonType.StrikeOutButton, "S")
            AddButton(FormatButtonType.FontColor, "A")
            AddButton(FormatButtonType.HighlightColor, "H")
            AddButton(FormatButtonType.LeftAlign, "L")
            AddButton(FormatButtonType.Center, "C")
            AddButton(FormatButtonType.RightAlign, "R")
            AddButton(FormatButtonType.Border, "[]")
            AddButton(FormatButtonType.BorderColor, "#")
            lblPreview.Dock = DockStyle.Fill
            lblPreview.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
            ' The preview is added before the strip. Docking lays out the later-added strip first
            ' at the top, and the preview then fills the rest.
            Me.Controls.Add(lblPreview)
            Me.Controls.Add(tsFormat)
            ' ShowValues must run only after every button is in moItems, because it looks them up
            ' by key and would fail on a missing one. Running it here shows the defaults on the
            ' buttons, combos and preview.
            ShowValues()
        End Sub

#Region " Properties "

        Public Property FontName() As String
            Get
                Return msFontName
            End Get
            Set(ByVal value As String)
                msFontName = value
                ShowValues()
            End Set
        End Property

        Public Property FontSize() As Single
            Get
                Return msngFontSize
            End Get
            Set(ByVal value As Single)
                msngFontSize = value
                ShowValues()
            End Set
        End Property

        Public Property FontStyle() As FontStyle
            Get
                Return meFontStyle
            End Get
            Set(ByVal value As FontStyle)
                meFontStyle = value
                ShowValues()
            End Set
        End Property

        Public Property FontColor() As Color
            Get
                Return moFontColor
            End Get
            Set(ByVal value As Color)
                moFontColor = value
                ShowValues()
            End Set
        End Property

        ''' <summary>The background colour.</summary>
        Public Property HighlightColor() As Color
            Get
                Return moHighlightColor
            End Get
            Set(ByVal value As Color)
                moHighlightColor = value
                ShowValues()
            End Set
        End Property

        Public Property TextAlignment() As StringAlignment
            Get
                Return meTextAlignment
            End Get
            Set(ByVal value As StringAlignment)
                meTextAlignment = value
                ShowValues()
            End Set
        End Property

        Public Property CellBorderStyle() As FontSetting.CellBorderStyle
            Get
                Return meCellBorderStyle
            End Get
            Set(ByVal value As FontSetting.CellBorderStyle)
                meCellBorderStyle = value
                ShowValues()
            End Set
        End Property

        Public Property BorderSize() As Integer
            Get
                Return miBorderSize
            End Get
            Set(ByVal value As Integer)
                ' Neither the border size nor the border colour appears in the preview, so these
                ' setters skip ShowValues.
                miBorderSize = value
            End Set
        End Property

        Public Property BorderColor() As Color
            Get
                Return moBorderColor
            End Get
            Set(ByVal value As Color)
                moBorderColor = value
            End Set
        End Property

        Public Property PreviewText() As String
            Get
                Return lblPreview.Text
            End Get
            Set(ByVal value As String)
                lblPreview.Text = value
            End Set
        End Property

#End Region

        Public Sub EnableFormattingButton(ByVal button As FormatButtonType)
            ' A type with no item on the strip is ignored rather than failing.
            If moItems.ContainsKey(button) Then moItems(button).Enabled = True
        End Sub

        Public Sub DisableFormattingButton(ByVal button As FormatButtonType)
            If moItems.ContainsKey(button) Then moItems(button).Enabled = False
        End Sub

#Region " Private "

        Private Sub AddButton(ByVal button As FormatButtonType, ByVal text As String)
            Dim oItem As New ToolStripButton(text)
            oItem.Tag = button
            AddHandler oItem.Click, AddressOf FormatButton_Click
            tsFormat.Items.Add(oItem)
            moItems.Add(button, oItem)
        End Sub

        Private Sub ShowValues()
            ' Setting the guard stops the combo TextChanged handlers from firing back into
            ' ShowValues and raising change events while their text is written here.
            mbLoading = True
            ' Left as typed when it already says the same, so the caret stays where the user types.
            If cboFontName.Text <> msFontName Then cboFontName.Text = msFontName
            ' The stored size is compared as text in the current culture, the same culture
            ' TryParse uses when reading it. For example, typing "12" stores 12, whose text is
            ' again "12", so the box is left alone.
            If cboFontSize.Text <> msngFontSize.ToString() Then cboFontSize.Text = msngFontSize.ToString()
            mbLoading = False
            ' Each button is checked when its flag bit is set in the style. For example, Bold Or
            ' Italic is 3; 3 And Underline (4) is 0, so Underline stays unchecked.
            CType(moItems(FormatButtonType.Boldbutton), ToolStripButton).Checked = (meFontStyle And Drawing.FontStyle.Bold) <> 0
            CType(moItems(FormatButtonType.ItalicButton), ToolStripButton).Checked = (meFontStyle And Drawing.FontStyle.Italic) <> 0
            CType(moItems(FormatButtonType.UnderLineButton), ToolStripButton).Checked = (meFontStyle And Drawing.FontStyle.Underline) <> 0
            CType(moItems(FormatButtonType.StrikeOutButton), ToolStripButton).Checked = (meFontStyle And Drawing.FontStyle.Strikeout) <> 0
            CType(moItems(FormatButtonType.LeftAlign), ToolStripButton).Checked = (meTextAlignment = StringAlignment.Near)
            CType(moItems(FormatButtonType.Center), ToolStripButton).Checked = (meTextAlignment = StringAlignment.Center)
            CType(moItems(FormatButtonType.RightAlign), ToolStripButton).Checked = (meTextAlignment = StringAlignment.Far)
            ' Any border style other than None shows the Border button as pressed.
            CType(moItems(FormatButtonType.Border), ToolStripButton).Checked = (meCellBorderStyle <> FontSetting.CellBorderStyle.None)
            Try
                ' Font throws ArgumentException for an unknown family, such as a half-typed name,
                ' or for a style the family lacks. The preview then keeps its last font while
                ' msFontName holds the typed text. Math.Max keeps a zero or negative size set
                ' through FontSize from reaching the constructor.
                lblPreview.Font = New Font(msFontName, Math.Max(1.0F, msngFontSize), meFontStyle)
            Catch ex As ArgumentException
            End Try
            lblPreview.ForeColor = moFontColor
            lblPreview.BackColor = moHighlightColor
            ' Near, and any value not listed, shows left-aligned.
            Select Case meTextAlignment
                Case StringAlignment.Center : lblPreview.TextAlign = ContentAlignment.MiddleCenter
                Case StringAlignment.Far : lblPreview.TextAlign = ContentAlignment.MiddleRight
                Case Else : lblPreview.TextAlign = ContentAlignment.MiddleLeft
            End Select
        End Sub

        ''' <summary>
        ''' The field passed in is changed only when the dialog returns OK. Because it is passed by
        ''' reference, the property setters are bypassed, so the caller must refresh with ShowValues
        ''' itself, and the return value tells it whether to.
        ''' </summary>
        Private Function PickColor(ByRef color As Color) As Boolean
            Using dlgColor As New ColorDialog
                dlgColor.Color = color
                If dlgColor.ShowDialog(Me) <> DialogResult.OK Then Return False
                color = dlgColor.Color
                Return True
            End Using
        End Function

        Private Sub FormatButton_Click(ByVal sender As Object, ByVal e As EventArgs)
            Select Case CType(CType(sender, ToolStripItem).Tag, FormatButtonType)
                Case FormatButtonType.Boldbutton : ToggleStyle(Drawing.FontStyle.Bold)
                Case FormatButtonType.ItalicButton : ToggleStyle(Drawing.FontStyle.Italic)
                Case FormatButtonType.UnderLineButton : ToggleStyle(Drawing.FontStyle.Underline)
                Case FormatButtonType.StrikeOutButton : ToggleStyle(Drawing.FontStyle.Strikeout)
                Case FormatButtonType.FontColor
                    ' Only a confirmed text colour refreshes the preview and raises
                    ' FontColorChanged. Cancelling the dialog changes nothing.
                    If PickColor(moFontColor) Then
                        ShowValues()
                        RaiseEvent FontColorChanged()
                    End If
                Case FormatButtonType.HighlightColor
                    If PickColor(moHighlightColor) Then ShowValues()
                ' Alignment goes through the property setter, which refreshes the buttons and
                ' preview; no event is raised for it.
                Case FormatButtonType.LeftAlign : TextAlignment = StringAlignment.Near
                Case FormatButtonType.Center : TextAlignment = StringAlignment.Center
                Case FormatButtonType.RightAlign : TextAlignment = StringAlignment.Far
                Case FormatButtonType.Border
                    ' The button toggles between None and ContinuousLine only. Any other style set
                    ' through CellBorderStyle counts as "on", so a click turns it to None.
                    If meCellBorderStyle = FontSetting.CellBorderStyle.None Then
                        CellBorderStyle = FontSetting.CellBorderStyle.ContinuousLine
                    Else
                        CellBorderStyle = FontSetting.CellBorderStyle.None
                    End If
                Case FormatButtonType.BorderColor
                    ' The border colour is only stored; it is neither shown nor announced, so no
                    ' refresh follows.
                    PickColor(moBorderColor)
            End Select
        End Sub

        Private Sub ToggleStyle(ByVal style As FontStyle)
            ' Xor flips just this flag and keeps the others. For example, Bold Or Italic (3) Xor
            ' Bold (1) leaves Italic (2).
            meFontStyle = meFontStyle Xor style
            ShowValues()
            RaiseEvent FontStyleChanged()
        End Sub

        Private Sub cboFontName_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles cboFontName.SelectedIndexChanged, cboFontName.TextChanged
            ' Programmatic writes and an emptied box are ignored, so clearing the text keeps the
            ' last font name. The handler covers both typing and picks from the list.
            If mbLoading OrElse String.IsNullOrEmpty(cboFontName.Text) Then Exit Sub
            ' Any typed text is stored, even a partial family name. The Try in ShowValues keeps
            ' the preview from failing on it.
            msFontName = cboFontName.Text
            ShowValues()
            RaiseEvent FontChanged()
        End Sub

        Private Sub cboFontSize_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles cboFontSize.SelectedIndexChanged, cboFontSize.TextChanged
            Dim sngSize As Single
            ' Text that is not a number, or a size of zero or less, leaves the stored size
            ' unchanged and raises nothing. For example, "abc" and "0" are both ignored.
            If mbLoading OrElse Not Single.TryParse(cboFontSize.Text, sngSize) OrElse sngSize <= 0 Then Exit Sub
            msngFontSize = sngSize
            ShowValues()
            RaiseEvent FontSizeChanged()
        End Sub

#End Region

    End Class

End Namespace
