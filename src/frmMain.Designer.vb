Partial Class frmMain
    Inherits GaltaRio.UC.DI_UCRTLControl.RTLForm

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmMain))
        Me.imgLst_16x16 = New System.Windows.Forms.ImageList(Me.components)
        Me.mnu_CtxAvl = New System.Windows.Forms.ContextMenu()
        Me.mnu_CtxSelectAll = New System.Windows.Forms.MenuItem()
        Me.mnu_CtxSelHighlighted = New System.Windows.Forms.MenuItem()
        Me.mnuSelectRecommended = New System.Windows.Forms.MenuItem()
        Me.MenuItem4 = New System.Windows.Forms.MenuItem()
        Me.mnu_CtxAvlInfo = New System.Windows.Forms.MenuItem()
        Me.mnu_CtxSel = New System.Windows.Forms.ContextMenu()
        Me.mnu_CtxClearAll = New System.Windows.Forms.MenuItem()
        Me.mnu_CtxClearHighlighted = New System.Windows.Forms.MenuItem()
        Me.MenuItem2 = New System.Windows.Forms.MenuItem()
        Me.mnu_CtxSelInfo = New System.Windows.Forms.MenuItem()
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog()
        Me.SaveFileDialog1 = New System.Windows.Forms.SaveFileDialog()
        Me.FolderBrowserDialog1 = New System.Windows.Forms.FolderBrowserDialog()
        Me.pnlExcelParent = New GaltaRio.UC.DI_UCRTLControl.RTLPanel()
        Me.picPlaySound = New System.Windows.Forms.PictureBox()
        Me.picMuteSound = New System.Windows.Forms.PictureBox()
        Me.BottomPanelControl = New GaltaRio.UC.DI_UCBottomPanelControl.BottomPanelControl()
        Me.TopPanelControl = New GaltaRio.UC.DI_UCTopPanelControl.TopPanelControl()
        CType(Me.picPlaySound, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picMuteSound, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'imgLst_16x16
        '
        Me.imgLst_16x16.ImageStream = CType(resources.GetObject("imgLst_16x16.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.imgLst_16x16.TransparentColor = System.Drawing.Color.Transparent
        Me.imgLst_16x16.Images.SetKeyName(0, "")
        Me.imgLst_16x16.Images.SetKeyName(1, "")
        Me.imgLst_16x16.Images.SetKeyName(2, "")
        Me.imgLst_16x16.Images.SetKeyName(3, "")
        Me.imgLst_16x16.Images.SetKeyName(4, "")
        Me.imgLst_16x16.Images.SetKeyName(5, "")
        Me.imgLst_16x16.Images.SetKeyName(6, "")
        Me.imgLst_16x16.Images.SetKeyName(7, "")
        Me.imgLst_16x16.Images.SetKeyName(8, "")
        Me.imgLst_16x16.Images.SetKeyName(9, "")
        Me.imgLst_16x16.Images.SetKeyName(10, "")
        Me.imgLst_16x16.Images.SetKeyName(11, "")
        Me.imgLst_16x16.Images.SetKeyName(12, "")
        Me.imgLst_16x16.Images.SetKeyName(13, "")
        Me.imgLst_16x16.Images.SetKeyName(14, "")
        Me.imgLst_16x16.Images.SetKeyName(15, "")
        Me.imgLst_16x16.Images.SetKeyName(16, "")
        Me.imgLst_16x16.Images.SetKeyName(17, "")
        Me.imgLst_16x16.Images.SetKeyName(18, "")
        Me.imgLst_16x16.Images.SetKeyName(19, "Footnote_red.gif")
        Me.imgLst_16x16.Images.SetKeyName(20, "Footnote_black.gif")
        Me.imgLst_16x16.Images.SetKeyName(21, "Footnote_both.gif")
        Me.imgLst_16x16.Images.SetKeyName(22, "pin_vertical.gif")
        Me.imgLst_16x16.Images.SetKeyName(23, "pin_horizontal.gif")
        Me.imgLst_16x16.Images.SetKeyName(24, "comments_blank.gif")
        '
        'mnu_CtxAvl
        '
        Me.mnu_CtxAvl.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnu_CtxSelectAll, Me.mnu_CtxSelHighlighted, Me.mnuSelectRecommended, Me.MenuItem4, Me.mnu_CtxAvlInfo})
        '
        'mnu_CtxSelectAll
        '
        Me.mnu_CtxSelectAll.Index = 0
        Me.mnu_CtxSelectAll.Text = "# Select All"
        '
        'mnu_CtxSelHighlighted
        '
        Me.mnu_CtxSelHighlighted.Index = 1
        Me.mnu_CtxSelHighlighted.Text = "# Select Highlighted"
        '
        'mnuSelectRecommended
        '
        Me.mnuSelectRecommended.Index = 2
        Me.mnuSelectRecommended.Text = "# Select Recommended"
        Me.mnuSelectRecommended.Visible = False
        '
        'MenuItem4
        '
        Me.MenuItem4.Index = 3
        Me.MenuItem4.Text = "-"
        '
        'mnu_CtxAvlInfo
        '
        Me.mnu_CtxAvlInfo.Index = 4
        Me.mnu_CtxAvlInfo.Text = "# Show Information..."
        '
        'mnu_CtxSel
        '
        Me.mnu_CtxSel.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnu_CtxClearAll, Me.mnu_CtxClearHighlighted, Me.MenuItem2, Me.mnu_CtxSelInfo})
        '
        'mnu_CtxClearAll
        '
        Me.mnu_CtxClearAll.Index = 0
        Me.mnu_CtxClearAll.Text = "# Clear All"
        '
        'mnu_CtxClearHighlighted
        '
        Me.mnu_CtxClearHighlighted.Index = 1
        Me.mnu_CtxClearHighlighted.Text = "# Clear Highlighted"
        '
        'MenuItem2
        '
        Me.MenuItem2.Index = 2
        Me.MenuItem2.Text = "-"
        '
        'mnu_CtxSelInfo
        '
        Me.mnu_CtxSelInfo.Index = 3
        Me.mnu_CtxSelInfo.Text = "# Show Information"
        '
        'pnlExcelParent
        '
        Me.pnlExcelParent.Location = New System.Drawing.Point(12, 170)
        Me.pnlExcelParent.Name = "pnlExcelParent"
        Me.pnlExcelParent.Size = New System.Drawing.Size(185, 114)
        Me.pnlExcelParent.TabIndex = 10
        Me.pnlExcelParent.Visible = False
        '
        'picPlaySound
        '
        Me.picPlaySound.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.picPlaySound.Image = CType(resources.GetObject("picPlaySound.Image"), System.Drawing.Image)
        Me.picPlaySound.Location = New System.Drawing.Point(12, 142)
        Me.picPlaySound.Name = "picPlaySound"
        Me.picPlaySound.Size = New System.Drawing.Size(22, 22)
        Me.picPlaySound.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.picPlaySound.TabIndex = 18
        Me.picPlaySound.TabStop = False
        Me.picPlaySound.Visible = False
        '
        'picMuteSound
        '
        Me.picMuteSound.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.picMuteSound.Image = CType(resources.GetObject("picMuteSound.Image"), System.Drawing.Image)
        Me.picMuteSound.Location = New System.Drawing.Point(40, 142)
        Me.picMuteSound.Name = "picMuteSound"
        Me.picMuteSound.Size = New System.Drawing.Size(22, 22)
        Me.picMuteSound.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.picMuteSound.TabIndex = 19
        Me.picMuteSound.TabStop = False
        Me.picMuteSound.Visible = False
        '
        'BottomPanelControl
        '
        Me.BottomPanelControl.BackColor = System.Drawing.SystemColors.Control
        Me.BottomPanelControl.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.BottomPanelControl.Location = New System.Drawing.Point(0, 332)
        Me.BottomPanelControl.Margin = New System.Windows.Forms.Padding(0)
        Me.BottomPanelControl.Name = "BottomPanelControl"
        Me.BottomPanelControl.Size = New System.Drawing.Size(952, 88)
        Me.BottomPanelControl.TabIndex = 16
        '
        'TopPanelControl
        '
        Me.TopPanelControl.Dock = System.Windows.Forms.DockStyle.Top
        Me.TopPanelControl.Location = New System.Drawing.Point(0, 0)
        Me.TopPanelControl.Name = "TopPanelControl"
        Me.TopPanelControl.SelectedButtonType = GaltaRio.Lib.DI_LibBAL.Controls.TopPanelBAL.ButtonType.Database
        Me.TopPanelControl.Size = New System.Drawing.Size(952, 96)
        Me.TopPanelControl.TabIndex = 14
        '
        'frmMain
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(952, 420)
        Me.Controls.Add(Me.picMuteSound)
        Me.Controls.Add(Me.picPlaySound)
        Me.Controls.Add(Me.TopPanelControl)
        Me.Controls.Add(Me.pnlExcelParent)
        Me.Controls.Add(Me.BottomPanelControl)
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me.IsMdiContainer = True
        Me.Name = "frmMain"
        Me.Text = "GaltaRio 6.0"
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        CType(Me.picPlaySound, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picMuteSound, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents MenuItem4 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem2 As System.Windows.Forms.MenuItem
    Friend WithEvents mnu_CtxSelectAll As System.Windows.Forms.MenuItem
    Friend WithEvents mnu_CtxSelHighlighted As System.Windows.Forms.MenuItem
    Friend WithEvents mnu_CtxAvlInfo As System.Windows.Forms.MenuItem
    Friend WithEvents mnu_CtxAvl As System.Windows.Forms.ContextMenu
    Friend WithEvents mnu_CtxSel As System.Windows.Forms.ContextMenu
    Friend WithEvents mnu_CtxClearAll As System.Windows.Forms.MenuItem
    Friend WithEvents mnu_CtxClearHighlighted As System.Windows.Forms.MenuItem
    Friend WithEvents mnu_CtxSelInfo As System.Windows.Forms.MenuItem
    Friend WithEvents imgLst_16x16 As System.Windows.Forms.ImageList
    Friend WithEvents OpenFileDialog1 As System.Windows.Forms.OpenFileDialog
    Friend WithEvents SaveFileDialog1 As System.Windows.Forms.SaveFileDialog
    Friend WithEvents FolderBrowserDialog1 As System.Windows.Forms.FolderBrowserDialog
    Friend WithEvents mnuSelectRecommended As System.Windows.Forms.MenuItem
    Friend WithEvents pnlExcelParent As GaltaRio.UC.DI_UCRTLControl.RTLPanel
    Friend WithEvents TopPanelControl As GaltaRio.UC.DI_UCTopPanelControl.TopPanelControl
    Friend WithEvents BottomPanelControl As GaltaRio.UC.DI_UCBottomPanelControl.BottomPanelControl
    Friend WithEvents picPlaySound As System.Windows.Forms.PictureBox
    Friend WithEvents picMuteSound As System.Windows.Forms.PictureBox
End Class
