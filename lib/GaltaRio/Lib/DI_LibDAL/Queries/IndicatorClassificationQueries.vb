Namespace GaltaRio.Lib.DI_LibDAL.Queries

    ''' <summary>
    ''' SQL for indicator classifications (sectors, goals, sources ...). A root classification
    ''' has IC_Parent_NId -1.
    ''' </summary>
    Public Class IndicatorClassificationQueries

        Private moQueries As DIQueries

        Friend Sub New(ByVal queries As DIQueries)
            moQueries = queries
        End Sub

        Private Function ICColumns(ByVal selectionType As FieldSelection) As String
            Select Case selectionType
                Case FieldSelection.ID, FieldSelection.ICName
                    Return "C.IC_NId, C.IC_Name"
                Case FieldSelection.Heavy
                    Return "C.IC_NId, C.IC_Parent_NId, C.IC_Name, C.IC_GId, C.IC_Global, C.IC_Type, C.IC_Order, C.IC_Info"
                Case Else
                    Return "C.IC_NId, C.IC_Parent_NId, C.IC_Name, C.IC_GId, C.IC_Global, C.IC_Type, C.IC_Order"
            End Select
        End Function

        ''' <summary>
        ''' "AND C.IC_Type = n" for the seven stored kinds; nothing for the others (All ...).
        ''' </summary>
        Friend Shared Function TypeFilter(ByVal icType As ICType) As String
            If icType >= ICType.Sector AndAlso icType <= ICType.Convention Then
                Return " AND C.IC_Type = " & SqlText.Value(CInt(icType))
            End If
            Return String.Empty
        End Function

        ''' <summary>
        ''' Classifications of one kind: IC_NId, IC_Parent_NId, IC_Name, IC_GId, IC_Global,
        ''' IC_Type, IC_Order (Heavy adds IC_Info). NId filters on IC_NId, Name on IC_Name
        ''' (patterns).
        ''' </summary>
        Public Function GetIC(ByVal filterType As FilterFieldType, ByVal filterText As String, ByVal icType As ICType, ByVal selectionType As FieldSelection) As String
            Dim sSQL As String = "SELECT " & ICColumns(selectionType) & " FROM " & moQueries.LanguageTableName("Indicator_Classifications") & " C WHERE 1 = 1" & TypeFilter(icType)
            Select Case filterType
                Case FilterFieldType.NId
                    sSQL &= " AND " & SqlText.InFilter("C.IC_NId", filterText)
                Case FilterFieldType.Name
                    sSQL &= " AND " & SqlText.LikeFilter("C.IC_Name", filterText)
            End Select
            Return sSQL & " ORDER BY C.IC_Order, C.IC_Name"
        End Function

        ''' <summary>
        ''' The children of one classification (-1 for the roots) of one kind.
        ''' </summary>
        Public Function GetICForParentNIdAndICType(ByVal icType As ICType, ByVal parentNId As Integer) As String
            Return "SELECT " & ICColumns(FieldSelection.Minimum) & " FROM " & moQueries.LanguageTableName("Indicator_Classifications") & " C WHERE C.IC_Parent_NId = " & SqlText.Value(parentNId) & TypeFilter(icType) & " ORDER BY C.IC_Order, C.IC_Name"
        End Function

        ''' <summary>
        ''' The classifications of one kind that hold IUS of the indicators, with all their
        ''' parents, roots first and the deepest last. ICName gives IC_NId and IC_Name only.
        ''' </summary>
        Public Function GetICForIndicators(ByVal icType As ICType, ByVal indicatorNIds As String, ByVal selectionType As FieldSelection) As String
            Dim sIC As String = moQueries.LanguageTableName("Indicator_Classifications")
            Dim sSQL As String = "WITH RECURSIVE Linked(IC_NId) AS (" _
                & "SELECT CI.IC_NId FROM " & moQueries.TableName("Indicator_Classifications_IUS") & " CI INNER JOIN " & moQueries.TableName("Indicator_Unit_Subgroup") & " IUS ON IUS.IUSNId = CI.IUSNId" _
                & " WHERE " & SqlText.InFilter("IUS.Indicator_NId", indicatorNIds) _
                & " UNION SELECT P.IC_Parent_NId FROM " & sIC & " P INNER JOIN Linked L ON L.IC_NId = P.IC_NId WHERE P.IC_Parent_NId <> -1)" _
                & ", Tree(IC_NId, IC_Depth) AS (" _
                & "SELECT R.IC_NId, 0 FROM " & sIC & " R WHERE R.IC_Parent_NId = -1" _
                & " UNION ALL SELECT K.IC_NId, T.IC_Depth + 1 FROM " & sIC & " K INNER JOIN Tree T ON K.IC_Parent_NId = T.IC_NId)" _
                & " SELECT " & ICColumns(selectionType) & " FROM (" & sIC & " C INNER JOIN Tree T ON T.IC_NId = C.IC_NId)" _
                & " WHERE C.IC_NId IN (SELECT IC_NId FROM Linked)" & TypeFilter(icType) _
                & " ORDER BY T.IC_Depth, C.IC_Order, C.IC_Name"
            Return sSQL
        End Function

    End Class

End Namespace
