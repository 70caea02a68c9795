' Stand-in for the Infragistics.Win enumerations that the program's grids and designers set.
Namespace Infragistics.Win

    Public Enum DefaultableBoolean
        [Default] = 0
        [True] = 1
        [False] = 2
    End Enum

    Public Enum HAlign
        [Default] = 0
        Left = 1
        Center = 2
        Right = 3
    End Enum

    Public Enum UIElementBorderStyle
        [Default] = 0
        None
        Solid
        Dotted
        Dashed
        Raised
        RaisedSoft
        InsetSoft
        Etched
    End Enum

    Public Enum GradientStyle
        [Default] = 0
        Vertical
        Horizontal
        BackwardDiagonal
        Circular
        Rectangular
        Elliptical
        VerticalBump
    End Enum

    Public Enum GradientAlignment
        [Default] = 0
        Element
    End Enum

    ''' <summary>
    ''' Just two members; the library's enum has further trimming modes, such as word ellipsis.
    ''' </summary>
    Public Enum TextTrimming
        [Default] = 0
        EllipsisCharacter
    End Enum

    Public Enum HeaderStyle
        [Default] = 0
        WindowsXPCommand
    End Enum

End Namespace
