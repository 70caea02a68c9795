Partial Class frmReports
    Inherits GaltaRio.UC.DI_UCRTLControl.RTLForm

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents DI5_ToolBar1 As GaltaRio.UC.DI_UCToolbarControl.ToolBarControl
    Friend WithEvents pnlReportsBottom As GaltaRio.UC.DI_UCRTLControl.RTLPanel
  Friend WithEvents btnOk As System.Windows.Forms.Button
  Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents RtlTCReports As GaltaRio.UC.DI_UCRTLControl.RTLTabControl
    Friend WithEvents tpStandard As System.Windows.Forms.TabPage
    Friend WithEvents tpCustom As System.Windows.Forms.TabPage
    Friend WithEvents RtlPanel2 As GaltaRio.UC.DI_UCRTLControl.RTLPanel
    Friend WithEvents RtlSplitter1 As GaltaRio.UC.DI_UCRTLControl.RTLSplitter
    Friend WithEvents RtlPanel1 As GaltaRio.UC.DI_UCRTLControl.RTLPanel
    Friend WithEvents lstCustomReportsList As GaltaRio.UC.DI_UCRTLControl.RTLListView
    Friend WithEvents trvCustomReports As GaltaRio.UC.DI_UCRTLControl.RTLTreeView
    Friend WithEvents dlgSaveAs As System.Windows.Forms.SaveFileDialog
    Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
    Friend WithEvents dgvStandardReport As GaltaRio.UC.DI_UCNameDescriptionControl.NameDescriptionControl
    Friend WithEvents dgvAdvancedReport As GaltaRio.UC.DI_UCNameDescriptionControl.NameDescriptionControl
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmReports))
        Me.DI5_ToolBar1 = New GaltaRio.UC.DI_UCToolbarControl.ToolBarControl()
        Me.pnlReportsBottom = New GaltaRio.UC.DI_UCRTLControl.RTLPanel()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.btnOk = New System.Windows.Forms.Button()
        Me.RtlTCReports = New GaltaRio.UC.DI_UCRTLControl.RTLTabControl()
        Me.tpStandard = New System.Windows.Forms.TabPage()
        Me.dgvStandardReport = New GaltaRio.UC.DI_UCNameDescriptionControl.NameDescriptionControl()
        Me.tpAdvanced = New System.Windows.Forms.TabPage()
        Me.dgvAdvancedReport = New GaltaRio.UC.DI_UCNameDescriptionControl.NameDescriptionControl()
        Me.tpCustom = New System.Windows.Forms.TabPage()
        Me.RtlPanel2 = New GaltaRio.UC.DI_UCRTLControl.RTLPanel()
        Me.lstCustomReportsList = New GaltaRio.UC.DI_UCRTLControl.RTLListView()
        Me.RtlSplitter1 = New GaltaRio.UC.DI_UCRTLControl.RTLSplitter()
        Me.RtlPanel1 = New GaltaRio.UC.DI_UCRTLControl.RTLPanel()
        Me.trvCustomReports = New GaltaRio.UC.DI_UCRTLControl.RTLTreeView()
        Me.dlgSaveAs = New System.Windows.Forms.SaveFileDialog()
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.pnlTop = New GaltaRio.UC.DI_UCRTLControl.RTLPanel()
        Me.picLogo = New System.Windows.Forms.PictureBox()
        Me.pnlReportsBottom.SuspendLayout()
        Me.RtlTCReports.SuspendLayout()
        Me.tpStandard.SuspendLayout()
        Me.tpAdvanced.SuspendLayout()
        Me.tpCustom.SuspendLayout()
        Me.RtlPanel2.SuspendLayout()
        Me.RtlPanel1.SuspendLayout()
        Me.pnlTop.SuspendLayout()
        CType(Me.picLogo, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'DI5_ToolBar1
        '
        Me.DI5_ToolBar1.BackColor = System.Drawing.Color.FromArgb(CType(CType(238, Byte), Integer), CType(CType(238, Byte), Integer), CType(CType(238, Byte), Integer))
        Me.DI5_ToolBar1.ButtonSpacing = 12
        Me.DI5_ToolBar1.Dock = System.Windows.Forms.DockStyle.Top
        Me.DI5_ToolBar1.Location = New System.Drawing.Point(0, 71)
        Me.DI5_ToolBar1.Name = "DI5_ToolBar1"
        Me.DI5_ToolBar1.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.DI5_ToolBar1.Size = New System.Drawing.Size(773, 32)
        Me.DI5_ToolBar1.TabIndex = 1
        Me.DI5_ToolBar1.Type = GaltaRio.UC.DI_UCToolbarControl.ToolBarType.ReportsView
        '
        'pnlReportsBottom
        '
        Me.pnlReportsBottom.Controls.Add(Me.btnCancel)
        Me.pnlReportsBottom.Controls.Add(Me.btnOk)
        Me.pnlReportsBottom.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pnlReportsBottom.Location = New System.Drawing.Point(0, 529)
        Me.pnlReportsBottom.Name = "pnlReportsBottom"
        Me.pnlReportsBottom.Size = New System.Drawing.Size(773, 37)
        Me.pnlReportsBottom.TabIndex = 2
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCancel.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnCancel.Location = New System.Drawing.Point(689, 9)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(73, 21)
        Me.btnCancel.TabIndex = 3
        Me.btnCancel.Text = "&Cancel"
        '
        'btnOk
        '
        Me.btnOk.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnOk.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnOk.Location = New System.Drawing.Point(609, 9)
        Me.btnOk.Name = "btnOk"
        Me.btnOk.Size = New System.Drawing.Size(73, 21)
        Me.btnOk.TabIndex = 2
        Me.btnOk.Text = "&OK"
        '
        'RtlTCReports
        '
        Me.RtlTCReports.Controls.Add(Me.tpStandard)
        Me.RtlTCReports.Controls.Add(Me.tpAdvanced)
        Me.RtlTCReports.Controls.Add(Me.tpCustom)
        Me.RtlTCReports.Dock = System.Windows.Forms.DockStyle.Fill
        Me.RtlTCReports.Location = New System.Drawing.Point(0, 103)
        Me.RtlTCReports.Name = "RtlTCReports"
        Me.RtlTCReports.SelectedIndex = 0
        Me.RtlTCReports.Size = New System.Drawing.Size(773, 426)
        Me.RtlTCReports.TabIndex = 3
        '
        'tpStandard
        '
        Me.tpStandard.Controls.Add(Me.dgvStandardReport)
        Me.tpStandard.Location = New System.Drawing.Point(4, 22)
        Me.tpStandard.Name = "tpStandard"
        Me.tpStandard.Padding = New System.Windows.Forms.Padding(3)
        Me.tpStandard.Size = New System.Drawing.Size(765, 400)
        Me.tpStandard.TabIndex = 0
        Me.tpStandard.Text = "Standard Reports"
        Me.tpStandard.UseVisualStyleBackColor = True
        '
        'dgvStandardReport
        '
        Me.dgvStandardReport.Dock = System.Windows.Forms.DockStyle.Fill
        Me.dgvStandardReport.Location = New System.Drawing.Point(3, 3)
        Me.dgvStandardReport.Name = "dgvStandardReport"
        Me.dgvStandardReport.NameColumnCaption = "NAME"
        Me.dgvStandardReport.RTL = False
        Me.dgvStandardReport.Size = New System.Drawing.Size(759, 394)
        Me.dgvStandardReport.TabIndex = 1
        '
        'tpAdvanced
        '
        Me.tpAdvanced.Controls.Add(Me.dgvAdvancedReport)
        Me.tpAdvanced.Location = New System.Drawing.Point(4, 22)
        Me.tpAdvanced.Name = "tpAdvanced"
        Me.tpAdvanced.Size = New System.Drawing.Size(684, 399)
        Me.tpAdvanced.TabIndex = 2
        Me.tpAdvanced.Text = "Advanced Reports"
        Me.tpAdvanced.UseVisualStyleBackColor = True
        '
        'dgvAdvancedReport
        '
        Me.dgvAdvancedReport.Dock = System.Windows.Forms.DockStyle.Fill
        Me.dgvAdvancedReport.Location = New System.Drawing.Point(0, 0)
        Me.dgvAdvancedReport.Name = "dgvAdvancedReport"
        Me.dgvAdvancedReport.NameColumnCaption = "NAME"
        Me.dgvAdvancedReport.RTL = False
        Me.dgvAdvancedReport.Size = New System.Drawing.Size(684, 399)
        Me.dgvAdvancedReport.TabIndex = 2
        '
        'tpCustom
        '
        Me.tpCustom.Controls.Add(Me.RtlPanel2)
        Me.tpCustom.Controls.Add(Me.RtlSplitter1)
        Me.tpCustom.Controls.Add(Me.RtlPanel1)
        Me.tpCustom.Location = New System.Drawing.Point(4, 22)
        Me.tpCustom.Name = "tpCustom"
        Me.tpCustom.Padding = New System.Windows.Forms.Padding(3)
        Me.tpCustom.Size = New System.Drawing.Size(684, 399)
        Me.tpCustom.TabIndex = 1
        Me.tpCustom.Text = "Custom Reports"
        Me.tpCustom.UseVisualStyleBackColor = True
        '
        'RtlPanel2
        '
        Me.RtlPanel2.Controls.Add(Me.lstCustomReportsList)
        Me.RtlPanel2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.RtlPanel2.Location = New System.Drawing.Point(280, 3)
        Me.RtlPanel2.Name = "RtlPanel2"
        Me.RtlPanel2.Size = New System.Drawing.Size(401, 393)
        Me.RtlPanel2.TabIndex = 2
        '
        'lstCustomReportsList
        '
        Me.lstCustomReportsList.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lstCustomReportsList.HideSelection = False
        Me.lstCustomReportsList.Location = New System.Drawing.Point(0, 0)
        Me.lstCustomReportsList.Name = "lstCustomReportsList"
        Me.lstCustomReportsList.Size = New System.Drawing.Size(401, 393)
        Me.lstCustomReportsList.TabIndex = 0
        Me.lstCustomReportsList.UseCompatibleStateImageBehavior = False
        Me.lstCustomReportsList.View = System.Windows.Forms.View.Details
        '
        'RtlSplitter1
        '
        Me.RtlSplitter1.Location = New System.Drawing.Point(277, 3)
        Me.RtlSplitter1.Name = "RtlSplitter1"
        Me.RtlSplitter1.Size = New System.Drawing.Size(3, 393)
        Me.RtlSplitter1.TabIndex = 1
        Me.RtlSplitter1.TabStop = False
        '
        'RtlPanel1
        '
        Me.RtlPanel1.Controls.Add(Me.trvCustomReports)
        Me.RtlPanel1.Dock = System.Windows.Forms.DockStyle.Left
        Me.RtlPanel1.Location = New System.Drawing.Point(3, 3)
        Me.RtlPanel1.Name = "RtlPanel1"
        Me.RtlPanel1.Size = New System.Drawing.Size(274, 393)
        Me.RtlPanel1.TabIndex = 0
        '
        'trvCustomReports
        '
        Me.trvCustomReports.Dock = System.Windows.Forms.DockStyle.Fill
        Me.trvCustomReports.HideSelection = False
        Me.trvCustomReports.Location = New System.Drawing.Point(0, 0)
        Me.trvCustomReports.Name = "trvCustomReports"
        Me.trvCustomReports.Size = New System.Drawing.Size(274, 393)
        Me.trvCustomReports.TabIndex = 0
        '
        'ImageList1
        '
        Me.ImageList1.ImageStream = CType(resources.GetObject("ImageList1.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList1.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageList1.Images.SetKeyName(0, "docx.ico")
        Me.ImageList1.Images.SetKeyName(1, "App.ico")
        '
        'pnlTop
        '
        Me.pnlTop.BackColor = System.Drawing.Color.Transparent
        Me.pnlTop.BackgroundImage = CType(resources.GetObject("pnlTop.BackgroundImage"), System.Drawing.Image)
        Me.pnlTop.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.pnlTop.Controls.Add(Me.picLogo)
        Me.pnlTop.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlTop.Location = New System.Drawing.Point(0, 0)
        Me.pnlTop.Margin = New System.Windows.Forms.Padding(0)
        Me.pnlTop.Name = "pnlTop"
        Me.pnlTop.Size = New System.Drawing.Size(773, 71)
        Me.pnlTop.TabIndex = 15
        '
        'picLogo
        '
        Me.picLogo.BackColor = System.Drawing.Color.Transparent
        Me.picLogo.Image = CType(resources.GetObject("picLogo.Image"), System.Drawing.Image)
        Me.picLogo.Location = New System.Drawing.Point(3, 0)
        Me.picLogo.Margin = New System.Windows.Forms.Padding(0)
        Me.picLogo.Name = "picLogo"
        Me.picLogo.Size = New System.Drawing.Size(261, 71)
        Me.picLogo.TabIndex = 13
        Me.picLogo.TabStop = False
        '
        'frmReports
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(773, 566)
        Me.Controls.Add(Me.RtlTCReports)
        Me.Controls.Add(Me.DI5_ToolBar1)
        Me.Controls.Add(Me.pnlReportsBottom)
        Me.Controls.Add(Me.pnlTop)
        Me.MinimizeBox = False
        Me.Name = "frmReports"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "di Reports"
        Me.pnlReportsBottom.ResumeLayout(False)
        Me.RtlTCReports.ResumeLayout(False)
        Me.tpStandard.ResumeLayout(False)
        Me.tpAdvanced.ResumeLayout(False)
        Me.tpCustom.ResumeLayout(False)
        Me.RtlPanel2.ResumeLayout(False)
        Me.RtlPanel1.ResumeLayout(False)
        Me.pnlTop.ResumeLayout(False)
        CType(Me.picLogo, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents pnlTop As GaltaRio.UC.DI_UCRTLControl.RTLPanel
    Friend WithEvents picLogo As System.Windows.Forms.PictureBox
    Friend WithEvents tpAdvanced As System.Windows.Forms.TabPage

End Class
