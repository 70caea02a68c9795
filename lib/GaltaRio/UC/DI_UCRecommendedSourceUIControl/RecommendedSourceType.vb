Namespace GaltaRio.UC.DI_UCRecommendedSourceUIControl

    ''' <summary>How the recommended sources are chosen: by rank (a grid of ranks) or by label.</summary>
    Public Enum RecommendedSourceType
        GridBased = 0
        MultiSource = 0
        LabelBased = 1
        ByLabel = 1
        Subgroup = 2
    End Enum

End Namespace
