<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmGalleryOpenPresentation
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
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmGalleryOpenPresentation))
        Me.rtlPanelClassicView = New GaltaRio.UC.DI_UCRTLControl.RTLPanel
        Me.pnlPPT = New GaltaRio.UC.DI_UCRTLControl.RTLPanel
        Me.spltPPT = New GaltaRio.UC.DI_UCRTLControl.RTLSplitter
        Me.pnlPPTApp = New System.Windows.Forms.Panel
        Me.Panel4 = New System.Windows.Forms.Panel
        Me.Panel3 = New System.Windows.Forms.Panel
        Me.RtlPanel1 = New GaltaRio.UC.DI_UCRTLControl.RTLPanel
        Me.lblPanPPTHeader = New GaltaRio.UC.DI_UCLabelPanelControl.DI5_LabelPanel
        Me.pnlExcel = New GaltaRio.UC.DI_UCRTLControl.RTLPanel
        Me.pnlExlApp = New System.Windows.Forms.Panel
        Me.moSpreadSheet = New SpreadsheetGear.Windows.Forms.WorkbookView
        Me.txtWordControl = New GaltaRio.UC.DI_UCWordControl.DI_UCWordControl
        Me.Panel2 = New System.Windows.Forms.Panel
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.pnlExlHEader = New GaltaRio.UC.DI_UCRTLControl.RTLPanel
        Me.lblPanExlHeader = New GaltaRio.UC.DI_UCLabelPanelControl.DI5_LabelPanel
        Me.RtlSplitter1 = New GaltaRio.UC.DI_UCRTLControl.RTLSplitter
        Me.pnlFolders = New GaltaRio.UC.DI_UCRTLControl.RTLPanel
        Me.trvFolders = New System.Windows.Forms.TreeView
        Me.pnlTreeGrad2 = New System.Windows.Forms.Panel
        Me.pnlTreeGrad1 = New System.Windows.Forms.Panel
        Me.pnlTreeTop = New GaltaRio.UC.DI_UCRTLControl.RTLPanel
        Me.lblPanTreeHeader = New GaltaRio.UC.DI_UCLabelPanelControl.DI5_LabelPanel
        Me.rtlPanelClassicView.SuspendLayout()
        Me.pnlPPT.SuspendLayout()
        Me.RtlPanel1.SuspendLayout()
        Me.pnlExcel.SuspendLayout()
        Me.pnlExlApp.SuspendLayout()
        Me.pnlExlHEader.SuspendLayout()
        Me.pnlFolders.SuspendLayout()
        Me.pnlTreeTop.SuspendLayout()
        Me.SuspendLayout()
        '
        'rtlPanelClassicView
        '
        Me.rtlPanelClassicView.Controls.Add(Me.pnlPPT)
        Me.rtlPanelClassicView.Controls.Add(Me.pnlExcel)
        Me.rtlPanelClassicView.Controls.Add(Me.RtlSplitter1)
        Me.rtlPanelClassicView.Controls.Add(Me.pnlFolders)
        Me.rtlPanelClassicView.Dock = System.Windows.Forms.DockStyle.Fill
        Me.rtlPanelClassicView.Location = New System.Drawing.Point(0, 0)
        Me.rtlPanelClassicView.Name = "rtlPanelClassicView"
        Me.rtlPanelClassicView.Size = New System.Drawing.Size(773, 566)
        Me.rtlPanelClassicView.TabIndex = 8
        '
        'pnlPPT
        '
        Me.pnlPPT.Controls.Add(Me.spltPPT)
        Me.pnlPPT.Controls.Add(Me.pnlPPTApp)
        Me.pnlPPT.Controls.Add(Me.Panel4)
        Me.pnlPPT.Controls.Add(Me.Panel3)
        Me.pnlPPT.Controls.Add(Me.RtlPanel1)
        Me.pnlPPT.Location = New System.Drawing.Point(418, 0)
        Me.pnlPPT.Name = "pnlPPT"
        Me.pnlPPT.Size = New System.Drawing.Size(348, 424)
        Me.pnlPPT.TabIndex = 49
        '
        'spltPPT
        '
        Me.spltPPT.Location = New System.Drawing.Point(0, 29)
        Me.spltPPT.Name = "spltPPT"
        Me.spltPPT.Size = New System.Drawing.Size(4, 395)
        Me.spltPPT.TabIndex = 44
        Me.spltPPT.TabStop = False
        '
        'pnlPPTApp
        '
        Me.pnlPPTApp.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlPPTApp.Location = New System.Drawing.Point(0, 29)
        Me.pnlPPTApp.Name = "pnlPPTApp"
        Me.pnlPPTApp.Size = New System.Drawing.Size(348, 395)
        Me.pnlPPTApp.TabIndex = 6
        '
        'Panel4
        '
        Me.Panel4.BackColor = System.Drawing.Color.DarkGray
        Me.Panel4.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel4.Location = New System.Drawing.Point(0, 28)
        Me.Panel4.Name = "Panel4"
        Me.Panel4.Size = New System.Drawing.Size(348, 1)
        Me.Panel4.TabIndex = 5
        '
        'Panel3
        '
        Me.Panel3.BackColor = System.Drawing.Color.Gainsboro
        Me.Panel3.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel3.Location = New System.Drawing.Point(0, 27)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Size = New System.Drawing.Size(348, 1)
        Me.Panel3.TabIndex = 4
        '
        'RtlPanel1
        '
        Me.RtlPanel1.BackColor = System.Drawing.Color.WhiteSmoke
        Me.RtlPanel1.Controls.Add(Me.lblPanPPTHeader)
        Me.RtlPanel1.Dock = System.Windows.Forms.DockStyle.Top
        Me.RtlPanel1.Location = New System.Drawing.Point(0, 0)
        Me.RtlPanel1.Name = "RtlPanel1"
        Me.RtlPanel1.Padding = New System.Windows.Forms.Padding(0, 2, 0, 0)
        Me.RtlPanel1.Size = New System.Drawing.Size(348, 27)
        Me.RtlPanel1.TabIndex = 3
        '
        'lblPanPPTHeader
        '
        Me.lblPanPPTHeader.Location = New System.Drawing.Point(6, 4)
        Me.lblPanPPTHeader.Name = "lblPanPPTHeader"
        Me.lblPanPPTHeader.Size = New System.Drawing.Size(129, 19)
        Me.lblPanPPTHeader.TabIndex = 27
        '
        'pnlExcel
        '
        Me.pnlExcel.Controls.Add(Me.pnlExlApp)
        Me.pnlExcel.Controls.Add(Me.Panel2)
        Me.pnlExcel.Controls.Add(Me.Panel1)
        Me.pnlExcel.Controls.Add(Me.pnlExlHEader)
        Me.pnlExcel.Location = New System.Drawing.Point(209, 1)
        Me.pnlExcel.Name = "pnlExcel"
        Me.pnlExcel.Size = New System.Drawing.Size(209, 529)
        Me.pnlExcel.TabIndex = 48
        '
        'pnlExlApp
        '
        Me.pnlExlApp.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pnlExlApp.Controls.Add(Me.moSpreadSheet)
        Me.pnlExlApp.Controls.Add(Me.txtWordControl)
        Me.pnlExlApp.Location = New System.Drawing.Point(0, 29)
        Me.pnlExlApp.Name = "pnlExlApp"
        Me.pnlExlApp.Size = New System.Drawing.Size(209, 500)
        Me.pnlExlApp.TabIndex = 6
        '
        'moSpreadSheet
        '
        Me.moSpreadSheet.Dock = System.Windows.Forms.DockStyle.Fill
        Me.moSpreadSheet.Location = New System.Drawing.Point(0, 0)
        Me.moSpreadSheet.Name = "moSpreadSheet"
        Me.moSpreadSheet.Size = New System.Drawing.Size(209, 500)
        Me.moSpreadSheet.TabIndex = 0
        Me.moSpreadSheet.WorkbookSetState = resources.GetString("moSpreadSheet.WorkbookSetState")
        '
        'txtWordControl
        '
        Me.txtWordControl.Dock = System.Windows.Forms.DockStyle.Fill
        Me.txtWordControl.Location = New System.Drawing.Point(0, 0)
        Me.txtWordControl.Name = "txtWordControl"
        Me.txtWordControl.ReportFileName = ""
        Me.txtWordControl.Size = New System.Drawing.Size(209, 500)
        Me.txtWordControl.TabIndex = 0
        '
        'Panel2
        '
        Me.Panel2.BackColor = System.Drawing.Color.DarkGray
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel2.Location = New System.Drawing.Point(0, 28)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(209, 1)
        Me.Panel2.TabIndex = 5
        '
        'Panel1
        '
        Me.Panel1.BackColor = System.Drawing.Color.Gainsboro
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel1.Location = New System.Drawing.Point(0, 27)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(209, 1)
        Me.Panel1.TabIndex = 4
        '
        'pnlExlHEader
        '
        Me.pnlExlHEader.BackColor = System.Drawing.Color.WhiteSmoke
        Me.pnlExlHEader.Controls.Add(Me.lblPanExlHeader)
        Me.pnlExlHEader.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlExlHEader.Location = New System.Drawing.Point(0, 0)
        Me.pnlExlHEader.Name = "pnlExlHEader"
        Me.pnlExlHEader.Padding = New System.Windows.Forms.Padding(0, 2, 0, 0)
        Me.pnlExlHEader.Size = New System.Drawing.Size(209, 27)
        Me.pnlExlHEader.TabIndex = 3
        '
        'lblPanExlHeader
        '
        Me.lblPanExlHeader.Location = New System.Drawing.Point(6, 4)
        Me.lblPanExlHeader.Name = "lblPanExlHeader"
        Me.lblPanExlHeader.Size = New System.Drawing.Size(129, 19)
        Me.lblPanExlHeader.TabIndex = 27
        '
        'RtlSplitter1
        '
        Me.RtlSplitter1.Location = New System.Drawing.Point(208, 0)
        Me.RtlSplitter1.Name = "RtlSplitter1"
        Me.RtlSplitter1.Size = New System.Drawing.Size(3, 566)
        Me.RtlSplitter1.TabIndex = 47
        Me.RtlSplitter1.TabStop = False
        '
        'pnlFolders
        '
        Me.pnlFolders.Controls.Add(Me.trvFolders)
        Me.pnlFolders.Controls.Add(Me.pnlTreeGrad2)
        Me.pnlFolders.Controls.Add(Me.pnlTreeGrad1)
        Me.pnlFolders.Controls.Add(Me.pnlTreeTop)
        Me.pnlFolders.Dock = System.Windows.Forms.DockStyle.Left
        Me.pnlFolders.Location = New System.Drawing.Point(0, 0)
        Me.pnlFolders.Name = "pnlFolders"
        Me.pnlFolders.Size = New System.Drawing.Size(208, 566)
        Me.pnlFolders.TabIndex = 46
        '
        'trvFolders
        '
        Me.trvFolders.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.trvFolders.CheckBoxes = True
        Me.trvFolders.Dock = System.Windows.Forms.DockStyle.Fill
        Me.trvFolders.Location = New System.Drawing.Point(0, 29)
        Me.trvFolders.Name = "trvFolders"
        Me.trvFolders.Size = New System.Drawing.Size(208, 537)
        Me.trvFolders.TabIndex = 4
        '
        'pnlTreeGrad2
        '
        Me.pnlTreeGrad2.BackColor = System.Drawing.Color.DarkGray
        Me.pnlTreeGrad2.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlTreeGrad2.Location = New System.Drawing.Point(0, 28)
        Me.pnlTreeGrad2.Name = "pnlTreeGrad2"
        Me.pnlTreeGrad2.Size = New System.Drawing.Size(208, 1)
        Me.pnlTreeGrad2.TabIndex = 3
        '
        'pnlTreeGrad1
        '
        Me.pnlTreeGrad1.BackColor = System.Drawing.Color.Gainsboro
        Me.pnlTreeGrad1.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlTreeGrad1.Location = New System.Drawing.Point(0, 27)
        Me.pnlTreeGrad1.Name = "pnlTreeGrad1"
        Me.pnlTreeGrad1.Size = New System.Drawing.Size(208, 1)
        Me.pnlTreeGrad1.TabIndex = 2
        '
        'pnlTreeTop
        '
        Me.pnlTreeTop.BackColor = System.Drawing.Color.WhiteSmoke
        Me.pnlTreeTop.Controls.Add(Me.lblPanTreeHeader)
        Me.pnlTreeTop.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlTreeTop.Location = New System.Drawing.Point(0, 0)
        Me.pnlTreeTop.Name = "pnlTreeTop"
        Me.pnlTreeTop.Padding = New System.Windows.Forms.Padding(0, 2, 0, 0)
        Me.pnlTreeTop.Size = New System.Drawing.Size(208, 27)
        Me.pnlTreeTop.TabIndex = 1
        '
        'lblPanTreeHeader
        '
        Me.lblPanTreeHeader.Location = New System.Drawing.Point(6, 4)
        Me.lblPanTreeHeader.Name = "lblPanTreeHeader"
        Me.lblPanTreeHeader.Size = New System.Drawing.Size(129, 19)
        Me.lblPanTreeHeader.TabIndex = 27
        '
        'frmGalleryOpenPresentation
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(773, 566)
        Me.Controls.Add(Me.rtlPanelClassicView)
        Me.Name = "frmGalleryOpenPresentation"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Presentation"
        Me.rtlPanelClassicView.ResumeLayout(False)
        Me.pnlPPT.ResumeLayout(False)
        Me.RtlPanel1.ResumeLayout(False)
        Me.pnlExcel.ResumeLayout(False)
        Me.pnlExlApp.ResumeLayout(False)
        Me.pnlExlHEader.ResumeLayout(False)
        Me.pnlFolders.ResumeLayout(False)
        Me.pnlTreeTop.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents rtlPanelClassicView As GaltaRio.UC.DI_UCRTLControl.RTLPanel
    Friend WithEvents pnlPPT As GaltaRio.UC.DI_UCRTLControl.RTLPanel
    Friend WithEvents spltPPT As GaltaRio.UC.DI_UCRTLControl.RTLSplitter
    Friend WithEvents pnlPPTApp As System.Windows.Forms.Panel
    Friend WithEvents Panel4 As System.Windows.Forms.Panel
    Friend WithEvents Panel3 As System.Windows.Forms.Panel
    Friend WithEvents RtlPanel1 As GaltaRio.UC.DI_UCRTLControl.RTLPanel
    Friend WithEvents lblPanPPTHeader As GaltaRio.UC.DI_UCLabelPanelControl.DI5_LabelPanel
    Friend WithEvents pnlExcel As GaltaRio.UC.DI_UCRTLControl.RTLPanel
    Friend WithEvents pnlExlApp As System.Windows.Forms.Panel
    Friend WithEvents moSpreadSheet As SpreadsheetGear.Windows.Forms.WorkbookView
    Friend WithEvents txtWordControl As GaltaRio.UC.DI_UCWordControl.DI_UCWordControl
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents pnlExlHEader As GaltaRio.UC.DI_UCRTLControl.RTLPanel
    Friend WithEvents lblPanExlHeader As GaltaRio.UC.DI_UCLabelPanelControl.DI5_LabelPanel
    Friend WithEvents RtlSplitter1 As GaltaRio.UC.DI_UCRTLControl.RTLSplitter
    Friend WithEvents pnlFolders As GaltaRio.UC.DI_UCRTLControl.RTLPanel
    Friend WithEvents trvFolders As System.Windows.Forms.TreeView
    Friend WithEvents pnlTreeGrad2 As System.Windows.Forms.Panel
    Friend WithEvents pnlTreeGrad1 As System.Windows.Forms.Panel
    Friend WithEvents pnlTreeTop As GaltaRio.UC.DI_UCRTLControl.RTLPanel
    Friend WithEvents lblPanTreeHeader As GaltaRio.UC.DI_UCLabelPanelControl.DI5_LabelPanel

End Class
