Imports System.Drawing.Imaging
Imports System.Globalization
Imports System.IO
Imports System.Runtime.Serialization.Formatters.Binary
Imports System.Security
Imports System.Text
Imports ICSharpCode.SharpZipLib.Zip
Imports SpreadsheetGear
Imports GaltaRio.Lib.DI_LibBAL.UI.Presentations.Common

Namespace GaltaRio.Lib.DI_LibBAL.UI.Presentations.Map

    ' Start-up of a map, images, the presentation workbook and Google Earth files.
    Partial Public Class Map

        ''' <summary>Sets up a map: for a new map (showWizard False) it reads the database map layers of the
        ''' data view's area levels into the spatial folder and the map, makes the colour theme of the data
        ''' view's first indicator, unit and subgroup, takes its names as title and sets the extents; for
        ''' any map it adds the disputed-boundary layers and the custom feature layers (.dif) of cflFolder.</summary>
        Public Sub Initialize(ByVal tempFolder As String, ByVal spatialMapFolder As String, ByVal cflFolder As String, Optional ByVal showWizard As Boolean = False)
            msImagePath = tempFolder
            msCFLPath = cflFolder
            If spatialMapFolder <> "" Then msSpatialMapFolder = spatialMapFolder
            If Not Directory.Exists(tempFolder) Then Directory.CreateDirectory(tempFolder)
            If moTemplateStyle Is Nothing Then moTemplateStyle = New StyleTemplate(Presentation.PresentationType.Map, False)
            If Not showWizard Then
                AddDataViewLayers()
                Dim oData As DataTable = GetData()
                If oData.Rows.Count > 0 Then
                    Dim oRow As DataRow = oData.Rows(0)
                    Dim oTheme As Theme = CreateTheme(oRow("Indicator_NId").ToString(), oRow("Unit_NId").ToString(), oRow("Subgroup_Val_NId").ToString(), ThemeType.Color)
                    msTitle = oTheme.IndicatorName(0)
                    msSubtitle = oTheme.SubgroupName(0) & " (" & oTheme.UnitName & ")"
                End If
                SetFullExtent()
            End If
            If msDIBFolderPath <> "" AndAlso Directory.Exists(msDIBFolderPath) AndAlso Not ContainsDIBLayers Then
                For Each sFile As String In Directory.GetFiles(msDIBFolderPath, "*.shp")
                    Dim oLayer As Layer = moLayers.AddShapeFile(msDIBFolderPath, Path.GetFileNameWithoutExtension(sFile))
                    If oLayer IsNot Nothing Then oLayer.IsDIB = True
                Next
                ApplyDIBSettings(Path.Combine(msDIBFolderPath, DIBSettings.DIBSettingFileName))
            End If
            If cflFolder <> "" AndAlso Directory.Exists(cflFolder) Then
                For Each sFile As String In Directory.GetFiles(cflFolder, "*.dif")
                    If moCFL.Exists(Function(oCFL) String.Compare(oCFL.Name, Path.GetFileName(sFile), True) = 0) Then Continue For
                    Using oStream As FileStream = File.OpenRead(sFile)
                        moCFL.Add(CType(New BinaryFormatter().Deserialize(oStream), CustomFeature))
                    End Using
                Next
            End If
        End Sub

        ''' <summary>Draws the map into &lt;folder&gt;\&lt;name&gt;.&lt;ext&gt; (png, jpg, gif or bmp), with the north
        ''' symbol, scale and title as set, or without them when withDecorations is False.</summary>
        Public Sub GetMapImage(ByVal folder As String, ByVal name As String, ByVal extension As String, Optional ByVal withDecorations As Boolean = True)
            Dim bNorth As Boolean = mbNorthSymbol, bScale As Boolean = mbScale, bTitle As Boolean = mbDisplayMapTitle
            If Not withDecorations Then
                mbNorthSymbol = False : mbScale = False : mbDisplayMapTitle = False
            End If
            Try
                Using oImage As Bitmap = DrawImage(miWidth, miHeight, moCurrentExtent)
                    SaveImage(oImage, Path.Combine(folder, name & "." & extension))
                End Using
            Finally
                mbNorthSymbol = bNorth : mbScale = bScale : mbDisplayMapTitle = bTitle
            End Try
        End Sub

        ''' <summary>The whole map (full extent) at the given size, for the overview control.</summary>
        Public Function GetMapOverviewImage(ByVal width As Integer, ByVal height As Integer) As Image
            Return DrawImage(width, height, moFullExtent)
        End Function

        ''' <summary>Draws the extent of inset insetIndex into &lt;folder&gt;\&lt;name&gt;&lt;insetIndex&gt;.&lt;ext&gt; and keeps
        ''' the image as the inset's InsetImage. An "emf" file holds PNG data: this graphics library records
        ''' no metafiles, and Image.FromFile reads either.</summary>
        Public Sub GetInsetImage(ByVal folder As String, ByVal extension As String, ByVal width As Integer, ByVal height As Integer, ByVal insetIndex As Integer, ByVal name As String)
            Dim oImage As Bitmap = DrawImage(width, height, moInsets(insetIndex).Extent)
            SaveImage(oImage, Path.Combine(folder, name & insetIndex & "." & extension))
            moInsets(insetIndex).InsetImage = oImage
        End Sub

        ''' <summary>The map drawn on a white bitmap of the given size for an extent; Width, Height and
        ''' CurrentExtent are put back afterwards.</summary>
        Private Function DrawImage(ByVal width As Integer, ByVal height As Integer, ByVal extent As RectangleF) As Bitmap
            Dim iWidth As Integer = miWidth, iHeight As Integer = miHeight
            Dim oExtent As RectangleF = moCurrentExtent
            Dim oImage As New Bitmap(Math.Max(1, width), Math.Max(1, height))
            Try
                miWidth = oImage.Width : miHeight = oImage.Height : moCurrentExtent = extent
                Using g As Graphics = Graphics.FromImage(oImage)
                    g.Clear(Color.White)
                    DrawMap(String.Empty, g)
                End Using
            Catch
                oImage.Dispose()
                Throw
            Finally
                miWidth = iWidth : miHeight = iHeight : moCurrentExtent = oExtent
            End Try
            Return oImage
        End Function

        ''' <summary>Writes an image in the format of the file's extension, through a file stream (the
        ''' native image writer takes no backslash paths).</summary>
        Private Shared Sub SaveImage(ByVal image As Image, ByVal fileName As String)
            Using oStream As FileStream = File.Create(fileName)
                image.Save(oStream, GetImageFormat(Path.GetExtension(fileName)))
            End Using
        End Sub

        Private Shared Function GetImageFormat(ByVal extension As String) As ImageFormat
            Select Case extension.TrimStart("."c).ToLowerInvariant()
                Case "jpg", "jpeg" : Return ImageFormat.Jpeg
                Case "gif" : Return ImageFormat.Gif
                Case "bmp" : Return ImageFormat.Bmp
                Case Else : Return ImageFormat.Png
            End Select
        End Function


        ''' <summary>Writes &lt;folder&gt;\&lt;name&gt;.&lt;ext&gt;: the map (with the north symbol and scale as set,
        ''' or without them), its legends and title as asked, and the caption below.</summary>
        Public Sub GetCompositeMapImage(ByVal folder As String, ByVal name As String, ByVal extension As String, ByVal tempFolder As String, ByVal withDecorations As Boolean, ByVal caption As String, ByVal includeLegends As Boolean, ByVal includeTitle As Boolean)
            If Not Directory.Exists(folder) Then Directory.CreateDirectory(folder)
            Using oImage As Bitmap = GetCompositeImage(withDecorations, caption, includeLegends, includeTitle)
                SaveImage(oImage, Path.Combine(folder, name & "." & extension))
            End Using
        End Sub

        ''' <summary>The map, legends and title of a saved map presentation workbook, drawn into an image of
        ''' the given size (the picture fitted and centred).</summary>
        Public Shared Function GetCompositeMapImage(ByVal presentationFile As String, ByVal tempFolder As String, ByVal extension As String, ByVal includeLegends As Boolean, ByVal includeTitle As Boolean, ByVal width As Integer, ByVal height As Integer) As Image
            Dim oMap As Map = LoadFromSerializeText(Presentation.GetSerializedPresentationText(presentationFile, Presentation.PresentationType.Map))
            Dim oImage As New Bitmap(width, height)
            Using oComposite As Bitmap = oMap.GetCompositeImage(True, String.Empty, includeLegends, includeTitle), g As Graphics = Graphics.FromImage(oImage)
                Dim fScale As Single = Math.Min(CSng(width / oComposite.Width), CSng(height / oComposite.Height))
                g.Clear(Color.White)
                g.InterpolationMode = Drawing2D.InterpolationMode.HighQualityBicubic
                g.DrawImage(oComposite, (width - oComposite.Width * fScale) / 2, (height - oComposite.Height * fScale) / 2, oComposite.Width * fScale, oComposite.Height * fScale)
            End Using
            Return oImage
        End Function

        ''' <summary>Writes the map presentation workbook into the folder and returns its path ("" when it
        ''' could not be written): a "Map" sheet with the title and subtitle, the picture of the map and its
        ''' legends, and the disclaimer below it.</summary>
        Public Function GeneratePresentation(ByVal folder As String) As String
            Try
                If Not Directory.Exists(folder) Then Directory.CreateDirectory(folder)
                Dim sImage As String = Path.Combine(folder, "MapPresentation.png")
                Dim iWidth As Integer, iHeight As Integer
                Using oImage As Bitmap = GetCompositeImage(True, String.Empty, True, False)
                    SaveImage(oImage, sImage)
                    iWidth = oImage.Width : iHeight = oImage.Height
                End Using
                Dim oBook As IWorkbook = Factory.GetWorkbook()
                Dim oSheet As IWorksheet = oBook.Worksheets(0)
                oSheet.Name = "Map"
                oSheet.Cells(0, 0).Value = msTitle
                oSheet.Cells(1, 0).Value = msSubtitle
                Dim oPicture As SpreadsheetGear.Shapes.IShape = oSheet.Shapes.AddPicture(sImage, 0, 2 * oSheet.Cells(0, 0).Height + 6, iWidth * 0.75, iHeight * 0.75)
                oSheet.Cells(oPicture.BottomRightCell.Row + 1, 0).Value = msDisclaimer
                Dim sFile As String = Path.Combine(folder, "Map.xls")
                If File.Exists(sFile) Then File.Delete(sFile)
                oBook.SaveAs(sFile, FileFormat.Excel8)
                oBook.Close()
                Return sFile
            Catch ex As Exception
                Trace.WriteLine("Map presentation not written: " & ex.Message)
                Return String.Empty
            End Try
        End Function

        ''' <summary>Saves a copy of a map presentation workbook whose map picture is a bitmap of the given format.</summary>
        Public Shared Function ReplaceVectorMapImageWithBitmap(ByVal presentationFile As String, ByVal format As ImageFormat, ByVal newPresentationFile As String) As Boolean
            If Not File.Exists(presentationFile) Then Return False
            Dim sImage As String = Path.Combine(Path.GetDirectoryName(Path.GetFullPath(newPresentationFile)), Path.GetFileNameWithoutExtension(newPresentationFile) & "_Map.img")
            Try
                Dim oBook As IWorkbook = Factory.GetWorkbook(presentationFile)
                Dim oSheet As IWorksheet = oBook.Worksheets("Map")
                Dim bReplaced As Boolean = False
                If oSheet IsNot Nothing Then
                    For i As Integer = oSheet.Shapes.Count - 1 To 0 Step -1
                        Dim oShape As SpreadsheetGear.Shapes.IShape = oSheet.Shapes(i)
                        If oShape.Chart IsNot Nothing Then Continue For
                        ' The picture drawn at its own size (points to pixels) and written in the format asked.
                        Using oImage As Image = oShape.GetImage(CInt(oShape.Width / 0.75), CInt(oShape.Height / 0.75)), oStream As FileStream = File.Create(sImage)
                            oImage.Save(oStream, format)
                        End Using
                        Dim dLeft As Double = oShape.Left, dTop As Double = oShape.Top, dWidth As Double = oShape.Width, dHeight As Double = oShape.Height
                        oShape.Delete()
                        oSheet.Shapes.AddPicture(sImage, dLeft, dTop, dWidth, dHeight)
                        bReplaced = True
                    Next
                End If
                If bReplaced Then oBook.SaveAs(newPresentationFile, FileFormat.Excel8)
                oBook.Close()
                Return bReplaced
            Catch ex As Exception
                Trace.WriteLine("Map pictures not replaced: " & ex.Message)
                Return False
            Finally
                If File.Exists(sImage) Then File.Delete(sImage)
            End Try
        End Function

        ''' <summary>Writes the map as a Google Earth file: a KML ground overlay of the map image (written
        ''' beside it as &lt;name&gt;.png) over the extent shown, or a KMZ holding the KML, the image and,
        ''' with withLegend, the legends as a screen overlay.</summary>
        Public Sub Save(ByVal fileName As String, ByVal fileType As GoogleMapFileType, ByVal withLegend As Boolean, ByVal tempFolder As String)
            Dim oNorthWest As PointF = PointToClient(0, 0), oSouthEast As PointF = PointToClient(miWidth, miHeight)
            Dim sName As String = Path.GetFileNameWithoutExtension(fileName)
            Dim sImage As String = If(fileType = GoogleMapFileType.KML, sName & ".png", "map.png")
            Dim sTitle As String = SecurityElement.Escape(If(msTitle = "", sName, msTitle))
            Dim oKml As New StringBuilder()
            oKml.AppendLine("<?xml version=""1.0"" encoding=""UTF-8""?>")
            oKml.AppendLine("<kml xmlns=""http://www.opengis.net/kml/2.2""><Document><name>" & sTitle & "</name>")
            oKml.AppendLine("<GroundOverlay><name>" & sTitle & "</name><color>c8ffffff</color><Icon><href>" & sImage & "</href></Icon>")
            oKml.AppendLine(String.Format(CultureInfo.InvariantCulture, "<LatLonBox><north>{0}</north><south>{1}</south><east>{2}</east><west>{3}</west></LatLonBox></GroundOverlay>", _
                                          Math.Min(90.0F, oNorthWest.Y), Math.Max(-90.0F, oSouthEast.Y), oSouthEast.X, oNorthWest.X))
            If withLegend Then
                oKml.AppendLine("<ScreenOverlay><name>Legend</name><Icon><href>legend.png</href></Icon>")
                oKml.AppendLine("<overlayXY x=""0"" y=""1"" xunits=""fraction"" yunits=""fraction""/><screenXY x=""0"" y=""1"" xunits=""fraction"" yunits=""fraction""/></ScreenOverlay>")
            End If
            oKml.AppendLine("</Document></kml>")
            Dim bMap() As Byte, bLegend() As Byte = Nothing
            Dim bTitle As Boolean = mbDisplayMapTitle
            mbDisplayMapTitle = False
            Try
                Using oImage As Bitmap = DrawImage(miWidth, miHeight, moCurrentExtent), oStream As New MemoryStream()
                    oImage.MakeTransparent(Color.White)
                    oImage.Save(oStream, ImageFormat.Png)
                    bMap = oStream.ToArray()
                End Using
            Finally
                mbDisplayMapTitle = bTitle
            End Try
            If withLegend Then
                Using oImage As Bitmap = GetLegendImage(), oStream As New MemoryStream()
                    oImage.Save(oStream, ImageFormat.Png)
                    bLegend = oStream.ToArray()
                End Using
            End If
            If fileType = GoogleMapFileType.KML Then
                Dim sFolder As String = Path.GetDirectoryName(Path.GetFullPath(fileName))
                File.WriteAllText(fileName, oKml.ToString(), Encoding.UTF8)
                File.WriteAllBytes(Path.Combine(sFolder, sImage), bMap)
                If withLegend Then File.WriteAllBytes(Path.Combine(sFolder, "legend.png"), bLegend)
            Else
                Using oZip As New ZipOutputStream(File.Create(fileName))
                    AddZipEntry(oZip, "doc.kml", Encoding.UTF8.GetBytes(oKml.ToString()))
                    AddZipEntry(oZip, sImage, bMap)
                    If withLegend Then AddZipEntry(oZip, "legend.png", bLegend)
                End Using
            End If
        End Sub

        Private Shared Sub AddZipEntry(ByVal zip As ZipOutputStream, ByVal name As String, ByVal data() As Byte)
            zip.PutNextEntry(New ZipEntry(name))
            zip.Write(data, 0, data.Length)
            zip.CloseEntry()
        End Sub

    End Class

End Namespace
