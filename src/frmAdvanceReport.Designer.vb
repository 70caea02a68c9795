<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmAdvanceReport
    Inherits GaltaRio.UC.DI_UCRTLControl.RTLForm

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmAdvanceReport))
        Me.pnlMain = New GaltaRio.UC.DI_UCRTLControl.RTLPanel()
        Me.pnlStep2 = New GaltaRio.UC.DI_UCRTLControl.RTLPanel()
        Me.pnlReport = New GaltaRio.UC.DI_UCRTLControl.RTLPanel()
        Me.pnlPreview = New GaltaRio.UC.DI_UCRTLControl.RTLPanel()
        Me.pnlStep1 = New GaltaRio.UC.DI_UCRTLControl.RTLPanel()
        Me.pnlTop = New GaltaRio.UC.DI_UCRTLControl.RTLPanel()
        Me.pnlExcel = New GaltaRio.UC.DI_UCRTLControl.RTLPanel()
        Me.moSpreadsheet = New SpreadsheetGear.Windows.Forms.WorkbookView()
        Me.spltReport = New GaltaRio.UC.DI_UCRTLControl.RTLSplitter()
        Me.lvwPresentations = New System.Windows.Forms.ListView()
        Me.pnlStep3 = New GaltaRio.UC.DI_UCRTLControl.RTLPanel()
        Me.lblReport = New System.Windows.Forms.Label()
        Me.txtReportName = New System.Windows.Forms.TextBox()
        Me.lblReportLocation = New System.Windows.Forms.Label()
        Me.lstFileName = New System.Windows.Forms.ListBox()
        Me.txtPath = New System.Windows.Forms.TextBox()
        Me.pnlBottom = New GaltaRio.UC.DI_UCRTLControl.RTLPanel()
        Me.DI5_NavigationBar1 = New GaltaRio.UC.DI_UCNavigationBarControl.DI5_NavigationBar()
        Me.grpHeader = New System.Windows.Forms.GroupBox()
        Me.picIcon = New System.Windows.Forms.PictureBox()
        Me.lblStatus = New System.Windows.Forms.Label()
        Me.imglst = New System.Windows.Forms.ImageList(Me.components)
        Me.moPreviewSpreadsheet = New SpreadsheetGear.Windows.Forms.WorkbookView()
        Me.pnlMain.SuspendLayout()
        Me.pnlStep2.SuspendLayout()
        Me.pnlReport.SuspendLayout()
        Me.pnlStep1.SuspendLayout()
        Me.pnlTop.SuspendLayout()
        Me.pnlExcel.SuspendLayout()
        Me.pnlStep3.SuspendLayout()
        Me.pnlBottom.SuspendLayout()
        Me.grpHeader.SuspendLayout()
        CType(Me.picIcon, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'pnlMain
        '
        Me.pnlMain.Controls.Add(Me.pnlStep2)
        Me.pnlMain.Controls.Add(Me.pnlStep1)
        Me.pnlMain.Controls.Add(Me.pnlStep3)
        Me.pnlMain.Controls.Add(Me.pnlBottom)
        Me.pnlMain.Controls.Add(Me.grpHeader)
        Me.pnlMain.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlMain.Location = New System.Drawing.Point(0, 0)
        Me.pnlMain.Name = "pnlMain"
        Me.pnlMain.Size = New System.Drawing.Size(693, 515)
        Me.pnlMain.TabIndex = 0
        '
        'pnlStep2
        '
        Me.pnlStep2.Controls.Add(Me.pnlReport)
        Me.pnlStep2.Controls.Add(Me.pnlPreview)
        Me.pnlStep2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlStep2.Location = New System.Drawing.Point(0, 40)
        Me.pnlStep2.Name = "pnlStep2"
        Me.pnlStep2.Size = New System.Drawing.Size(693, 430)
        Me.pnlStep2.TabIndex = 1
        '
        'pnlReport
        '
        Me.pnlReport.Controls.Add(Me.moPreviewSpreadsheet)
        Me.pnlReport.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlReport.Location = New System.Drawing.Point(0, 0)
        Me.pnlReport.Name = "pnlReport"
        Me.pnlReport.Size = New System.Drawing.Size(693, 326)
        Me.pnlReport.TabIndex = 2
        '
        'pnlPreview
        '
        Me.pnlPreview.Cursor = System.Windows.Forms.Cursors.Hand
        Me.pnlPreview.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pnlPreview.Location = New System.Drawing.Point(0, 326)
        Me.pnlPreview.Name = "pnlPreview"
        Me.pnlPreview.Size = New System.Drawing.Size(693, 104)
        Me.pnlPreview.TabIndex = 1
        '
        'pnlStep1
        '
        Me.pnlStep1.Controls.Add(Me.pnlTop)
        Me.pnlStep1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlStep1.Location = New System.Drawing.Point(0, 40)
        Me.pnlStep1.Name = "pnlStep1"
        Me.pnlStep1.Size = New System.Drawing.Size(693, 430)
        Me.pnlStep1.TabIndex = 0
        '
        'pnlTop
        '
        Me.pnlTop.Controls.Add(Me.pnlExcel)
        Me.pnlTop.Controls.Add(Me.spltReport)
        Me.pnlTop.Controls.Add(Me.lvwPresentations)
        Me.pnlTop.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlTop.Location = New System.Drawing.Point(0, 0)
        Me.pnlTop.Name = "pnlTop"
        Me.pnlTop.Size = New System.Drawing.Size(693, 430)
        Me.pnlTop.TabIndex = 1
        '
        'pnlExcel
        '
        Me.pnlExcel.Controls.Add(Me.moSpreadsheet)
        Me.pnlExcel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlExcel.Location = New System.Drawing.Point(207, 0)
        Me.pnlExcel.Name = "pnlExcel"
        Me.pnlExcel.Size = New System.Drawing.Size(486, 430)
        Me.pnlExcel.TabIndex = 1
        '
        'moSpreadsheet
        '
        Me.moSpreadsheet.Dock = System.Windows.Forms.DockStyle.Fill
        Me.moSpreadsheet.Location = New System.Drawing.Point(0, 0)
        Me.moSpreadsheet.Name = "moSpreadsheet"
        Me.moSpreadsheet.Size = New System.Drawing.Size(486, 430)
        Me.moSpreadsheet.TabIndex = 0
        Me.moSpreadsheet.WorkbookSetState = resources.GetString("moSpreadsheet.WorkbookSetState")
        '
        'spltReport
        '
        Me.spltReport.Location = New System.Drawing.Point(200, 0)
        Me.spltReport.Name = "spltReport"
        Me.spltReport.Size = New System.Drawing.Size(7, 430)
        Me.spltReport.TabIndex = 2
        Me.spltReport.TabStop = False
        '
        'lvwPresentations
        '
        Me.lvwPresentations.Activation = System.Windows.Forms.ItemActivation.OneClick
        Me.lvwPresentations.BackColor = System.Drawing.SystemColors.Window
        Me.lvwPresentations.CheckBoxes = True
        Me.lvwPresentations.Cursor = System.Windows.Forms.Cursors.Hand
        Me.lvwPresentations.Dock = System.Windows.Forms.DockStyle.Left
        Me.lvwPresentations.FullRowSelect = True
        Me.lvwPresentations.Location = New System.Drawing.Point(0, 0)
        Me.lvwPresentations.Name = "lvwPresentations"
        Me.lvwPresentations.Size = New System.Drawing.Size(200, 430)
        Me.lvwPresentations.TabIndex = 0
        Me.lvwPresentations.UseCompatibleStateImageBehavior = False
        Me.lvwPresentations.View = System.Windows.Forms.View.Details
        '
        'pnlStep3
        '
        Me.pnlStep3.Controls.Add(Me.lblReport)
        Me.pnlStep3.Controls.Add(Me.txtReportName)
        Me.pnlStep3.Controls.Add(Me.lblReportLocation)
        Me.pnlStep3.Controls.Add(Me.lstFileName)
        Me.pnlStep3.Controls.Add(Me.txtPath)
        Me.pnlStep3.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlStep3.Location = New System.Drawing.Point(0, 40)
        Me.pnlStep3.Name = "pnlStep3"
        Me.pnlStep3.Size = New System.Drawing.Size(693, 430)
        Me.pnlStep3.TabIndex = 3
        '
        'lblReport
        '
        Me.lblReport.AutoSize = True
        Me.lblReport.Location = New System.Drawing.Point(9, 63)
        Me.lblReport.Name = "lblReport"
        Me.lblReport.Size = New System.Drawing.Size(77, 13)
        Me.lblReport.TabIndex = 4
        Me.lblReport.Text = "#Report Name"
        '
        'txtReportName
        '
        Me.txtReportName.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtReportName.Location = New System.Drawing.Point(12, 81)
        Me.txtReportName.Name = "txtReportName"
        Me.txtReportName.Size = New System.Drawing.Size(669, 20)
        Me.txtReportName.TabIndex = 3
        '
        'lblReportLocation
        '
        Me.lblReportLocation.AutoSize = True
        Me.lblReportLocation.Location = New System.Drawing.Point(9, 14)
        Me.lblReportLocation.Name = "lblReportLocation"
        Me.lblReportLocation.Size = New System.Drawing.Size(90, 13)
        Me.lblReportLocation.TabIndex = 2
        Me.lblReportLocation.Text = "#Report Location"
        '
        'lstFileName
        '
        Me.lstFileName.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lstFileName.FormattingEnabled = True
        Me.lstFileName.Location = New System.Drawing.Point(12, 118)
        Me.lstFileName.Name = "lstFileName"
        Me.lstFileName.Size = New System.Drawing.Size(669, 303)
        Me.lstFileName.TabIndex = 1
        '
        'txtPath
        '
        Me.txtPath.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtPath.Location = New System.Drawing.Point(12, 33)
        Me.txtPath.Name = "txtPath"
        Me.txtPath.Size = New System.Drawing.Size(669, 20)
        Me.txtPath.TabIndex = 0
        '
        'pnlBottom
        '
        Me.pnlBottom.Controls.Add(Me.DI5_NavigationBar1)
        Me.pnlBottom.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pnlBottom.Location = New System.Drawing.Point(0, 470)
        Me.pnlBottom.Name = "pnlBottom"
        Me.pnlBottom.Size = New System.Drawing.Size(693, 45)
        Me.pnlBottom.TabIndex = 0
        '
        'DI5_NavigationBar1
        '
        Me.DI5_NavigationBar1.diprop_BackText = "Back"
        Me.DI5_NavigationBar1.diprop_ButtonWidthMin = 64
        Me.DI5_NavigationBar1.diprop_CancelText = "Cancel"
        Me.DI5_NavigationBar1.diprop_FinishText = "Finish"
        Me.DI5_NavigationBar1.diprop_GotoText = "Goto"
        Me.DI5_NavigationBar1.diprop_NextText = "Next"
        Me.DI5_NavigationBar1.diprop_RTL = False
        Me.DI5_NavigationBar1.diprop_SelectedItem = Nothing
        Me.DI5_NavigationBar1.diprop_SetForms = Nothing
        Me.DI5_NavigationBar1.diprop_ShowtoolTip = True
        Me.DI5_NavigationBar1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DI5_NavigationBar1.Location = New System.Drawing.Point(0, 0)
        Me.DI5_NavigationBar1.Name = "DI5_NavigationBar1"
        Me.DI5_NavigationBar1.Size = New System.Drawing.Size(693, 45)
        Me.DI5_NavigationBar1.TabIndex = 0
        '
        'grpHeader
        '
        Me.grpHeader.Controls.Add(Me.picIcon)
        Me.grpHeader.Controls.Add(Me.lblStatus)
        Me.grpHeader.Dock = System.Windows.Forms.DockStyle.Top
        Me.grpHeader.Location = New System.Drawing.Point(0, 0)
        Me.grpHeader.Name = "grpHeader"
        Me.grpHeader.Size = New System.Drawing.Size(693, 40)
        Me.grpHeader.TabIndex = 2
        Me.grpHeader.TabStop = False
        '
        'picIcon
        '
        Me.picIcon.Location = New System.Drawing.Point(14, 13)
        Me.picIcon.Name = "picIcon"
        Me.picIcon.Size = New System.Drawing.Size(29, 22)
        Me.picIcon.SizeMode = System.Windows.Forms.PictureBoxSizeMode.CenterImage
        Me.picIcon.TabIndex = 0
        Me.picIcon.TabStop = False
        '
        'lblStatus
        '
        Me.lblStatus.AutoSize = True
        Me.lblStatus.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblStatus.Location = New System.Drawing.Point(44, 18)
        Me.lblStatus.Name = "lblStatus"
        Me.lblStatus.Size = New System.Drawing.Size(45, 13)
        Me.lblStatus.TabIndex = 1
        Me.lblStatus.Text = "Label1"
        '
        'imglst
        '
        Me.imglst.ImageStream = CType(resources.GetObject("imglst.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.imglst.TransparentColor = System.Drawing.Color.Transparent
        Me.imglst.Images.SetKeyName(0, "wht-pushpin.png")
        Me.imglst.Images.SetKeyName(1, "ltblu-pushpin.png")
        '
        'moPreviewSpreadsheet
        '
        Me.moPreviewSpreadsheet.Dock = System.Windows.Forms.DockStyle.Fill
        Me.moPreviewSpreadsheet.Location = New System.Drawing.Point(0, 0)
        Me.moPreviewSpreadsheet.Name = "moPreviewSpreadsheet"
        Me.moPreviewSpreadsheet.Size = New System.Drawing.Size(693, 326)
        Me.moPreviewSpreadsheet.TabIndex = 0
        Me.moPreviewSpreadsheet.WorkbookSetState = resources.GetString("moPreviewSpreadsheet.WorkbookSetState")
        '
        'frmAdvanceReport
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(693, 515)
        Me.Controls.Add(Me.pnlMain)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MinimizeBox = False
        Me.Name = "frmAdvanceReport1"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Report Wizard"
        Me.pnlMain.ResumeLayout(False)
        Me.pnlStep2.ResumeLayout(False)
        Me.pnlReport.ResumeLayout(False)
        Me.pnlStep1.ResumeLayout(False)
        Me.pnlTop.ResumeLayout(False)
        Me.pnlExcel.ResumeLayout(False)
        Me.pnlStep3.ResumeLayout(False)
        Me.pnlStep3.PerformLayout()
        Me.pnlBottom.ResumeLayout(False)
        Me.grpHeader.ResumeLayout(False)
        Me.grpHeader.PerformLayout()
        CType(Me.picIcon, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents pnlMain As GaltaRio.UC.DI_UCRTLControl.RTLPanel
    Friend WithEvents pnlStep1 As GaltaRio.UC.DI_UCRTLControl.RTLPanel
    Friend WithEvents pnlBottom As GaltaRio.UC.DI_UCRTLControl.RTLPanel
    Friend WithEvents pnlTop As GaltaRio.UC.DI_UCRTLControl.RTLPanel
    Friend WithEvents pnlExcel As GaltaRio.UC.DI_UCRTLControl.RTLPanel
    Friend WithEvents DI5_NavigationBar1 As GaltaRio.UC.DI_UCNavigationBarControl.DI5_NavigationBar
    Friend WithEvents moSpreadsheet As SpreadsheetGear.Windows.Forms.WorkbookView
    Friend WithEvents lvwPresentations As System.Windows.Forms.ListView
    Friend WithEvents pnlStep2 As GaltaRio.UC.DI_UCRTLControl.RTLPanel
    Friend WithEvents pnlReport As GaltaRio.UC.DI_UCRTLControl.RTLPanel
    Friend WithEvents pnlPreview As GaltaRio.UC.DI_UCRTLControl.RTLPanel
    Private WithEvents imglst As System.Windows.Forms.ImageList
    Friend WithEvents spltReport As GaltaRio.UC.DI_UCRTLControl.RTLSplitter
    Friend WithEvents pnlStep3 As GaltaRio.UC.DI_UCRTLControl.RTLPanel
    Friend WithEvents lstFileName As System.Windows.Forms.ListBox
    Friend WithEvents txtPath As System.Windows.Forms.TextBox
    Friend WithEvents lblReport As System.Windows.Forms.Label
    Friend WithEvents txtReportName As System.Windows.Forms.TextBox
    Friend WithEvents lblReportLocation As System.Windows.Forms.Label
    Friend WithEvents lblStatus As System.Windows.Forms.Label
    Friend WithEvents picIcon As System.Windows.Forms.PictureBox
    Friend WithEvents grpHeader As System.Windows.Forms.GroupBox
    Friend WithEvents moPreviewSpreadsheet As SpreadsheetGear.Windows.Forms.WorkbookView
End Class
