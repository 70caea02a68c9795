Imports System.IO
Imports System.Text

Namespace GaltaRio.Lib.DI_LibBAL.UI.Presentations.Map

    ''' <summary>
    ''' Reads and writes ESRI shapefiles (.shp geometry, .shx index, .dbf attributes). A record's area
    ''' comes from the .dbf field AREA_ID (else the first field) and its name from AREA_NAME (else the
    ''' second field). Point, polyline and polygon files are read, with or without Z and M values.
    ''' </summary>
    Public Class ShapeFileReader

        Private Const FILE_CODE As Integer = 9994
        Private Const VERSION As Integer = 1000
        Private Const AREA_ID_FIELD As String = "AREA_ID"
        Private Const AREA_NAME_FIELD As String = "AREA_NAME"

#Region " Reading "

        ''' <summary>The shape type and bounding box in the header of &lt;folder&gt;\&lt;name&gt;.shp.</summary>
        Public Shared Function GetShapeInfoEx(ByVal folder As String, ByVal name As String) As ShapeInfo
            ' Only the 100-byte header is read, because ReadHeader validates the file code and
            ' then leaves the stream at byte 100. No records or .dbf rows are touched.
            Using oReader As New BinaryReader(File.OpenRead(Path.Combine(folder, name & ".shp")))
                Return ReadHeader(oReader)
            End Using
        End Function

        ''' <summary>A layer, with ID and name the file name, holding the shapes of &lt;folder&gt;\&lt;name&gt;.shp
        ''' keyed by area ID; records of one area are joined into one shape.</summary>
        Friend Shared Function ReadShapefile(ByVal folder As String, ByVal name As String) As Layer
            Dim oLayer As New Layer
            ' The .dbf rows are matched to .shp records by position only. Row iRecord goes with
            ' the iRecord-th geometry record, whatever record number the .shp record header
            ' carries.
            Dim oAttributes As List(Of String()) = ReadDbf(Path.Combine(folder, name & ".dbf"))
            oLayer.ID = name
            oLayer.LayerName = name
            oLayer.LayerPath = folder
            Using oReader As New BinaryReader(File.OpenRead(Path.Combine(folder, name & ".shp")))
                Dim oInfo As ShapeInfo = ReadHeader(oReader)
                Dim lFileLength As Long = oReader.BaseStream.Length
                Dim iRecord As Integer = 0
                oLayer.LayerType = oInfo.ShapeType
                oLayer.Extent = oInfo.Extent
                ' Each record needs at least its 8-byte header: a record number and a content
                ' length, both big-endian. Trailing bytes shorter than that end the loop.
                Do While oReader.BaseStream.Position + 8 <= lFileLength
                    ' The record number is read and discarded, since the running iRecord counter
                    ' is what pairs records with .dbf rows.
                    oReader.ReadInt32()
                    ' Position is evaluated before ReadBigEndian advances the stream, so the +4
                    ' skips the length field itself. The length counts 16-bit words. For example,
                    ' 28 words gives lEnd = start + 4 + 56. Reading the length first would shift
                    ' lEnd by 4 bytes.
                    Dim lEnd As Long = oReader.BaseStream.Position + 4 + 2L * ReadBigEndian(oReader)
                    Dim oParts As List(Of PointF()) = ReadGeometry(oReader)
                    ' Seeking to lEnd skips whatever ReadGeometry left unread, such as the Z and M
                    ' sections or the body of a type it does not handle. This keeps the next
                    ' record header aligned.
                    oReader.BaseStream.Position = lEnd
                    ' Null or empty geometries, and records beyond the last .dbf row, are dropped.
                    ' iRecord still advances, so later records stay paired with their own rows.
                    If oParts.Count > 0 AndAlso iRecord < oAttributes.Count Then
                        Dim sAreaId As String = oAttributes(iRecord)(0)
                        Dim oShape As Shape = Nothing
                        ' Records that share an area ID are merged into one Shape. Their parts are
                        ' appended, and the name comes from the first such record.
                        If Not oLayer.Records.TryGetValue(sAreaId, oShape) Then
                            oShape = New Shape
                            oShape.AreaId = sAreaId
                            oShape.AreaName = oAttributes(iRecord)(1)
                            oLayer.Records.Add(sAreaId, oShape)
                        End If
                        oShape.Parts.AddRange(oParts)
                    End If
                    iRecord += 1
                Loop
            End Using
            ' Every shape here got at least one part, which SetShapeBounds needs because it starts
            ' from Parts(0).
            For Each oShape As Shape In oLayer.Records.Values
                SetShapeBounds(oShape)
            Next
            Return oLayer
        End Function

        Private Shared Function ReadHeader(ByVal reader As BinaryReader) As ShapeInfo
            ' The file code is the only big-endian header field read. The shape type at byte 32
            ' and the bounding box after it are little-endian.
            If ReadBigEndian(reader) <> FILE_CODE Then Throw New InvalidDataException("Not a shapefile.")
            reader.BaseStream.Position = 32
            Dim oInfo As New ShapeInfo
            oInfo.ShapeType = ToShapeType(reader.ReadInt32())
            Dim dXMin As Double = reader.ReadDouble(), dYMin As Double = reader.ReadDouble()
            Dim dXMax As Double = reader.ReadDouble(), dYMax As Double = reader.ReadDouble()
            ' Width and height come from max minus min, and Y stays the smallest latitude. For
            ' example, X 10..30 and Y -5..15 give (10, -5, 20, 20).
            oInfo.Extent = New RectangleF(CSng(dXMin), CSng(dYMin), CSng(dXMax - dXMin), CSng(dYMax - dYMin))
            ' Seeking to 100 skips the Z and M ranges, leaving the stream at the first record.
            reader.BaseStream.Position = 100
            Return oInfo
        End Function

        ''' <summary>The parts of one record: rings or lines, or one single-point part per point.</summary>
        Private Shared Function ReadGeometry(ByVal reader As BinaryReader) As List(Of PointF())
            Dim oParts As New List(Of PointF())
            ' Taking the code Mod 10 folds the Z (1x) and M (2x) variants onto their base types.
            ' For example, 15 and 25 both read as polygons.
            Select Case reader.ReadInt32() Mod 10
                Case 1
                    oParts.Add(New PointF() {ReadPoint(reader)})
                Case 8
                    ' The 32 bytes skipped are the record's own bounding box of four doubles,
                    ' which is not needed because SetShapeBounds recomputes it.
                    reader.BaseStream.Position += 32
                    Dim iCount As Integer = reader.ReadInt32()
                    For i As Integer = 1 To iCount
                        oParts.Add(New PointF() {ReadPoint(reader)})
                    Next
                Case 3, 5
                    reader.BaseStream.Position += 32
                    Dim iPartCount As Integer = reader.ReadInt32()
                    Dim iPointCount As Integer = reader.ReadInt32()
                    ' The array has iPartCount + 1 slots because VB takes the upper bound. The
                    ' extra slot holds the total point count, so every part's length is the next
                    ' start minus its own. For example, starts {0, 5} with 9 points give parts of
                    ' 5 and 4.
                    Dim iStarts(iPartCount) As Integer
                    For i As Integer = 0 To iPartCount - 1
                        iStarts(i) = reader.ReadInt32()
                    Next
                    iStarts(iPartCount) = iPointCount
                    For i As Integer = 0 To iPartCount - 1
                        Dim oPoints(iStarts(i + 1) - iStarts(i) - 1) As PointF
                        For j As Integer = 0 To oPoints.Length - 1
                            oPoints(j) = ReadPoint(reader)
                        Next
                        If oPoints.Length > 0 Then oParts.Add(oPoints)
                    Next
            End Select
            Return oParts
        End Function

        Private Shared Function ReadPoint(ByVal reader As BinaryReader) As PointF
            ' X is stored in the file before Y. Both doubles are narrowed to Single.
            Dim dX As Double = reader.ReadDouble()
            Return New PointF(CSng(dX), CSng(reader.ReadDouble()))
        End Function

        ''' <summary>Shapefile type code (with Z or M variants) to the base point, polyline or polygon type.</summary>
        Private Shared Function ToShapeType(ByVal code As Integer) As ShapeType
            Select Case code Mod 10
                Case 1, 8 : Return ShapeType.Point
                Case 3 : Return ShapeType.Polyline
                Case 5 : Return ShapeType.Polygon
                Case Else : Return ShapeType.Unknown
            End Select
        End Function

        ''' <summary>Per record: { area ID, area name }.</summary>
        Private Shared Function ReadDbf(ByVal fileName As String) As List(Of String())
            Dim oRows As New List(Of String())
            Dim bData() As Byte = File.ReadAllBytes(fileName)
            ' These are dBase header fields, little-endian: the record count at byte 4, the header
            ' length at 8 and the record length at 10.
            Dim iRecordCount As Integer = BitConverter.ToInt32(bData, 4)
            Dim iHeaderLength As Integer = BitConverter.ToInt16(bData, 8)
            Dim iRecordLength As Integer = BitConverter.ToInt16(bData, 10)
            Dim oNames As New List(Of String), oOffsets As New List(Of Integer), oLengths As New List(Of Integer)
            ' Field offsets start at 1 because each record begins with a one-byte deletion flag.
            Dim iOffset As Integer = 1
            ' Field descriptors are 32 bytes each and start at byte 32. The list ends at the 0x0D
            ' terminator or the header's end. Each descriptor has an 11-byte name and its width at
            ' byte 16.
            For iField As Integer = 32 To iHeaderLength - 32 Step 32
                If bData(iField) = &HD Then Exit For
                oNames.Add(Encoding.ASCII.GetString(bData, iField, 11).TrimEnd(ChrW(0), " "c).ToUpperInvariant())
                oOffsets.Add(iOffset)
                oLengths.Add(bData(iField + 16))
                iOffset += bData(iField + 16)
            Next
            ' A missing AREA_ID falls back to field 0. A missing AREA_NAME falls back to field 1,
            ' or to the ID field when there is only one. For example, fields {CODE} give ID and
            ' name both from CODE.
            Dim iId As Integer = Math.Max(oNames.IndexOf(AREA_ID_FIELD), 0)
            Dim iName As Integer = oNames.IndexOf(AREA_NAME_FIELD)
            If iName = -1 Then iName = If(oNames.Count > 1, 1, iId)
            For iRecord As Integer = 0 To iRecordCount - 1
                Dim iStart As Integer = iHeaderLength + iRecord * iRecordLength
                ' A file with no fields yields no rows. A truncated file yields only its complete
                ' records.
                If oNames.Count = 0 OrElse iStart + iRecordLength > bData.Length Then Exit For
                ' Values are space-padded to the field width, so Trim strips the padding. Bytes
                ' are decoded as UTF-8.
                oRows.Add(New String() {Encoding.UTF8.GetString(bData, iStart + oOffsets(iId), oLengths(iId)).Trim(), _
                                        Encoding.UTF8.GetString(bData, iStart + oOffsets(iName), oLengths(iName)).Trim()})
            Next
            Return oRows
        End Function

        ''' <summary>Sets the extent of a shape and its centroid: the centroid of its largest ring, or the
        ''' middle point of its longest part when it has no area.</summary>
        Friend Shared Sub SetShapeBounds(ByVal shape As Shape)
            Dim fXMin As Single = Single.MaxValue, fYMin As Single = Single.MaxValue
            Dim fXMax As Single = Single.MinValue, fYMax As Single = Single.MinValue
            ' The first part is the fallback. Parts(0) requires at least one part, which both
            ' callers ensure.
            Dim dBestArea As Double = 0, oBestPart() As PointF = shape.Parts(0)
            For Each oPart As PointF() In shape.Parts
                Dim dArea As Double = 0
                For i As Integer = 0 To oPart.Length - 1
                    fXMin = Math.Min(fXMin, oPart(i).X) : fXMax = Math.Max(fXMax, oPart(i).X)
                    fYMin = Math.Min(fYMin, oPart(i).Y) : fYMax = Math.Max(fYMax, oPart(i).Y)
                    ' This is the shoelace sum, and j wraps to 0 to close the ring. For the unit
                    ' square (0,0),(1,0),(1,1),(0,1), dArea is 2, which is twice the area. Its
                    ' sign depends on winding, so areas are compared by absolute value.
                    Dim j As Integer = (i + 1) Mod oPart.Length
                    dArea += CDbl(oPart(i).X) * oPart(j).Y - CDbl(oPart(j).X) * oPart(i).Y
                Next
                ' Any larger area wins. While every part so far has zero area, as with lines and
                ' points, the part with more points wins instead.
                If Math.Abs(dArea) > dBestArea OrElse (dBestArea = 0 AndAlso oPart.Length > oBestPart.Length) Then
                    dBestArea = Math.Abs(dArea)
                    oBestPart = oPart
                End If
            Next
            shape.Extent = New RectangleF(fXMin, fYMin, fXMax - fXMin, fYMax - fYMin)
            shape.Centroid = GetCentroid(oBestPart, dBestArea)
        End Sub

        Private Shared Function GetCentroid(ByVal points() As PointF, ByVal absArea As Double) As PointF
            ' A zero-area best part has no polygon centroid, so its middle vertex is used. For
            ' example, with 5 points that is index 2.
            If absArea = 0 Then Return points(points.Length \ 2)
            Dim dArea As Double = 0, dX As Double = 0, dY As Double = 0
            For i As Integer = 0 To points.Length - 1
                Dim j As Integer = (i + 1) Mod points.Length
                Dim dCross As Double = CDbl(points(i).X) * points(j).Y - CDbl(points(j).X) * points(i).Y
                dArea += dCross
                dX += (CDbl(points(i).X) + points(j).X) * dCross
                dY += (CDbl(points(i).Y) + points(j).Y) * dCross
            Next
            ' dArea is twice the signed area, so 3 * dArea is 6A. The sign cancels, which makes
            ' winding irrelevant. For the unit square, dX = 3 and dArea = 2, giving 0.5, and
            ' likewise for Y.
            Return New PointF(CSng(dX / (3 * dArea)), CSng(dY / (3 * dArea)))
        End Function

        Private Shared Function ReadBigEndian(ByVal reader As BinaryReader) As Integer
            Dim bValue() As Byte = reader.ReadBytes(4)
            ' Reversing the four bytes lets BitConverter, which uses machine byte order, return
            ' the big-endian value on a little-endian machine.
            Array.Reverse(bValue)
            Return BitConverter.ToInt32(bValue, 0)
        End Function

#End Region

#Region " Writing "

        ''' <summary>Writes the shapes of a layer as &lt;folder&gt;\&lt;fileName&gt;.shp, .shx and .dbf (fields
        ''' AREA_ID and AREA_NAME), one record per shape, as points, polylines or polygons after the layer type.</summary>
        Public Shared Sub CreateShapefile(ByVal layer As Layer, ByVal folder As String, ByVal fileName As String)
            Dim iType As Integer
            Select Case layer.LayerType
                ' The layer type picks one shapefile code for the whole file: 1 point, 3 polyline,
                ' 5 polygon. Every other type is written as a polygon.
                Case ShapeType.Unknown, ShapeType.Point, ShapeType.PointCustom : iType = 1
                Case ShapeType.PolyLineFeature, ShapeType.Polyline, ShapeType.PolyLineCustom : iType = 3
                Case Else : iType = 5
            End Select
            Dim oShapes As New List(Of Shape)
            Dim oContents As New List(Of Byte())
            Dim oExtent As RectangleF
            For Each oShape As Shape In layer.Records.Values
                ' Shapes without parts are skipped. oShapes and oContents stay parallel, so .shp,
                ' .shx and .dbf records line up.
                If oShape.Parts.Count = 0 Then Continue For
                SetShapeBounds(oShape)
                ' The file extent is the union of the shape extents. With no shapes it stays the
                ' default empty rectangle.
                oExtent = If(oShapes.Count = 0, oShape.Extent, RectangleF.Union(oExtent, oShape.Extent))
                oShapes.Add(oShape)
                oContents.Add(GetRecordContent(oShape, iType))
            Next
            If Not Directory.Exists(folder) Then Directory.CreateDirectory(folder)
            ' The file length counts the 100-byte header plus an 8-byte header and the content for
            ' each record. WriteHeader halves it into 16-bit words. Every content length is even.
            Dim iShpLength As Integer = 100
            For Each bContent As Byte() In oContents
                iShpLength += 8 + bContent.Length
            Next
            Using oShp As New BinaryWriter(File.Create(Path.Combine(folder, fileName & ".shp"))), _
                  oShx As New BinaryWriter(File.Create(Path.Combine(folder, fileName & ".shx")))
                WriteHeader(oShp, iShpLength, iType, oExtent)
                ' The .shx holds the header plus one 8-byte entry per record.
                WriteHeader(oShx, 100 + 8 * oContents.Count, iType, oExtent)
                ' The .shx offsets count 16-bit words from the start of the .shp. For example, the
                ' first record is at byte 100, which is 50 words. A 20-byte first content puts the
                ' next record at byte 128, which is 64 words.
                Dim iOffset As Integer = 100
                For i As Integer = 0 To oContents.Count - 1
                    ' Record numbers start at 1.
                    WriteBigEndian(oShp, i + 1)
                    WriteBigEndian(oShp, oContents(i).Length \ 2)
                    oShp.Write(oContents(i))
                    WriteBigEndian(oShx, iOffset \ 2)
                    WriteBigEndian(oShx, oContents(i).Length \ 2)
                    iOffset += 8 + oContents(i).Length
                Next
            End Using
            WriteDbf(Path.Combine(folder, fileName & ".dbf"), oShapes)
        End Sub

        Private Shared Function GetRecordContent(ByVal shape As Shape, ByVal shapeType As Integer) As Byte()
            Using oStream As New MemoryStream(), oWriter As New BinaryWriter(oStream)
                oWriter.Write(shapeType)
                If shapeType = 1 Then
                    ' A point record stores only the first point of the first part.
                    oWriter.Write(CDbl(shape.Parts(0)(0).X))
                    oWriter.Write(CDbl(shape.Parts(0)(0).Y))
                Else
                    Dim iPointCount As Integer = 0
                    Dim oBox As RectangleF = shape.Extent
                    For Each oPart As PointF() In shape.Parts
                        iPointCount += oPart.Length
                    Next
                    ' Extent keeps Y as the minimum, so Top is Ymin and Bottom is Ymax. This gives
                    ' the Xmin, Ymin, Xmax, Ymax order that ReadHeader and ReadGeometry expect.
                    oWriter.Write(CDbl(oBox.Left)) : oWriter.Write(CDbl(oBox.Top))
                    oWriter.Write(CDbl(oBox.Right)) : oWriter.Write(CDbl(oBox.Bottom))
                    oWriter.Write(shape.Parts.Count)
                    oWriter.Write(iPointCount)
                    Dim iStart As Integer = 0
                    For Each oPart As PointF() In shape.Parts
                        ' Part starts are running point indices. For example, parts of 5 and 4
                        ' points write 0 and 5.
                        oWriter.Write(iStart)
                        iStart += oPart.Length
                    Next
                    For Each oPart As PointF() In shape.Parts
                        For Each oPoint As PointF In oPart
                            oWriter.Write(CDbl(oPoint.X))
                            oWriter.Write(CDbl(oPoint.Y))
                        Next
                    Next
                End If
                oWriter.Flush()
                Return oStream.ToArray()
            End Using
        End Function

        Private Shared Sub WriteHeader(ByVal writer As BinaryWriter, ByVal fileLength As Integer, ByVal shapeType As Integer, ByVal extent As RectangleF)
            ' The header is 100 bytes. It holds the big-endian code, five zero words and the
            ' big-endian length, then the little-endian version, type and box, and four zero
            ' doubles for the Z and M ranges.
            WriteBigEndian(writer, FILE_CODE)
            For i As Integer = 1 To 5
                WriteBigEndian(writer, 0)
            Next
            WriteBigEndian(writer, fileLength \ 2)
            writer.Write(VERSION)
            writer.Write(shapeType)
            writer.Write(CDbl(extent.Left)) : writer.Write(CDbl(extent.Top))
            writer.Write(CDbl(extent.Right)) : writer.Write(CDbl(extent.Bottom))
            For i As Integer = 1 To 4
                writer.Write(0.0R)
            Next
        End Sub

        Private Shared Sub WriteDbf(ByVal fileName As String, ByVal shapes As List(Of Shape))
            Dim oValues As New List(Of Byte()())
            Dim iWidths() As Integer = {1, 1}
            For Each oShape As Shape In shapes
                ' A Nothing AreaName is written as an empty value.
                Dim bRow()() As Byte = {Encoding.UTF8.GetBytes(oShape.AreaId), Encoding.UTF8.GetBytes(If(oShape.AreaName, ""))}
                For i As Integer = 0 To 1
                    iWidths(i) = Math.Min(254, Math.Max(iWidths(i), bRow(i).Length))
                Next
                oValues.Add(bRow)
            Next
            Dim sNames() As String = {AREA_ID_FIELD, AREA_NAME_FIELD}
            Using oDbf As New BinaryWriter(File.Create(fileName))
                ' The first header byte is written as 3. The date follows as years since 1900,
                ' month and day, then the record count.
                oDbf.Write(CByte(3))
                oDbf.Write(CByte(DateTime.Today.Year - 1900)) : oDbf.Write(CByte(DateTime.Today.Month)) : oDbf.Write(CByte(DateTime.Today.Day))
                oDbf.Write(shapes.Count)
                ' The header length is the 32-byte header plus two 32-byte descriptors plus the
                ' terminator, 97 bytes. The record length adds the one-byte flag to both widths.
                oDbf.Write(CShort(32 + 32 * 2 + 1))
                oDbf.Write(CShort(1 + iWidths(0) + iWidths(1)))
                ' These 20 zero bytes complete the 32-byte header: 1 + 3 + 4 + 2 + 2 + 20.
                oDbf.Write(New Byte(19) {})
                For i As Integer = 0 To 1
                    ' Each descriptor is an 11-byte zero-padded name, type C, 4 zero bytes, the
                    ' width at byte 16 and 15 zero bytes. This is the layout ReadDbf parses.
                    Dim bName(10) As Byte
                    Encoding.ASCII.GetBytes(sNames(i)).CopyTo(bName, 0)
                    oDbf.Write(bName)
                    oDbf.Write(CByte(AscW("C"c)))
                    oDbf.Write(New Byte(3) {})
                    oDbf.Write(CByte(iWidths(i)))
                    oDbf.Write(New Byte(14) {})
                Next
                oDbf.Write(CByte(&HD))
                For Each bRow As Byte()() In oValues
                    ' A space as the flag byte marks the record as not deleted. Values are then
                    ' left-aligned and space-padded.
                    oDbf.Write(CByte(AscW(" "c)))
                    For i As Integer = 0 To 1
                        Dim bField(iWidths(i) - 1) As Byte
                        For j As Integer = 0 To bField.Length - 1
                            bField(j) = CByte(AscW(" "c))
                        Next
                        Array.Copy(bRow(i), bField, Math.Min(bRow(i).Length, bField.Length))
                        oDbf.Write(bField)
                    Next
                Next
                ' 0x1A closes the dBase file.
                oDbf.Write(CByte(&H1A))
            End Using
        End Sub

        Private Shared Sub WriteBigEndian(ByVal writer As BinaryWriter, ByVal value As Integer)
            ' This mirrors ReadBigEndian by reversing the machine-order bytes before writing.
            Dim bValue() As Byte = BitConverter.GetBytes(value)
            Array.Reverse(bValue)
            writer.Write(bValue)
        End Sub

#End Region

    End Class

End Namespace
