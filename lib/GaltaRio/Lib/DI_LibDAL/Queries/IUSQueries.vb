Imports GaltaRio.Lib.DI_LibDAL.Connection

Namespace GaltaRio.Lib.DI_LibDAL.Queries

    ''' <summary>
    ''' SQL for indicator-unit-subgroup combinations (IUS).
    ''' </summary>
    Public Class IUSQueries

        ''' <summary>
        ''' Joins the indicator, unit and subgroup GIds into the GId of an IUS, e.g. "IND1_{#}_UNIT1_{#}_SGV1".
        ''' </summary>
        Friend Const IUS_GID_SEPARATOR As String = "_{#}_"

        Private moQueries As DIQueries

        Friend Sub New(ByVal queries As DIQueries)
            moQueries = queries
        End Sub

        Private Function IUSFrom() As String
            Return " FROM ((" & moQueries.TableName("Indicator_Unit_Subgroup") & " IUS" _
                & " INNER JOIN " & moQueries.LanguageTableName("Indicator") & " I ON I.Indicator_NId = IUS.Indicator_NId)" _
                & " INNER JOIN " & moQueries.LanguageTableName("Unit") & " U ON U.Unit_NId = IUS.Unit_NId)" _
                & " INNER JOIN " & moQueries.LanguageTableName("Subgroup_Vals") & " S ON S.Subgroup_Val_NId = IUS.Subgroup_Val_NId"
        End Function

        Friend Shared Function IUSGIdExpression() As String
            Return "(I.Indicator_GId || '" & IUS_GID_SEPARATOR & "' || U.Unit_GId || '" & IUS_GID_SEPARATOR & "' || S.Subgroup_Val_GId)"
        End Function

        ''' <summary>
        ''' IUS with names: IUSNId, Indicator_NId, Unit_NId, Subgroup_Val_NId, Indicator_Name,
        ''' Unit_Name, Subgroup_Val; Heavy adds the GIds, the Global flags, Min_Value and
        ''' Max_Value. NId filters on IUSNId, Indicator on Indicator_NId, Name on Indicator_Name
        ''' (patterns), IndicatorGid on Indicator_GId.
        ''' </summary>
        Public Function GetIUS(ByVal filterType As FilterFieldType, ByVal filterText As String, ByVal selectionType As FieldSelection) As String
            Dim sSQL As String = "SELECT IUS.IUSNId, IUS.Indicator_NId, IUS.Unit_NId, IUS.Subgroup_Val_NId, I.Indicator_Name, U.Unit_Name, S.Subgroup_Val"
            If selectionType = FieldSelection.Heavy Then
                sSQL &= ", I.Indicator_GId, I.Indicator_Global, U.Unit_GId, U.Unit_Global, S.Subgroup_Val_GId, S.Subgroup_Val_Global, IUS.Min_Value, IUS.Max_Value"
            End If
            sSQL &= IUSFrom()
            Select Case filterType
                Case FilterFieldType.NId
                    sSQL &= " WHERE " & SqlText.InFilter("IUS.IUSNId", filterText)
                Case FilterFieldType.Indicator
                    sSQL &= " WHERE " & SqlText.InFilter("IUS.Indicator_NId", filterText)
                Case FilterFieldType.Name
                    sSQL &= " WHERE " & SqlText.LikeFilter("I.Indicator_Name", filterText)
                Case FilterFieldType.IndicatorGid
                    sSQL &= " WHERE " & SqlText.InFilter("I.Indicator_GId", filterText)
            End Select
            Return sSQL & " ORDER BY I.Indicator_Name, U.Unit_Name, S.Subgroup_Val_Order, S.Subgroup_Val"
        End Function

        ''' <summary>
        ''' The links of the classifications of one kind (of all kinds for All ...) to their IUS:
        ''' IC_NId, IUSNId, Indicator_NId, Unit_NId, Subgroup_Val_NId, Indicator_Name, Unit_Name,
        ''' Subgroup_Val, Indicator_Global.
        ''' </summary>
        Public Function GetIUSOfICType(ByVal icType As ICType) As String
            Return "SELECT C.IC_NId, IUS.IUSNId, IUS.Indicator_NId, IUS.Unit_NId, IUS.Subgroup_Val_NId, I.Indicator_Name, U.Unit_Name, S.Subgroup_Val, I.Indicator_Global" _
                & " FROM ((" & IUSFrom().Substring(" FROM ".Length) & ")" _
                & " INNER JOIN " & moQueries.TableName("Indicator_Classifications_IUS") & " CI ON CI.IUSNId = IUS.IUSNId)" _
                & " INNER JOIN " & moQueries.LanguageTableName("Indicator_Classifications") & " C ON C.IC_NId = CI.IC_NId" _
                & " WHERE 1 = 1" & IndicatorClassificationQueries.TypeFilter(icType) _
                & " ORDER BY I.Indicator_Name, U.Unit_Name, S.Subgroup_Val_Order"
        End Function

        ''' <summary>
        ''' The IUS of indicators, IUSNId first, with the columns of GetIUS Heavy.
        ''' </summary>
        Public Function GetIUSFromIndicator(ByVal indicatorNIds As String) As String
            Return GetIUS(FilterFieldType.Indicator, indicatorNIds, FieldSelection.Heavy)
        End Function

        ''' <summary>
        ''' The GId of IUS (IUS_GId, first column: indicator, unit and subgroup GIds joined) and
        ''' their IUSNId; of all IUS when the list is empty.
        ''' </summary>
        Public Function GetIUSGIds(ByVal iusNIds As String, ByVal serverType As DIServerType) As String
            Dim sSQL As String = "SELECT " & IUSGIdExpression() & " AS IUS_GId, IUS.IUSNId" & IUSFrom()
            If SqlText.SplitList(iusNIds).Count > 0 Then sSQL &= " WHERE " & SqlText.InFilter("IUS.IUSNId", iusNIds)
            Return sSQL
        End Function

        ''' <summary>
        ''' IUSNId and IUS_GId of the IUS whose GIds (as GetIUSGIds gives them) are in the list.
        ''' </summary>
        Public Function GetIUSNIds(ByVal iusGIds As String, ByVal serverType As DIServerType) As String
            Return "SELECT IUS.IUSNId, " & IUSGIdExpression() & " AS IUS_GId" & IUSFrom() & " WHERE " & SqlText.InFilter(IUSGIdExpression(), iusGIds)
        End Function

    End Class

End Namespace
