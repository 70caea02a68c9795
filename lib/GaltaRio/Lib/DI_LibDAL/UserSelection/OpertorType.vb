Namespace GaltaRio.Lib.DI_LibDAL.UserSelection

    ''' <summary>
    ''' Comparison of a data value filter. None to EqualTo are the positions in the filter
    ''' dialog's list; names that callers use for the same comparison share a value (None, All
    ''' and And: no condition).
    ''' </summary>
    Public Enum OpertorType
        None = 0
        All = 0
        [And] = 0
        Between = 1
        GreaterThan = 2
        LessThan = 3
        EqualTo = 4
        [Equals] = 4
        GreaterThenEqualTo = 5
        SmallerThenEqualTo = 6
    End Enum

End Namespace
