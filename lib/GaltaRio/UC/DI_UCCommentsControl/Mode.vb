Namespace GaltaRio.UC.DI_UCCommentsControl

    ''' <summary>Whether the comment type list starts with an "All" option or with its first row.</summary>
    Public Enum Mode
        AllOption
        FirstRow
    End Enum

End Namespace
