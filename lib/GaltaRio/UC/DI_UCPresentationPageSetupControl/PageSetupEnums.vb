Namespace GaltaRio.UC.DI_UCPresentationPageSetupControl

    Public Enum Orientation
        Portrait = 0
        Landscape = 1
    End Enum

    ''' <summary>Paper sizes; the names are also stored as text by the presentations.</summary>
    Public Enum DIPageSize
        A3
        A4
        A5
        Letter
        Legal
        Custom
        diCustom = Custom
    End Enum

End Namespace
