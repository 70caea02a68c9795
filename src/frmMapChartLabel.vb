' A dialog for editing a map label's font, color, text orientation and vertical offset. On load it
' localizes captions, sets up the formatting toolbar and the orientation choices, then copies any
' settings given to the constructor into the controls. OK and Cancel only set DialogResult. The
' caller then reads the edited values through GetLabelSetting, which builds a new settings object
' from the controls instead of changing the one passed in.
Imports GaltaRio.Lib.DI_LibBAL.UI.Presentations.Map
Imports GaltaRio.Lib.DI_LibBAL.Utility
Imports GaltaRio.UC.DI_UCToolbarFormatControl.ToolBarFormatControl
Public Class frmMapChartLabel
    ''' <summary>
    ''' Settings from the caller, used only to prefill the controls; Nothing when the parameterless
    ''' constructor is used, and then the controls keep their designer defaults.
    ''' </summary>
    Dim mLabelSettings As CustomLabelSetting
    Public Sub New()
        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

    End Sub
    Public Sub New(ByVal labelSettings As CustomLabelSetting)
        ' This call is required by the Windows Form Designer.
        InitializeComponent()
        Me.mLabelSettings = labelSettings
        ' Add any initialization after the InitializeComponent() call.

    End Sub

    ''' <summary>
    ''' Builds a fresh CustomLabelSetting from the current control values each time it is called, so
    ''' it can be read after the dialog closes.
    ''' </summary>
    Public Function GetLabelSetting() As CustomLabelSetting
        Dim customLabelSetting As New CustomLabelSetting
        Dim labelSize As Short
        If ToolBarFormatControl1.FontSize > 5 Then
            labelSize = CShort(ToolBarFormatControl1.FontSize)
        End If

        customLabelSetting.LabelFont = New System.Drawing.Font(ToolBarFormatControl1.FontName, ToolBarFormatControl1.FontSize, ToolBarFormatControl1.FontStyle)
        customLabelSetting.LabelColor = ToolBarFormatControl1.FontColor

        ' Indexes 0 and 1 match the item order added in FillControls; index 2, or -1 when nothing
        ' is selected, takes the custom degree value instead.
        If cmbOrientation.SelectedIndex = 0 Then
            customLabelSetting.TextOrientationAngle = 0
        ElseIf cmbOrientation.SelectedIndex = 1 Then
            customLabelSetting.TextOrientationAngle = 90
        Else
            customLabelSetting.TextOrientationAngle = Convert.ToInt32(nudOrientationDegree.Value)
        End If
        customLabelSetting.YOffset = Convert.ToInt32(nudYOffset.Value)
        GetLabelSetting = customLabelSetting
    End Function
    ''' <summary>
    ''' The order matters: FillControls must add the orientation items before SetFontSettings
    ''' selects one of them by its text.
    ''' </summary>
    Private Sub frmMapChartLabel_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ApplyLanguageSettings()
        FillControls()
        SetFontSettings()
    End Sub
    Private Sub ApplyLanguageSettings()

        ' CInt(True) is -1 in Visual Basic, so Math.Abs turns the flag into 1 (RightToLeft.Yes) or
        ' 0 (No).
        pnlMain.RightToLeft = Math.Abs(CInt(gbRTL))
        pnlMain.Mirrored = gbRTL

        GroupBox1.RightToLeft = Math.Abs(CInt(gbRTL))
        GroupBox2.RightToLeft = Math.Abs(CInt(gbRTL))

        lblOrientation.Text = DILanguage.GetLanguageString("ORIENTATION")
        lblAngle.Text = DILanguage.GetLanguageString("ORIENTATIONANGLE")
        lblYOffset.Text = DILanguage.GetLanguageString("ADVMAP_Y_OFFSET")
        Me.Text = DILanguage.GetLanguageString("FONT")

        Dim tlTip As New ToolTip
        With tlTip
            .SetToolTip(btnOK, DILanguage.GetLanguageString("OK"))
            .SetToolTip(btnCancel, DILanguage.GetLanguageString("CANCEL"))
        End With
        tlTip = Nothing

    End Sub
    Private Sub FillControls()
        ' Hide font background ans strikeout 
        ToolBarFormatControl1.EnableFormattingButton(FormatButtonType.Boldbutton)
        ToolBarFormatControl1.EnableFormattingButton(FormatButtonType.FontName)
        ToolBarFormatControl1.EnableFormattingButton(FormatButtonType.ItalicButton)
        ToolBarFormatControl1.EnableFormattingButton(FormatButtonType.UnderLineButton)
        ToolBarFormatControl1.DisableFormattingButton(FormatButtonType.StrikeOutButton)
        ToolBarFormatControl1.DisableFormattingButton(FormatButtonType.ColorPad)
        ToolBarFormatControl1.DisableFormattingButton(FormatButtonType.BgColorPad)

        ToolBarFormatControl1.DisableFormattingButton(FormatButtonType.BorderStyle)
        ToolBarFormatControl1.DisableFormattingButton(FormatButtonType.CellBorderStyle)

        ToolBarFormatControl1.PreviewText = DILanguage.GetLanguageString("PREVIEW")

        cmbOrientation.Items.Clear()
        cmbOrientation.Items.Add(DILanguage.GetLanguageString("HORIZONTAL"))
        cmbOrientation.Items.Add(DILanguage.GetLanguageString("VERTICAL"))
        cmbOrientation.Items.Add(DILanguage.GetLanguageString("CUSTOMORIENTATION"))
    End Sub
    ''' <summary>
    ''' Orientation items are matched by their localized text, so these strings must equal the ones
    ''' added in FillControls. For example, an angle of 45 selects the custom item and fills the
    ''' degree box. An angle of -90 or 120 matches no branch and leaves the combo unselected.
    ''' </summary>
    Private Sub SetFontSettings()
        If Not IsNothing(mLabelSettings) Then
            ToolBarFormatControl1.FontName = mLabelSettings.LabelFont.Name
            ToolBarFormatControl1.FontSize = mLabelSettings.LabelFont.Size
            ToolBarFormatControl1.FontStyle = mLabelSettings.LabelFont.Style
            ToolBarFormatControl1.FontColor = mLabelSettings.LabelColor
            If mLabelSettings.TextOrientationAngle = 0 Then
                cmbOrientation.SelectedItem = DILanguage.GetLanguageString("HORIZONTAL")
            ElseIf mLabelSettings.TextOrientationAngle = 90 Then
                cmbOrientation.SelectedItem = DILanguage.GetLanguageString("VERTICAL")
            ElseIf mLabelSettings.TextOrientationAngle < 90 AndAlso mLabelSettings.TextOrientationAngle > -90 Then
                cmbOrientation.SelectedItem = DILanguage.GetLanguageString("CUSTOMORIENTATION")
                ' Enabled here directly, because SelectionChangeCommitted does not fire when
                ' SelectedItem is set in code. Assigning an angle outside the control's Minimum
                ' and Maximum raises an exception.
                nudOrientationDegree.Enabled = True
                nudOrientationDegree.Value = mLabelSettings.TextOrientationAngle
            End If
            nudYOffset.Value = mLabelSettings.YOffset
        End If
    End Sub
    ''' <summary>
    ''' Setting DialogResult on a modally shown form closes it.
    ''' </summary>
    Private Sub btnOK_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnOK.Click
        Me.DialogResult = DialogResult.OK
    End Sub

    Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnCancel.Click
        Me.DialogResult = DialogResult.Cancel
    End Sub

    ''' <summary>
    ''' Runs only on user selection, keeping the degree box editable just while the custom
    ''' orientation is chosen.
    ''' </summary>
    Private Sub cmbOrientation_SelectionChangeCommitted(ByVal sender As Object, ByVal e As EventArgs) Handles cmbOrientation.SelectionChangeCommitted
        If cmbOrientation.SelectedItem <> DILanguage.GetLanguageString("CUSTOMORIENTATION") Then
            nudOrientationDegree.Enabled = False
        Else
            nudOrientationDegree.Enabled = True
        End If
    End Sub
End Class
