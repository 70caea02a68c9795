Partial Class frmAbout
    Inherits UC.DI_UCRTLControl.RTLForm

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

    Friend WithEvents lblAppName As System.Windows.Forms.Label
    Friend WithEvents picLogo As System.Windows.Forms.PictureBox
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents txtDisclaimer As System.Windows.Forms.TextBox
    Friend WithEvents btnOk As System.Windows.Forms.Button
    Friend WithEvents lblAppCompileTimeDate As System.Windows.Forms.Label
    Friend WithEvents txtAcknowledgenment As System.Windows.Forms.TextBox
    Friend WithEvents btnOrganization As System.Windows.Forms.Button
    Friend WithEvents btnLiveUpdate As UC.DI_UCLiveUpdate.LiveUpdateControl
    Friend WithEvents btnProduct As System.Windows.Forms.Button
    Friend WithEvents btnHelp As System.Windows.Forms.Button
    Friend WithEvents btnTour As System.Windows.Forms.Button
    Friend WithEvents btnRegister As System.Windows.Forms.Button
    Friend WithEvents lblAppVersion As System.Windows.Forms.LinkLabel

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmAbout))
        Me.lblAppName = New System.Windows.Forms.Label
        Me.lblAppCompileTimeDate = New System.Windows.Forms.Label
        Me.picLogo = New System.Windows.Forms.PictureBox
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.Panel2 = New System.Windows.Forms.Panel
        Me.txtDisclaimer = New System.Windows.Forms.TextBox
        Me.btnOk = New System.Windows.Forms.Button
        Me.txtAcknowledgenment = New System.Windows.Forms.TextBox
        Me.btnOrganization = New System.Windows.Forms.Button
        Me.lblAppVersion = New System.Windows.Forms.LinkLabel
        Me.btnLiveUpdate = New UC.DI_UCLiveUpdate.LiveUpdateControl
        Me.btnProduct = New System.Windows.Forms.Button
        Me.btnHelp = New System.Windows.Forms.Button
        Me.btnTour = New System.Windows.Forms.Button
        Me.btnRegister = New System.Windows.Forms.Button
        CType(Me.picLogo, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'lblAppName
        '
        Me.lblAppName.AutoSize = True
        Me.lblAppName.Location = New System.Drawing.Point(14, 16)
        Me.lblAppName.Name = "lblAppName"
        Me.lblAppName.Size = New System.Drawing.Size(67, 13)
        Me.lblAppName.TabIndex = 1
        Me.lblAppName.Text = "# App Name"
        '
        'lblAppCompileTimeDate
        '
        Me.lblAppCompileTimeDate.AutoSize = True
        Me.lblAppCompileTimeDate.Location = New System.Drawing.Point(14, 58)
        Me.lblAppCompileTimeDate.Name = "lblAppCompileTimeDate"
        Me.lblAppCompileTimeDate.Size = New System.Drawing.Size(74, 13)
        Me.lblAppCompileTimeDate.TabIndex = 3
        Me.lblAppCompileTimeDate.Text = "# App Version"
        '
        'picLogo
        '
        Me.picLogo.Image = CType(resources.GetObject("picLogo.Image"), System.Drawing.Image)
        Me.picLogo.Location = New System.Drawing.Point(14, 179)
        Me.picLogo.Name = "picLogo"
        Me.picLogo.Size = New System.Drawing.Size(37, 37)
        Me.picLogo.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.picLogo.TabIndex = 4
        Me.picLogo.TabStop = False
        '
        'Panel1
        '
        Me.Panel1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Panel1.BackColor = System.Drawing.Color.DarkGray
        Me.Panel1.Location = New System.Drawing.Point(7, 228)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(365, 1)
        Me.Panel1.TabIndex = 8
        '
        'Panel2
        '
        Me.Panel2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Panel2.BackColor = System.Drawing.Color.Gainsboro
        Me.Panel2.Location = New System.Drawing.Point(7, 228)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(365, 1)
        Me.Panel2.TabIndex = 7
        '
        'txtDisclaimer
        '
        Me.txtDisclaimer.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtDisclaimer.BackColor = System.Drawing.Color.White
        Me.txtDisclaimer.Location = New System.Drawing.Point(14, 95)
        Me.txtDisclaimer.Multiline = True
        Me.txtDisclaimer.Name = "txtDisclaimer"
        Me.txtDisclaimer.ReadOnly = True
        Me.txtDisclaimer.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.txtDisclaimer.Size = New System.Drawing.Size(359, 64)
        Me.txtDisclaimer.TabIndex = 9
        Me.txtDisclaimer.TabStop = False
        Me.txtDisclaimer.Text = "#Disclaimer"
        '
        'btnOk
        '
        Me.btnOk.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnOk.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnOk.Location = New System.Drawing.Point(299, 242)
        Me.btnOk.Name = "btnOk"
        Me.btnOk.Size = New System.Drawing.Size(73, 21)
        Me.btnOk.TabIndex = 10
        Me.btnOk.Text = "&OK"
        '
        'txtAcknowledgenment
        '
        Me.txtAcknowledgenment.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtAcknowledgenment.BackColor = System.Drawing.Color.White
        Me.txtAcknowledgenment.Location = New System.Drawing.Point(64, 179)
        Me.txtAcknowledgenment.Multiline = True
        Me.txtAcknowledgenment.Name = "txtAcknowledgenment"
        Me.txtAcknowledgenment.ReadOnly = True
        Me.txtAcknowledgenment.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtAcknowledgenment.Size = New System.Drawing.Size(309, 40)
        Me.txtAcknowledgenment.TabIndex = 11
        Me.txtAcknowledgenment.TabStop = False
        Me.txtAcknowledgenment.Text = "# Acknowledgement"
        '
        'btnOrganization
        '
        Me.btnOrganization.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnOrganization.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnOrganization.Location = New System.Drawing.Point(291, 64)
        Me.btnOrganization.Name = "btnOrganization"
        Me.btnOrganization.Size = New System.Drawing.Size(81, 21)
        Me.btnOrganization.TabIndex = 12
        Me.btnOrganization.Text = "&Organization"
        '
        'lblAppVersion
        '
        Me.lblAppVersion.AutoSize = True
        Me.lblAppVersion.LinkBehavior = System.Windows.Forms.LinkBehavior.HoverUnderline
        Me.lblAppVersion.Location = New System.Drawing.Point(14, 37)
        Me.lblAppVersion.Name = "lblAppVersion"
        Me.lblAppVersion.Size = New System.Drawing.Size(59, 13)
        Me.lblAppVersion.TabIndex = 13
        Me.lblAppVersion.TabStop = True
        Me.lblAppVersion.Text = "LinkLabel1"
        '
        'btnLiveUpdate
        '
        Me.btnLiveUpdate.Adaptation = Nothing
        Me.btnLiveUpdate.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnLiveUpdate.ApplicationName = Nothing
        Me.btnLiveUpdate.ApplicationPath = Nothing
        Me.btnLiveUpdate.Location = New System.Drawing.Point(86, 242)
        Me.btnLiveUpdate.Name = "btnLiveUpdate"
        Me.btnLiveUpdate.Size = New System.Drawing.Size(106, 21)
        Me.btnLiveUpdate.TabIndex = 15
        Me.btnLiveUpdate.TempFolder = Nothing
        Me.btnLiveUpdate.UpdateFolder = Nothing
        '
        'btnProduct
        '
        Me.btnProduct.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnProduct.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnProduct.Location = New System.Drawing.Point(291, 37)
        Me.btnProduct.Name = "btnProduct"
        Me.btnProduct.Size = New System.Drawing.Size(81, 21)
        Me.btnProduct.TabIndex = 16
        Me.btnProduct.Text = "&Product"
        '
        'btnHelp
        '
        Me.btnHelp.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnHelp.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnHelp.Location = New System.Drawing.Point(7, 242)
        Me.btnHelp.Name = "btnHelp"
        Me.btnHelp.Size = New System.Drawing.Size(73, 21)
        Me.btnHelp.TabIndex = 12
        Me.btnHelp.Text = "&Help"
        '
        'btnTour
        '
        Me.btnTour.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnTour.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnTour.Location = New System.Drawing.Point(291, 10)
        Me.btnTour.Name = "btnTour"
        Me.btnTour.Size = New System.Drawing.Size(81, 21)
        Me.btnTour.TabIndex = 12
        Me.btnTour.Text = "&Tour"
        '
        'btnRegister
        '
        Me.btnRegister.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnRegister.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnRegister.Location = New System.Drawing.Point(198, 242)
        Me.btnRegister.Name = "btnRegister"
        Me.btnRegister.Size = New System.Drawing.Size(73, 21)
        Me.btnRegister.TabIndex = 17
        Me.btnRegister.Text = "&Register"
        '
        'frmAbout
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(251, Byte), Integer), CType(CType(251, Byte), Integer), CType(CType(252, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(386, 272)
        Me.ControlBox = False
        Me.Controls.Add(Me.btnRegister)
        Me.Controls.Add(Me.btnProduct)
        Me.Controls.Add(Me.btnLiveUpdate)
        Me.Controls.Add(Me.lblAppVersion)
        Me.Controls.Add(Me.btnTour)
        Me.Controls.Add(Me.btnHelp)
        Me.Controls.Add(Me.btnOrganization)
        Me.Controls.Add(Me.txtAcknowledgenment)
        Me.Controls.Add(Me.btnOk)
        Me.Controls.Add(Me.txtDisclaimer)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.Panel2)
        Me.Controls.Add(Me.picLogo)
        Me.Controls.Add(Me.lblAppCompileTimeDate)
        Me.Controls.Add(Me.lblAppName)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Name = "frmAbout"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "About"
        CType(Me.picLogo, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
