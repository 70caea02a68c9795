' Stand-in for SpreadsheetGear (the in-memory workbook engine): reading and writing Excel
' 97-2003 .xls files, handed on to NPOI's HSSF. Charts, which HSSF cannot write, are kept as
' text in a very hidden sheet of the file and restored when it is read.
Imports System.IO
Imports NPOI.HSSF.UserModel
Imports NPOI.SS.UserModel
Imports NPOI.SS.Util
Imports SpreadsheetGear.Shapes
Imports NpoiSheet = NPOI.SS.UserModel.ISheet

Namespace SpreadsheetGear

    Friend NotInheritable Class XlsFile

        Private Const CHART_SHEET As String = "_Charts"
        Private Const PALETTE_SIZE As Integer = 56
        Private Const FIRST_PALETTE_INDEX As Short = 8
        Private Const EMU_PER_POINT As Integer = 12700

        Private Sub New()
        End Sub

        ''' <summary>The standard 56-colour palette of an .xls workbook.</summary>
        Friend Shared Function DefaultPalette() As Color()
            Return ReadPalette(New HSSFWorkbook().GetCustomPalette())
        End Function

        Private Shared Function ReadPalette(ByVal palette As HSSFPalette) As Color()
            Dim loColors(PALETTE_SIZE - 1) As Color
            For i As Integer = 0 To PALETTE_SIZE - 1
                Dim lbRgb As Byte() = palette.GetColor(CShort(i + FIRST_PALETTE_INDEX)).RGB
                loColors(i) = Color.FromArgb(lbRgb(0), lbRgb(1), lbRgb(2))
            Next
            Return loColors
        End Function

#Region " Reading "

        Friend Shared Sub Read(ByVal book As Workbook, ByVal filename As String)
            Dim loFile As HSSFWorkbook
            Using loStream As New FileStream(filename, FileMode.Open, FileAccess.Read)
                loFile = New HSSFWorkbook(loStream)
            End Using
            Dim loPalette As HSSFPalette = loFile.GetCustomPalette()
            Dim loColors As Color() = ReadPalette(loPalette)
            Array.Copy(loColors, book.Palette, PALETTE_SIZE)
            Dim lfColor = Function(index As Short) As Color
                              Dim loColor As NPOI.HSSF.Util.HSSFColor = loPalette.GetColor(index)
                              If loColor Is Nothing OrElse index = NPOI.HSSF.Util.HSSFColor.Automatic.Index Then Return Color.Black
                              Return Color.FromArgb(loColor.RGB(0), loColor.RGB(1), loColor.RGB(2))
                          End Function
            Dim loStyles As New Dictionary(Of Short, CellStyle)()
            Dim loChartSheet As NpoiSheet = Nothing

            For liSheet As Integer = 0 To loFile.NumberOfSheets - 1
                Dim loSource As HSSFSheet = DirectCast(loFile.GetSheetAt(liSheet), HSSFSheet)
                If loSource.SheetName = CHART_SHEET Then
                    loChartSheet = loSource
                    Continue For
                End If
                Dim loSheet As Worksheet = book.SheetList.Insert(book.SheetList.Count, loSource.SheetName)
                If liSheet = loFile.ActiveSheetIndex Then book.SheetList.Active = loSheet

                Dim liLastColumn As Integer = 0
                For Each loRow As IRow In loSource
                    If loRow.Height <> loSource.DefaultRowHeight Then loSheet.RowHeight(loRow.RowNum) = loRow.HeightInPoints
                    For Each loSourceCell As ICell In loRow.Cells
                        Dim loCell As Cell = loSheet.GetOrAddCell(loSourceCell.RowIndex, loSourceCell.ColumnIndex)
                        liLastColumn = Math.Max(liLastColumn, loSourceCell.ColumnIndex)
                        Dim leType As CellType = loSourceCell.CellType
                        ' A formula cell keeps only its cached result here, so the formula itself
                        ' is lost, unlike SpreadsheetGear, which keeps formulas; error cells get
                        ' no value at all.
                        If leType = CellType.Formula Then leType = loSourceCell.CachedFormulaResultType
                        Select Case leType
                            Case CellType.Numeric
                                loCell.Value = loSourceCell.NumericCellValue
                            Case CellType.String
                                loCell.Value = loSourceCell.StringCellValue
                            Case CellType.Boolean
                                loCell.Value = loSourceCell.BooleanCellValue
                        End Select
                        Dim loStyle As CellStyle = Nothing
                        If Not loStyles.TryGetValue(loSourceCell.CellStyle.Index, loStyle) Then
                            loStyle = ReadStyle(loFile, loSourceCell.CellStyle, lfColor)
                            loStyles.Add(loSourceCell.CellStyle.Index, loStyle)
                        End If
                        loCell.Style = loStyle.Clone()
                    Next
                Next
                ' Widths are read only up to the last column that holds a cell, or column 30 if
                ' that is further, so a set width beyond both is lost, where SpreadsheetGear keeps
                ' every column width.
                For liColumn As Integer = 0 To Math.Max(liLastColumn, 30)
                    If loSource.GetColumnWidth(liColumn) <> loSource.DefaultColumnWidth * 256 Then
                        loSheet.ColumnWidth(liColumn) = loSource.GetColumnWidth(liColumn) / 256.0
                    End If
                Next
                For i As Integer = 0 To loSource.NumMergedRegions - 1
                    Dim loRegion As CellRangeAddress = loSource.GetMergedRegion(i)
                    loSheet.Merges.Add(Rectangle.FromLTRB(loRegion.FirstColumn, loRegion.FirstRow, loRegion.LastColumn + 1, loRegion.LastRow + 1))
                Next

                loSheet.PageSetup.Orientation = If(loSource.PrintSetup.Landscape, PageOrientation.Landscape, PageOrientation.Portrait)
                loSheet.PageSetup.PaperSize = CType(loSource.PrintSetup.PaperSize, PaperSize)
                loSheet.PageSetup.FitToPages = loSource.FitToPage
                loSheet.DisplayGridlines = loSource.DisplayGridlines
                loSheet.DisplayHeadings = loSource.DisplayRowColHeadings
                loSheet.IsProtected = loSource.Protect

                Dim loDrawing As HSSFPatriarch = TryCast(loSource.DrawingPatriarch, HSSFPatriarch)
                If loDrawing IsNot Nothing Then ReadShapes(loSheet, loDrawing)
            Next

            If loChartSheet IsNot Nothing Then ReadCharts(book, loChartSheet)
            If book.SheetList.Count = 0 Then book.SheetList.Insert(0)
        End Sub

        Private Shared Function ReadStyle(ByVal file As HSSFWorkbook, ByVal source As ICellStyle, ByVal color As Func(Of Short, Color)) As CellStyle
            Dim loStyle As New CellStyle()
            loStyle.NumberFormat = source.GetDataFormatString()
            Dim loFont As NPOI.SS.UserModel.IFont = source.GetFont(file)
            loStyle.FontName = loFont.FontName
            loStyle.FontSize = loFont.FontHeightInPoints
            loStyle.Bold = loFont.IsBold
            loStyle.Italic = loFont.IsItalic
            loStyle.Underline = loFont.Underline <> FontUnderlineType.None
            loStyle.FontColor = color(loFont.Color)
            If source.FillPattern = FillPattern.SolidForeground Then loStyle.FillColor = color(source.FillForegroundColor)
            Select Case source.Alignment
                Case HorizontalAlignment.Left : loStyle.HorizontalAlignment = HAlign.Left
                Case HorizontalAlignment.Center, HorizontalAlignment.CenterSelection : loStyle.HorizontalAlignment = HAlign.Center
                Case HorizontalAlignment.Right : loStyle.HorizontalAlignment = HAlign.Right
            End Select
            Select Case source.VerticalAlignment
                Case VerticalAlignment.Top : loStyle.VerticalAlignment = VAlign.Top
                Case VerticalAlignment.Center : loStyle.VerticalAlignment = VAlign.Center
            End Select
            loStyle.WrapText = source.WrapText
            loStyle.Locked = source.IsLocked
            ReadBorder(loStyle.Borders(0), source.BorderLeft, color(source.LeftBorderColor))
            ReadBorder(loStyle.Borders(1), source.BorderTop, color(source.TopBorderColor))
            ReadBorder(loStyle.Borders(2), source.BorderRight, color(source.RightBorderColor))
            ReadBorder(loStyle.Borders(3), source.BorderBottom, color(source.BottomBorderColor))
            Return loStyle
        End Function

        Private Shared Sub ReadBorder(ByVal border As BorderStyle, ByVal source As NPOI.SS.UserModel.BorderStyle, ByVal color As Color)
            border.Color = color
            Select Case source
                Case NPOI.SS.UserModel.BorderStyle.None
                    border.LineStyle = LineStyle.None
                Case NPOI.SS.UserModel.BorderStyle.Dashed, NPOI.SS.UserModel.BorderStyle.MediumDashed, NPOI.SS.UserModel.BorderStyle.DashDot, NPOI.SS.UserModel.BorderStyle.MediumDashDot, NPOI.SS.UserModel.BorderStyle.DashDotDot, NPOI.SS.UserModel.BorderStyle.MediumDashDotDot, NPOI.SS.UserModel.BorderStyle.SlantedDashDot
                    border.LineStyle = LineStyle.Dash
                Case NPOI.SS.UserModel.BorderStyle.Dotted
                    border.LineStyle = LineStyle.Dot
                Case NPOI.SS.UserModel.BorderStyle.Double
                    border.LineStyle = LineStyle.Double
                Case Else
                    border.LineStyle = LineStyle.Continuous
            End Select
            Select Case source
                Case NPOI.SS.UserModel.BorderStyle.Hair : border.Weight = BorderWeight.Hairline
                Case NPOI.SS.UserModel.BorderStyle.Medium, NPOI.SS.UserModel.BorderStyle.MediumDashed, NPOI.SS.UserModel.BorderStyle.MediumDashDot, NPOI.SS.UserModel.BorderStyle.MediumDashDotDot : border.Weight = BorderWeight.Medium
                Case NPOI.SS.UserModel.BorderStyle.Thick : border.Weight = BorderWeight.Thick
                Case Else : border.Weight = BorderWeight.Thin
            End Select
        End Sub

        Private Shared Sub ReadShapes(ByVal sheet As Worksheet, ByVal drawing As HSSFPatriarch)
            ' Only anchored pictures that carry data and anchored rectangles are read; any other
            ' drawing object in the sheet is dropped, where SpreadsheetGear keeps other shapes
            ' too.
            For Each loSource As HSSFShape In drawing.Children
                Dim loAnchor As HSSFClientAnchor = TryCast(loSource.Anchor, HSSFClientAnchor)
                If loAnchor Is Nothing Then Continue For
                Dim ldLeft As Double = sheet.ColumnLeft(loAnchor.Col1) + sheet.ColumnPoints(loAnchor.Col1) * loAnchor.Dx1 / 1024
                Dim ldTop As Double = sheet.RowTop(loAnchor.Row1) + sheet.RowHeight(loAnchor.Row1) * loAnchor.Dy1 / 256
                Dim ldRight As Double = sheet.ColumnLeft(loAnchor.Col2) + sheet.ColumnPoints(loAnchor.Col2) * loAnchor.Dx2 / 1024
                Dim ldBottom As Double = sheet.RowTop(loAnchor.Row2) + sheet.RowHeight(loAnchor.Row2) * loAnchor.Dy2 / 256
                Dim loPicture As HSSFPicture = TryCast(loSource, HSSFPicture)
                If loPicture IsNot Nothing Then
                    If loPicture.PictureData Is Nothing Then Continue For
                    Dim loShape As Shape = sheet.ShapeList.Add(ShapeKind.Picture, ldLeft, ldTop, ldRight - ldLeft, ldBottom - ldTop)
                    loShape.PictureData = loPicture.PictureData.Data
                    ' A picture saved without a name gets the one Excel gives: "Picture" and its number.
                    loShape.Name = If(String.IsNullOrEmpty(loPicture.FileName), "Picture " & sheet.ShapeList.Count, loPicture.FileName)
                ElseIf TypeOf loSource Is HSSFSimpleShape AndAlso DirectCast(loSource, HSSFSimpleShape).ShapeType = HSSFSimpleShape.OBJECT_TYPE_RECTANGLE Then
                    Dim loShape As Shape = sheet.ShapeList.Add(ShapeKind.Rectangle, ldLeft, ldTop, ldRight - ldLeft, ldBottom - ldTop)
                    loShape.FillColor.RGB = FromBgr(loSource.FillColor)
                    loShape.LineColor.RGB = FromBgr(loSource.LineStyleColor)
                    loShape.Weight = loSource.LineWidth / EMU_PER_POINT
                End If
            Next
        End Sub

        Private Shared Function FromBgr(ByVal value As Integer) As Color
            Return Color.FromArgb(value And &HFF, (value >> 8) And &HFF, (value >> 16) And &HFF)
        End Function

        ''' <summary>Each row of the chart sheet: sheet name, shape name, left, top, width, height, chart settings.</summary>
        Private Shared Sub ReadCharts(ByVal book As Workbook, ByVal source As NpoiSheet)
            For Each loRow As IRow In source
                Dim loSheet As Worksheet = TryCast(book.Worksheets(loRow.GetCell(0).StringCellValue), Worksheet)
                If loSheet Is Nothing Then Continue For
                Dim loShape As Shape = loSheet.ShapeList.Add(ShapeKind.Chart, loRow.GetCell(2).NumericCellValue, loRow.GetCell(3).NumericCellValue, loRow.GetCell(4).NumericCellValue, loRow.GetCell(5).NumericCellValue)
                loShape.Name = loRow.GetCell(1).StringCellValue
                loShape.ChartData = New SpreadsheetGear.Charts.Chart(loSheet)
                loShape.ChartData.Deserialize(loRow.GetCell(6).StringCellValue)
            Next
        End Sub

