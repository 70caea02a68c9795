Namespace GaltaRio.Lib.DI_LibBAL.Controls

    ''' <summary>
    ''' Lists of areas or time periods shown in a list view.
    ''' </summary>
    Public Class ListViewBAL

        Public Enum ListViewType
            Area = 0
            TimePeriod = 1
        End Enum

        Public Enum ListViewSortType
            Ascending = 0
            Descending = 1
        End Enum

    End Class

End Namespace
