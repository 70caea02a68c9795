Imports System.IO
Imports System.Xml
Imports GaltaRio.Lib.DI_LibDAL.Connection
Imports GaltaRio.Lib.DI_LibDAL.Queries

Namespace GaltaRio.Lib.DI_LibBAL.UI.Presentations.Map

    ' Layers: the shapefiles stored in the database, base-layer replacement, disputed-boundary settings, labels.
    Partial Public Class Map

#Region " Shapefiles from the database "

        ''' <summary>Writes every map layer stored in the database (Area_Map_Layer: Layer_Shp, Layer_Shx,
        ''' Layer_Dbf) as &lt;folder&gt;\&lt;Layer_Name&gt;.shp, .shx and .dbf. Runs on a background thread at
        ''' start-up, so it reports failures to the trace instead of throwing.</summary>
        Public Shared Sub ExtractAllShapeFiles(ByVal dbConnection As DIConnection, ByVal dbQueries As DIQueries, ByVal folder As String)
            Try
                For Each oRow As DataRow In GetMapLayers(dbConnection, dbQueries).Rows
                    WriteShapeFile(oRow, folder)
                Next
            Catch ex As Exception
                Trace.WriteLine("Map layers not extracted: " & ex.Message)
            End Try
        End Sub

        ''' <summary>Writes the database map layer of that name as a shapefile into the folder.</summary>
        Public Sub ExtractShapeFile(ByVal layerName As String, ByVal folder As String)
            For Each oRow As DataRow In GetMapLayers(moDIConnection, moDIQueries).Rows
                If String.Compare(oRow("Layer_Name").ToString(), layerName, True) = 0 Then WriteShapeFile(oRow, folder)
            Next
        End Sub

        ''' <summary>The map layers of the area levels (a comma list; every level when empty), with their shapefile bytes.</summary>
        Private Shared Function GetMapLayers(ByVal dbConnection As DIConnection, ByVal dbQueries As DIQueries, Optional ByVal areaLevels As String = "") As DataTable
            If areaLevels = "" Then
                Dim oLevels As New List(Of String)
                For Each oRow As DataRow In dbConnection.ExecuteDataTable(dbQueries.Area.GetAreaLevel(FilterFieldType.None, String.Empty)).Rows
                    oLevels.Add(oRow("Area_Level").ToString())
                Next
                If oLevels.Count = 0 Then Return New DataTable()
                areaLevels = String.Join(",", oLevels.ToArray())
            End If
            Return dbConnection.ExecuteDataTable(dbQueries.Area.GetAreaMapLayer(Global.GaltaRio.Lib.DI_LibDAL.Queries.Area.Select.MapFilterFieldType.Area_Level, areaLevels, FieldSelection.Heavy))
        End Function

        ''' <summary>Writes the three files of one layer row; a file already there with the same size is kept,
        ''' so a map that is reading it is not disturbed.</summary>
        Private Shared Sub WriteShapeFile(ByVal layerRow As DataRow, ByVal folder As String)
            If IsDBNull(layerRow("Layer_Name")) Then Exit Sub
            If Not Directory.Exists(folder) Then Directory.CreateDirectory(folder)
            For Each sPart As String In New String() {"Shp", "Shx", "Dbf"}
                If IsDBNull(layerRow("Layer_" & sPart)) Then Continue For
                Dim bData() As Byte = CType(layerRow("Layer_" & sPart), Byte())
                Dim sFile As String = Path.Combine(folder, layerRow("Layer_Name").ToString() & "." & sPart.ToLowerInvariant())
                If File.Exists(sFile) AndAlso New FileInfo(sFile).Length = bData.Length Then Continue For
                File.WriteAllBytes(sFile, bData)
            Next
        End Sub

#End Region

#Region " Base layer "

        ''' <summary>Replaces the layer baseLayerId by the shapefile layerName, read from the extracted
        ''' database layers (Spatial) or from folder (File); the new layer takes the old one's place and style.</summary>
        Public Sub ReplaceBaseLayer(ByVal source As SourceType, ByVal baseLayerId As String, ByVal layerName As String, Optional ByVal folder As String = "")
            Dim iIndex As Integer = moLayers.LayerIndex(baseLayerId)
            If iIndex = -1 Then Exit Sub
            If source = SourceType.Spatial Then
                folder = msSpatialMapFolder
                If Not File.Exists(Path.Combine(folder, layerName & ".shp")) Then ExtractShapeFile(layerName, folder)
            End If
            Dim oOld As Layer = moLayers(iIndex)
            Dim oNew As Layer = ShapeFileReader.ReadShapefile(folder, layerName)
            oNew.FillColor = oOld.FillColor
            oNew.FillStyle = oOld.FillStyle
            oNew.BorderColor = oOld.BorderColor
            oNew.BorderStyle = oOld.BorderStyle
            oNew.BorderSize = oOld.BorderSize
            oNew.LabelVisible = oOld.LabelVisible
            oNew.LabelField = oOld.LabelField
            oNew.LabelFont = oOld.LabelFont
            oNew.LabelColor = oOld.LabelColor
            moLayers(iIndex) = oNew
            SetFullExtent()
        End Sub

        ''' <summary>Drills down into an area: adds, over its layer, a layer of the shapes of its sub-areas
        ''' taken from the database map layers of the next area level.</summary>
        Public Sub AddSubAreasByParentAreaID(ByVal areaId As String, ByVal layerId As String)
            Dim oParentLayer As Layer = moLayers(layerId)
            Dim sLayerId As String = layerId & "_" & areaId
            If oParentLayer Is Nothing OrElse moLayers(sLayerId) IsNot Nothing Then Exit Sub
            Dim oAreas As DataTable = moDIConnection.ExecuteDataTable(moDIQueries.Area.GetArea(FilterFieldType.None, String.Empty))
            Dim oParent As DataRow = Nothing
            For Each oRow As DataRow In oAreas.Rows
                If oRow("Area_ID").ToString() = areaId Then oParent = oRow
            Next
            If oParent Is Nothing Then Exit Sub
            Dim oChildren As New List(Of String)
            For Each oRow As DataRow In oAreas.Rows
                If oRow("Area_Parent_NId").ToString() = oParent("Area_NId").ToString() Then oChildren.Add(oRow("Area_ID").ToString())
            Next
            Dim oSubLayer As New Layer
            oSubLayer.ID = sLayerId
            oSubLayer.LayerName = oParent("Area_Name").ToString()
            oSubLayer.LayerPath = msSpatialMapFolder
            oSubLayer.LayerType = oParentLayer.LayerType
            oSubLayer.IsDrilledDown = True
            oSubLayer.FillColor = oParentLayer.FillColor
            oSubLayer.BorderColor = oParentLayer.BorderColor
            For Each oRow As DataRow In GetMapLayers(moDIConnection, moDIQueries, (CInt(oParent("Area_Level")) + 1).ToString()).Rows
                WriteShapeFile(oRow, msSpatialMapFolder)
                Dim oLevelLayer As Layer = ShapeFileReader.ReadShapefile(msSpatialMapFolder, oRow("Layer_Name").ToString())
                For Each oShape As Shape In oLevelLayer.Records.Values
                    If oChildren.Contains(oShape.AreaId) AndAlso Not oSubLayer.Records.ContainsKey(oShape.AreaId) Then
                        oSubLayer.Records.Add(oShape.AreaId, oShape)
                        oSubLayer.Extent = If(oSubLayer.Records.Count = 1, oShape.Extent, RectangleF.Union(oSubLayer.Extent, oShape.Extent))
                    End If
                Next
            Next
            If oSubLayer.Records.Count = 0 Then Exit Sub
            moLayers.Insert(moLayers.IndexOf(oParentLayer) + 1, oSubLayer)
            oParentLayer.DrilledDownLayers.Add(sLayerId)
        End Sub

        ''' <summary>Adds, coarsest level first, the database map layers of the area levels of the data view.</summary>
        Private Sub AddDataViewLayers()
            Dim oLevels As New List(Of Integer)
            For Each oRow As DataRow In GetData().Rows
                Dim iLevel As Integer = CInt(oRow("Area_Level"))
                If Not oLevels.Contains(iLevel) Then oLevels.Add(iLevel)
            Next
            oLevels.Sort()
            For Each iLevel As Integer In oLevels
                For Each oRow As DataRow In GetMapLayers(moDIConnection, moDIQueries, iLevel.ToString()).Rows
                    If IsDBNull(oRow("Layer_Name")) OrElse moLayers(oRow("Layer_Name").ToString()) IsNot Nothing Then Continue For
                    WriteShapeFile(oRow, msSpatialMapFolder)
                    moLayers.AddSpatialLayer(msSpatialMapFolder, oRow("Layer_Name").ToString())
                Next
            Next
        End Sub

