Imports System.Drawing.Imaging
Imports System.IO

Namespace GaltaRio.Lib.DI_LibBAL.UI.Presentations.Map

    ' Start-up of a map, drawing, images, the presentation workbook and Google Earth files.
    Partial Public Class Map

        ''' <summary>Reads the layers for the data view's areas from the spatial folder, the disputed
        ''' boundaries and the custom feature layers, builds the default themes and sets the extents.</summary>
        Public Sub Initialize(ByVal tempFolder As String, ByVal spatialMapFolder As String, ByVal cflFolder As String, Optional ByVal showWizard As Boolean = False)
            Throw New NotImplementedException()
        End Sub

        ''' <summary>Draws layers, themes, custom features, selection and decorations at Width x Height for
        ''' the current extent.</summary>
        Public Sub DrawMap(ByVal fileName As String, ByVal g As Graphics)
            Throw New NotImplementedException()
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
                    oImage.Save(Path.Combine(folder, name & "." & extension), GetImageFormat(extension))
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
            oImage.Save(Path.Combine(folder, name & insetIndex & "." & extension), GetImageFormat(extension))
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

        Private Shared Function GetImageFormat(ByVal extension As String) As ImageFormat
            Select Case extension.TrimStart("."c).ToLowerInvariant()
                Case "jpg", "jpeg" : Return ImageFormat.Jpeg
                Case "gif" : Return ImageFormat.Gif
                Case "bmp" : Return ImageFormat.Bmp
                Case Else : Return ImageFormat.Png
            End Select
        End Function

        ''' <summary>Writes &lt;folder&gt;\&lt;name&gt;.&lt;ext&gt;: the map with its legends and title as chosen, and the caption.</summary>
        Public Sub GetCompositeMapImage(ByVal folder As String, ByVal name As String, ByVal extension As String, ByVal tempFolder As String, ByVal withDecorations As Boolean, ByVal caption As String, ByVal includeLegends As Boolean, ByVal includeTitle As Boolean)
            Throw New NotImplementedException()
        End Sub

        ''' <summary>The map, legends and title of a saved map presentation workbook, drawn at the given size.</summary>
        Public Shared Function GetCompositeMapImage(ByVal presentationFile As String, ByVal tempFolder As String, ByVal extension As String, ByVal includeLegends As Boolean, ByVal includeTitle As Boolean, ByVal width As Integer, ByVal height As Integer) As Image
            Throw New NotImplementedException()
        End Function

        ''' <summary>Writes the map presentation workbook (map image, legends, title) into the folder and
        ''' returns its path; "" when it could not be written.</summary>
        Public Function GeneratePresentation(ByVal folder As String) As String
            Throw New NotImplementedException()
        End Function

        ''' <summary>Saves a copy of a map presentation workbook whose map picture is a bitmap of the given format.</summary>
        Public Shared Function ReplaceVectorMapImageWithBitmap(ByVal presentationFile As String, ByVal format As ImageFormat, ByVal newPresentationFile As String) As Boolean
            Throw New NotImplementedException()
        End Function

        ''' <summary>Writes the map as a Google Earth file (KML, or KMZ with its images), with or without the legends.</summary>
        Public Sub Save(ByVal fileName As String, ByVal fileType As GoogleMapFileType, ByVal withLegend As Boolean, ByVal tempFolder As String)
            Throw New NotImplementedException()
        End Sub

    End Class

End Namespace
