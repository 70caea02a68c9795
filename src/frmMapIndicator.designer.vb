<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmMapIndicator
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
        Me.cmbIUS = New System.Windows.Forms.ComboBox()
        Me.pnlndicator = New GaltaRio.UC.DI_UCRTLControl.RTLPanel()
        Me.btnOk = New System.Windows.Forms.Button()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.btnApply = New System.Windows.Forms.Button()
        Me.lblSubgroup = New System.Windows.Forms.Label()
        Me.pnlndicator.SuspendLayout()
        Me.SuspendLayout()
        '
        'cmbIUS
        '
        Me.cmbIUS.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmbIUS.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbIUS.FormattingEnabled = True
        Me.cmbIUS.Location = New System.Drawing.Point(12, 17)
        Me.cmbIUS.Name = "cmbIUS"
        Me.cmbIUS.Size = New System.Drawing.Size(553, 21)
        Me.cmbIUS.TabIndex = 0
        '
        'pnlndicator
        '
        Me.pnlndicator.Controls.Add(Me.lblSubgroup)
        Me.pnlndicator.Controls.Add(Me.btnOk)
        Me.pnlndicator.Controls.Add(Me.btnCancel)
        Me.pnlndicator.Controls.Add(Me.cmbIUS)
        Me.pnlndicator.Controls.Add(Me.btnApply)
        Me.pnlndicator.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlndicator.Location = New System.Drawing.Point(0, 0)
        Me.pnlndicator.Name = "pnlndicator"
        Me.pnlndicator.Size = New System.Drawing.Size(577, 102)
        Me.pnlndicator.TabIndex = 1
        '
        'btnOk
        '
        Me.btnOk.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnOk.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnOk.Location = New System.Drawing.Point(328, 74)
        Me.btnOk.Name = "btnOk"
        Me.btnOk.Size = New System.Drawing.Size(73, 21)
        Me.btnOk.TabIndex = 14
        Me.btnOk.Text = "OK"
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCancel.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnCancel.Location = New System.Drawing.Point(409, 74)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(73, 21)
        Me.btnCancel.TabIndex = 15
        Me.btnCancel.Text = "Cancel"
        '
        'btnApply
        '
        Me.btnApply.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnApply.Enabled = False
        Me.btnApply.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnApply.Location = New System.Drawing.Point(492, 74)
        Me.btnApply.Name = "btnApply"
        Me.btnApply.Size = New System.Drawing.Size(73, 21)
        Me.btnApply.TabIndex = 13
        Me.btnApply.Text = "Apply"
        '
        'lblSubgroup
        '
        Me.lblSubgroup.AutoSize = True
        Me.lblSubgroup.Location = New System.Drawing.Point(12, 42)
        Me.lblSubgroup.Name = "lblSubgroup"
        Me.lblSubgroup.Size = New System.Drawing.Size(37, 13)
        Me.lblSubgroup.TabIndex = 16
        Me.lblSubgroup.Text = "          "
        '
        'frmMapIndicator
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(577, 102)
        Me.Controls.Add(Me.pnlndicator)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmMapIndicator"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.Text = "Indicators"
        Me.pnlndicator.ResumeLayout(False)
        Me.pnlndicator.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents cmbIUS As System.Windows.Forms.ComboBox
    Friend WithEvents pnlndicator As GaltaRio.UC.DI_UCRTLControl.RTLPanel
    Friend WithEvents btnApply As System.Windows.Forms.Button
    Friend WithEvents btnOk As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents lblSubgroup As System.Windows.Forms.Label
End Class
