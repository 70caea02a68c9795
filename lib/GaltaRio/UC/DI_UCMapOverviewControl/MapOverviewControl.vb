Namespace GaltaRio.UC.DI_UCMapOverviewControl

    ''' <summary>
    ''' A small picture of the whole map with a rectangle around the part shown; a click moves the
    ''' rectangle's centre there and reports the new extent. Extents are in degrees: X is the west
    ''' longitude, Y the north latitude (the top edge), so the south edge is Y - Height.
    ''' </summary>
    Public Class MapOverviewControl
        Inherits UserControl

        Public Event CurrentExtentChanged(ByVal currentExtent As RectangleF)

        Private moImage As Image
        Private moFullExtent As RectangleF
        Private moCurrentExtent As RectangleF

        Public Sub New()
            Me.SetStyle(ControlStyles.ResizeRedraw Or ControlStyles.OptimizedDoubleBuffer Or ControlStyles.AllPaintingInWmPaint, True)
            Me.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        End Sub

        Public Sub LoadMapOverviewControl(ByVal mapImage As Image, ByVal fullExtent As RectangleF, ByVal currentExtent As RectangleF)
            moImage = mapImage
            moFullExtent = fullExtent
            moCurrentExtent = currentExtent
            Me.Invalidate()
        End Sub

        ''' <summary>The part of the map shown, in map units.</summary>
        Public Property CurrentExtent() As RectangleF
            Get
                Return moCurrentExtent
            End Get
            Set(ByVal value As RectangleF)
                moCurrentExtent = value
                Me.Invalidate()
            End Set
        End Property

        Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
            MyBase.OnPaint(e)
            If moImage IsNot Nothing Then e.Graphics.DrawImage(moImage, Me.ClientRectangle)
            If moFullExtent.Width <= 0 OrElse moFullExtent.Height <= 0 Then Exit Sub
            Dim oRect As RectangleF = ToClient(moCurrentExtent)
            e.Graphics.DrawRectangle(Pens.Red, oRect.X, oRect.Y, oRect.Width, oRect.Height)
        End Sub

        Protected Overrides Sub OnMouseClick(ByVal e As MouseEventArgs)
            MyBase.OnMouseClick(e)
            If moFullExtent.Width <= 0 OrElse moFullExtent.Height <= 0 OrElse Me.ClientSize.Width = 0 OrElse Me.ClientSize.Height = 0 Then Exit Sub
            ' Latitude grows upwards, the picture's Y downwards.
            Dim sngX As Single = moFullExtent.X + e.X * moFullExtent.Width / Me.ClientSize.Width
            Dim sngY As Single = moFullExtent.Y - e.Y * moFullExtent.Height / Me.ClientSize.Height
            moCurrentExtent = New RectangleF(sngX - moCurrentExtent.Width / 2, sngY + moCurrentExtent.Height / 2, moCurrentExtent.Width, moCurrentExtent.Height)
            Me.Invalidate()
            RaiseEvent CurrentExtentChanged(moCurrentExtent)
        End Sub

        Private Function ToClient(ByVal extent As RectangleF) As RectangleF
            Dim sngScaleX As Single = Me.ClientSize.Width / moFullExtent.Width
            Dim sngScaleY As Single = Me.ClientSize.Height / moFullExtent.Height
            Return New RectangleF((extent.X - moFullExtent.X) * sngScaleX, (moFullExtent.Y - extent.Y) * sngScaleY, extent.Width * sngScaleX, extent.Height * sngScaleY)
        End Function

    End Class

End Namespace
