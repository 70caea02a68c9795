Namespace GaltaRio.UC.DI_UCLabelPanelControl

    ''' <summary>A caption strip over a list: a gradient band with one line of text.</summary>
    Public Class DI5_LabelPanel
        Inherits UserControl

        Private ReadOnly lblText As New Label

        Public Sub New()
            lblText.Dock = DockStyle.Fill
            lblText.BackColor = Color.Transparent
            lblText.TextAlign = ContentAlignment.MiddleLeft
            lblText.AutoEllipsis = True
            Me.Controls.Add(lblText)
            Me.SetStyle(ControlStyles.ResizeRedraw Or ControlStyles.OptimizedDoubleBuffer, True)
        End Sub

        ''' <summary>Shows the text in the given font, right-aligned for a right-to-left language.</summary>
        Public Sub dimet_SetText(ByVal text As String, ByVal fontName As String, ByVal fontSize As Single, ByVal fontStyle As FontStyle, ByVal rtl As Boolean, ByVal height As Integer)
            lblText.Text = text
            Try
                lblText.Font = New Font(fontName, fontSize, fontStyle)
            Catch ex As ArgumentException
                ' A font this machine lacks leaves the current one.
            End Try
            lblText.RightToLeft = If(rtl, System.Windows.Forms.RightToLeft.Yes, System.Windows.Forms.RightToLeft.No)
            lblText.TextAlign = If(rtl, ContentAlignment.MiddleRight, ContentAlignment.MiddleLeft)
            If height > 0 Then Me.Height = height
        End Sub

        Protected Overrides Sub OnPaintBackground(ByVal e As PaintEventArgs)
            Common.CommonUtility.PaintGradient(e.Graphics, Me.ClientRectangle, Common.CommonUtility.GradientBackColor1, Common.CommonUtility.GradientBackColor2)
        End Sub

    End Class

End Namespace
