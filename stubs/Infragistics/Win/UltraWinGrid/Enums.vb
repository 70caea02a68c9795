' Stand-in for the Infragistics.Win.UltraWinGrid enumerations that the program's grids, the combo
' and the grid format dialog use.
Namespace Infragistics.Win.UltraWinGrid

    Public Enum Activation
        AllowEdit = 0
        NoEdit
        Disabled
    End Enum

    Public Enum AllowAddNew
        [Default] = 0
        No
    End Enum

    Public Enum AllowRowSummaries
        [Default] = 0
        [True]
        [False]
    End Enum

    Public Enum AutoFitStyle
        None = 0
        ExtendLastColumn
    End Enum

    Public Enum CardStyle
        [Default] = 0
        StandardLabels
    End Enum

    Public Enum CellClickAction
        [Default] = 0
        EditAndSelectText
        RowSelect
    End Enum

    Public Enum FilterComparisionOperator
        Equals = 0
        NotEquals
        LessThan
        LessThanOrEqualTo
        GreaterThan
        GreaterThanOrEqualTo
        [Like]
        NotLike
        StartsWith
        DoesNotStartWith
        EndsWith
        DoesNotEndWith
        Contains
        DoesNotContain
    End Enum

    Public Enum FilterLogicalOperator
        [And] = 0
        [Or]
    End Enum

    Public Enum FixedRowIndicator
        [Default] = 0
    End Enum

    Public Enum FixedRowSortOrder
        [Default] = 0
    End Enum

    Public Enum FixedRowStyle
        [Default] = 0
    End Enum

    Public Enum GroupByRowInitialExpansionState
        [Default] = 0
        Expanded
    End Enum

    Public Enum HeaderClickAction
        [Default] = 0
        [Select]
        SortSingle
        SortMulti
        ExternalSortSingle
    End Enum

    Public Enum MergedCellStyle
        [Default] = 0
    End Enum

    Public Enum RowSelectorHeaderStyle
        [Default] = 0
    End Enum

    Public Enum RowSelectorNumberStyle
        [Default] = 0
    End Enum

    Public Enum RowSizing
        [Default] = 0
        AutoFree
    End Enum

    Public Enum ScrollBounds
        [Default] = 0
        ScrollToLastItem
        ScrollToFill
    End Enum

    Public Enum ScrollStyle
        [Default] = 0
        Immediate
    End Enum

    Public Enum SelectType
        [Default] = 0
        None
        [Single]
    End Enum

    Public Enum SortIndicator
        None = 0
        Ascending
        Descending
        Disabled
    End Enum

    <Flags()>
    Public Enum SpecialRowSeparator
        [Default] = 0
        FixedRows = 1
    End Enum

    Public Enum UltraComboStyle
        [Default] = 0
        DropDownList
    End Enum

    ''' <summary>
    ''' Only CommitRow exists here; the library's UltraGridAction lists many more actions.
    ''' </summary>
    Public Enum UltraGridAction
        CommitRow = 0
    End Enum

    Public Enum ViewStyle
        [Default] = 0
        SingleBand
    End Enum

    Public Enum ViewStyleBand
        [Default] = 0
        OutlookGroupBy
    End Enum

End Namespace