#End Region

#Region " Writing "

        Friend Shared Sub Write(ByVal book As Workbook, ByVal filename As String)
            Dim loFile As New HSSFWorkbook()
            Dim loColors As New ColorIndexes(loFile.GetCustomPalette(), book)
            Dim loStyles As New Dictionary(Of String, ICellStyle)()
            Dim loFonts As New Dictionary(Of String, NPOI.SS.UserModel.IFont)()
            Dim loFormat As IDataFormat = loFile.CreateDataFormat()
            Dim loCharts As New List(Of Object())()

            For Each loSheet As Worksheet In book.SheetList.List
                Dim loTarget As NpoiSheet = loFile.CreateSheet(loSheet.Name)
                For Each loCell As Cell In loSheet.AllCells
                    Dim loRow As IRow = If(loTarget.GetRow(loCell.Row), loTarget.CreateRow(loCell.Row))
                    Dim loTargetCell As ICell = loRow.CreateCell(loCell.Column)
                    If TypeOf loCell.Value Is Double Then
                        loTargetCell.SetCellValue(CDbl(loCell.Value))
                    ElseIf TypeOf loCell.Value Is Boolean Then
                        loTargetCell.SetCellValue(CBool(loCell.Value))
                    ElseIf loCell.Value IsNot Nothing Then
                        loTargetCell.SetCellValue(loCell.Value.ToString())
                    End If
                    loTargetCell.CellStyle = WriteStyle(loFile, loCell.Style, loStyles, loFonts, loFormat, loColors)
                Next
                For Each loHeight As KeyValuePair(Of Integer, Double) In loSheet.RowHeights
                    Dim loRow As IRow = If(loTarget.GetRow(loHeight.Key), loTarget.CreateRow(loHeight.Key))
                    loRow.HeightInPoints = CSng(loHeight.Value)
                Next
                For Each loWidth As KeyValuePair(Of Integer, Double) In loSheet.ColumnWidths
                    loTarget.SetColumnWidth(loWidth.Key, CInt(Math.Min(255 * 256, loWidth.Value * 256)))
                Next
                For Each loMerge As Rectangle In loSheet.Merges
                    loTarget.AddMergedRegion(New CellRangeAddress(loMerge.Top, loMerge.Bottom - 1, loMerge.Left, loMerge.Right - 1))
                Next

                loTarget.PrintSetup.Landscape = (loSheet.PageSetup.Orientation = PageOrientation.Landscape)
                loTarget.PrintSetup.PaperSize = CShort(loSheet.PageSetup.PaperSize)
                loTarget.FitToPage = loSheet.PageSetup.FitToPages
                If loSheet.PageSetup.FitToPages Then
                    loTarget.PrintSetup.FitWidth = 1
                    loTarget.PrintSetup.FitHeight = 1
                End If
                loTarget.DisplayGridlines = loSheet.DisplayGridlines
                loTarget.DisplayRowColHeadings = loSheet.DisplayHeadings
                ' Protection is written with an empty password whatever password the sheet had
                ' when it was read, since the reader keeps only the protected flag.
                If loSheet.IsProtected Then loTarget.ProtectSheet(String.Empty)

                If loSheet.ShapeList.Count > 0 Then
                    Dim loDrawing As HSSFPatriarch = DirectCast(loTarget.CreateDrawingPatriarch(), HSSFPatriarch)
                    For Each loShape As Shape In loSheet.ShapeList.List
                        Dim loAnchor As HSSFClientAnchor = Anchor(loSheet, loShape)
                        ' A shape of any kind other than these three is left out of the written
                        ' file.
                        Select Case loShape.Kind
                            Case ShapeKind.Picture
                                Dim loPicture As HSSFPicture = DirectCast(loDrawing.CreatePicture(loAnchor, AddPicture(loFile, loShape.PictureData)), HSSFPicture)
                                loPicture.FileName = loShape.Name
                            Case ShapeKind.Rectangle
                                Dim loRectangle As HSSFSimpleShape = loDrawing.CreateSimpleShape(loAnchor)
                                loRectangle.ShapeType = HSSFSimpleShape.OBJECT_TYPE_RECTANGLE
                                loRectangle.SetFillColor(loShape.FillColor.RGB.R, loShape.FillColor.RGB.G, loShape.FillColor.RGB.B)
                                loRectangle.SetLineStyleColor(loShape.LineColor.RGB.R, loShape.LineColor.RGB.G, loShape.LineColor.RGB.B)
                                loRectangle.LineWidth = CInt(loShape.Weight * EMU_PER_POINT)
                            Case ShapeKind.Chart
                                loCharts.Add(New Object() {loSheet.Name, loShape.Name, loShape.Left, loShape.Top, loShape.Width, loShape.Height, loShape.ChartData.Serialize()})
                        End Select
                    Next
                End If
            Next

            If loCharts.Count > 0 Then
                Dim loChartSheet As NpoiSheet = loFile.CreateSheet(CHART_SHEET)
                For liRow As Integer = 0 To loCharts.Count - 1
                    Dim loRow As IRow = loChartSheet.CreateRow(liRow)
                    For liColumn As Integer = 0 To loCharts(liRow).Length - 1
                        Dim loValue As Object = loCharts(liRow)(liColumn)
                        If TypeOf loValue Is Double Then loRow.CreateCell(liColumn).SetCellValue(CDbl(loValue)) Else loRow.CreateCell(liColumn).SetCellValue(CStr(loValue))
                    Next
                Next
                loFile.SetSheetHidden(loFile.NumberOfSheets - 1, SheetState.VeryHidden)
            End If
            If book.SheetList.Count > 0 Then
                Dim liActive As Integer = book.SheetList.Active.Index
                loFile.SetActiveSheet(liActive)
                loFile.SetSelectedTab(liActive)
            End If

            loColors.WritePalette()
            Using loStream As New FileStream(filename, FileMode.Create, FileAccess.Write)
                loFile.Write(loStream)
            End Using
        End Sub

        Private Shared Function WriteStyle(ByVal file As HSSFWorkbook, ByVal style As CellStyle, ByVal styles As Dictionary(Of String, ICellStyle), ByVal fonts As Dictionary(Of String, NPOI.SS.UserModel.IFont), ByVal format As IDataFormat, ByVal colors As ColorIndexes) As ICellStyle
            Dim lsFontKey As String = String.Join("|", style.FontName, style.FontSize, style.Bold, style.Italic, style.Underline, style.FontColor.ToArgb())
            Dim lsKey As String = String.Join("|", lsFontKey, style.NumberFormat, style.FillColor.ToArgb(), style.FillColor.IsEmpty, style.HorizontalAlignment, style.VerticalAlignment, style.WrapText, style.Locked,
                String.Join("|", Array.ConvertAll(style.Borders, Function(b) b.LineStyle & "," & b.Weight & "," & b.Color.ToArgb())))
            Dim loStyle As ICellStyle = Nothing
            If styles.TryGetValue(lsKey, loStyle) Then Return loStyle

            Dim loFont As NPOI.SS.UserModel.IFont = Nothing
            If Not fonts.TryGetValue(lsFontKey, loFont) Then
                loFont = file.CreateFont()
                loFont.FontName = style.FontName
                loFont.FontHeightInPoints = style.FontSize
                loFont.IsBold = style.Bold
                loFont.IsItalic = style.Italic
                loFont.Underline = If(style.Underline, FontUnderlineType.Single, FontUnderlineType.None)
                loFont.Color = colors.IndexOf(style.FontColor)
                fonts.Add(lsFontKey, loFont)
            End If
            loStyle = file.CreateCellStyle()
            loStyle.SetFont(loFont)
            loStyle.DataFormat = format.GetFormat(If(String.IsNullOrEmpty(style.NumberFormat), "General", style.NumberFormat))
            If Not style.FillColor.IsEmpty Then
                loStyle.FillPattern = FillPattern.SolidForeground
                loStyle.FillForegroundColor = colors.IndexOf(style.FillColor)
            End If
            Select Case style.HorizontalAlignment
                Case HAlign.Left : loStyle.Alignment = HorizontalAlignment.Left
                Case HAlign.Center : loStyle.Alignment = HorizontalAlignment.Center
                Case HAlign.Right : loStyle.Alignment = HorizontalAlignment.Right
                Case Else : loStyle.Alignment = HorizontalAlignment.General
            End Select
            Select Case style.VerticalAlignment
                Case VAlign.Top : loStyle.VerticalAlignment = VerticalAlignment.Top
                Case VAlign.Center : loStyle.VerticalAlignment = VerticalAlignment.Center
                Case Else : loStyle.VerticalAlignment = VerticalAlignment.Bottom
            End Select
            loStyle.WrapText = style.WrapText
            loStyle.IsLocked = style.Locked
            loStyle.BorderLeft = WriteBorder(style.Borders(0))
            loStyle.LeftBorderColor = colors.IndexOf(style.Borders(0).Color)
            loStyle.BorderTop = WriteBorder(style.Borders(1))
            loStyle.TopBorderColor = colors.IndexOf(style.Borders(1).Color)
            loStyle.BorderRight = WriteBorder(style.Borders(2))
            loStyle.RightBorderColor = colors.IndexOf(style.Borders(2).Color)
            loStyle.BorderBottom = WriteBorder(style.Borders(3))
            loStyle.BottomBorderColor = colors.IndexOf(style.Borders(3).Color)
            styles.Add(lsKey, loStyle)
            Return loStyle
        End Function

        Private Shared Function WriteBorder(ByVal border As BorderStyle) As NPOI.SS.UserModel.BorderStyle
            Select Case border.LineStyle
                Case LineStyle.None
                    Return NPOI.SS.UserModel.BorderStyle.None
                Case LineStyle.Dash
                    Return If(border.Weight >= BorderWeight.Medium, NPOI.SS.UserModel.BorderStyle.MediumDashed, NPOI.SS.UserModel.BorderStyle.Dashed)
                Case LineStyle.Dot
                    Return NPOI.SS.UserModel.BorderStyle.Dotted
                Case LineStyle.Double
                    Return NPOI.SS.UserModel.BorderStyle.Double
            End Select
            Select Case border.Weight
                Case BorderWeight.Hairline : Return NPOI.SS.UserModel.BorderStyle.Hair
                Case BorderWeight.Medium : Return NPOI.SS.UserModel.BorderStyle.Medium
                Case BorderWeight.Thick : Return NPOI.SS.UserModel.BorderStyle.Thick
                Case Else : Return NPOI.SS.UserModel.BorderStyle.Thin
            End Select
        End Function

        ''' <summary>The cell anchor of a shape placed in points.</summary>
        Private Shared Function Anchor(ByVal sheet As Worksheet, ByVal shape As Shape) As HSSFClientAnchor
            Dim ldLeftOffset, ldTopOffset, ldRightOffset, ldBottomOffset As Double
            Dim liColumn1 As Integer = sheet.ColumnAt(shape.Left, ldLeftOffset)
            Dim liRow1 As Integer = sheet.RowAt(shape.Top, ldTopOffset)
            Dim liColumn2 As Integer = sheet.ColumnAt(shape.Left + shape.Width, ldRightOffset)
            Dim liRow2 As Integer = sheet.RowAt(shape.Top + shape.Height, ldBottomOffset)
            Dim lfDx = Function(column As Integer, offset As Double) CInt(Math.Min(1023, offset / Math.Max(sheet.ColumnPoints(column), 0.001) * 1024))
            Dim lfDy = Function(row As Integer, offset As Double) CInt(Math.Min(255, offset / Math.Max(sheet.RowHeight(row), 0.001) * 256))
            Return New HSSFClientAnchor(lfDx(liColumn1, ldLeftOffset), lfDy(liRow1, ldTopOffset), lfDx(liColumn2, ldRightOffset), lfDy(liRow2, ldBottomOffset), liColumn1, liRow1, liColumn2, liRow2)
        End Function

        ''' <summary>Adds picture bytes to the file: PNG and JPEG as they are, other images as PNG.</summary>
        Private Shared Function AddPicture(ByVal file As HSSFWorkbook, ByVal data As Byte()) As Integer
            If data.Length > 4 AndAlso data(0) = &H89 AndAlso data(1) = &H50 AndAlso data(2) = &H4E AndAlso data(3) = &H47 Then
                Return file.AddPicture(data, PictureType.PNG)
            ElseIf data.Length > 2 AndAlso data(0) = &HFF AndAlso data(1) = &HD8 Then
                Return file.AddPicture(data, PictureType.JPEG)
            End If
            Using loImage As Image = Image.FromStream(New MemoryStream(data)), loPng As New MemoryStream()
                loImage.Save(loPng, Imaging.ImageFormat.Png)
                Return file.AddPicture(loPng.ToArray(), PictureType.PNG)
            End Using
        End Function

        ''' <summary>
        ''' Palette indexes for the colours a workbook uses: its own palette first; a colour not
        ''' in it takes a palette slot that no cell uses, or else the nearest palette colour.
        ''' </summary>
        Private Class ColorIndexes
            Private ReadOnly moPalette As HSSFPalette
            Private ReadOnly moColors As Color()
            Private ReadOnly moUsed As New HashSet(Of Integer)()
            Private ReadOnly moIndexes As New Dictionary(Of Integer, Short)()

            Public Sub New(ByVal palette As HSSFPalette, ByVal book As Workbook)
                moPalette = palette
                moColors = DirectCast(book.Palette.Clone(), Color())
                ' Palette colours used as they are keep their slots.
                Dim loWanted As New HashSet(Of Integer)()
                For Each loSheet As Worksheet In book.SheetList.List
                    For Each loCell As Cell In loSheet.AllCells
                        loWanted.Add(loCell.Style.FontColor.ToArgb())
                        If Not loCell.Style.FillColor.IsEmpty Then loWanted.Add(loCell.Style.FillColor.ToArgb())
                        For Each loBorder As BorderStyle In loCell.Style.Borders
                            loWanted.Add(loBorder.Color.ToArgb())
                        Next
                    Next
                Next
                For i As Integer = 0 To moColors.Length - 1
                    ' Entries 24 to 31 colour the chart series.
                    If loWanted.Contains(moColors(i).ToArgb()) OrElse (i >= 24 AndAlso i <= 31) Then moUsed.Add(i)
                Next
            End Sub

            Public Function IndexOf(ByVal color As Color) As Short
                Dim liArgb As Integer = Color.FromArgb(255, color).ToArgb()
                Dim liIndex As Short
                If moIndexes.TryGetValue(liArgb, liIndex) Then Return liIndex
                Dim liSlot As Integer = Array.FindIndex(moColors, Function(c) c.ToArgb() = liArgb)
                If liSlot < 0 Then
                    For i As Integer = moColors.Length - 1 To 0 Step -1
                        If Not moUsed.Contains(i) Then
                            liSlot = i
                            moColors(i) = Color.FromArgb(liArgb)
                            Exit For
                        End If
                    Next
                End If
                If liSlot < 0 Then
                    Dim ldBest As Double = Double.MaxValue
                    For i As Integer = 0 To moColors.Length - 1
                        Dim ldDistance As Double = (CInt(moColors(i).R) - color.R) ^ 2 + (CInt(moColors(i).G) - color.G) ^ 2 + (CInt(moColors(i).B) - color.B) ^ 2
                        If ldDistance < ldBest Then
                            ldBest = ldDistance
                            liSlot = i
                        End If
                    Next
                End If
                moUsed.Add(liSlot)
                liIndex = CShort(liSlot + FIRST_PALETTE_INDEX)
                moIndexes.Add(liArgb, liIndex)
                Return liIndex
            End Function

            Public Sub WritePalette()
                For i As Integer = 0 To moColors.Length - 1
                    moPalette.SetColorAtIndex(CShort(i + FIRST_PALETTE_INDEX), moColors(i).R, moColors(i).G, moColors(i).B)
                Next
            End Sub
        End Class

#End Region

    End Class

End Namespace
