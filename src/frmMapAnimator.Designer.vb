<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmMapAnimator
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
        Me.btnCancel = New System.Windows.Forms.Button
        Me.pnlMain = New GaltaRio.UC.DI_UCRTLControl.RTLPanel
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.lblCusHeight = New System.Windows.Forms.Label
        Me.lblCusWidth = New System.Windows.Forms.Label
        Me.txtCustomWidth = New System.Windows.Forms.TextBox
        Me.txtCustomHeight = New System.Windows.Forms.TextBox
        Me.chkIncludeLegend = New System.Windows.Forms.CheckBox
        Me.chkIncludeTitle = New System.Windows.Forms.CheckBox
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.lblTransition = New System.Windows.Forms.Label
        Me.cmbTransition = New System.Windows.Forms.ComboBox
        Me.nudInterval = New System.Windows.Forms.NumericUpDown
        Me.lblInterval = New System.Windows.Forms.Label
        Me.btnOk = New System.Windows.Forms.Button
        Me.pnlMain.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        CType(Me.nudInterval, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(286, 117)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(73, 21)
        Me.btnCancel.TabIndex = 5
        Me.btnCancel.Text = "Cancel"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'pnlMain
        '
        Me.pnlMain.Controls.Add(Me.GroupBox2)
        Me.pnlMain.Controls.Add(Me.GroupBox1)
        Me.pnlMain.Controls.Add(Me.btnCancel)
        Me.pnlMain.Controls.Add(Me.btnOk)
        Me.pnlMain.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlMain.Location = New System.Drawing.Point(0, 0)
        Me.pnlMain.Name = "pnlMain"
        Me.pnlMain.Size = New System.Drawing.Size(369, 146)
        Me.pnlMain.TabIndex = 0
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.lblCusHeight)
        Me.GroupBox2.Controls.Add(Me.lblCusWidth)
        Me.GroupBox2.Controls.Add(Me.txtCustomWidth)
        Me.GroupBox2.Controls.Add(Me.txtCustomHeight)
        Me.GroupBox2.Controls.Add(Me.chkIncludeLegend)
        Me.GroupBox2.Controls.Add(Me.chkIncludeTitle)
        Me.GroupBox2.Location = New System.Drawing.Point(9, 3)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(187, 108)
        Me.GroupBox2.TabIndex = 10
        Me.GroupBox2.TabStop = False
        '
        'lblCusHeight
        '
        Me.lblCusHeight.AutoSize = True
        Me.lblCusHeight.Location = New System.Drawing.Point(105, 15)
        Me.lblCusHeight.Name = "lblCusHeight"
        Me.lblCusHeight.Size = New System.Drawing.Size(38, 13)
        Me.lblCusHeight.TabIndex = 7
        Me.lblCusHeight.Text = "Height"
        '
        'lblCusWidth
        '
        Me.lblCusWidth.AutoSize = True
        Me.lblCusWidth.Location = New System.Drawing.Point(6, 15)
        Me.lblCusWidth.Name = "lblCusWidth"
        Me.lblCusWidth.Size = New System.Drawing.Size(35, 13)
        Me.lblCusWidth.TabIndex = 6
        Me.lblCusWidth.Text = "Width"
        '
        'txtCustomWidth
        '
        Me.txtCustomWidth.Location = New System.Drawing.Point(6, 32)
        Me.txtCustomWidth.Name = "txtCustomWidth"
        Me.txtCustomWidth.Size = New System.Drawing.Size(70, 20)
        Me.txtCustomWidth.TabIndex = 0
        Me.txtCustomWidth.Text = "500"
        '
        'txtCustomHeight
        '
        Me.txtCustomHeight.Location = New System.Drawing.Point(104, 32)
        Me.txtCustomHeight.Name = "txtCustomHeight"
        Me.txtCustomHeight.Size = New System.Drawing.Size(70, 20)
        Me.txtCustomHeight.TabIndex = 1
        Me.txtCustomHeight.Text = "500"
        '
        'chkIncludeLegend
        '
        Me.chkIncludeLegend.AutoSize = True
        Me.chkIncludeLegend.Checked = True
        Me.chkIncludeLegend.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkIncludeLegend.Location = New System.Drawing.Point(7, 64)
        Me.chkIncludeLegend.Name = "chkIncludeLegend"
        Me.chkIncludeLegend.Size = New System.Drawing.Size(100, 17)
        Me.chkIncludeLegend.TabIndex = 2
        Me.chkIncludeLegend.Text = "Include Legend"
        Me.chkIncludeLegend.UseVisualStyleBackColor = True
        '
        'chkIncludeTitle
        '
        Me.chkIncludeTitle.AutoSize = True
        Me.chkIncludeTitle.Checked = True
        Me.chkIncludeTitle.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkIncludeTitle.Location = New System.Drawing.Point(7, 87)
        Me.chkIncludeTitle.Name = "chkIncludeTitle"
        Me.chkIncludeTitle.Size = New System.Drawing.Size(84, 17)
        Me.chkIncludeTitle.TabIndex = 3
        Me.chkIncludeTitle.Text = "Include Title"
        Me.chkIncludeTitle.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.lblTransition)
        Me.GroupBox1.Controls.Add(Me.cmbTransition)
        Me.GroupBox1.Controls.Add(Me.nudInterval)
        Me.GroupBox1.Controls.Add(Me.lblInterval)
        Me.GroupBox1.Location = New System.Drawing.Point(202, 3)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(155, 108)
        Me.GroupBox1.TabIndex = 10
        Me.GroupBox1.TabStop = False
        '
        'lblTransition
        '
        Me.lblTransition.AutoSize = True
        Me.lblTransition.Location = New System.Drawing.Point(9, 58)
        Me.lblTransition.Name = "lblTransition"
        Me.lblTransition.Size = New System.Drawing.Size(53, 13)
        Me.lblTransition.TabIndex = 11
        Me.lblTransition.Text = "Transition"
        '
        'cmbTransition
        '
        Me.cmbTransition.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbTransition.FormattingEnabled = True
        Me.cmbTransition.Location = New System.Drawing.Point(9, 75)
        Me.cmbTransition.Name = "cmbTransition"
        Me.cmbTransition.Size = New System.Drawing.Size(128, 21)
        Me.cmbTransition.TabIndex = 10
        '
        'nudInterval
        '
        Me.nudInterval.Location = New System.Drawing.Point(9, 31)
        Me.nudInterval.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.nudInterval.Name = "nudInterval"
        Me.nudInterval.Size = New System.Drawing.Size(54, 20)
        Me.nudInterval.TabIndex = 8
        Me.nudInterval.Value = New Decimal(New Integer() {3, 0, 0, 0})
        '
        'lblInterval
        '
        Me.lblInterval.AutoSize = True
        Me.lblInterval.Location = New System.Drawing.Point(9, 14)
        Me.lblInterval.Name = "lblInterval"
        Me.lblInterval.Size = New System.Drawing.Size(42, 13)
        Me.lblInterval.TabIndex = 9
        Me.lblInterval.Text = "Interval"
        '
        'btnOk
        '
        Me.btnOk.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnOk.Location = New System.Drawing.Point(204, 117)
        Me.btnOk.Name = "btnOk"
        Me.btnOk.Size = New System.Drawing.Size(73, 21)
        Me.btnOk.TabIndex = 4
        Me.btnOk.Text = "OK"
        Me.btnOk.UseVisualStyleBackColor = True
        '
        'frmMapAnimator
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(369, 146)
        Me.ControlBox = False
        Me.Controls.Add(Me.pnlMain)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmMapAnimator"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Map Animator"
        Me.pnlMain.ResumeLayout(False)
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        CType(Me.nudInterval, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents pnlMain As GaltaRio.UC.DI_UCRTLControl.RTLPanel
    Friend WithEvents lblCusHeight As System.Windows.Forms.Label
    Friend WithEvents lblCusWidth As System.Windows.Forms.Label
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents btnOk As System.Windows.Forms.Button
    Friend WithEvents chkIncludeTitle As System.Windows.Forms.CheckBox
    Friend WithEvents chkIncludeLegend As System.Windows.Forms.CheckBox
    Friend WithEvents txtCustomHeight As System.Windows.Forms.TextBox
    Friend WithEvents txtCustomWidth As System.Windows.Forms.TextBox
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents nudInterval As System.Windows.Forms.NumericUpDown
    Friend WithEvents lblInterval As System.Windows.Forms.Label
    Friend WithEvents lblTransition As System.Windows.Forms.Label
    Friend WithEvents cmbTransition As System.Windows.Forms.ComboBox
End Class
