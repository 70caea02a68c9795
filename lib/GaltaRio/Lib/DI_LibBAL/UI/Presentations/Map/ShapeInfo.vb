Namespace GaltaRio.Lib.DI_LibBAL.UI.Presentations.Map

    ''' <summary>What the header of a .shp file says: its shape type and bounding box.</summary>
    Public Class ShapeInfo

        Public Property ShapeType As ShapeType
        Public Property Extent As RectangleF

    End Class

End Namespace
