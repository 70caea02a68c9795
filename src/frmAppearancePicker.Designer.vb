Partial Class frmAppearancePicker
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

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
    Private components As System.ComponentModel.Container

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    Friend WithEvents cmdOK As System.Windows.Forms.Button
    Friend WithEvents propertyGrid As System.Windows.Forms.PropertyGrid
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.cmdOK = New System.Windows.Forms.Button
        Me.propertyGrid = New System.Windows.Forms.PropertyGrid
        Me.SuspendLayout()
        '
        'cmdOK
        '
        Me.cmdOK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.cmdOK.Location = New System.Drawing.Point(144, 368)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.TabIndex = 1
        Me.cmdOK.Text = "OK"
        '
        'propertyGrid
        '
        Me.propertyGrid.CommandsVisibleIfAvailable = True
        Me.propertyGrid.Dock = System.Windows.Forms.DockStyle.Top
        Me.propertyGrid.LargeButtons = False
        Me.propertyGrid.LineColor = System.Drawing.SystemColors.ScrollBar
        Me.propertyGrid.Name = "propertyGrid"
        Me.propertyGrid.Size = New System.Drawing.Size(358, 360)
        Me.propertyGrid.TabIndex = 2
        Me.propertyGrid.Text = "PropertyGrid1"
        Me.propertyGrid.ViewBackColor = System.Drawing.SystemColors.Window
        Me.propertyGrid.ViewForeColor = System.Drawing.SystemColors.WindowText
        '
        'frmAppearancePicker
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(358, 399)
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.propertyGrid, Me.cmdOK})
        Me.Name = "frmAppearancePicker"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Appearance Properties"
        Me.ResumeLayout(False)

    End Sub

#End Region

End Class
