' A modal dialog that collects settings for a map animation: output width and height, whether to
' include the legend and title, the frame interval and a transition effect. The constructor puts
' the starting size into the text boxes, and the Load handler localizes the captions and fills the
' transition list. The caller reads the read-only properties after btnOk returns OK, which it does
' only when both size fields pass their range checks.
Imports GaltaRio.UC.DI_UCMessageBoxControl
Imports GaltaRio.Lib.DI_LibBAL.Utility

Public Class frmMapAnimator

    Public Sub New(ByVal customWidth As Integer, ByVal customHeight As Integer)
        InitializeComponent()
        If IsNumeric(customWidth) Then txtCustomWidth.Text = customWidth
        If IsNumeric(customHeight) Then txtCustomHeight.Text = customHeight
    End Sub

    Public ReadOnly Property IncludeLegends() As Boolean
        Get
            Return chkIncludeLegend.Checked
        End Get
    End Property
    Public ReadOnly Property IncludeTitle() As Boolean
        Get
            Return chkIncludeTitle.Checked
        End Get
    End Property
    Public ReadOnly Property CustomMapSize() As Size
        Get
            ' CInt throws on non-numeric text, so this is dependable only after btnOk validation;
            ' fractions round, so "100.6" becomes 101.
            Return New Size(CInt(txtCustomWidth.Text), CInt(txtCustomHeight.Text))
        End Get
    End Property
    Public ReadOnly Property FrameInterval() As Integer
        Get
            ' The up-down value is a Decimal; Convert.ToInt32 rounds it to the nearest whole
            ' number.
            Return Convert.ToInt32(Me.nudInterval.Value)
        End Get
    End Property
    Public ReadOnly Property Transition() As String
        Get
            Dim strTrans As String = String.Empty
            ' The first, localized "NONE" item maps to an empty string; any other selection is
            ' returned as its English name.
            If cmbTransition.SelectedItem <> DILanguage.GetLanguageString("NONE") Then
                strTrans = cmbTransition.SelectedItem
            End If
            Return strTrans
        End Get
    End Property
    Private Sub btnOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOk.Click

        ' The upper bound keeps CInt in CustomMapSize from overflowing (e.g. "3e10" is rejected);
        ' zero is accepted.
        If Not IsNumeric(txtCustomWidth.Text) OrElse CDbl(txtCustomWidth.Text) < 0 OrElse CDbl(txtCustomWidth.Text) > Integer.MaxValue Then
            MessageBoxControl.ShowMsg(DIMessage.MsgInvalidBoundaryAttributeValue_3004, Msg_IconType.WarningIcon, Msg_ButtonType.OKOnly, True)
            ' Selecting the whole entry and focusing it lets the user retype at once, and leaving
            ' DialogResult unset keeps the dialog open.
            txtCustomWidth.SelectionStart = 0
            txtCustomWidth.SelectionLength = txtCustomWidth.Text.Length
            txtCustomWidth.Focus()
        ElseIf Not IsNumeric(txtCustomHeight.Text) OrElse CDbl(txtCustomHeight.Text) < 0 OrElse CDbl(txtCustomHeight.Text) > Integer.MaxValue Then
            MessageBoxControl.ShowMsg(DIMessage.MsgInvalidBoundaryAttributeValue_3004, Msg_IconType.WarningIcon, Msg_ButtonType.OKOnly, True)
            txtCustomHeight.SelectionStart = 0
            txtCustomHeight.SelectionLength = txtCustomHeight.Text.Length
            txtCustomHeight.Focus()
        Else
            Me.DialogResult = DialogResult.OK
        End If


    End Sub
    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub frmMapAnimator_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ApplyLanguageSettings()
        FillTransitions()
        ' Index 0 is the "NONE" entry, so Transition starts out empty.
        cmbTransition.SelectedIndex = 0
    End Sub

    Private Sub FillTransitions()
        cmbTransition.Items.Clear()
        cmbTransition.Items.Add(DILanguage.GetLanguageString("NONE"))
        ' These names are never localized because Transition hands them back verbatim.
        cmbTransition.Items.Add("Pixellate")
        cmbTransition.Items.Add("CheckBoard")
        cmbTransition.Items.Add("Fade")
        cmbTransition.Items.Add("Iris")
        cmbTransition.Items.Add("Rotate")
        cmbTransition.Items.Add("Dissolve")
        cmbTransition.Items.Add("Spin")
        cmbTransition.Items.Add("Zig Zag")
    End Sub

    Private Sub ApplyLanguageSettings()
        ' CInt(True) is -1 in VB, so Abs yields 1 (RightToLeft.Yes); False yields 0 (No).
        pnlMain.RightToLeft = Math.Abs(CInt(gbRTL))
        pnlMain.Mirrored = gbRTL


        lblCusWidth.Text = DILanguage.GetLanguageString("WIDTH")
        lblCusHeight.Text = DILanguage.GetLanguageString("HEIGHT")
        Me.Text = DILanguage.GetLanguageString("MAP_ANIMATOR")

        Me.chkIncludeLegend.Text = DILanguage.GetLanguageString("INCLUDE_LEGEND")
        Me.chkIncludeTitle.Text = DILanguage.GetLanguageString("INCLUDE_TITLE")

        Me.lblTransition.Text = DILanguage.GetLanguageString("TRANSITIONS")
        Me.lblInterval.Text = DILanguage.GetLanguageString("INTERVAL")

        Dim tip As New ToolTip
        With tip
            .SetToolTip(btnOk, DILanguage.GetLanguageString("OK"))
            .SetToolTip(btnCancel, DILanguage.GetLanguageString("CANCEL"))
        End With
    End Sub

End Class
