Imports GaltaRio.Lib.DI_LibDAL.Connection

Namespace GaltaRio.Lib.DI_LibDAL.Queries

    ''' <summary>
    ''' SQL for the calculation wizards: what the user's selection holds.
    ''' </summary>
    Public Class CalculatesQueries

        Private moQueries As DIQueries

        Friend Sub New(ByVal queries As DIQueries)
            moQueries = queries
        End Sub

        ''' <summary>
        ''' The indicators with data in the selection: Indicator_NId, Indicator_Name,
        ''' Indicator_Global; with showSubgroup one row per indicator and subgroup, adding
        ''' Subgroup_Val_NId, Subgroup_Val, Subgroup_Val_Global and Subgroup_Val_Order.
        ''' </summary>
        Public Function Indicator_Subgroup_Selected(ByVal showSubgroup As Boolean, ByVal userSelection As Global.GaltaRio.Lib.DI_LibDAL.UserSelection.UserSelection, ByVal serverType As DIServerType) As String
            If showSubgroup Then
                Return "SELECT DISTINCT I.Indicator_NId, I.Indicator_Name, I.Indicator_Global, S.Subgroup_Val_NId, S.Subgroup_Val, S.Subgroup_Val_Global, S.Subgroup_Val_Order" _
                    & moQueries.DataIUSFrom() & " WHERE " & moQueries.SelectionFilter(userSelection) _
                    & " ORDER BY I.Indicator_Name, S.Subgroup_Val_Order, S.Subgroup_Val"
            End If
            Return "SELECT DISTINCT I.Indicator_NId, I.Indicator_Name, I.Indicator_Global" _
                & moQueries.DataIUSFrom() & " WHERE " & moQueries.SelectionFilter(userSelection) & " ORDER BY I.Indicator_Name"
        End Function

        ''' <summary>
        ''' The subgroups with data in the selection: Subgroup_Val_NId, Subgroup_Val,
        ''' Subgroup_Val_Order; by indicator (ShowSubgroupByIndicator) adding Indicator_NId and
        ''' Indicator_Name.
        ''' </summary>
        Public Function GetSubgroupList(ByVal userSelection As Global.GaltaRio.Lib.DI_LibDAL.UserSelection.UserSelection) As String
            If userSelection.DataViewFilters.ShowSubgroupByIndicator Then
                Return "SELECT DISTINCT I.Indicator_NId, I.Indicator_Name, S.Subgroup_Val_NId, S.Subgroup_Val, S.Subgroup_Val_Order" _
                    & moQueries.DataIUSFrom() & " WHERE " & moQueries.SelectionFilter(userSelection) _
                    & " ORDER BY I.Indicator_Name, S.Subgroup_Val_Order, S.Subgroup_Val"
            End If
            Return "SELECT DISTINCT S.Subgroup_Val_NId, S.Subgroup_Val, S.Subgroup_Val_Order" _
                & moQueries.DataIUSFrom() & " WHERE " & moQueries.SelectionFilter(userSelection) _
                & " ORDER BY S.Subgroup_Val_Order, S.Subgroup_Val"
        End Function

        ''' <summary>
        ''' The units of each indicator with data in the selection: Indicator_NId,
        ''' Indicator_Name, Unit_NId, Unit_Name, Unit_Global.
        ''' </summary>
        Public Function GetUnitList(ByVal userSelection As Global.GaltaRio.Lib.DI_LibDAL.UserSelection.UserSelection) As String
            Return "SELECT DISTINCT I.Indicator_NId, I.Indicator_Name, U.Unit_NId, U.Unit_Name, U.Unit_Global" _
                & moQueries.DataIUSFrom() & " WHERE " & moQueries.SelectionFilter(userSelection) _
                & " ORDER BY I.Indicator_Name, U.Unit_Name"
        End Function

        ''' <summary>
        ''' Area levels (Level_NId, Area_Level, Area_Level_Name): all of them, or those of the
        ''' areas with data in the selection.
        ''' </summary>
        Public Function GetAreaLevelByUserselection(ByVal userSelection As Global.GaltaRio.Lib.DI_LibDAL.UserSelection.UserSelection, ByVal allLevels As Boolean) As String
            Dim sSQL As String = "SELECT L.Level_NId, L.Area_Level, L.Area_Level_Name FROM " & moQueries.LanguageTableName("Area_Level") & " L"
            If Not allLevels Then
                sSQL &= " WHERE L.Area_Level IN (SELECT A.Area_Level" & moQueries.DataIUSFrom() _
                    & " INNER JOIN " & moQueries.LanguageTableName("Area") & " A ON A.Area_NId = D.Area_NId WHERE " & moQueries.SelectionFilter(userSelection) & ")"
            End If
            Return sSQL & " ORDER BY L.Area_Level"
        End Function

    End Class

End Namespace
