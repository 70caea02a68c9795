Imports System.IO
Imports System.IO.Compression
Imports System.Text

Namespace GaltaRio.Lib.DI_LibBAL.Export

    ''' <summary>
    ''' Writes a table as a PDF document (PDF 1.4): landscape A4 pages with the standard
    ''' Helvetica fonts, the column captions repeated on each page, a logo and a title on the
    ''' first one and the page number at the foot.
    ''' </summary>
    Friend Class PdfTableWriter

        ''' <summary>
        ''' A4 landscape in PDF points (1/72 inch). PDF's y axis grows upward from the bottom edge,
        ''' so each page is filled by lowering y from PAGE_HEIGHT - MARGIN.
        ''' </summary>
        Private Const PAGE_WIDTH As Single = 842
        Private Const PAGE_HEIGHT As Single = 595
        Private Const MARGIN As Single = 36
        Private Const CELL_PADDING As Single = 3

        Private ReadOnly mnTitleSize As Single
        Private ReadOnly mnBodySize As Single
        Private ReadOnly moGlobalColor As Color
        Private ReadOnly moMeasureFont As Font
        ''' <summary>
        ''' Windows-1252 bytes match the WinAnsiEncoding that Save declares for both fonts, so each
        ''' text byte is the one the font draws.
        ''' </summary>
        Private ReadOnly moText As Encoding = Encoding.GetEncoding(1252)

        Public Sub New(ByVal titleFont As Font, ByVal bodyFont As Font, ByVal globalColor As Color)
            mnTitleSize = titleFont.SizeInPoints
            mnBodySize = bodyFont.SizeInPoints
            moGlobalColor = globalColor
            ' Text is measured once at 100 pt and scaled linearly in TextWidth, so this one font
            ' serves every size.
            moMeasureFont = New Font(FontFamily.GenericSansSerif, 100, FontStyle.Regular, GraphicsUnit.Point)
        End Sub

        ''' <param name="isGlobal">per row: drawn in the global colour</param>
        Public Sub Write(ByVal path As String, ByVal logo As Bitmap, ByVal title As String, ByVal captions As String(), ByVal rows As List(Of String()), ByVal isGlobal As List(Of Boolean))
            ' Precondition: every row has at least as many cells as there are captions, and
            ' isGlobal has one entry per row.
            Dim nWidths() As Single = ColumnWidths(captions, rows)
            Dim nLineHeight As Single = mnBodySize * 1.5F
            Dim oPages As New List(Of String)
            Dim oPage As StringBuilder = Nothing
            Dim nY As Single = 0
            Dim iRow As Integer = 0
            Do
                ' A page is opened on the first pass, and again when the next body row would come
                ' within 20 pt of the bottom margin. That keeps the band for the page number free.
                If oPage Is Nothing OrElse nY - nLineHeight < MARGIN + 20 Then
                    If oPage IsNot Nothing Then oPages.Add(oPage.ToString())
                    oPage = New StringBuilder()
                    nY = PAGE_HEIGHT - MARGIN
                    ' Only the first page, while none is finished, gets the logo and title. Every
                    ' page repeats the captions in bold on a gainsboro background.
                    If oPages.Count = 0 Then nY = WriteTitle(oPage, logo, title, nY)
                    nY = WriteRow(oPage, captions, nWidths, nY, mnTitleSize, "F2", Color.Black, Color.Gainsboro)
                    ' The page number sits at the left margin, one body size below the bottom
                    ' margin. oPages.Count + 1 is the number of the page being opened.
                    Text(oPage, "F1", mnBodySize, MARGIN, MARGIN - mnBodySize, CStr(oPages.Count + 1))
                End If
                ' This is tested after the page check, so with no rows at all one page with the
                ' title and captions is still written.
                If iRow >= rows.Count Then Exit Do
                nY = WriteRow(oPage, rows(iRow), nWidths, nY, mnBodySize, "F1", If(isGlobal(iRow), moGlobalColor, Color.Black), Color.Empty)
                iRow += 1
            Loop
            ' The page in progress is never added inside the loop, so it is added here.
            oPages.Add(oPage.ToString())
            Save(path, oPages, logo)
        End Sub

        ''' <summary>Each column as wide as its widest text, all of them narrowed alike to fit the page.</summary>
        Private Function ColumnWidths(ByVal captions As String(), ByVal rows As List(Of String())) As Single()
            Dim nWidths(captions.Length - 1) As Single
            For i As Integer = 0 To captions.Length - 1
                ' Captions are measured at the title size because WriteRow draws them at that
                ' size.
                nWidths(i) = TextWidth(captions(i), mnTitleSize)
                For Each sRow As String() In rows
                    nWidths(i) = Math.Max(nWidths(i), TextWidth(sRow(i), mnBodySize))
                Next
                nWidths(i) += 2 * CELL_PADDING
            Next
            Dim nTotal As Single = nWidths.Sum()
            ' Only a table that is too wide is scaled, and every column by the same factor. With
            ' 770 pt usable and a natural total of 900 pt, a 180 pt column becomes 154 pt. A
            ' narrower table keeps its widths and leaves space on the right.
            If nTotal > PAGE_WIDTH - 2 * MARGIN Then
                For i As Integer = 0 To nWidths.Length - 1
                    nWidths(i) = nWidths(i) * (PAGE_WIDTH - 2 * MARGIN) / nTotal
                Next
            End If
            Return nWidths
        End Function

        Private Function TextWidth(ByVal text As String, ByVal size As Single) As Single
            Using oGraphics As Graphics = Graphics.FromImage(New Bitmap(1, 1))
                oGraphics.PageUnit = GraphicsUnit.Point
                ' GenericTypographic measures without GDI+ padding, and PageUnit Point gives the
                ' result in points. A width of 250 at 100 pt becomes 25 pt at size 10.
                Return oGraphics.MeasureString(text, moMeasureFont, PointF.Empty, StringFormat.GenericTypographic).Width * size / 100
            End Using
        End Function

        Private Function WriteTitle(ByVal page As StringBuilder, ByVal logo As Bitmap, ByVal title As String, ByVal y As Single) As Single
            If logo IsNot Nothing Then
                Dim nHeight As Single = 30
                ' The logo is drawn 30 pt high and keeps its aspect ratio: a 200×100 pixel bitmap
                ' becomes 60×30 pt.
                Dim nWidth As Single = nHeight * logo.Width / logo.Height
                ' The cm matrix stretches the image's unit square to nWidth×nHeight, with the
                ' lower-left corner at the margin and the top edge at y. q/Q keep the transform to
                ' this one image.
                page.AppendFormat(Globalization.CultureInfo.InvariantCulture, "q {0:0.##} 0 0 {1:0.##} {2:0.##} {3:0.##} cm /Im1 Do Q" & vbLf, nWidth, nHeight, MARGIN, y - nHeight)
                y -= nHeight + 6
            End If
            If Not String.IsNullOrEmpty(title) Then
                ' The baseline drops one title size, and another follows it as a gap before the
                ' captions.
                y -= mnTitleSize
                Text(page, "F2", mnTitleSize, MARGIN, y, title)
                y -= mnTitleSize
            End If
            Return y
        End Function

        ''' <summary>One row of cells with borders; a text longer than its cell is cut at the border.</summary>
        Private Function WriteRow(ByVal page As StringBuilder, ByVal cells As String(), ByVal widths As Single(), ByVal y As Single, ByVal size As Single, ByVal font As String, ByVal fore As Color, ByVal back As Color) As Single
            ' Rows are 1.5 times the font size tall, the same as nLineHeight in Write, so its
            ' page-break test matches body rows.
            Dim nHeight As Single = size * 1.5F
            Dim nX As Single = MARGIN
            For i As Integer = 0 To cells.Length - 1
                Dim sRect As String = Number(nX) & " " & Number(y - nHeight) & " " & Number(widths(i)) & " " & Number(nHeight) & " re"
                ' The fill comes before the border so the border stays visible. Color.Empty means
                ' no fill.
                If Not back.IsEmpty Then page.Append(RgbColor(back, "rg")).Append(sRect).Append(" f" & vbLf)
                page.Append("0.5 w 0.6 0.6 0.6 RG ").Append(sRect).Append(" S" & vbLf)
                ' The cell rectangle becomes the clipping path (W n), so text wider than the cell
                ' is cut at its edge. The text colour is set inside the same q…Q, so neither the
                ' clip nor the colour carries into the next cell.
                page.Append("q ").Append(sRect).Append(" W n ").Append(RgbColor(fore, "rg"))
                Text(page, font, size, nX + CELL_PADDING, y - nHeight + size * 0.4F, cells(i))
                page.Append("Q" & vbLf)
                nX += widths(i)
            Next
            Return y - nHeight
        End Function

        Private Sub Text(ByVal page As StringBuilder, ByVal font As String, ByVal size As Single, ByVal x As Single, ByVal y As Single, ByVal text As String)
            Dim sEscaped As New StringBuilder()
            ' In a PDF literal string, parentheses delimit and backslash escapes, so bytes 40, 41
            ' and 92 get a backslash. Bytes outside printable ASCII become three-digit octal
            ' escapes, é (233) as \351, so the content stays ASCII.
            For Each bChar As Byte In moText.GetBytes(text)
                Select Case bChar
                    Case 40, 41, 92 : sEscaped.Append("\"c).Append(ChrW(bChar))
                    Case Is < 32, Is > 126 : sEscaped.Append("\"c).Append(Convert.ToString(bChar, 8).PadLeft(3, "0"c))
                    Case Else : sEscaped.Append(ChrW(bChar))
                End Select
            Next
            page.Append("BT /").Append(font).Append(" ").Append(Number(size)).Append(" Tf ").Append(Number(x)).Append(" ").Append(Number(y)).Append(" Td (").Append(sEscaped.ToString()).Append(") Tj ET" & vbLf)
        End Sub

        Private Shared Function RgbColor(ByVal color As Color, ByVal op As String) As String
            ' Components from 0 to 255 become 0 to 1, as the colour operators expect. op is "rg"
            ' for fill; "RG" would set the stroke colour.
            Return Number(color.R / 255.0F) & " " & Number(color.G / 255.0F) & " " & Number(color.B / 255.0F) & " " & op & " "
        End Function

        Private Shared Function Number(ByVal value As Single) As String
            ' The invariant culture keeps a dot as the decimal separator, as PDF requires, on any
            ' locale. At most three decimals are written.
            Return value.ToString("0.###", Globalization.CultureInfo.InvariantCulture)
        End Function

        ''' <summary>The document: catalog, pages, the two fonts, the logo image, each page and its content.</summary>
        Private Sub Save(ByVal path As String, ByVal pages As List(Of String), ByVal logo As Bitmap)
            Dim oObjects As New List(Of Byte())
            ' Object numbers follow the order of the adds below: 1 catalog, 2 page tree, 3 and 4
            ' fonts, 5 the image if there is a logo, then a page object and its content stream for
            ' each page. With no logo and two pages, the pages are 5 and 7 and their contents 6
            ' and 8.
            Dim iFirstPage As Integer = If(logo Is Nothing, 5, 6)
            Dim sKids As String = String.Join(" ", Enumerable.Range(0, pages.Count).Select(Function(i) (iFirstPage + 2 * i).ToString() & " 0 R").ToArray())
            oObjects.Add(Ascii("<< /Type /Catalog /Pages 2 0 R >>"))
            oObjects.Add(Ascii("<< /Type /Pages /Kids [" & sKids & "] /Count " & pages.Count.ToString() & " >>"))
            oObjects.Add(Ascii("<< /Type /Font /Subtype /Type1 /BaseFont /Helvetica /Encoding /WinAnsiEncoding >>"))
            oObjects.Add(Ascii("<< /Type /Font /Subtype /Type1 /BaseFont /Helvetica-Bold /Encoding /WinAnsiEncoding >>"))
            Dim sResources As String = "/Resources << /Font << /F1 3 0 R /F2 4 0 R >>"
            If logo IsNot Nothing Then
                ' The image data is raw 8-bit RGB, top row first, zlib-compressed.
                oObjects.Add(StreamObject("/Type /XObject /Subtype /Image /Width " & logo.Width.ToString() & " /Height " & logo.Height.ToString() & " /ColorSpace /DeviceRGB /BitsPerComponent 8 /Filter /FlateDecode", Deflate(RgbBytes(logo))))
                sResources &= " /XObject << /Im1 5 0 R >>"
            End If
            For i As Integer = 0 To pages.Count - 1
                ' Every page carries the same resources, so F1, F2 and /Im1 resolve on each.
                oObjects.Add(Ascii("<< /Type /Page /Parent 2 0 R /MediaBox [0 0 " & Number(PAGE_WIDTH) & " " & Number(PAGE_HEIGHT) & "] " & sResources & " >> /Contents " & (iFirstPage + 2 * i + 1).ToString() & " 0 R >>"))
                oObjects.Add(StreamObject("/Filter /FlateDecode", Deflate(moText.GetBytes(pages(i)))))
            Next

            Using oFile As New FileStream(path, FileMode.Create, FileAccess.Write)
                Dim oOffsets As New List(Of Long)
                WriteBytes(oFile, Ascii("%PDF-1.4" & vbLf))
                For i As Integer = 0 To oObjects.Count - 1
                    ' Each offset is taken before the "N 0 obj" header, because the
                    ' cross-reference table needs the byte position of that header.
                    oOffsets.Add(oFile.Position)
                    WriteBytes(oFile, Ascii((i + 1).ToString() & " 0 obj" & vbLf))
                    WriteBytes(oFile, oObjects(i))
                    WriteBytes(oFile, Ascii(vbLf & "endobj" & vbLf))
                Next
                Dim lXref As Long = oFile.Position
                ' Entry 0 is the head of the free list. Each entry is exactly 20 bytes, and the
                ' entries follow in the order the objects were written.
                Dim sXref As New StringBuilder("xref" & vbLf & "0 " & (oObjects.Count + 1).ToString() & vbLf & "0000000000 65535 f " & vbLf)
                For Each lOffset As Long In oOffsets
                    sXref.Append(lOffset.ToString("0000000000")).Append(" 00000 n " & vbLf)
                Next
                ' startxref gives the byte offset of the xref keyword, taken before the table was
                ' written.
                sXref.Append("trailer" & vbLf & "<< /Size " & (oObjects.Count + 1).ToString() & " /Root 1 0 R >>" & vbLf & "startxref" & vbLf & lXref.ToString() & vbLf & "%%EOF" & vbLf)
                WriteBytes(oFile, Ascii(sXref.ToString()))
            End Using
        End Sub

        Private Shared Function StreamObject(ByVal dictionary As String, ByVal data As Byte()) As Byte()
            ' /Length counts only the data bytes between the LF after "stream" and the one before
            ' "endstream".
            Dim oBytes As New List(Of Byte)(Ascii("<< " & dictionary & " /Length " & data.Length.ToString() & " >>" & vbLf & "stream" & vbLf))
            oBytes.AddRange(data)
            oBytes.AddRange(Ascii(vbLf & "endstream"))
            Return oBytes.ToArray()
        End Function

        ''' <summary>zlib data (the FlateDecode format): header, deflated bytes, Adler-32 checksum.</summary>
        Private Shared Function Deflate(ByVal data As Byte()) As Byte()
            Using oOutput As New MemoryStream()
                ' DeflateStream writes raw deflate data, so the two-byte zlib header is written
                ' here and the checksum is appended below.
                oOutput.WriteByte(&H78)
                oOutput.WriteByte(&H9C)
                ' leaveOpen True keeps oOutput usable after this block. Disposing the
                ' DeflateStream flushes its last block before the checksum is written.
                Using oDeflate As New DeflateStream(oOutput, CompressionMode.Compress, True)
                    oDeflate.Write(data, 0, data.Length)
                End Using
                Dim lA As Long = 1, lB As Long = 0
                ' Adler-32 over the uncompressed bytes: A starts at 1, B sums each A, both modulo
                ' 65521. B<<16 Or A is then written high byte first.
                For Each bValue As Byte In data
                    lA = (lA + bValue) Mod 65521
                    lB = (lB + lA) Mod 65521
                Next
                Dim lAdler As Long = (lB << 16) Or lA
                For iShift As Integer = 24 To 0 Step -8
                    oOutput.WriteByte(CByte((lAdler >> iShift) And &HFF))
                Next
                Return oOutput.ToArray()
            End Using
        End Function

        Private Shared Function RgbBytes(ByVal image As Bitmap) As Byte()
            Dim oBytes As New List(Of Byte)(image.Width * image.Height * 3)
            For y As Integer = 0 To image.Height - 1
                For x As Integer = 0 To image.Width - 1
                    ' Each channel is blended over white by alpha, with integer division. R=0 at
                    ' A=128 gives 255 - 255*128\255 = 127. A=255 keeps the colour and A=0 gives
                    ' 255.
                    Dim oPixel As Color = image.GetPixel(x, y)
                    ' Transparent pixels come out white, as on a page.
                    oBytes.Add(CByte(255 - (255 - oPixel.R) * oPixel.A \ 255))
                    oBytes.Add(CByte(255 - (255 - oPixel.G) * oPixel.A \ 255))
                    oBytes.Add(CByte(255 - (255 - oPixel.B) * oPixel.A \ 255))
                Next
            Next
            Return oBytes.ToArray()
        End Function

        Private Shared Function Ascii(ByVal text As String) As Byte()
            Return Encoding.ASCII.GetBytes(text)
        End Function

        Private Shared Sub WriteBytes(ByVal file As Stream, ByVal data As Byte())
            file.Write(data, 0, data.Length)
        End Sub

    End Class

End Namespace
