Namespace GaltaRio.Lib.DI_LibDAL.Queries

    ''' <summary>
    ''' Kind of indicator classification. The values 0 to 6 are stored in the IC_Type column and
    ''' used as tags by the pages. Names that callers use for the same kind share a value.
    ''' </summary>
    Public Enum ICType
        None = -1
        Sector = 0
        Goal = 1
        CF = 2
        Country_Focus = 2
        Theme = 3
        Source = 4
        Institution = 5
        Convention = 6
        Conventions = 6
        All = 7
        All_Classification = 7
        IUS = 8
        Combo = 9
        Intervention = 10
    End Enum

    ''' <summary>
    ''' Which column the filter text of a query applies to; None (or NotSet) with no text means no
    ''' filter. The callers pass 0 and All with a list of NIds, so they share the value of NId;
    ''' the calculations pass None with a list of NIds to GetArea and GetSubgroupVals.
    ''' </summary>
    Public Enum FilterFieldType
        None = -1
        NotSet = -1
        NId = 0
        All = 0
        Subgroup_Val_NId = 0
        Name = 1
        AreaId = 2
        Indicator = 3
        IndicatorGid = 4
    End Enum

    ''' <summary>
    ''' How many columns a query returns.
    ''' </summary>
    Public Enum FieldSelection
        ID = 0
        Minimum = 1
        Light = 1
        ICName = 2
        Heavy = 3
    End Enum

    ''' <summary>
    ''' The element an icon belongs to.
    ''' </summary>
    Public Enum IconElementType
        IndicatorNId = 0
        Indicator = 0
        UnitNId = 1
        Unit = 1
        SubgroupValNId = 2
        Subgroup = 2
        AreaNId = 3
        Area = 3
        ICNId = 4
        IC = 4
    End Enum

    ''' <summary>
    ''' All notes, or only the checked (approved) ones.
    ''' </summary>
    Public Enum CheckedStatus
        All = 0
        Checked = 1
    End Enum

End Namespace
