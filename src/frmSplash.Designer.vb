Option Strict Off
Option Explicit On

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmSplash
	Inherits System.Windows.Forms.Form
#Region "Windows Form Designer generated code "
	'Form overrides dispose to clean up the component list.
	<System.Diagnostics.DebuggerNonUserCode()> Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
		If Disposing Then
			If Not components Is Nothing Then
				components.Dispose()
			End If
		End If
		MyBase.Dispose(Disposing)
	End Sub
	'Required by the Windows Form Designer
	Private components As System.ComponentModel.IContainer
    Friend WithEvents pnlProgress As System.Windows.Forms.Panel
    Friend WithEvents lblAppCompileTimeDate As System.Windows.Forms.Label
    Friend WithEvents picProgress As System.Windows.Forms.PictureBox
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmSplash))
        Me.pnlProgress = New System.Windows.Forms.Panel
        Me.picProgress = New System.Windows.Forms.PictureBox
        Me.lblAppCompileTimeDate = New System.Windows.Forms.Label
        Me.pnlProgress.SuspendLayout()
        CType(Me.picProgress, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'pnlProgress
        '
        Me.pnlProgress.Controls.Add(Me.picProgress)
        Me.pnlProgress.Location = New System.Drawing.Point(516, 249)
        Me.pnlProgress.Name = "pnlProgress"
        Me.pnlProgress.Size = New System.Drawing.Size(69, 5)
        Me.pnlProgress.TabIndex = 3
        '
        'picProgress
        '
        Me.picProgress.Dock = System.Windows.Forms.DockStyle.Left
        Me.picProgress.Image = CType(resources.GetObject("picProgress.Image"), System.Drawing.Image)
        Me.picProgress.Location = New System.Drawing.Point(0, 0)
        Me.picProgress.Name = "picProgress"
        Me.picProgress.Size = New System.Drawing.Size(16, 5)
        Me.picProgress.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.picProgress.TabIndex = 0
        Me.picProgress.TabStop = False
        '
        'lblAppCompileTimeDate
        '
        Me.lblAppCompileTimeDate.AutoSize = True
        Me.lblAppCompileTimeDate.BackColor = System.Drawing.Color.FromArgb(CType(CType(238, Byte), Integer), CType(CType(236, Byte), Integer), CType(CType(236, Byte), Integer))
        Me.lblAppCompileTimeDate.Location = New System.Drawing.Point(513, 371)
        Me.lblAppCompileTimeDate.Name = "lblAppCompileTimeDate"
        Me.lblAppCompileTimeDate.Size = New System.Drawing.Size(63, 13)
        Me.lblAppCompileTimeDate.TabIndex = 4
        Me.lblAppCompileTimeDate.Text = "GaltaRio 6.0"
        '
        'frmSplash
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.BackColor = System.Drawing.Color.White
        Me.BackgroundImage = CType(resources.GetObject("$this.BackgroundImage"), System.Drawing.Image)
        Me.ClientSize = New System.Drawing.Size(664, 346)
        Me.Controls.Add(Me.lblAppCompileTimeDate)
        Me.Controls.Add(Me.pnlProgress)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.Name = "frmSplash"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.TransparencyKey = System.Drawing.Color.White
        Me.pnlProgress.ResumeLayout(False)
        CType(Me.picProgress, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
#End Region 
End Class
