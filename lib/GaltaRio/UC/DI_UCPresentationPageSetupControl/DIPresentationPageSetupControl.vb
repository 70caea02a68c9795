Namespace GaltaRio.UC.DI_UCPresentationPageSetupControl

    ''' <summary>
    ''' Page setup of a presentation: paper size (or a custom size), orientation and fit to page,
    ''' in a box of its own whose header shows or hides the settings (the table and graph windows
    ''' give it the height of a closed box).
    ''' </summary>
    Public Class DIPresentationPageSetupControl
        Inherits UserControl

        ''' <summary>The user asked for a print preview.</summary>
        Public Event PagePreviewEvent()

        Private WithEvents cboPageSize As New ComboBox
        Private WithEvents rbPortrait As New RadioButton
        Private WithEvents rbLandscape As New RadioButton
        Private WithEvents chkFitToPage As New CheckBox
        Private WithEvents nudWidth As New NumericUpDown
        Private WithEvents nudHeight As New NumericUpDown
        Private WithEvents btnPreview As New Button
        Private WithEvents tbxPageSetup As New SteepValley.Windows.Forms.ThemedControls.XPTaskBoxSpecial
        Private ReadOnly pnlLayout As New FlowLayoutPanel

        ''' <summary>Height of the closed box: its header band.</summary>
        Private Const COLLAPSED_HEIGHT As Integer = 42

        Public Sub New()
            pnlLayout.Dock = DockStyle.Fill
            pnlLayout.BackColor = Color.Transparent
            cboPageSize.DropDownStyle = ComboBoxStyle.DropDownList
            For Each sName As String In [Enum].GetNames(GetType(DIPageSize))
                If sName <> "diCustom" Then cboPageSize.Items.Add(sName)
            Next
            For Each nud As NumericUpDown In New NumericUpDown() {nudWidth, nudHeight}
                nud.Maximum = 10000
                nud.Minimum = 1
                nud.Value = 600
                nud.Width = 60
            Next
            rbPortrait.AutoSize = True
            rbLandscape.AutoSize = True
            chkFitToPage.AutoSize = True
            rbPortrait.Checked = True
            pnlLayout.Controls.AddRange(New Control() {cboPageSize, rbPortrait, rbLandscape, chkFitToPage, nudWidth, nudHeight, btnPreview})
            ' The look of the task boxes beside it in the left panels.
            With tbxPageSetup.ThemeFormat
                .LeftHeaderColor = Color.White
                .RightHeaderColor = Color.FromArgb(208, 208, 208)
                .HeaderFont = New Font("Tahoma", 8.0!, FontStyle.Bold)
                .HeaderTextColor = Color.Black
                .HeaderTextHighlightColor = Color.Gray
                .BodyColor = Color.FromArgb(247, 247, 247)
                .BorderColor = Color.White
            End With
            tbxPageSetup.BackColor = Color.Transparent
            tbxPageSetup.Dock = DockStyle.Fill
            tbxPageSetup.Padding = New Padding(4, 44, 4, 4)
            tbxPageSetup.Controls.Add(pnlLayout)
            Me.Controls.Add(tbxPageSetup)
            cboPageSize.SelectedItem = DIPageSize.A4.ToString()
            LoadDIPresentationPageSetupControl()
        End Sub

#Region " Properties "

        Public Property PageSize() As DIPageSize
            Get
                Return CType([Enum].Parse(GetType(DIPageSize), CStr(cboPageSize.SelectedItem)), DIPageSize)
            End Get
            Set(ByVal value As DIPageSize)
                cboPageSize.SelectedItem = If(value = DIPageSize.Custom, "Custom", value.ToString())
            End Set
        End Property

        ''' <summary>Width and height of the custom page (and of exported pictures), in pixels.</summary>
        Public Property CustomSize() As Size
            Get
                Return New Size(CInt(nudWidth.Value), CInt(nudHeight.Value))
            End Get
            Set(ByVal value As Size)
                nudWidth.Value = Math.Min(nudWidth.Maximum, Math.Max(nudWidth.Minimum, value.Width))
                nudHeight.Value = Math.Min(nudHeight.Maximum, Math.Max(nudHeight.Minimum, value.Height))
            End Set
        End Property

        Public Property FitToPage() As Boolean
            Get
                Return chkFitToPage.Checked
            End Get
            Set(ByVal value As Boolean)
                chkFitToPage.Checked = value
            End Set
        End Property

        Public Property PageOrientation() As Orientation
            Get
                Return If(rbLandscape.Checked, Orientation.Landscape, Orientation.Portrait)
            End Get
            Set(ByVal value As Orientation)
                rbLandscape.Checked = (value = Orientation.Landscape)
                rbPortrait.Checked = (value <> Orientation.Landscape)
            End Set
        End Property

        ''' <summary>The spreadsheet paper-size code of PageSize; 0 for a custom size.</summary>
        Public ReadOnly Property DIPageSetupSize() As Integer
            Get
                Select Case PageSize
                    Case DIPageSize.Letter : Return 1
                    Case DIPageSize.Legal : Return 5
                    Case DIPageSize.A3 : Return 8
                    Case DIPageSize.A4 : Return 9
                    Case DIPageSize.A5 : Return 11
                    Case Else : Return 0
                End Select
            End Get
        End Property

#End Region

        ''' <summary>Captions from the language file; the custom size boxes follow the paper size.</summary>
        Public Sub LoadDIPresentationPageSetupControl()
            tbxPageSetup.HeaderText = Common.CommonUtility.LanguageText("PAGE_SETUP", "Page setup")
            rbPortrait.Text = Common.CommonUtility.LanguageText("PORTRAIT", "Portrait")
            rbLandscape.Text = Common.CommonUtility.LanguageText("LANDSCAPE", "Landscape")
            chkFitToPage.Text = Common.CommonUtility.LanguageText("FIT_TO_PAGE", "Fit to page")
            btnPreview.Text = Common.CommonUtility.LanguageText("PRINT_PREVIEW", "Preview")
            ShowCustomSize()
        End Sub

        Private Sub ShowCustomSize()
            Dim bCustom As Boolean = (PageSize = DIPageSize.Custom)
            nudWidth.Enabled = bCustom
            nudHeight.Enabled = bCustom
        End Sub

        ''' <summary>Given no more than the header's height, the box starts closed.</summary>
        Private Sub DIPresentationPageSetupControl_Load(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Load
            If Me.Height <= COLLAPSED_HEIGHT Then tbxPageSetup.IsExpanded = False
        End Sub

        ''' <summary>The control takes the height of its box: the header, and the settings when open.</summary>
        Private Sub tbxPageSetup_ExpandedCollapsed(ByVal sender As Object, ByVal e As EventArgs) Handles tbxPageSetup.Expanded, tbxPageSetup.Collapsed
            If tbxPageSetup.IsExpanded Then
                Me.Height = tbxPageSetup.Padding.Vertical + pnlLayout.GetPreferredSize(New Size(Me.Width - tbxPageSetup.Padding.Horizontal, 0)).Height
            Else
                Me.Height = COLLAPSED_HEIGHT
            End If
        End Sub

        Private Sub cboPageSize_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles cboPageSize.SelectedIndexChanged
            ShowCustomSize()
        End Sub

        Private Sub btnPreview_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnPreview.Click
            RaiseEvent PagePreviewEvent()
        End Sub

    End Class

End Namespace
