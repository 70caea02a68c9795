<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmMapChartLabel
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
        Me.pnlMain = New GaltaRio.UC.DI_UCRTLControl.RTLPanel
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.lblYOffset = New System.Windows.Forms.Label
        Me.nudYOffset = New System.Windows.Forms.NumericUpDown
        Me.lblOrientation = New System.Windows.Forms.Label
        Me.lblAngle = New System.Windows.Forms.Label
        Me.nudOrientationDegree = New System.Windows.Forms.NumericUpDown
        Me.cmbOrientation = New System.Windows.Forms.ComboBox
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.ToolBarFormatControl1 = New GaltaRio.UC.DI_UCToolbarFormatControl.ToolBarFormatControl
        Me.btnCancel = New System.Windows.Forms.Button
        Me.btnOK = New System.Windows.Forms.Button
        Me.pnlMain.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        CType(Me.nudYOffset, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nudOrientationDegree, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'pnlMain
        '
        Me.pnlMain.Controls.Add(Me.GroupBox2)
        Me.pnlMain.Controls.Add(Me.GroupBox1)
        Me.pnlMain.Controls.Add(Me.btnCancel)
        Me.pnlMain.Controls.Add(Me.btnOK)
        Me.pnlMain.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlMain.Location = New System.Drawing.Point(0, 0)
        Me.pnlMain.Name = "pnlMain"
        Me.pnlMain.Size = New System.Drawing.Size(556, 133)
        Me.pnlMain.TabIndex = 0
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.lblYOffset)
        Me.GroupBox2.Controls.Add(Me.nudYOffset)
        Me.GroupBox2.Controls.Add(Me.lblOrientation)
        Me.GroupBox2.Controls.Add(Me.lblAngle)
        Me.GroupBox2.Controls.Add(Me.nudOrientationDegree)
        Me.GroupBox2.Controls.Add(Me.cmbOrientation)
        Me.GroupBox2.Location = New System.Drawing.Point(325, 0)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(225, 100)
        Me.GroupBox2.TabIndex = 21
        Me.GroupBox2.TabStop = False
        '
        'lblYOffset
        '
        Me.lblYOffset.AutoSize = True
        Me.lblYOffset.Location = New System.Drawing.Point(54, 78)
        Me.lblYOffset.Name = "lblYOffset"
        Me.lblYOffset.Size = New System.Drawing.Size(45, 13)
        Me.lblYOffset.TabIndex = 21
        Me.lblYOffset.Text = "Y Offset"
        '
        'nudYOffset
        '
        Me.nudYOffset.Location = New System.Drawing.Point(6, 75)
        Me.nudYOffset.Minimum = New Decimal(New Integer() {100, 0, 0, -2147483648})
        Me.nudYOffset.Name = "nudYOffset"
        Me.nudYOffset.Size = New System.Drawing.Size(43, 20)
        Me.nudYOffset.TabIndex = 20
        '
        'lblOrientation
        '
        Me.lblOrientation.AutoSize = True
        Me.lblOrientation.Location = New System.Drawing.Point(5, 11)
        Me.lblOrientation.Name = "lblOrientation"
        Me.lblOrientation.Size = New System.Drawing.Size(58, 13)
        Me.lblOrientation.TabIndex = 3
        Me.lblOrientation.Text = "Orientation"
        '
        'lblAngle
        '
        Me.lblAngle.AutoSize = True
        Me.lblAngle.Location = New System.Drawing.Point(127, 12)
        Me.lblAngle.Name = "lblAngle"
        Me.lblAngle.Size = New System.Drawing.Size(34, 13)
        Me.lblAngle.TabIndex = 19
        Me.lblAngle.Text = "Angle"
        '
        'nudOrientationDegree
        '
        Me.nudOrientationDegree.Enabled = False
        Me.nudOrientationDegree.Location = New System.Drawing.Point(128, 29)
        Me.nudOrientationDegree.Maximum = New Decimal(New Integer() {90, 0, 0, 0})
        Me.nudOrientationDegree.Minimum = New Decimal(New Integer() {90, 0, 0, -2147483648})
        Me.nudOrientationDegree.Name = "nudOrientationDegree"
        Me.nudOrientationDegree.Size = New System.Drawing.Size(49, 20)
        Me.nudOrientationDegree.TabIndex = 2
        '
        'cmbOrientation
        '
        Me.cmbOrientation.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbOrientation.FormattingEnabled = True
        Me.cmbOrientation.Location = New System.Drawing.Point(5, 28)
        Me.cmbOrientation.Name = "cmbOrientation"
        Me.cmbOrientation.Size = New System.Drawing.Size(117, 21)
        Me.cmbOrientation.TabIndex = 18
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.ToolBarFormatControl1)
        Me.GroupBox1.Location = New System.Drawing.Point(4, 0)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(315, 100)
        Me.GroupBox1.TabIndex = 20
        Me.GroupBox1.TabStop = False
        '
        'ToolBarFormatControl1
        '
        Me.ToolBarFormatControl1.BackColor = System.Drawing.Color.Transparent
        Me.ToolBarFormatControl1.BorderColor = System.Drawing.Color.White
        Me.ToolBarFormatControl1.BorderSize = 2
        Me.ToolBarFormatControl1.CellBorderStyle = GaltaRio.Lib.DI_LibBAL.UI.Presentations.Common.FontSetting.CellBorderStyle.None
        Me.ToolBarFormatControl1.FontColor = System.Drawing.Color.Black
        Me.ToolBarFormatControl1.FontName = "Arial"
        Me.ToolBarFormatControl1.FontSize = 10.0!
        Me.ToolBarFormatControl1.FontStyle = System.Drawing.FontStyle.Regular
        Me.ToolBarFormatControl1.HighlightColor = System.Drawing.Color.White
        Me.ToolBarFormatControl1.Location = New System.Drawing.Point(4, 13)
        Me.ToolBarFormatControl1.Name = "ToolBarFormatControl1"
        Me.ToolBarFormatControl1.Size = New System.Drawing.Size(299, 82)
        Me.ToolBarFormatControl1.TabIndex = 11
        Me.ToolBarFormatControl1.TextAlignment = System.Drawing.StringAlignment.Center
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCancel.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnCancel.Location = New System.Drawing.Point(470, 105)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(73, 21)
        Me.btnCancel.TabIndex = 17
        Me.btnCancel.Text = "Cancel"
        '
        'btnOK
        '
        Me.btnOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnOK.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnOK.Location = New System.Drawing.Point(391, 105)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(73, 21)
        Me.btnOK.TabIndex = 16
        Me.btnOK.Text = "OK"
        '
        'frmMapChartLabel
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(556, 133)
        Me.Controls.Add(Me.pnlMain)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmMapChartLabel"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Chart Label"
        Me.pnlMain.ResumeLayout(False)
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        CType(Me.nudYOffset, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nudOrientationDegree, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents pnlMain As GaltaRio.UC.DI_UCRTLControl.RTLPanel
    Friend WithEvents lblOrientation As System.Windows.Forms.Label
    Friend WithEvents nudOrientationDegree As System.Windows.Forms.NumericUpDown
    Friend WithEvents ToolBarFormatControl1 As GaltaRio.UC.DI_UCToolbarFormatControl.ToolBarFormatControl
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents cmbOrientation As System.Windows.Forms.ComboBox
    Friend WithEvents lblAngle As System.Windows.Forms.Label
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents lblYOffset As System.Windows.Forms.Label
    Friend WithEvents nudYOffset As System.Windows.Forms.NumericUpDown
End Class
