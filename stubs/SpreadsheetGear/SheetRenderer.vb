' Stand-in for SpreadsheetGear (the in-memory workbook engine): draws a block of a worksheet
' (fills, gridlines, borders, text, merged areas, shapes) with System.Drawing, for the view
' and for printing. Coordinates are the sheet's own, in points.
Imports System.Drawing.Drawing2D
Imports System.Drawing.Printing
Imports SpreadsheetGear.Shapes

Namespace SpreadsheetGear

    Friend NotInheritable Class SheetRenderer

        Private Sub New()
        End Sub

        Private Shared ReadOnly moFonts As New Dictionary(Of String, Font)()

        Friend Shared Function CellFont(ByVal style As CellStyle) As Font
            Dim lsKey As String = String.Join("|", style.FontName, style.FontSize, style.Bold, style.Italic, style.Underline)
            Dim loFont As Font = Nothing
            If Not moFonts.TryGetValue(lsKey, loFont) Then
                Dim leStyle As FontStyle = If(style.Bold, FontStyle.Bold, FontStyle.Regular) Or If(style.Italic, FontStyle.Italic, FontStyle.Regular) Or If(style.Underline, FontStyle.Underline, FontStyle.Regular)
                loFont = New Font(style.FontName, CSng(Math.Max(1, style.FontSize)), leStyle, GraphicsUnit.World)
                moFonts.Add(lsKey, loFont)
            End If
            Return loFont
        End Function

        ''' <summary>
        ''' Draws rows row1 to row2 and columns column1 to column2 at their sheet positions, on a
        ''' Graphics whose unit is the point.
        ''' </summary>
        Friend Shared Sub DrawCells(ByVal g As Graphics, ByVal sheet As Worksheet, ByVal row1 As Integer, ByVal column1 As Integer, ByVal row2 As Integer, ByVal column2 As Integer, ByVal gridlines As Boolean)
            Dim ldLefts(column2 - column1 + 1) As Double
            ldLefts(0) = sheet.ColumnLeft(column1)
            For c As Integer = column1 To column2
                ldLefts(c - column1 + 1) = ldLefts(c - column1) + sheet.ColumnPoints(c)
            Next
            Dim ldTops(row2 - row1 + 1) As Double
            ldTops(0) = sheet.RowTop(row1)
            For r As Integer = row1 To row2
                ldTops(r - row1 + 1) = ldTops(r - row1) + sheet.RowHeight(r)
            Next
            Dim lfCell = Function(r As Integer, c As Integer) As RectangleF
                             Return RectangleF.FromLTRB(CSng(ldLefts(c - column1)), CSng(ldTops(r - row1)), CSng(ldLefts(c - column1 + 1)), CSng(ldTops(r - row1 + 1)))
                         End Function
            Dim lfArea = Function(area As Rectangle) As RectangleF
                             Return RectangleF.FromLTRB(CSng(sheet.ColumnLeft(area.Left)), CSng(sheet.RowTop(area.Top)), CSng(sheet.ColumnLeft(area.Right)), CSng(sheet.RowTop(area.Bottom)))
                         End Function
            Dim loRegion As Rectangle = Rectangle.FromLTRB(column1, row1, column2 + 1, row2 + 1)
            Dim loMerges As List(Of Rectangle) = sheet.Merges.FindAll(Function(m) m.IntersectsWith(loRegion))

            If gridlines Then
                Using loPen As New Pen(Color.FromArgb(208, 215, 229), 0.5F)
                    For c As Integer = 0 To ldLefts.Length - 1
                        g.DrawLine(loPen, CSng(ldLefts(c)), CSng(ldTops(0)), CSng(ldLefts(c)), CSng(ldTops(ldTops.Length - 1)))
                    Next
                    For r As Integer = 0 To ldTops.Length - 1
                        g.DrawLine(loPen, CSng(ldLefts(0)), CSng(ldTops(r)), CSng(ldLefts(ldLefts.Length - 1)), CSng(ldTops(r)))
                    Next
                End Using
            End If

            ' Fills: merged areas as one cell, hiding the gridlines inside them.
            For Each loMerge As Rectangle In loMerges
                Dim loCell As Cell = sheet.GetCell(loMerge.Top, loMerge.Left)
                Dim loColor As Color = If(loCell Is Nothing OrElse loCell.Style.FillColor.IsEmpty, Color.White, loCell.Style.FillColor)
                Using loBrush As New SolidBrush(loColor)
                    Dim loBounds As RectangleF = lfArea(loMerge)
                    g.FillRectangle(loBrush, loBounds.X + 0.5F, loBounds.Y + 0.5F, loBounds.Width - 0.5F, loBounds.Height - 0.5F)
                End Using
            Next
            For r As Integer = row1 To row2
                For c As Integer = column1 To column2
                    Dim loCell As Cell = sheet.GetCell(r, c)
                    If loCell Is Nothing OrElse loCell.Style.FillColor.IsEmpty OrElse Not sheet.MergeAt(r, c).IsEmpty Then Continue For
                    Using loBrush As New SolidBrush(loCell.Style.FillColor)
                        g.FillRectangle(loBrush, lfCell(r, c))
                    End Using
                Next
            Next

            ' Text, then borders.
            For r As Integer = row1 To row2
                For c As Integer = column1 To column2
                    Dim loCell As Cell = sheet.GetCell(r, c)
                    If loCell Is Nothing OrElse loCell.Value Is Nothing Then Continue For
                    Dim loMerge As Rectangle = sheet.MergeAt(r, c)
                    Dim loBounds As RectangleF
                    If loMerge.IsEmpty Then
                        loBounds = lfCell(r, c)
                    ElseIf loMerge.Top = r AndAlso loMerge.Left = c Then
                        loBounds = lfArea(loMerge)
                    Else
                        Continue For
                    End If
                    DrawText(g, sheet, loCell, loBounds, If(loMerge.IsEmpty, column2, c))
                Next
            Next
            For r As Integer = row1 To row2
                For c As Integer = column1 To column2
                    Dim loCell As Cell = sheet.GetCell(r, c)
                    If loCell Is Nothing Then Continue For
                    Dim loBounds As RectangleF = lfCell(r, c)
                    DrawBorder(g, loCell.Style.Borders(0), loBounds.Left, loBounds.Top, loBounds.Left, loBounds.Bottom)
                    DrawBorder(g, loCell.Style.Borders(1), loBounds.Left, loBounds.Top, loBounds.Right, loBounds.Top)
                    DrawBorder(g, loCell.Style.Borders(2), loBounds.Right, loBounds.Top, loBounds.Right, loBounds.Bottom)
                    DrawBorder(g, loCell.Style.Borders(3), loBounds.Left, loBounds.Bottom, loBounds.Right, loBounds.Bottom)
                Next
            Next
        End Sub

        ''' <summary>
        ''' Draws a cell's text. Text that is neither wrapped nor right or centre aligned runs on
        ''' over the empty cells to its right, up to lastColumn.
        ''' </summary>
        Private Shared Sub DrawText(ByVal g As Graphics, ByVal sheet As Worksheet, ByVal cell As Cell, ByVal bounds As RectangleF, ByVal lastColumn As Integer)
            Dim loStyle As CellStyle = cell.Style
            Dim lsText As String = Range.FormatValue(cell.Value, loStyle.NumberFormat)
            Dim leAlign As HAlign = loStyle.HorizontalAlignment
            If leAlign = HAlign.General Then
                leAlign = If(TypeOf cell.Value Is Double, HAlign.Right, If(TypeOf cell.Value Is Boolean, HAlign.Center, HAlign.Left))
            End If
            Dim loFont As Font = CellFont(loStyle)
            Using loFormat As New StringFormat(StringFormat.GenericTypographic)
                loFormat.FormatFlags = loFormat.FormatFlags Or StringFormatFlags.MeasureTrailingSpaces
                If Not loStyle.WrapText Then loFormat.FormatFlags = loFormat.FormatFlags Or StringFormatFlags.NoWrap
                loFormat.Alignment = If(leAlign = HAlign.Right, StringAlignment.Far, If(leAlign = HAlign.Center, StringAlignment.Center, StringAlignment.Near))
                loFormat.LineAlignment = If(loStyle.VerticalAlignment = VAlign.Top, StringAlignment.Near, If(loStyle.VerticalAlignment = VAlign.Center, StringAlignment.Center, StringAlignment.Far))

                Dim loClip As RectangleF = bounds
                If leAlign = HAlign.Left AndAlso Not loStyle.WrapText AndAlso TypeOf cell.Value Is String Then
                    Dim lfWidth As Single = g.MeasureString(lsText, loFont, New PointF(0, 0), loFormat).Width + 4
                    Dim liColumn As Integer = cell.Column + 1
                    Do While loClip.Width < lfWidth AndAlso liColumn <= lastColumn
                        Dim loNext As Cell = sheet.GetCell(cell.Row, liColumn)
                        If (loNext IsNot Nothing AndAlso loNext.Value IsNot Nothing) OrElse Not sheet.MergeAt(cell.Row, liColumn).IsEmpty Then Exit Do
                        loClip.Width += CSng(sheet.ColumnPoints(liColumn))
                        liColumn += 1
                    Loop
                End If
                ' The layout rectangle also clips the text; it is at least one line high, or the
                ' line would not be drawn.
                Dim lfHeight As Single = Math.Max(loClip.Height, loFont.GetHeight(g))
                Dim lfTop As Single = loClip.Top
                If loFormat.LineAlignment = StringAlignment.Far Then lfTop = loClip.Bottom - lfHeight
                If loFormat.LineAlignment = StringAlignment.Center Then lfTop = loClip.Top + (loClip.Height - lfHeight) / 2
                Dim loText As New RectangleF(loClip.Left + 2, lfTop, loClip.Width - 4, lfHeight)
                Using loBrush As New SolidBrush(loStyle.FontColor)
                    g.DrawString(lsText, loFont, loBrush, loText, loFormat)
                End Using
            End Using
        End Sub

        Private Shared Sub DrawBorder(ByVal g As Graphics, ByVal border As BorderStyle, ByVal x1 As Single, ByVal y1 As Single, ByVal x2 As Single, ByVal y2 As Single)
            If border.LineStyle = LineStyle.None Then Return
            Dim lfWidth As Single = If(border.Weight = BorderWeight.Hairline, 0.5F, If(border.Weight = BorderWeight.Medium, 1.5F, If(border.Weight = BorderWeight.Thick, 2.25F, 0.75F)))
            Using loPen As New Pen(border.Color, lfWidth)
                Select Case border.LineStyle
                    Case LineStyle.Dash : loPen.DashStyle = DashStyle.Dash
                    Case LineStyle.Dot : loPen.DashStyle = DashStyle.Dot
                    Case LineStyle.Double
                        loPen.Width = 2.25F
                        loPen.CompoundArray = New Single() {0, 0.34F, 0.66F, 1}
                End Select
                g.DrawLine(loPen, x1, y1, x2, y2)
            End Using
        End Sub

        Friend Shared Sub DrawShapes(ByVal g As Graphics, ByVal sheet As Worksheet)
            For Each loShape As Shape In sheet.ShapeList.List
                loShape.Draw(g, New RectangleF(CSng(loShape.Left), CSng(loShape.Top), CSng(loShape.Width), CSng(loShape.Height)))
            Next
        End Sub

        ''' <summary>The rows and columns holding the used cells and every shape.</summary>
        Friend Shared Function ContentBounds(ByVal sheet As Worksheet) As Rectangle
            Dim loBounds As Rectangle = sheet.UsedBounds
            Dim ldOffset As Double
            For Each loShape As Shape In sheet.ShapeList.List
                Dim liRight As Integer = sheet.ColumnAt(loShape.Left + loShape.Width, ldOffset) + 1
                Dim liBottom As Integer = sheet.RowAt(loShape.Top + loShape.Height, ldOffset) + 1
                loBounds = Rectangle.FromLTRB(0, 0, Math.Max(loBounds.Right, liRight), Math.Max(loBounds.Bottom, liBottom))
            Next
            Return Rectangle.FromLTRB(0, 0, loBounds.Right, loBounds.Bottom)
        End Function

        ''' <summary>Prints a sheet, after the print dialog when showDialog is True.</summary>
        Friend Shared Sub Print(ByVal book As Workbook, ByVal sheet As Worksheet, ByVal showDialog As Boolean, ByVal owner As IWin32Window)
            Using loDocument As PrintDocument = CreatePrintDocument(book, sheet)
                If showDialog Then
                    Using loDialog As New PrintDialog()
                        loDialog.Document = loDocument
                        loDialog.UseEXDialog = True
                        If loDialog.ShowDialog(owner) <> DialogResult.OK Then Return
                    End Using
                End If
                loDocument.Print()
            End Using
        End Sub

        Friend Shared Sub PrintPreview(ByVal book As Workbook, ByVal sheet As Worksheet, ByVal owner As IWin32Window)
            Using loDocument As PrintDocument = CreatePrintDocument(book, sheet), loDialog As New PrintPreviewDialog()
                loDialog.Document = loDocument
                loDialog.ShowDialog(owner)
            End Using
        End Sub

        ''' <summary>
        ''' A document for a sheet's used cells and shapes, laid out by its page setup:
        ''' scaled onto one page with FitToPages, otherwise cut into pages at cell edges.
        ''' </summary>
        Private Shared Function CreatePrintDocument(ByVal book As Workbook, ByVal sheet As Worksheet) As PrintDocument
            Dim loDocument As New PrintDocument()
            loDocument.DocumentName = book.Name
            Dim loSettings As PageSettings = loDocument.DefaultPageSettings
            loSettings.Landscape = (sheet.PageSetup.Orientation = PageOrientation.Landscape)
            Try
                For Each loPaper As System.Drawing.Printing.PaperSize In loDocument.PrinterSettings.PaperSizes
                    If loPaper.RawKind = CInt(sheet.PageSetup.PaperSize) Then
                        loSettings.PaperSize = loPaper
                        Exit For
                    End If
                Next
            Catch ex As InvalidPrinterException
                ' No printer: the default paper stays.
            End Try

            ' This stub always prints the used cells and shapes from the first row and column,
            ' while SpreadsheetGear prints only the page setup's print area when one is set.
            Dim loContent As Rectangle = SheetRenderer.ContentBounds(sheet)
            Dim loPages As New List(Of Rectangle)()
            Dim liPage As Integer = 0
            AddHandler loDocument.BeginPrint, Sub(sender As Object, e As PrintEventArgs)
                                                  liPage = 0
                                              End Sub
            AddHandler loDocument.PrintPage,
                Sub(sender As Object, e As PrintPageEventArgs)
                    ' Margins are in hundredths of an inch; the page is drawn in points.
                    Dim loMargins As New RectangleF(e.MarginBounds.X * 0.72F, e.MarginBounds.Y * 0.72F, e.MarginBounds.Width * 0.72F, e.MarginBounds.Height * 0.72F)
                    If loPages.Count = 0 Then
                        ' With FitToPages this stub always scales onto a single page, while
                        ' SpreadsheetGear fits onto the number of pages wide and tall that the
                        ' page setup gives.
                        If sheet.PageSetup.FitToPages Then
                            loPages.Add(loContent)
                        Else
                            loPages.AddRange(PageBlocks(sheet, loContent, loMargins.Size))
                        End If
                    End If
                    Dim loBlock As Rectangle = loPages(liPage)
                    Dim lfLeft As Single = CSng(sheet.ColumnLeft(loBlock.Left)), lfTop As Single = CSng(sheet.RowTop(loBlock.Top))
                    Dim lfWidth As Single = CSng(sheet.ColumnLeft(loBlock.Right)) - lfLeft, lfHeight As Single = CSng(sheet.RowTop(loBlock.Bottom)) - lfTop
                    Dim lfScale As Single = 1
                    If sheet.PageSetup.FitToPages Then lfScale = Math.Min(1, Math.Min(loMargins.Width / lfWidth, loMargins.Height / lfHeight))
                    Dim g As Graphics = e.Graphics
                    g.PageUnit = GraphicsUnit.Point
                    g.TranslateTransform(loMargins.X, loMargins.Y)
                    g.ScaleTransform(lfScale, lfScale)
                    g.SetClip(New RectangleF(0, 0, lfWidth, lfHeight))
                    g.TranslateTransform(-lfLeft, -lfTop)
                    ' This stub always passes False for gridlines, while SpreadsheetGear prints
                    ' them when the page setup asks for printed gridlines.
                    SheetRenderer.DrawCells(g, sheet, loBlock.Top, loBlock.Left, loBlock.Bottom - 1, loBlock.Right - 1, False)
                    If book.DisplayDrawingObjects = DisplayDrawingObjects.DisplayShapes Then SheetRenderer.DrawShapes(g, sheet)
                    liPage += 1
                    e.HasMorePages = liPage < loPages.Count
                End Sub
            Return loDocument
        End Function

        ''' <summary>Blocks of rows and columns each fitting a page, across then down.</summary>
        Private Shared Function PageBlocks(ByVal sheet As Worksheet, ByVal content As Rectangle, ByVal page As SizeF) As List(Of Rectangle)
            Dim lfBreaks = Function(first As Integer, last As Integer, size As Func(Of Integer, Double), room As Single) As List(Of Integer)
                               Dim loBreaks As New List(Of Integer) From {first}
                               Dim ldUsed As Double = 0
                               For i As Integer = first To last - 1
                                   If ldUsed + size(i) > room AndAlso i > loBreaks(loBreaks.Count - 1) Then
                                       loBreaks.Add(i)
                                       ldUsed = 0
                                   End If
                                   ldUsed += size(i)
                               Next
                               loBreaks.Add(last)
                               Return loBreaks
                           End Function
            Dim loColumns As List(Of Integer) = lfBreaks(content.Left, content.Right, AddressOf sheet.ColumnPoints, page.Width)
            Dim loRows As List(Of Integer) = lfBreaks(content.Top, content.Bottom, Function(r) sheet.RowHeight(r), page.Height)
            ' This stub always orders pages across and then down, while SpreadsheetGear follows
            ' the page setup's page order, which is down and then across unless it is changed.
            Dim loBlocks As New List(Of Rectangle)()
            For r As Integer = 0 To loRows.Count - 2
                For c As Integer = 0 To loColumns.Count - 2
                    loBlocks.Add(Rectangle.FromLTRB(loColumns(c), loRows(r), loColumns(c + 1), loRows(r + 1)))
                Next
            Next
            Return loBlocks
        End Function

        ''' <summary>Makes one world unit a point, on a Graphics whose page unit has that many units to the inch.</summary>
        Friend Shared Sub ScaleToPoints(ByVal g As Graphics, ByVal unitsPerInch As Single)
            g.ScaleTransform(unitsPerInch / 72.0F, unitsPerInch / 72.0F)
        End Sub

        ''' <summary>A white picture, at 96 dots to the inch, of an area given in points, drawn by draw.</summary>
        Friend Shared Function DrawToImage(ByVal area As RectangleF, ByVal draw As Action(Of Graphics)) As Bitmap
            Dim loImage As New Bitmap(Math.Max(1, CInt(area.Width * 96 / 72)), Math.Max(1, CInt(area.Height * 96 / 72)))
            loImage.SetResolution(96, 96)
            Using g As Graphics = Graphics.FromImage(loImage)
                g.Clear(Color.White)
                g.PageUnit = GraphicsUnit.Pixel
                ScaleToPoints(g, 96)
                g.TranslateTransform(-area.X, -area.Y)
                draw(g)
            End Using
            Return loImage
        End Function

        ''' <summary>A picture of a part of the sheet given in points: its cells and shapes.</summary>
        Friend Shared Function RenderImage(ByVal book As Workbook, ByVal sheet As Worksheet, ByVal area As RectangleF) As Bitmap
            Return DrawToImage(area, Sub(g As Graphics)
                                         Dim ldOffset As Double
                                         DrawCells(g, sheet, sheet.RowAt(area.Top, ldOffset), sheet.ColumnAt(area.Left, ldOffset), sheet.RowAt(area.Bottom, ldOffset), sheet.ColumnAt(area.Right, ldOffset), False)
                                         If book.DisplayDrawingObjects = DisplayDrawingObjects.DisplayShapes Then DrawShapes(g, sheet)
                                     End Sub)
        End Function

    End Class

End Namespace
