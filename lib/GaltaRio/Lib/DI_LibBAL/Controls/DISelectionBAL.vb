Namespace GaltaRio.Lib.DI_LibBAL.Controls

    ''' <summary>
    ''' List selection control of the time page.
    ''' </summary>
    Public Class DISelectionBAL

        Public Enum DISelectionType
            TimePeriodScreen = 0
        End Enum

    End Class

End Namespace
