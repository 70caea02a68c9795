Namespace GaltaRio.UC.DI_UCXPControl

    ''' <summary>A flat picture button painted with a two-colour gradient that changes on hover and press.</summary>
    Public Class DI5_HoverGradientButton
        Inherits UserControl

        ''' <summary>
        ''' This is the gradient pair for the normal state, painted when the button is neither
        ''' pressed nor hovered while enabled.
        ''' </summary>
        Public Property BackColor1 As Color = Color.Transparent
        Public Property BackColor2 As Color = Color.Transparent
        ''' <summary>
        ''' When False, hovering changes the fill but the border keeps BorderNormalColor.
        ''' </summary>
        Public Property BorderHover As Boolean = True
        Public Property BorderHoverColor As Color = Color.Gray
        Public Property BorderNormalColor As Color = Color.Transparent
        ''' <summary>
        ''' This border colour is used while the left mouse button is held down on the button.
        ''' </summary>
        Public Property BorderSelectedColor As Color = Color.Gray
        Public Property ClickColor1 As Color = Color.Transparent
        Public Property ClickColor2 As Color = Color.Transparent
        Public Property HoverColor1 As Color = Color.Transparent
        Public Property HoverColor2 As Color = Color.Gainsboro
        Public Property HoverForeColor As Color = Color.Transparent
        Public Property SelectedColor1 As Color = Color.Transparent
        Public Property SelectedColor2 As Color = Color.Transparent
        Public Property SelectedHoverColor1 As Color = Color.Transparent
        Public Property SelectedHoverColor2 As Color = Color.Transparent
        ''' <summary>
        ''' AlignedPoint reads this to place the image in the client area; the text is always
        ''' centred whatever this is set to.
        ''' </summary>
        Public Property ImageAlign As ContentAlignment = ContentAlignment.MiddleCenter

        Private moImage As Image
        ''' <summary>
        ''' Set on mouse enter and cleared on mouse leave.
        ''' </summary>
        Private mbHover As Boolean
        ''' <summary>
        ''' Only a left-button press sets this, and mouse up or leave clears it, so dragging out and
        ''' back in does not bring the pressed look back.
        ''' </summary>
        Private mbPressed As Boolean

        Public Sub New()
            ' Transparent back colour support allows the Transparent BackColor on the next line;
            ' ResizeRedraw repaints on every resize so the gradient stretches with the control,
            ' and double buffering avoids flicker on the repaints that state changes cause.
            Me.SetStyle(ControlStyles.SupportsTransparentBackColor Or ControlStyles.ResizeRedraw Or ControlStyles.OptimizedDoubleBuffer Or ControlStyles.AllPaintingInWmPaint, True)
            Me.BackColor = Color.Transparent
        End Sub

        Public Property Image() As Image
            Get
                Return moImage
            End Get
            Set(ByVal value As Image)
                moImage = value
                ' Repainting here shows the new image at once; each mouse-state change below also
                ' invalidates, so OnPaint draws the new look.
                Me.Invalidate()
            End Set
        End Property

        Protected Overrides Sub OnMouseEnter(ByVal e As EventArgs)
            mbHover = True
            Me.Invalidate()
            MyBase.OnMouseEnter(e)
        End Sub

        Protected Overrides Sub OnMouseLeave(ByVal e As EventArgs)
            mbHover = False
            mbPressed = False
            Me.Invalidate()
            MyBase.OnMouseLeave(e)
        End Sub

        Protected Overrides Sub OnMouseDown(ByVal e As MouseEventArgs)
            ' A right or middle press sets this to False rather than leaving it unchanged.
            mbPressed = (e.Button = MouseButtons.Left)
            Me.Invalidate()
            MyBase.OnMouseDown(e)
        End Sub

        Protected Overrides Sub OnMouseUp(ByVal e As MouseEventArgs)
            mbPressed = False
            Me.Invalidate()
            MyBase.OnMouseUp(e)
        End Sub

        Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
            MyBase.OnPaint(e)
            Dim oRect As Rectangle = Me.ClientRectangle
            Dim oBorder As Color = BorderNormalColor
            ' The pressed look wins over hover and is drawn even when disabled; the hover look
            ' needs the control enabled.
            If mbPressed Then
                Common.CommonUtility.PaintGradient(e.Graphics, oRect, ClickColor1, ClickColor2)
                oBorder = BorderSelectedColor
            ElseIf mbHover AndAlso Me.Enabled Then
                Common.CommonUtility.PaintGradient(e.Graphics, oRect, HoverColor1, HoverColor2)
                If BorderHover Then oBorder = BorderHoverColor
            Else
                Common.CommonUtility.PaintGradient(e.Graphics, oRect, BackColor1, BackColor2)
            End If
            ' The image is drawn at its own size, not scaled; when disabled a greyed copy is drawn
            ' at the same point.
            If moImage IsNot Nothing Then
                Dim oPoint As Point = AlignedPoint(moImage.Size, oRect)
                If Me.Enabled Then
                    e.Graphics.DrawImage(moImage, oPoint.X, oPoint.Y, moImage.Width, moImage.Height)
                Else
                    ControlPaint.DrawImageDisabled(e.Graphics, moImage, oPoint.X, oPoint.Y, Color.Transparent)
                End If
            End If
            ' The text is centred over the whole client rectangle and drawn after the image, so it
            ' lies on top of it.
            If Not String.IsNullOrEmpty(Me.Text) Then
                TextRenderer.DrawText(e.Graphics, Me.Text, Me.Font, oRect, If(Me.Enabled, Me.ForeColor, SystemColors.GrayText), TextFormatFlags.HorizontalCenter Or TextFormatFlags.VerticalCenter)
            End If
            ' A colour with zero alpha, such as the default Transparent, draws no border; the
            ' width and height are reduced by one so the right and bottom lines fall inside the
            ' control.
            If oBorder.A > 0 Then
                Using oPen As New Pen(oBorder)
                    e.Graphics.DrawRectangle(oPen, 0, 0, oRect.Width - 1, oRect.Height - 1)
                End Using
            End If
        End Sub

        Private Function AlignedPoint(ByVal imageSize As Size, ByVal area As Rectangle) As Point
            ' Centred by default: a 16x16 image in a 100x30 area gives (42, 7); an image larger
            ' than the area gives negative values and is clipped on both sides.
            Dim iX As Integer = (area.Width - imageSize.Width) \ 2
            Dim iY As Integer = (area.Height - imageSize.Height) \ 2
            ' The horizontal and vertical positions are chosen separately: left and right
            ' alignments override X, top and bottom override Y, and middle or centre keep the
            ' centred value, so BottomRight with the same sizes gives (84, 14).
            Select Case ImageAlign
                Case ContentAlignment.TopLeft, ContentAlignment.MiddleLeft, ContentAlignment.BottomLeft : iX = 0
                Case ContentAlignment.TopRight, ContentAlignment.MiddleRight, ContentAlignment.BottomRight : iX = area.Width - imageSize.Width
            End Select
            Select Case ImageAlign
                Case ContentAlignment.TopLeft, ContentAlignment.TopCenter, ContentAlignment.TopRight : iY = 0
                Case ContentAlignment.BottomLeft, ContentAlignment.BottomCenter, ContentAlignment.BottomRight : iY = area.Height - imageSize.Height
            End Select
            Return New Point(iX, iY)
        End Function

    End Class

End Namespace