#End Region

#Region " Disputed boundaries "

        ''' <summary>Writes the style of the disputed-boundary layers to the settings file.</summary>
        Public Sub SaveDIBSettings(ByVal fileName As String)
            Dim oStyles As New List(Of Layer)
            For Each oLayer As Layer In moLayers
                If oLayer.IsDIB Then oStyles.Add(GetStyleCopy(oLayer))
            Next
            Using oWriter As XmlWriter = XmlWriter.Create(fileName, New XmlWriterSettings With {.Indent = True})
                MapUtility.CreateSerializer(oStyles.GetType()).WriteObject(oWriter, oStyles)
            End Using
        End Sub

        ''' <summary>Gives every disputed-boundary layer the style saved for it in the settings file.</summary>
        Public Sub ApplyDIBSettings(ByVal fileName As String)
            For Each oLayer As Layer In moLayers
                If oLayer.IsDIB Then ApplyDIBLayerSetting(oLayer, fileName)
            Next
        End Sub

        ''' <summary>Gives one layer the style saved for its ID in the settings file, if there is one.</summary>
        Public Sub ApplyDIBLayerSetting(ByVal layer As Layer, ByVal fileName As String)
            If Not File.Exists(fileName) Then Exit Sub
            Dim oStyles As List(Of Layer)
            Using oReader As XmlReader = XmlReader.Create(fileName)
                oStyles = CType(MapUtility.CreateSerializer(GetType(List(Of Layer))).ReadObject(oReader), List(Of Layer))
            End Using
            Dim oStyle As Layer = oStyles.Find(Function(oSaved) String.Compare(oSaved.ID, layer.ID, True) = 0)
            If oStyle Is Nothing Then Exit Sub
            layer.Visible = oStyle.Visible
            layer.FillColor = oStyle.FillColor
            layer.FillStyle = oStyle.FillStyle
            layer.BorderColor = oStyle.BorderColor
            layer.BorderStyle = oStyle.BorderStyle
            layer.BorderSize = oStyle.BorderSize
        End Sub

        Private Shared Function GetStyleCopy(ByVal layer As Layer) As Layer
            Dim oStyle As New Layer
            oStyle.ID = layer.ID
            oStyle.Visible = layer.Visible
            oStyle.FillColor = layer.FillColor
            oStyle.FillStyle = layer.FillStyle
            oStyle.BorderColor = layer.BorderColor
            oStyle.BorderStyle = layer.BorderStyle
            oStyle.BorderSize = layer.BorderSize
            Return oStyle
        End Function

#End Region

#Region " Labels "

        ''' <summary>The label of an area after the layer's label fields: area ID, area name, and with a
        ''' theme its data value, unit, subgroup and time period, in the layer's letter case; one row each when multi-row.</summary>
        Public Function GetLabel(ByVal layer As Layer, ByVal shape As Shape, Optional ByVal theme As Theme = Nothing) As String
            Return BuildLabel(layer.LabelField, layer.LabelMultirow, layer.LabelIndented, layer.LabelCase, shape, theme)
        End Function

        ''' <summary>A label of the fields (digits 0 to 5: area ID, area name, data value, unit, subgroup,
        ''' time period) of an area; the last four come from the theme.</summary>
        Private Shared Function BuildLabel(ByVal fields As String, ByVal multiRow As Boolean, ByVal indented As Boolean, ByVal letterCase As LabelCase, ByVal shape As Shape, ByVal theme As Theme) As String
            Dim oInfo As AreaInfo = Nothing
            If theme IsNot Nothing Then theme.AreaIndexes.TryGetValue(shape.AreaId, oInfo)
            Dim oParts As New List(Of String)
            For Each cField As Char In fields.Replace(",", "")
                Select Case cField
                    Case "0"c : oParts.Add(shape.AreaId)
                    Case "1"c : oParts.Add(shape.AreaName)
                    Case "2"c : If oInfo IsNot Nothing Then oParts.Add(oInfo.DataValue.ToString())
                    Case "3"c : If theme IsNot Nothing Then oParts.Add(theme.UnitName)
                    Case "4"c : If theme IsNot Nothing AndAlso theme.SubgroupName.Length > 0 Then oParts.Add(theme.SubgroupName(0))
                    Case "5"c : If oInfo IsNot Nothing Then oParts.Add(oInfo.Time)
                End Select
            Next
            For i As Integer = 0 To oParts.Count - 1
                Select Case letterCase
                    Case LabelCase.Upper : oParts(i) = oParts(i).ToUpper()
                    Case LabelCase.Lower : oParts(i) = oParts(i).ToLower()
                    Case LabelCase.Proper : oParts(i) = StrConv(oParts(i), VbStrConv.ProperCase)
                End Select
                If multiRow AndAlso indented Then oParts(i) = New String(" "c, 2 * i) & oParts(i)
            Next
            Return String.Join(If(multiRow, Environment.NewLine, " "), oParts.ToArray())
        End Function

#End Region

    End Class

End Namespace
