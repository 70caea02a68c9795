Namespace GaltaRio.Lib.DI_LibDAL.Queries.Area

    ''' <summary>
    ''' SQL for areas, area levels and the map layers of areas.
    ''' </summary>
    Public Class [Select]

        Public Enum OrderBy
            AreaName
            OrderById
        End Enum

        Public Enum MapFilterFieldType
            Area_Level
            Area_NId
        End Enum

        Private moQueries As DIQueries

        Friend Sub New(ByVal queries As DIQueries)
            moQueries = queries
        End Sub

        Private Function AreaColumns() As String
            Return "A.Area_NId, A.Area_Parent_NId, A.Area_ID, A.Area_Name, A.Area_GId, A.Area_Level, A.Area_Global"
        End Function

        ''' <summary>
        ''' Areas: Area_NId, Area_Parent_NId, Area_ID, Area_Name, Area_GId, Area_Level,
        ''' Area_Global. NId (and None with a list) filters on Area_NId, Name on Area_Name
        ''' (patterns), AreaId on Area_ID.
        ''' </summary>
        Public Function GetArea(ByVal filterType As FilterFieldType, ByVal filterText As String, Optional ByVal orderType As OrderBy = OrderBy.AreaName) As String
            Dim sSQL As String = "SELECT " & AreaColumns() & " FROM " & moQueries.LanguageTableName("Area") & " A"
            Select Case filterType
                Case FilterFieldType.NId
                    sSQL &= " WHERE " & SqlText.InFilter("A.Area_NId", filterText)
                Case FilterFieldType.None
                    If SqlText.SplitList(filterText).Count > 0 Then sSQL &= " WHERE " & SqlText.InFilter("A.Area_NId", filterText)
                Case FilterFieldType.Name
                    sSQL &= " WHERE " & SqlText.LikeFilter("A.Area_Name", filterText)
                Case FilterFieldType.AreaId
                    sSQL &= " WHERE " & SqlText.InFilter("A.Area_ID", filterText)
            End Select
            If orderType = OrderBy.OrderById Then
                sSQL &= " ORDER BY A.Area_ID"
            Else
                sSQL &= " ORDER BY A.Area_Name"
            End If
            Return sSQL
        End Function

        ''' <summary>
        ''' Areas of one level, in name order.
        ''' </summary>
        Public Function GetAreaByAreaLevel(ByVal areaLevel As String) As String
            Return "SELECT " & AreaColumns() & " FROM " & moQueries.LanguageTableName("Area") & " A WHERE " & SqlText.InFilter("A.Area_Level", areaLevel) & " ORDER BY A.Area_Name"
        End Function

        ''' <summary>
        ''' Area levels: Level_NId, Area_Level, Area_Level_Name. Any filter type filters on the
        ''' level numbers in filterText.
        ''' </summary>
        Public Function GetAreaLevel(ByVal filterType As FilterFieldType, ByVal filterText As String) As String
            Dim sSQL As String = "SELECT L.Level_NId, L.Area_Level, L.Area_Level_Name FROM " & moQueries.LanguageTableName("Area_Level") & " L"
            If filterType <> FilterFieldType.None Then
                sSQL &= " WHERE " & SqlText.InFilter("L.Area_Level", filterText)
            End If
            Return sSQL & " ORDER BY L.Area_Level"
        End Function

        ''' <summary>
        ''' Map layers holding areas of the given levels (Area_Level) or the given areas (Area_NId): Layer_NId, Layer_Name, Layer_Type,
        ''' Start_Date, End_Date, MinX, MinY, MaxX, MaxY; Heavy adds Layer_Size, Layer_Shp,
        ''' Layer_Shx, Layer_Dbf and Metadata_Text.
        ''' </summary>
        Public Function GetAreaMapLayer(ByVal mapFilterType As MapFilterFieldType, ByVal filterText As String, ByVal selectionType As FieldSelection) As String
            Dim sSQL As String = "SELECT L.Layer_NId, M.Layer_Name, L.Layer_Type, L.Start_Date, L.End_Date, L.MinX, L.MinY, L.MaxX, L.MaxY"
            If selectionType = FieldSelection.Heavy Then
                sSQL &= ", L.Layer_Size, L.Layer_Shp, L.Layer_Shx, L.Layer_Dbf, M.Metadata_Text"
            End If
            sSQL &= " FROM " & moQueries.TableName("Area_Map_Layer") & " L LEFT JOIN " & moQueries.LanguageTableName("Area_Map_Metadata") & " M ON M.Layer_NId = L.Layer_NId"
            sSQL &= " WHERE L.Layer_NId IN (SELECT AM.Layer_NId FROM " & moQueries.TableName("Area_Map") & " AM INNER JOIN " & moQueries.LanguageTableName("Area") & " A ON A.Area_NId = AM.Area_NId"
            sSQL &= " WHERE " & SqlText.InFilter(If(mapFilterType = MapFilterFieldType.Area_NId, "AM.Area_NId", "A.Area_Level"), filterText) & ")"
            Return sSQL & " ORDER BY M.Layer_Name"
        End Function

    End Class

End Namespace
