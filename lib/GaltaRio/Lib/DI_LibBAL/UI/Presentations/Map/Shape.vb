Namespace GaltaRio.Lib.DI_LibBAL.UI.Presentations.Map

    ''' <summary>One area of a layer: its parts (rings, lines or points) in map coordinates (longitude X, latitude Y).</summary>
    <Serializable()> _
    Public Class Shape

        Public Property AreaId As String = ""
        Public Property AreaName As String = ""
        Public Property Parts As List(Of PointF()) = New List(Of PointF())
        Public Property Centroid As PointF
        ''' <summary>Bounding box; X and Y are the smallest longitude and latitude.</summary>
        Public Property Extent As RectangleF

    End Class

End Namespace
