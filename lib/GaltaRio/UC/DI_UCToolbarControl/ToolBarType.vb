Namespace GaltaRio.UC.DI_UCToolbarControl

    ''' <summary>Which set of buttons a toolbar shows.</summary>
    Public Enum ToolBarType
        Normal
        All
        THEME_GRADIENT
        Indicator
        frmArea
        TimeScreen
        DataView
        ReportsView
        Gallery
        Graph_SlideShow
        Presentation
        _Map
    End Enum

    ''' <summary>Image indexes of the toolbar icons that other lists reuse.</summary>
    Public Enum ToolBarIconTypes
        frmGalleryTab
    End Enum

End Namespace
