Namespace GaltaRio.UC.DI_UCTreeControl

    ''' <summary>What a tree lists.</summary>
    Public Enum TreeType
        IUS
        IndicatorTreeControl
        Area
        Source
        CheckBox
        ListDataFilterTree
    End Enum

    ''' <summary>How area nodes are captioned or which areas are shown.</summary>
    Public Enum TreeDisplayType
        All
        ID_Name
        UserSelectedAreas
    End Enum

End Namespace
