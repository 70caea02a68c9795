Namespace GaltaRio.UC.DI_UCListViewControl

    ''' <summary>
    ''' Ways of showing indicators; only subgroup and units separately exists.
    ''' </summary>
    Public Enum IndicatorDisplayType
        Subgroup_and_Units_Separately
    End Enum

End Namespace
