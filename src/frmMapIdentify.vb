' Shows identify details for one map area in a two-column list and, for circle (buffer) layers,
' adds a count, sum and average of theme data for the shapes the buffer covers. The map is handed
' in through the constructor, and SetInfo then reads that map's active or first visible theme, its
' layers and its TransMatrix. SetInfo also stores the area id, which the profile button later uses
' to find a PDF named after the area. Load only builds the columns, title and tooltip. SetInfo
' clears and refills the rows each time it runs.
#Region " Imports namespaces "

Imports GaltaRio.Lib.DI_LibBAL.UI.Presentations.Map
Imports System.Drawing.Drawing2D
Imports Microsoft.VisualBasic
Imports System.Windows.Forms
Imports System.Math

#End Region

Public Class frmMapIdentify
    Inherits GaltaRio.UC.DI_UCRTLControl.RTLForm

    ''' <summary>
    ''' Map passed to the constructor; SetInfo reads its themes, layers and transform matrix from
    ''' it.
    ''' </summary>
    Dim moMap As GaltaRio.Lib.DI_LibBAL.UI.Presentations.Map.Map
    ''' <summary>
    ''' Set from Ret(1) in SetInfo; until then the profile file pattern is just " *.pdf".
    ''' </summary>
    Private AreaId As String = String.Empty

    ''' <summary>
    ''' The map reference is stored, not copied, so SetInfo sees the map's state at the time it is
    ''' called.
    ''' </summary>
    Public Sub New(ByRef oMap As GaltaRio.Lib.DI_LibBAL.UI.Presentations.Map.Map)
        moMap = oMap

        InitializeComponent()
        ' Set after InitializeComponent so that the list view already exists when its Mirrored
        ' flag is set.
        Mirrored = gbRTL
        lvIdentify.Mirrored = gbRTL
    End Sub

    ''' <summary>
    ''' Builds two localized columns, item name (100 px) and value (180 px), then applies the
    ''' right-to-left setting to the label and list.
    ''' </summary>
    Private Sub frmMapIdentify_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim oXmlFile As Xml.XmlDocument = GetLanguageFile()

        lvIdentify.View = View.Details
        lvIdentify.Columns.Clear()
        lvIdentify.Columns.Add(GetLngStringValue(oXmlFile, "ITEM"), 100, HorizontalAlignment.Left)
        lvIdentify.Columns.Add(GetLngStringValue(oXmlFile, "VALUE"), 180, HorizontalAlignment.Left)

        Me.Text = GetLngStringValue(oXmlFile, "IDENTIFY")
        Dim ToolTip1 As New ToolTip
        ToolTip1.SetToolTip(Me.btnOk, GetLngStringValue(oXmlFile, "OK"))

        ApplyLanguageSettings()
        
        ToolTip1 = Nothing
        oXmlFile = Nothing
    End Sub

    ''' <summary>
    ''' Ret is expected to hold at least three entries: Ret(0) is the layer key, Ret(1) the area id
    ''' and Ret(2) the area name. Each row is a localized label, with its value as a subitem.
    ''' </summary>
    Public Sub SetInfo(ByVal Ret() As String)
        Dim oTheme As Theme = moMap.Themes.GetActiveTheme
        Dim oLayer As Layer
        Dim oLayerListView As ListViewItem, oMapListView As ListViewItem
        Dim oIndicatorListView As ListViewItem, oUnitListView As ListViewItem
        Dim oSubgroupListView As ListViewItem, oTimeListView As ListViewItem
        Dim oDataListView As ListViewItem
        Dim oXmlFile As Xml.XmlDocument
        Dim iTheme As Integer

        ' Fall back to the first visible theme when no theme is active
        If IsNothing(oTheme) Then
            ' If no theme is visible either, oTheme stays Nothing, so the indicator, unit,
            ' subgroup, time and data rows show only their labels and the buffer summary is
            ' skipped.
            For iTheme = 0 To moMap.Themes.Count - 1
                If moMap.Themes(iTheme).Visible Then
                    oTheme = moMap.Themes(iTheme)
                    Exit For
                End If
            Next
        End If

        oLayer = moMap.Layers(Ret(0))
        oXmlFile = GetLanguageFile()

        lblLayer.Text = oLayer.LayerName
        oLayerListView = New ListViewItem(GetLngStringValue(oXmlFile, "AREAID"))
        oMapListView = New ListViewItem(GetLngStringValue(oXmlFile, "AREANAME"))
        oIndicatorListView = New ListViewItem(GetLngStringValue(oXmlFile, "INDICATOR"))
        oUnitListView = New ListViewItem(GetLngStringValue(oXmlFile, "UNIT"))
        oSubgroupListView = New ListViewItem(GetLngStringValue(oXmlFile, "SUBGROUP"))
        oTimeListView = New ListViewItem(GetLngStringValue(oXmlFile, "TIMEPERIOD"))
        oDataListView = New ListViewItem(GetLngStringValue(oXmlFile, "DATA"))

        oLayerListView.SubItems.Add(Ret(1))
        oMapListView.SubItems.Add(Ret(2))
        AreaId = Ret(1)

        If Not IsNothing(oTheme) Then
            oIndicatorListView.SubItems.Add(oTheme.IndicatorName(0))
            oUnitListView.SubItems.Add(oTheme.UnitName)
            oSubgroupListView.SubItems.Add(oTheme.SubgroupName(0))

            ' Time and data appear only when the theme holds an entry for this area id; otherwise
            ' those two rows stay blank.
            If oTheme.AreaIndexes.ContainsKey(Ret(1)) Then
                oTimeListView.SubItems.Add(CType(oTheme.AreaIndexes(Ret(1)), AreaInfo).Time)
                oDataListView.SubItems.Add(CType(oTheme.AreaIndexes(Ret(1)), AreaInfo).DataValue)
            End If

        End If

        ' Clearing first makes a repeated call replace the earlier rows instead of appending to
        ' them.
        lvIdentify.Items.Clear()
        lvIdentify.Items.AddRange(New ListViewItem() {oLayerListView, oMapListView, oIndicatorListView, _
                                                      oUnitListView, oSubgroupListView, oTimeListView, _
                                                      oDataListView})

        If oLayer.LayerType = ShapeType.Circle And Not IsNothing(oTheme) Then  ' buffer layer: summarize areas inside it
            Dim pnt(0) As PointF
            ' The six matrix values form an affine transform. The buffer outline and every tested
            ' shape are moved by the same matrix, so the containment tests compare like
            ' coordinates.
            Dim fMatrix() As Single = moMap.TransMatrix
            Dim omat As New Matrix(fMatrix(0), fMatrix(1), fMatrix(2), fMatrix(3), fMatrix(4), fMatrix(5))
            Dim pathGrn As GraphicsPath, myregion As Region, oShape As Shape
            Dim logicalBox As System.Drawing.Region
            Dim oLayer1 As Layer
            Dim osh As IDictionaryEnumerator
            Dim j As Integer
            Dim fData As Single = 0, iCountArea As Integer = 0, iSum As Integer = 0
            pathGrn = New GraphicsPath
            osh = oLayer.Records.GetEnumerator()
            pathGrn.Reset()

            ' With Winding fill, overlapping buffer parts merge into one covered area instead of
            ' cancelling out as they would under Alternate fill.
            pathGrn.FillMode = FillMode.Winding
            While osh.MoveNext()
                oShape = CType(osh.Value, Shape)
                For j = 0 To oShape.Parts.Count() - 1
                    pathGrn.AddPolygon(oShape.Parts(j))
                Next
            End While

            pathGrn.Transform(omat)
            myregion = New Region(pathGrn)
            ' "-1" means no target layer is set, so every layer is tested. Circle layers,
            ' including this buffer layer, match no Case below and contribute nothing.
            If oLayer.BufferTargetLayerId = "-1" Then
                For Each oLayer1 In moMap.Layers
                    osh = oLayer1.Records.GetEnumerator()

                    Select Case oLayer1.LayerType
                        Case ShapeType.Point, ShapeType.Text, ShapeType.Line
                            While osh.MoveNext()
                                oShape = CType(osh.Value, Shape)
                                ' Only the first vertex of the first part is tested, so a line
                                ' counts as inside when its starting point lies in the buffer.
                                pnt(0) = oShape.Parts(0)(0)
                                omat.TransformPoints(pnt)
                                If myregion.IsVisible(pnt(0)) Then
                                    If oTheme.AreaIndexes.ContainsKey(oShape.AreaId) Then
                                        fData += Convert.ToSingle(CType(oTheme.AreaIndexes(oShape.AreaId), AreaInfo).DataValue)
                                        iSum += 1
                                    End If
                                    ' iCountArea counts every shape inside the buffer, while iSum
                                    ' counts only those with theme data. For example, five shapes
                                    ' inside, three of them with values 2, 4 and 6, give count 5,
                                    ' sum 12 and average 4.
                                    iCountArea += 1
                                End If
                            End While
                        Case ShapeType.Box, ShapeType.RoundEdgeBox, ShapeType.Rectangle
                            ' The Graphics object only supplies the context that Region.GetBounds
                            ' needs.
                            Dim g As Graphics = CreateGraphics
                            While osh.MoveNext()
                                Dim bound1 As RectangleF
                                oShape = CType(osh.Value, Shape)
                                ' The path can be reused here because myregion has already
                                ' captured the buffer outline.
                                pathGrn.Reset()
                                ''croping as in list area.
                                For j = 0 To oShape.Parts.Count() - 1
                                    pathGrn.AddPolygon(oShape.Parts(j))
                                Next
                                pathGrn.Transform(omat)
                                ' Intersecting a clone keeps myregion intact for the next shape.
                                logicalBox = myregion.Clone()
                                logicalBox.Intersect(pathGrn)
                                bound1 = logicalBox.GetBounds(g)
                                ' A non-empty bounding box of the intersection means the shape
                                ' overlaps the buffer at least partly.
                                If Not bound1.IsEmpty Then
                                    If oTheme.AreaIndexes.ContainsKey(oShape.AreaId) Then
                                        fData += Convert.ToSingle(CType(oTheme.AreaIndexes(oShape.AreaId), AreaInfo).DataValue)
                                        iSum += 1
                                    End If
                                    iCountArea += 1
                                End If
                            End While
                            If Not IsNothing(logicalBox) Then logicalBox.Dispose()
                            g.Dispose()

                    End Select
                Next

            Else

                ' A set target id restricts the summary to that single layer, using the same point
                ' and box tests as above.
                oLayer1 = moMap.Layers(oLayer.BufferTargetLayerId)
                osh = oLayer1.Records.GetEnumerator()

                Select Case oLayer1.LayerType
                    Case ShapeType.Point, ShapeType.Text, ShapeType.Line
                        While osh.MoveNext()
                            oShape = CType(osh.Value, Shape)
                            pnt(0) = oShape.Parts(0)(0)
                            omat.TransformPoints(pnt)
                            If myregion.IsVisible(pnt(0)) Then
                                If oTheme.AreaIndexes.ContainsKey(oShape.AreaId) Then
                                    fData += Convert.ToSingle(CType(oTheme.AreaIndexes(oShape.AreaId), AreaInfo).DataValue)
                                    iSum += 1
                                End If
                                iCountArea += 1
                            End If
                        End While
                    Case ShapeType.Box, ShapeType.RoundEdgeBox, ShapeType.Rectangle
                        Dim g As Graphics = CreateGraphics
                        While osh.MoveNext()
                            Dim bound1 As RectangleF
                            oShape = CType(osh.Value, Shape)
                            pathGrn.Reset()
                            ''croping as in list area.
                            For j = 0 To oShape.Parts.Count() - 1
                                pathGrn.AddPolygon(oShape.Parts(j))
                            Next
                            pathGrn.Transform(omat)
                            logicalBox = myregion.Clone()
                            logicalBox.Intersect(pathGrn)
                            bound1 = logicalBox.GetBounds(g)
                            If Not bound1.IsEmpty Then
                                If oTheme.AreaIndexes.ContainsKey(oShape.AreaId) Then
                                    fData += Convert.ToSingle(CType(oTheme.AreaIndexes(oShape.AreaId), AreaInfo).DataValue)
                                    iSum += 1
                                End If
                                iCountArea += 1
                            End If
                        End While

                        If Not IsNothing(logicalBox) Then logicalBox.Dispose()
                        g.Dispose()

                End Select
            End If

            ' A blank row separates the area details from the buffer summary.
            Dim lvEmptyLine As New ListViewItem("")
            Dim lvCount As New ListViewItem(GetLngStringValue(oXmlFile, "COUNT"))
            Dim lvSum As New ListViewItem(GetLngStringValue(oXmlFile, "SUM"))
            Dim lvAverage As New ListViewItem(GetLngStringValue(oXmlFile, "AVERAGE"))

            lvCount.SubItems.Add(iCountArea)
            ' The sum value appears only when the total is positive, in fixed-point format. A
            ' total of zero or less leaves that row's value blank.
            If fData > 0 Then
                lvSum.SubItems.Add(Format(fData, "F"))
            End If
            If iSum > 0 Then
                ' The average is added unformatted. The iSum check avoids dividing by zero when no
                ' covered shape has theme data.
                lvAverage.SubItems.Add(fData / iSum)
            End If

            lvIdentify.Items.AddRange(New ListViewItem() {lvEmptyLine, lvCount, lvSum, lvAverage})
            myregion.Dispose()
            pathGrn.Dispose()
            osh = Nothing
            oLayer1 = Nothing
            oShape = Nothing
        End If

        ' The profile button is shown only when the map-information preference is Profile or Both
        ' and a file matching "<area id> *.pdf" exists in the profile folder. Any exception, such
        ' as a missing folder, is swallowed and leaves the button as it was.
        Try
            If goAdaptation.General.MapInformation = GaltaRio.Lib.DI_LibBAL.UI.UserPreference.Adaptation.GeneralSettings.MapInfo.Profile Or _
                goAdaptation.General.MapInformation = GaltaRio.Lib.DI_LibBAL.UI.UserPreference.Adaptation.GeneralSettings.MapInfo.Both Then
                Dim sFiles() As String = IO.Directory.GetFiles(gsFldrProfile, AreaId & " *.pdf")
                If sFiles.Length > 0 Then btnProfile.Visible = True
            End If
        Catch
        End Try

        oTheme = Nothing
        oLayer = Nothing
        oXmlFile = Nothing
    End Sub

    Private Sub ApplyLanguageSettings()
        ' In VB, CInt(True) is -1, so Abs turns True into 1 (RightToLeft.Yes) and False into 0
        ' (RightToLeft.No).
        Dim iAlignment As Integer = Math.Abs(CInt(gbRTL))
        lblLayer.RightToLeft = iAlignment
        lvIdentify.RightToLeft = iAlignment
    End Sub

    Private Sub btnOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOk.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Repeats the same file search and opens the first match with its default associated program.
    ''' Errors while searching or launching are ignored.
    ''' </summary>
    Private Sub btnProfile_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnProfile.Click
        Try
            Dim sFiles() As String = IO.Directory.GetFiles(gsFldrProfile, AreaId & " *.pdf")
            If sFiles.Length > 0 Then
                Process.Start(sFiles(0), String.Empty)
            End If
        Catch ex As Exception

        End Try
    End Sub

End Class
