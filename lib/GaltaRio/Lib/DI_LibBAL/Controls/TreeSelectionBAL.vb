Namespace GaltaRio.Lib.DI_LibBAL.Controls

    ''' <summary>
    ''' Indicator, area and source trees of the selection pages.
    ''' </summary>
    Public Class TreeSelectionBAL

        ''' <summary>
        ''' Order of the areas under a parent: by area id, by name, or by level.
        ''' </summary>
        Public Enum AreaTreeSortType
            Sort_By_Id = 0
            Sort_By_Name = 1
            Level = 2
        End Enum

    End Class

End Namespace
