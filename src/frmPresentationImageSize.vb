' A dialog that lets the user enter an image width and height and choose whether to include
' legends and titles. The caller sets PresentationImageSize and MapPresentation before showing it.
' Load copies the size into the two text boxes and enables the two check boxes only for a map
' presentation. OK parses the text back into the size, records the check box states and closes
' with DialogResult.OK, after which the caller reads the properties back.
Partial Public Class frmPresentationImageSize

    Private _PresentationImageSize As System.Drawing.Size
    Private _MapPresentation As Boolean
    Private _IncludeLegends As Boolean
    Private _IncludeTitles As Boolean

    Public Sub New()
        InitializeComponent()
        ' btnOk_Click has no Handles clause, so this line alone connects it to the button.
        AddHandler btnOk.Click, AddressOf btnOk_Click
    End Sub

    Public Property PresentationImageSize() As System.Drawing.Size
        Get
            Return _PresentationImageSize
        End Get
        Set(ByVal value As System.Drawing.Size)
            _PresentationImageSize = value
        End Set
    End Property

    Public WriteOnly Property MapPresentation() As Boolean
        Set(ByVal Value As Boolean)
            _MapPresentation = Value
        End Set
    End Property

    Public ReadOnly Property IncludeLegends() As Boolean
        Get
            Return _IncludeLegends
        End Get
    End Property

    Public ReadOnly Property IncludeTitles() As Boolean
        Get
            Return _IncludeTitles
        End Get
    End Property

    Private Sub frmPresentationImageSize_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        ApplyLanguageSettings()

        ' MapPresentation defaults to False, so a caller that never sets it gets both check boxes
        ' disabled.
        If _MapPresentation Then
            chkTitles.Enabled = True : chkLegends.Enabled = True
        Else
            chkTitles.Enabled = False : chkLegends.Enabled = False
        End If

        txtWidth.Text = _PresentationImageSize.Width
        txtHeight.Text = _PresentationImageSize.Height
    End Sub
    ''' <summary>
    ''' Allowed key codes are 48 to 57 for top-row digits, 8 for Backspace, 46 for Delete, 37 and 39
    ''' for Left and Right, 36 for Home and 35 for End. Every other key is suppressed, including
    ''' numeric-keypad digits.
    ''' </summary>
    Private Sub txtHeight_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtHeight.KeyDown, txtWidth.KeyDown
        If (e.KeyValue >= 48 AndAlso e.KeyValue <= 57) OrElse _
           (e.KeyValue = 8 Or e.KeyValue = 46 Or e.KeyValue = 39 Or e.KeyValue = 37 Or e.KeyValue = 36 Or e.KeyValue = 35) Then
        Else
            e.SuppressKeyPress = True
        End If
    End Sub
    Private Sub btnOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' Val reads only the leading number, so "12ab" gives 12 and an empty box gives 0. CInt
        ' rounds the result and throws OverflowException above Integer.MaxValue.
        _PresentationImageSize = New System.Drawing.Size(CInt(Val(txtWidth.Text)), CInt(Val(txtHeight.Text)))
        _IncludeLegends = chkLegends.Checked
        _IncludeTitles = chkTitles.Checked
        ' Setting DialogResult closes a modally shown form.
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
    End Sub
    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
    End Sub

    Private Sub ApplyLanguageSettings()
        GaltaRio.UC.Common.CommonUtility.ApplyFont(Me)

        lbWidth.Text = [Lib].DI_LibBAL.Utility.DILanguage.GetLanguageString("WIDTH")
        lblHeight.Text = [Lib].DI_LibBAL.Utility.DILanguage.GetLanguageString("HEIGHT")
        chkLegends.Text = [Lib].DI_LibBAL.Utility.DILanguage.GetLanguageString("INCLUDE_LEGEND")
        chkTitles.Text = [Lib].DI_LibBAL.Utility.DILanguage.GetLanguageString("INCLUDE_TITLE")

        Dim tips As ToolTip = New System.Windows.Forms.ToolTip()
        tips.SetToolTip(btnOk, [Lib].DI_LibBAL.Utility.DILanguage.GetLanguageString("OK"))
        tips.SetToolTip(btnCancel, [Lib].DI_LibBAL.Utility.DILanguage.GetLanguageString("CANCEL"))

        ' Mirrored flips the panel layout for right-to-left languages, and the check boxes below
        ' follow the same setting.
        pnlMain.Mirrored = [Lib].DI_LibBAL.Utility.DILanguage.IsRTL

        If [Lib].DI_LibBAL.Utility.DILanguage.IsRTL Then
            chkLegends.RightToLeft = Windows.Forms.RightToLeft.Yes
            chkTitles.RightToLeft = Windows.Forms.RightToLeft.Yes
        Else
            chkLegends.RightToLeft = Windows.Forms.RightToLeft.No
            chkTitles.RightToLeft = Windows.Forms.RightToLeft.No
        End If
    End Sub
End Class
