<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmDatabaseChange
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
        Me.rdbNewDb = New System.Windows.Forms.RadioButton
        Me.rdbPresentationDb = New System.Windows.Forms.RadioButton
        Me.btnOk = New System.Windows.Forms.Button
        Me.btnCancel = New System.Windows.Forms.Button
        Me.lblSelecteDb = New System.Windows.Forms.Label
        Me.SuspendLayout()
        '
        'rdbNewDb
        '
        Me.rdbNewDb.AutoSize = True
        Me.rdbNewDb.Location = New System.Drawing.Point(26, 53)
        Me.rdbNewDb.Name = "rdbNewDb"
        Me.rdbNewDb.Size = New System.Drawing.Size(79, 17)
        Me.rdbNewDb.TabIndex = 1
        Me.rdbNewDb.TabStop = True
        Me.rdbNewDb.Text = "Existing DB"
        Me.rdbNewDb.UseVisualStyleBackColor = True
        '
        'rdbPresentationDb
        '
        Me.rdbPresentationDb.AutoSize = True
        Me.rdbPresentationDb.Location = New System.Drawing.Point(26, 32)
        Me.rdbPresentationDb.Name = "rdbPresentationDb"
        Me.rdbPresentationDb.Size = New System.Drawing.Size(101, 17)
        Me.rdbPresentationDb.TabIndex = 0
        Me.rdbPresentationDb.TabStop = True
        Me.rdbPresentationDb.Text = "Presentation Db"
        Me.rdbPresentationDb.UseVisualStyleBackColor = True
        '
        'btnOk
        '
        Me.btnOk.Location = New System.Drawing.Point(204, 83)
        Me.btnOk.Name = "btnOk"
        Me.btnOk.Size = New System.Drawing.Size(74, 21)
        Me.btnOk.TabIndex = 2
        Me.btnOk.Text = "OK"
        Me.btnOk.UseVisualStyleBackColor = True
        '
        'btnCancel
        '
        Me.btnCancel.Location = New System.Drawing.Point(284, 83)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(74, 21)
        Me.btnCancel.TabIndex = 3
        Me.btnCancel.Text = "Cancel"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'lblSelecteDb
        '
        Me.lblSelecteDb.AutoSize = True
        Me.lblSelecteDb.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSelecteDb.Location = New System.Drawing.Point(12, 13)
        Me.lblSelecteDb.Name = "lblSelecteDb"
        Me.lblSelecteDb.Size = New System.Drawing.Size(101, 13)
        Me.lblSelecteDb.TabIndex = 4
        Me.lblSelecteDb.Text = "Select Database"
        '
        'frmDatabaseChange
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(370, 112)
        Me.Controls.Add(Me.lblSelecteDb)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnOk)
        Me.Controls.Add(Me.rdbPresentationDb)
        Me.Controls.Add(Me.rdbNewDb)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmDatabaseChange"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents rdbNewDb As System.Windows.Forms.RadioButton
    Friend WithEvents rdbPresentationDb As System.Windows.Forms.RadioButton
    Friend WithEvents btnOk As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents lblSelecteDb As System.Windows.Forms.Label
End Class
