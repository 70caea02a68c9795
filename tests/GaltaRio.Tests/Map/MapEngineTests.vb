Imports System.IO
Imports GaltaRio.Lib.DI_LibBAL.UI.Presentations
Imports GaltaRio.Lib.DI_LibBAL.UI.Presentations.Map
Imports Xunit
Imports MapEngine = GaltaRio.Lib.DI_LibBAL.UI.Presentations.Map.Map

Namespace Map

    ''' <summary>The map library as the map window calls it, on the sample database's data and map layers.</summary>
    Public Class MapEngineTests

        ''' <summary>
        ''' NewMap has already run Initialize, so this test only reads the state it left. Layers
        ''' come in the order country, regions, districts, and the active theme is a colour theme
        ''' titled "Population".
        ''' </summary>
        <Fact>
        Public Sub InitializeReadsTheLevelLayersAndMakesAColourTheme()
            Dim oMap As MapEngine = NewMap()
            Assert.Equal({"GAL_Country", "GAL_Regions", "GAL_Districts"}, oMap.Layers.Select(Function(oLayer) oLayer.ID).ToArray())
            Assert.Equal(8, oMap.Layers("GAL_Districts").Records.Count)
            Dim oTheme As Theme = oMap.Themes.GetActiveTheme()
            Assert.Equal(ThemeType.Color, oTheme.Type)
            Assert.Equal("Population", oMap.Title)
            ' Legends hold one entry per break plus one more. Only the first BreakCount entries
            ' count shapes, so their ShapeCount values add up to the number of areas in
            ' AreaIndexes.
            Assert.Equal(oTheme.BreakCount + 1, oTheme.Legends.Count)
            Assert.Equal(oTheme.AreaIndexes.Count, oTheme.Legends.Take(oTheme.BreakCount).Sum(Function(oLegend) oLegend.ShapeCount))
            ' The range allows for rounding in the single-precision extent width, which is about
            ' 12 map units.
            Assert.InRange(oMap.FullExtent.Width, 11.9F, 12.1F)
        End Sub

        ''' <summary>
        ''' A new symbol theme is appended at the end of the list, while a new colour theme takes
        ''' index 0. After that, only one colour theme stays visible.
        ''' </summary>
        <Fact>
        Public Sub CreateThemePlacesTypesAndRefusesNoDataAndTwins()
            Dim oMap As MapEngine = NewMap()
            Dim oSymbol As Theme = oMap.CreateTheme("1", "1", "2", ThemeType.Symbol)
            Assert.Same(oSymbol, oMap.Themes(oMap.Themes.Count - 1))
            Dim oColour As Theme = oMap.CreateTheme("1", "1", "3", ThemeType.Color)
            Assert.Same(oColour, oMap.Themes(0))
            Assert.Equal(1, oMap.Themes.Where(Function(oTheme) oTheme.Type = ThemeType.Color AndAlso oTheme.Visible).Count())
            ' Refusals come back as a plain Exception whose message is a short code, so the test
            ' compares only that code.
            Assert.Equal("3", Assert.Throws(Of Exception)(Function() oMap.CreateTheme("2", "2", "1", ThemeType.Color)).Message)
            ' These are the same arguments as the symbol theme created above, so the second
            ' identical theme is refused.
            Assert.Equal("5", Assert.Throws(Of Exception)(Function() oMap.CreateTheme("1", "1", "2", ThemeType.Symbol)).Message)
        End Sub

        <Fact>
        Public Sub BreaksByEqualCountAndEqualSize()
            Dim oMap As MapEngine = NewMap()
            Dim oTheme As Theme = oMap.Themes(0)
            oTheme.BreakCount = 3
            oTheme.BreakType = BreakType.EqualCount
            ' setThemeRange rebuilds theme 0's legends from BreakCount and BreakType. Without this
            ' call, the legends would keep the ranges from the previous settings.
            oMap.setThemeRange(0)
            Dim iCounts() As Integer = oTheme.Legends.Take(3).Select(Function(oLegend) oLegend.ShapeCount).ToArray()
            ' With equal-count breaks, the class sizes differ by at most one; the failure message
            ' lists the counts.
            Assert.True(iCounts.Max() - iCounts.Min() <= 1, String.Join(",", iCounts))
            oTheme.BreakType = BreakType.EqualDistance
            oMap.setThemeRange(0)
            ' The step is the smallest value at the theme's precision. For example, Decimals 2
            ' gives 0.01, so a class ending at 4.99 is followed by one starting at 5.00.
            Dim dStep As Decimal = CDec(1 / 10 ^ oTheme.Decimals)
            Assert.Equal(oTheme.Minimum, oTheme.Legends(0).RangeFrom)
            Assert.Equal(oTheme.Maximum, oTheme.Legends(2).RangeTo)
            Assert.Equal(oTheme.Legends(0).RangeTo + dStep, oTheme.Legends(1).RangeFrom)
            ' The assertion after this call shows that editing legend 0's range still leaves
            ' legend 1 starting one step after legend 0 ends.
            oTheme.UpdateLegendRanges(0, oTheme.Legends(0).RangeFrom + dStep)
            Assert.Equal(oTheme.Legends(0).RangeTo + dStep, oTheme.Legends(1).RangeFrom)
        End Sub

        <Fact>
        Public Sub TimePeriodAndAreaLevelChooseTheValuesShown()
            Dim oMap As MapEngine = NewMap()
            Dim oTheme As Theme = oMap.Themes(0)
            ' With these arguments, every area kept in AreaIndexes carries the time "2010".
            oMap.UpdateRenderingInfo(3, -1, 0)
            Assert.NotEmpty(oTheme.AreaIndexes)
            Assert.All(oTheme.AreaIndexes.Values, Sub(oInfo) Assert.Equal("2010", oInfo.Time))
            oMap.UpdateRenderingInfo(-1, 2, 0)
            ' Missing areas are checked along with the areas that have data. Six characters
            ' matches the region IDs of the sample, such as GAL001.
            Assert.All(oTheme.AreaIndexes.Keys.Concat(oTheme.MissingAreaIDs), Sub(sAreaId) Assert.Equal(6, sAreaId.Length))
        End Sub

        <Fact>
        Public Sub SavedPaletteGivesBackTheColours()
            Dim oMap As MapEngine = NewMap()
            Dim oTheme As Theme = oMap.Themes(0)
            Dim sFile As String = Path.Combine(Folder, "Palette.plf")
            Directory.CreateDirectory(Folder)
            oTheme.Legends(0).Color = Color.Navy
            oTheme.Save(sFile)
            ' The colour is changed after saving, so the reload below has to bring Navy back.
            oTheme.Legends(0).Color = Color.Pink
            oMap.GetTheme(sFile, 0, True, False, False, False)
            ' The colours are compared as ARGB because Color equality tells a named colour apart
            ' from the same value built from ARGB.
            Assert.Equal(Color.Navy.ToArgb(), oTheme.Legends(0).Color.ToArgb())
        End Sub

        <Fact>
        Public Sub ChartSeriesAreSubgroupsOrTheSourcesOfOne()
            Dim oMap As MapEngine = NewMap()
            ' The chart series start as the three subgroups of the sample.
            Dim oChart As Theme = oMap.CreateTheme("1", "1", "-1", ThemeType.Chart, ChartType.Column, ChartSeriesType.Subgroup, oMap.Themes.Count)
            Assert.Equal({"Female", "Male", "Total"}, oChart.SubgroupName)
            ' Switching to multiple sources changes the series type to Source and gives one fill
            ' style per source name. The call below switches back to the three subgroups.
            oMap.UpdateChartForMultipleSource("1", oChart)
            Assert.Equal(ChartSeriesType.Source, oChart.ChartSeriestype)
            Assert.Equal(oChart.SourceName.Length, oChart.SubgroupFillStyle.Length)
            oMap.UpdateChartForMultipleSubgroups(oChart)
            Assert.Equal(3, oChart.SubgroupFillStyle.Length)
            ' Hiding the chart theme must leave fewer dark pixels, which shows that the charts
            ' were drawn.
            Dim iWithCharts As Integer = CountDark(oMap)
            oChart.Visible = False
            Assert.True(iWithCharts > CountDark(oMap))
        End Sub

        ''' <summary>
        ''' Only the centroid pixel of each district is sampled. The test therefore relies on that
        ''' pixel showing the area's fill, compared with the legend chosen for the area's data
        ''' value.
        ''' </summary>
        <Fact>
        Public Sub EachAreaIsFilledWithTheColourOfItsClass()
            Dim oMap As MapEngine = NewMap()
            Dim oTheme As Theme = oMap.Themes(0)
            Using oImage As Bitmap = Draw(oMap)
                For Each oShape As Shape In oMap.Layers("GAL_Districts").Records.Values
                    Dim oPixel As Point = ToPixel(oMap, oShape.Centroid)
                    Assert.Equal(oTheme.GetLegend(oTheme.AreaIndexes(oShape.AreaId).DataValue).Color.ToArgb(), oImage.GetPixel(oPixel.X, oPixel.Y).ToArgb())
                Next
            End Using
        End Sub

        <Fact>
        Public Sub ZoomPanHitTestAndSelection()
            Dim oMap As MapEngine = NewMap()
            Dim fWidth As Single = oMap.CurrentExtent.Width
            oMap.zoom(1.2F)
            ' Zooming by 1.2 divides the extent width by 1.2. For example, a width of 12 becomes
            ' 10. The comparison is made to three decimals.
            Assert.Equal(fWidth / 1.2F, oMap.CurrentExtent.Width, 3)
            Dim oBefore As RectangleF = oMap.CurrentExtent
            ' A drag of 50 pixels to the right moves the extent's left edge to a smaller X.
            oMap.Pan(100, 100, 150, 100)
            Assert.True(oMap.CurrentExtent.X < oBefore.X)
            ' The full extent is restored before the pixel is computed, because ToPixel uses the
            ' current transform matrix.
            oMap.ZoomFullExtent()
            Dim oPixel As Point = ToPixel(oMap, oMap.Layers("GAL_Districts").Records("GAL002001").Centroid)
            ' A hit returns the layer ID, the area ID and the area name.
            Assert.Equal({"GAL_Districts", "GAL002001", "Riverbend"}, oMap.GetArea(oPixel.X, oPixel.Y))
            oMap.SetSelection(oPixel.X, oPixel.Y)
            Assert.Equal({"GAL002001"}, oMap.Layers("GAL_Districts").SelectedArea.ToArray())
            ' Selecting the same point a second time clears the selection again.
            oMap.SetSelection(oPixel.X, oPixel.Y)
            Assert.Empty(oMap.Layers("GAL_Districts").SelectedArea)
        End Sub

        <Fact>
        Public Sub BufferCirclesAndTheirShapefile()
            Dim oMap As MapEngine = NewMap()
            Dim oBuffer As Layer = oMap.CreateBufferLayer(oMap.Layers("GAL_Regions"), 100)
            Dim oCircle As Shape = oBuffer.Records("GAL001")
            Dim oCentre As PointF = oMap.Layers("GAL_Regions").Records("GAL001").Centroid
            ' A buffer value of 100 yields circle points about 50 map units from the centroid, so
            ' the distance test accepts 49 to 51.
            Assert.InRange(oMap.GetDistance(oCentre.X, oCentre.Y, oCircle.Parts(0)(5).X, oCircle.Parts(0)(5).Y), 49, 51)
            ShapeFileReader.CreateShapefile(oBuffer, Path.Combine(Folder, "Buffer"), "Regions_Buffer")
            Dim oRead As Layer = oMap.Layers.AddShapeFile(Path.Combine(Folder, "Buffer"), "Regions_Buffer")
            Assert.Equal(ShapeType.Polygon, oRead.LayerType)
            ' Both key sets are sorted before comparison, so their order after the shapefile round
            ' trip does not matter.
            Assert.Equal(oBuffer.Records.Keys.OrderBy(Function(sKey) sKey), oRead.Records.Keys.OrderBy(Function(sKey) sKey))
        End Sub

        <Fact>
        Public Sub DrillDownAddsTheChildAreasOverTheirParent()
            Dim oMap As MapEngine = NewMap()
            ' Drilling down into GAL001 adds a layer with the ID GAL_Regions_GAL001. It holds that
            ' region's three districts.
            oMap.AddSubAreasByParentAreaID("GAL001", "GAL_Regions")
            Dim oSub As Layer = oMap.Layers("GAL_Regions_GAL001")
            Assert.Equal({"GAL001001", "GAL001002", "GAL001003"}, oSub.Records.Keys.OrderBy(Function(sKey) sKey).ToArray())
            ' The child layer is inserted directly after its parent, and the parent records it as
            ' its only drilled-down layer.
            Assert.Equal(oMap.Layers.LayerIndex("GAL_Regions") + 1, oMap.Layers.LayerIndex(oSub.ID))
            Assert.Equal({oSub.ID}, oMap.Layers("GAL_Regions").DrilledDownLayers.ToArray())
        End Sub

        <Fact>
        Public Sub SavedPresentationHoldsTheMapAndItsPicture()
            Dim oMap As MapEngine = NewMap()
            ' GeneratePresentation returns the path of the workbook it writes in the given folder.
            ' The selection sheet is then added to that workbook.
            Dim sFile As String = oMap.GeneratePresentation(Path.Combine(Folder, "Temp"))
            Presentation.InsertSelectionSheet(oMap, sFile, Presentation.PresentationType.Map)
            Dim oBook As SpreadsheetGear.IWorkbook = SpreadsheetGear.Factory.GetWorkbook(sFile)
            ' The Map sheet carries the title in its first cell and exactly one shape, the map
            ' picture.
            Assert.Equal("Population", oBook.Worksheets("Map").Cells(0, 0).Value)
            Assert.Equal(1, oBook.Worksheets("Map").Shapes.Count)
            ' Loading the serialized text from the workbook must give back the same legends and
            ' records as the map that was saved.
            Dim oLoaded As MapEngine = MapEngine.LoadFromSerializeText(Presentation.GetSerializedPresentationText(sFile, Presentation.PresentationType.Map))
            Assert.Equal(oMap.Themes(0).Legends.Count, oLoaded.Themes(0).Legends.Count)
            Assert.Equal(oMap.Layers("GAL_Districts").Records.Count, oLoaded.Layers("GAL_Districts").Records.Count)
            ' The composite image is returned at the requested width and height, here 200 by 100.
            Using oImage As Image = MapEngine.GetCompositeMapImage(sFile, Path.Combine(Folder, "Temp"), "jpg", True, True, 200, 100)
                Assert.Equal(New Size(200, 100), oImage.Size)
            End Using
            ' The copy for a video: the picture again as a bitmap, the saved map kept.
            Dim sCopy As String = Path.Combine(Folder, "Temp", "MapVideo.xls")
            Assert.True(MapEngine.ReplaceVectorMapImageWithBitmap(sFile, Imaging.ImageFormat.Bmp, sCopy))
            Assert.Equal(1, SpreadsheetGear.Factory.GetWorkbook(sCopy).Worksheets("Map").Shapes.Count)
            Assert.NotNull(MapEngine.LoadFromSerializeText(Presentation.GetSerializedPresentationText(sCopy, Presentation.PresentationType.Map)))
            ' A source workbook that does not exist gives False rather than an exception.
            Assert.False(MapEngine.ReplaceVectorMapImageWithBitmap(Path.Combine(Folder, "Temp", "None.xls"), Imaging.ImageFormat.Bmp, sCopy))
        End Sub

        <Fact>
        Public Sub GoogleEarthFilesCoverTheExtentShown()
            Dim oMap As MapEngine = NewMap()
            Dim sKmz As String = Path.Combine(Folder, "Map.kmz")
            ' The KMZ is a zip archive, which is why SharpZipLib can open it and find the map
            ' picture, legend picture and KML document.
            oMap.Save(sKmz, GoogleMapFileType.KMZ, True, Path.Combine(Folder, "Temp"))
            Using oZip As New ICSharpCode.SharpZipLib.Zip.ZipFile(sKmz)
                Assert.NotNull(oZip.GetEntry("map.png"))
                Assert.NotNull(oZip.GetEntry("legend.png"))
                Assert.NotNull(oZip.GetEntry("doc.kml"))
            End Using
            Dim sKml As String = Path.Combine(Folder, "DI.kml")
            ' The KML is written next to a picture named DI.png in the same folder, which the last
            ' assertion checks.
            oMap.Save(sKml, GoogleMapFileType.KML, False, Path.Combine(Folder, "Temp"))
            ' Elements are matched by local name, so the KML namespace does not have to be given.
            Dim oBox As XElement = XDocument.Load(sKml).Descendants().First(Function(oElement) oElement.Name.LocalName = "LatLonBox")
            Assert.True(CDbl(oBox.Elements().First(Function(oElement) oElement.Name.LocalName = "north").Value) > CDbl(oBox.Elements().First(Function(oElement) oElement.Name.LocalName = "south").Value))
            Assert.True(File.Exists(Path.Combine(Folder, "DI.png")))
        End Sub

        <Fact>
        Public Sub CustomFeatureFillsItsAreasAndLabelsFollowTheFields()
            Dim oMap As MapEngine = NewMap()
            Dim oFeature As New CustomFeature With {.FeatureType = CustomFeature.FeatureField.area_ID}
            ' The feature key is in lower case while the record key is GAL003002. The Lime
            ' assertion below therefore holds only if the lookup ignores case.
            oFeature.FeatureCol.Add("gal003002", New FeatureInfo("Greenvale") With {.FillSet = True, .FillColor = Color.Lime})
            oMap.CFL.Add(oFeature)
            ' A buffer's circles keep the IDs of the areas they surround: the feature fills the area, not the circle.
            oMap.Layers.Add(oMap.CreateBufferLayer(oMap.Layers("GAL_Districts"), 20))
            Dim oShape As Shape = oMap.Layers("GAL_Districts").Records("GAL003002")
            Using oImage As Bitmap = Draw(oMap)
                Dim oPixel As Point = ToPixel(oMap, oShape.Centroid)
                Assert.Equal(Color.Lime.ToArgb(), oImage.GetPixel(oPixel.X + 8, oPixel.Y).ToArgb())
            End Using
            Dim oLayer As Layer = oMap.Layers("GAL_Districts")
            ' The assertion shows how the label is built. Field 1 gives the area name and field 5
            ' gives its time, upper-cased and joined by a line break because of Multirow.
            oLayer.LabelField = "1,5"
            oLayer.LabelCase = LabelCase.Upper
            oLayer.LabelMultirow = True
            Assert.Equal("GREENVALE" & Environment.NewLine & oMap.Themes(0).AreaIndexes("GAL003002").Time, oMap.GetLabel(oLayer, oShape, oMap.Themes(0)))
        End Sub

        <Fact>
        Public Sub SmallerDotValueDrawsMoreDots()
            Dim oMap As MapEngine = NewMap()
            Dim oDots As Theme = oMap.CreateTheme("1", "1", "1", ThemeType.DotDensity)
            ' The colour theme is hidden so that the dark pixels come from the dots alone.
            oMap.Themes(0).Visible = False
            Dim iFew As Integer = CountDark(oMap)
            ' Each dot stands for a quarter of the earlier value, so more dots must be drawn.
            oDots.DotValue /= 4
            Assert.True(CountDark(oMap) > iFew)
        End Sub

        <Fact>
        Public Sub HatchThemeLinesShowOverTheColourFill()
            Dim oMap As MapEngine = NewMap()
            ' The stricter brightness limit of 0.2 leaves the colour fill mostly uncounted. The
            ' hatch lines must then add more than 100 dark pixels.
            Dim iBefore As Integer = CountDark(oMap, 0.2)
            oMap.CreateTheme("1", "1", "1", ThemeType.Hatch)
            Assert.True(CountDark(oMap, 0.2) > iBefore + 100)
        End Sub

        ''' <summary>
        ''' CountDark draws a fresh bitmap and counts the pixels whose brightness (0 to 1) is below
        ''' the limit. A 400 x 300 map means 120,000 pixels read with GetPixel.
        ''' </summary>
        Private Shared Function CountDark(ByVal map As MapEngine, Optional ByVal brightness As Single = 0.45) As Integer
            Dim iCount As Integer = 0
            Using oImage As Bitmap = Draw(map)
                For iX As Integer = 0 To oImage.Width - 1
                    For iY As Integer = 0 To oImage.Height - 1
                        If oImage.GetPixel(iX, iY).GetBrightness() < brightness Then iCount += 1
                    Next
                Next
            End Using
            Return iCount
        End Function

    End Class

End Namespace
