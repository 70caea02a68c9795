Namespace GaltaRio.Lib.DI_LibBAL.Utility

    ''' <summary>
    ''' Picture of a part of a window, e.g. a presentation shown in a form, for thumbnails.
    ''' </summary>
    Public Class ScreenCapture

        ''' <summary>
        ''' Draws the window into a bitmap and returns the region of the given size at the given
        ''' position (in the window's client coordinates).
        ''' </summary>
        Public Function CaptureRegion(ByVal handle As IntPtr, ByVal regionSize As Size, ByVal regionLocation As Point) As Image
            Dim oControl As Control = Control.FromHandle(handle)
            If oControl Is Nothing Then Throw New ArgumentException("No window for this handle.", "handle")
            Dim oWhole As New Bitmap(Math.Max(oControl.Width, 1), Math.Max(oControl.Height, 1))
            oControl.DrawToBitmap(oWhole, New Rectangle(0, 0, oWhole.Width, oWhole.Height))
            ' DrawToBitmap draws the whole window, frame included; client point (0,0) lies at the
            ' client area's offset inside it.
            Dim oClientOrigin As Point = oControl.PointToScreen(Point.Empty)
            Dim oOffset As New Point(oClientOrigin.X - oControl.Bounds.X, oClientOrigin.Y - oControl.Bounds.Y)
            If oControl.Parent IsNot Nothing OrElse TypeOf oControl IsNot Form Then oOffset = Point.Empty
            Dim oRegion As New Rectangle(regionLocation.X + oOffset.X, regionLocation.Y + oOffset.Y, Math.Max(regionSize.Width, 1), Math.Max(regionSize.Height, 1))
            oRegion.Intersect(New Rectangle(0, 0, oWhole.Width, oWhole.Height))
            If oRegion.Width <= 0 OrElse oRegion.Height <= 0 Then Return oWhole
            Dim oImage As Bitmap = oWhole.Clone(oRegion, oWhole.PixelFormat)
            oWhole.Dispose()
            Return oImage
        End Function

    End Class

End Namespace
