<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmDataWizard1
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
        Me.DiWizard11 = New GaltaRio.UC.DI_UCDIWizardControl.DIWizard1
        Me.SuspendLayout()
        '
        'DiWizard11
        '
        Me.DiWizard11.BackColor = System.Drawing.SystemColors.Control
        Me.DiWizard11.DbConnection = Nothing
        Me.DiWizard11.DbQueries = Nothing
        Me.DiWizard11.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DiWizard11.LastUsedGalleryLocation = Nothing
        Me.DiWizard11.Location = New System.Drawing.Point(0, 0)
        Me.DiWizard11.Name = "DiWizard11"
        Me.DiWizard11.Size = New System.Drawing.Size(680, 523)
        Me.DiWizard11.TabIndex = 0
        Me.DiWizard11.UserPreference = Nothing
        '
        'frmDataWizard1
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(680, 523)
        Me.Controls.Add(Me.DiWizard11)
        Me.MinimizeBox = False
        Me.Name = "frmDataWizard1"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.Text = "di Data Wizard"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents DiWizard11 As GaltaRio.UC.DI_UCDIWizardControl.DIWizard1
End Class
