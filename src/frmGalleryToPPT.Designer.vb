<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmGalleryToPPT
    Inherits System.Windows.Forms.Form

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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmGalleryToPPT))
        Me.rtlPanelClassicView = New GaltaRio.UC.DI_UCRTLControl.RTLPanel
        Me.pnlPPT = New GaltaRio.UC.DI_UCRTLControl.RTLPanel
        Me.pnlPPTApp = New System.Windows.Forms.Panel
        Me.Panel4 = New System.Windows.Forms.Panel
        Me.Panel3 = New System.Windows.Forms.Panel
        Me.pnlExcel = New GaltaRio.UC.DI_UCRTLControl.RTLPanel
        Me.pnlExlApp = New System.Windows.Forms.Panel
        Me.moSpreadSheet = New SpreadsheetGear.Windows.Forms.WorkbookView
        Me.txtWordControl = New GaltaRio.UC.DI_UCWordControl.DI_UCWordControl
        Me.Panel2 = New System.Windows.Forms.Panel
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.pnlExlHEader = New GaltaRio.UC.DI_UCRTLControl.RTLPanel
        Me.butCopytoPPT = New GaltaRio.UC.DI_UCXPControl.DI5_HoverGradientButton
        Me.lblPanExlHeader = New GaltaRio.UC.DI_UCLabelPanelControl.DI5_LabelPanel
        Me.rtlPanelClassicView.SuspendLayout()
        Me.pnlPPT.SuspendLayout()
        Me.pnlExcel.SuspendLayout()
        Me.pnlExlApp.SuspendLayout()
        Me.pnlExlHEader.SuspendLayout()
        Me.SuspendLayout()
        '
        'rtlPanelClassicView
        '
        Me.rtlPanelClassicView.Controls.Add(Me.pnlPPT)
        Me.rtlPanelClassicView.Controls.Add(Me.pnlExcel)
        Me.rtlPanelClassicView.Dock = System.Windows.Forms.DockStyle.Fill
        Me.rtlPanelClassicView.Location = New System.Drawing.Point(0, 0)
        Me.rtlPanelClassicView.Name = "rtlPanelClassicView"
        Me.rtlPanelClassicView.Size = New System.Drawing.Size(837, 593)
        Me.rtlPanelClassicView.TabIndex = 8
        '
        'pnlPPT
        '
        Me.pnlPPT.Controls.Add(Me.pnlPPTApp)
        Me.pnlPPT.Controls.Add(Me.Panel4)
        Me.pnlPPT.Controls.Add(Me.Panel3)
        Me.pnlPPT.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlPPT.Location = New System.Drawing.Point(0, 0)
        Me.pnlPPT.Name = "pnlPPT"
        Me.pnlPPT.Size = New System.Drawing.Size(837, 593)
        Me.pnlPPT.TabIndex = 49
        '
        'pnlPPTApp
        '
        Me.pnlPPTApp.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlPPTApp.Location = New System.Drawing.Point(0, 2)
        Me.pnlPPTApp.Name = "pnlPPTApp"
        Me.pnlPPTApp.Size = New System.Drawing.Size(837, 591)
        Me.pnlPPTApp.TabIndex = 6
        '
        'Panel4
        '
        Me.Panel4.BackColor = System.Drawing.Color.DarkGray
        Me.Panel4.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel4.Location = New System.Drawing.Point(0, 1)
        Me.Panel4.Name = "Panel4"
        Me.Panel4.Size = New System.Drawing.Size(837, 1)
        Me.Panel4.TabIndex = 5
        '
        'Panel3
        '
        Me.Panel3.BackColor = System.Drawing.Color.Gainsboro
        Me.Panel3.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel3.Location = New System.Drawing.Point(0, 0)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Size = New System.Drawing.Size(837, 1)
        Me.Panel3.TabIndex = 4
        '
        'pnlExcel
        '
        Me.pnlExcel.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.pnlExcel.Controls.Add(Me.pnlExlApp)
        Me.pnlExcel.Controls.Add(Me.Panel2)
        Me.pnlExcel.Controls.Add(Me.Panel1)
        Me.pnlExcel.Controls.Add(Me.pnlExlHEader)
        Me.pnlExcel.Location = New System.Drawing.Point(209, 1)
        Me.pnlExcel.Name = "pnlExcel"
        Me.pnlExcel.Size = New System.Drawing.Size(209, 590)
        Me.pnlExcel.TabIndex = 48
        '
        'pnlExlApp
        '
        Me.pnlExlApp.Controls.Add(Me.moSpreadSheet)
        Me.pnlExlApp.Controls.Add(Me.txtWordControl)
        Me.pnlExlApp.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlExlApp.Location = New System.Drawing.Point(0, 29)
        Me.pnlExlApp.Name = "pnlExlApp"
        Me.pnlExlApp.Size = New System.Drawing.Size(209, 561)
        Me.pnlExlApp.TabIndex = 6
        '
        'moSpreadSheet
        '
        Me.moSpreadSheet.Dock = System.Windows.Forms.DockStyle.Fill
        Me.moSpreadSheet.Location = New System.Drawing.Point(0, 0)
        Me.moSpreadSheet.Name = "moSpreadSheet"
        Me.moSpreadSheet.Size = New System.Drawing.Size(209, 561)
        Me.moSpreadSheet.TabIndex = 0
        Me.moSpreadSheet.WorkbookSetState = resources.GetString("moSpreadSheet.WorkbookSetState")
        '
        'txtWordControl
        '
        Me.txtWordControl.Dock = System.Windows.Forms.DockStyle.Fill
        Me.txtWordControl.Location = New System.Drawing.Point(0, 0)
        Me.txtWordControl.Name = "txtWordControl"
        Me.txtWordControl.ReportFileName = ""
        Me.txtWordControl.Size = New System.Drawing.Size(209, 561)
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
        Me.pnlExlHEader.Controls.Add(Me.butCopytoPPT)
        Me.pnlExlHEader.Controls.Add(Me.lblPanExlHeader)
        Me.pnlExlHEader.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlExlHEader.Location = New System.Drawing.Point(0, 0)
        Me.pnlExlHEader.Name = "pnlExlHEader"
        Me.pnlExlHEader.Padding = New System.Windows.Forms.Padding(0, 2, 0, 0)
        Me.pnlExlHEader.Size = New System.Drawing.Size(209, 27)
        Me.pnlExlHEader.TabIndex = 3
        '
        'butCopytoPPT
        '
        Me.butCopytoPPT.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.butCopytoPPT.BackColor = System.Drawing.Color.Transparent
        Me.butCopytoPPT.BackColor1 = System.Drawing.Color.Transparent
        Me.butCopytoPPT.BackColor2 = System.Drawing.Color.Transparent
        Me.butCopytoPPT.BorderHover = True
        Me.butCopytoPPT.BorderHoverColor = System.Drawing.Color.Gray
        Me.butCopytoPPT.BorderNormalColor = System.Drawing.Color.Transparent
        Me.butCopytoPPT.BorderSelectedColor = System.Drawing.Color.Gray
        Me.butCopytoPPT.ClickColor1 = System.Drawing.Color.Transparent
        Me.butCopytoPPT.ClickColor2 = System.Drawing.Color.Transparent
        Me.butCopytoPPT.Cursor = System.Windows.Forms.Cursors.Hand
        Me.butCopytoPPT.HoverColor1 = System.Drawing.Color.Transparent
        Me.butCopytoPPT.HoverColor2 = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.butCopytoPPT.Image = CType(resources.GetObject("butCopytoPPT.Image"), System.Drawing.Image)
        Me.butCopytoPPT.ImageAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.butCopytoPPT.Location = New System.Drawing.Point(184, 3)
        Me.butCopytoPPT.Name = "butCopytoPPT"
        Me.butCopytoPPT.Size = New System.Drawing.Size(20, 20)
        Me.butCopytoPPT.TabIndex = 42
        '
        'lblPanExlHeader
        '
        Me.lblPanExlHeader.Location = New System.Drawing.Point(6, 4)
        Me.lblPanExlHeader.Name = "lblPanExlHeader"
        Me.lblPanExlHeader.Size = New System.Drawing.Size(129, 19)
        Me.lblPanExlHeader.TabIndex = 27
        '
        'frmGalleryToPPT
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(837, 593)
        Me.Controls.Add(Me.rtlPanelClassicView)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Name = "frmGalleryToPPT"
        Me.Text = "frmGalleryToPPT"
        Me.rtlPanelClassicView.ResumeLayout(False)
        Me.pnlPPT.ResumeLayout(False)
        Me.pnlExcel.ResumeLayout(False)
        Me.pnlExlApp.ResumeLayout(False)
        Me.pnlExlHEader.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents rtlPanelClassicView As GaltaRio.UC.DI_UCRTLControl.RTLPanel
    Friend WithEvents pnlPPT As GaltaRio.UC.DI_UCRTLControl.RTLPanel
    Friend WithEvents pnlPPTApp As System.Windows.Forms.Panel
    Friend WithEvents Panel4 As System.Windows.Forms.Panel
    Friend WithEvents Panel3 As System.Windows.Forms.Panel
    Friend WithEvents pnlExcel As GaltaRio.UC.DI_UCRTLControl.RTLPanel
    Friend WithEvents pnlExlApp As System.Windows.Forms.Panel
    Friend WithEvents moSpreadSheet As SpreadsheetGear.Windows.Forms.WorkbookView
    Friend WithEvents txtWordControl As GaltaRio.UC.DI_UCWordControl.DI_UCWordControl
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents pnlExlHEader As GaltaRio.UC.DI_UCRTLControl.RTLPanel
    Friend WithEvents butCopytoPPT As GaltaRio.UC.DI_UCXPControl.DI5_HoverGradientButton
    Friend WithEvents lblPanExlHeader As GaltaRio.UC.DI_UCLabelPanelControl.DI5_LabelPanel
End Class
