Namespace GaltaRio.Lib.DI_LibBAL.Controls

    ''' <summary>
    ''' Top panel of the main window.
    ''' </summary>
    Public Class TopPanelBAL

        ''' <summary>
        ''' The pages the top panel's buttons open; a page's toolbar is set up by the same value.
        ''' Names that callers use for one page share its value.
        ''' </summary>
        Public Enum ButtonType
            Database = 0
            Home = 0
            Indicators = 1
            Indicator = 1
            Area = 2
            Time = 3
            TimeButton = 3
            Source = 4
            DataView = 5
            Data = 5
            Gallery = 6
            Reports = 7
            Search = 8
            ''' <summary>A toolbar with every button.</summary>
            FullToolbar = 9
        End Enum

    End Class

End Namespace
