Namespace GaltaRio.Lib.DI_LibBAL.UI.Presentations

    ''' <summary>Orientation of axis labels in a graph; TextRotated is the custom angle.</summary>
    Public Enum TextOrientation
        Horizontal = 0
        VerticalLeftFacing = 1
        VerticalRightFacing = 2
        CustomOrientation = 3
        TextRotated = 3
    End Enum

    ''' <summary>Line style of the graph grid.</summary>
    Public Enum LineDrawStyle
        Solid = 0
        Dash = 1
        Dot = 2
        DashDot = 3
        DashDotDot = 4
    End Enum

End Namespace
