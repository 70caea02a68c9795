<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmPresentationImageSize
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
        Me.pnlMain = New GaltaRio.UC.DI_UCRTLControl.RTLPanel
        Me.btnCancel = New System.Windows.Forms.Button
        Me.btnOk = New System.Windows.Forms.Button
        Me.chkTitles = New System.Windows.Forms.CheckBox
        Me.chkLegends = New System.Windows.Forms.CheckBox
        Me.txtHeight = New System.Windows.Forms.TextBox
        Me.lblHeight = New System.Windows.Forms.Label
        Me.txtWidth = New System.Windows.Forms.TextBox
        Me.lbWidth = New System.Windows.Forms.Label
        Me.pnlMain.SuspendLayout()
        Me.SuspendLayout()
        '
        'pnlMain
        '
        Me.pnlMain.Controls.Add(Me.btnCancel)
        Me.pnlMain.Controls.Add(Me.btnOk)
        Me.pnlMain.Controls.Add(Me.chkTitles)
        Me.pnlMain.Controls.Add(Me.chkLegends)
        Me.pnlMain.Controls.Add(Me.txtHeight)
        Me.pnlMain.Controls.Add(Me.lblHeight)
        Me.pnlMain.Controls.Add(Me.txtWidth)
        Me.pnlMain.Controls.Add(Me.lbWidth)
        Me.pnlMain.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlMain.Location = New System.Drawing.Point(0, 0)
        Me.pnlMain.Name = "pnlMain"
        Me.pnlMain.Size = New System.Drawing.Size(281, 131)
        Me.pnlMain.TabIndex = 0
        '
        'btnCancel
        '
        Me.btnCancel.Location = New System.Drawing.Point(200, 102)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(73, 21)
        Me.btnCancel.TabIndex = 7
        Me.btnCancel.Text = "Cancel"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'btnOk
        '
        Me.btnOk.Location = New System.Drawing.Point(121, 102)
        Me.btnOk.Name = "btnOk"
        Me.btnOk.Size = New System.Drawing.Size(73, 21)
        Me.btnOk.TabIndex = 6
        Me.btnOk.Text = "Ok"
        Me.btnOk.UseVisualStyleBackColor = True
        '
        'chkTitles
        '
        Me.chkTitles.AutoSize = True
        Me.chkTitles.Location = New System.Drawing.Point(18, 69)
        Me.chkTitles.Name = "chkTitles"
        Me.chkTitles.Size = New System.Drawing.Size(89, 17)
        Me.chkTitles.TabIndex = 5
        Me.chkTitles.Text = "Include Titles"
        Me.chkTitles.UseVisualStyleBackColor = True
        '
        'chkLegends
        '
        Me.chkLegends.AutoSize = True
        Me.chkLegends.Location = New System.Drawing.Point(18, 46)
        Me.chkLegends.Name = "chkLegends"
        Me.chkLegends.Size = New System.Drawing.Size(105, 17)
        Me.chkLegends.TabIndex = 4
        Me.chkLegends.Text = "Include Legends"
        Me.chkLegends.UseVisualStyleBackColor = True
        '
        'txtHeight
        '
        Me.txtHeight.Location = New System.Drawing.Point(198, 13)
        Me.txtHeight.Name = "txtHeight"
        Me.txtHeight.Size = New System.Drawing.Size(70, 20)
        Me.txtHeight.TabIndex = 3
        '
        'lblHeight
        '
        Me.lblHeight.AutoSize = True
        Me.lblHeight.Location = New System.Drawing.Point(147, 16)
        Me.lblHeight.Name = "lblHeight"
        Me.lblHeight.Size = New System.Drawing.Size(45, 13)
        Me.lblHeight.TabIndex = 2
        Me.lblHeight.Text = "#Height"
        '
        'txtWidth
        '
        Me.txtWidth.Location = New System.Drawing.Point(64, 12)
        Me.txtWidth.Name = "txtWidth"
        Me.txtWidth.Size = New System.Drawing.Size(70, 20)
        Me.txtWidth.TabIndex = 1
        '
        'lbWidth
        '
        Me.lbWidth.AutoSize = True
        Me.lbWidth.Location = New System.Drawing.Point(15, 16)
        Me.lbWidth.Name = "lbWidth"
        Me.lbWidth.Size = New System.Drawing.Size(42, 13)
        Me.lbWidth.TabIndex = 0
        Me.lbWidth.Text = "#Width"
        '
        'frmPresentationImageSize
        '
        Me.AcceptButton = Me.btnOk
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(281, 131)
        Me.Controls.Add(Me.pnlMain)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmPresentationImageSize"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Report"
        Me.pnlMain.ResumeLayout(False)
        Me.pnlMain.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents pnlMain As GaltaRio.UC.DI_UCRTLControl.RTLPanel
    Friend WithEvents lbWidth As System.Windows.Forms.Label
    Friend WithEvents txtWidth As System.Windows.Forms.TextBox
    Friend WithEvents txtHeight As System.Windows.Forms.TextBox
    Friend WithEvents lblHeight As System.Windows.Forms.Label
    Friend WithEvents btnOk As System.Windows.Forms.Button
    Friend WithEvents chkTitles As System.Windows.Forms.CheckBox
    Friend WithEvents chkLegends As System.Windows.Forms.CheckBox
    Friend WithEvents btnCancel As System.Windows.Forms.Button
End Class
