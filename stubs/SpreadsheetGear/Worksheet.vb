' Stand-in for SpreadsheetGear (the in-memory workbook engine): worksheets, their cells,
' column widths, row heights, merged areas, shapes, page setup and view settings.
Namespace SpreadsheetGear

    Public Interface ISheet
        Property Name As String
        ReadOnly Property Index As Integer
        Sub [Select]()
    End Interface

    Public Interface IWorksheet
        Inherits ISheet
        ReadOnly Property Cells As IRange
        ReadOnly Property Range As IRange
        ReadOnly Property UsedRange As IRange
        ReadOnly Property Shapes As SpreadsheetGear.Shapes.IShapes
        ReadOnly Property PageSetup As IPageSetup
        Sub Unprotect(ByVal password As String)
    End Interface

    ''' <summary>How a worksheet shows in a view: row and column headings, gridlines.</summary>
    Public Interface IWorksheetWindowInfo
        Property DisplayHeadings As Boolean
        Property DisplayGridlines As Boolean
    End Interface

    Public Interface ISheets
        Default ReadOnly Property Item(ByVal index As Integer) As ISheet
        Default ReadOnly Property Item(ByVal name As String) As ISheet
    End Interface

    Public Interface IWorksheets
        ReadOnly Property Count As Integer
        Default ReadOnly Property Item(ByVal index As Integer) As IWorksheet
        Default ReadOnly Property Item(ByVal name As String) As IWorksheet
        Function Add() As IWorksheet
        Function AddBefore(ByVal sheet As ISheet) As IWorksheet
    End Interface

    Friend Class Worksheets
        Implements IWorksheets, ISheets

        Private ReadOnly moBook As Workbook
        Private ReadOnly moList As New List(Of Worksheet)()
        Private moActive As Worksheet

        Public Sub New(ByVal book As Workbook)
            moBook = book
        End Sub

        Friend ReadOnly Property List As List(Of Worksheet)
            Get
                Return moList
            End Get
        End Property

        Friend Property Active As Worksheet
            Get
                If moActive Is Nothing AndAlso moList.Count > 0 Then moActive = moList(0)
                Return moActive
            End Get
            Set(ByVal value As Worksheet)
                moActive = value
            End Set
        End Property

        Public ReadOnly Property Count As Integer Implements IWorksheets.Count
            Get
                Return moList.Count
            End Get
        End Property

        Default Public ReadOnly Property Item(ByVal index As Integer) As IWorksheet Implements IWorksheets.Item
            Get
                Return moList(index)
            End Get
        End Property

        ''' <summary>The sheet of that name, ignoring case; Nothing when there is none.</summary>
        Default Public ReadOnly Property Item(ByVal name As String) As IWorksheet Implements IWorksheets.Item
            Get
                Return moList.Find(Function(s) String.Equals(s.Name, name, StringComparison.OrdinalIgnoreCase))
            End Get
        End Property

        Private ReadOnly Property SheetItem(ByVal index As Integer) As ISheet Implements ISheets.Item
            Get
                Return Item(index)
            End Get
        End Property

        Private ReadOnly Property SheetItem(ByVal name As String) As ISheet Implements ISheets.Item
            Get
                Return Item(name)
            End Get
        End Property

        Public Function Add() As IWorksheet Implements IWorksheets.Add
            Return Insert(moList.Count)
        End Function

        Public Function AddBefore(ByVal sheet As ISheet) As IWorksheet Implements IWorksheets.AddBefore
            Return Insert(sheet.Index)
        End Function

        Friend Function Insert(ByVal index As Integer, Optional ByVal name As String = Nothing) As Worksheet
            If name Is Nothing Then
                Dim liNumber As Integer = moList.Count + 1
                Do While Item("Sheet" & liNumber) IsNot Nothing
                    liNumber += 1
                Loop
                name = "Sheet" & liNumber
            End If
            Dim loSheet As New Worksheet(moBook, name)
            moList.Insert(index, loSheet)
            Return loSheet
        End Function

    End Class

    Friend Class Worksheet
        Implements IWorksheet, IWorksheetWindowInfo

        ''' <summary>
        ''' These limits give the .xls grid of 65536 rows by 256 columns, which bounds Cells, RowAt
        ''' and ColumnAt in this stub, while SpreadsheetGear's own grid is 1048576 rows by 16384
        ''' columns.
        ''' </summary>
        Friend Const MAX_ROWS As Integer = 65536
        Friend Const MAX_COLUMNS As Integer = 256
        Friend Const DEFAULT_COLUMN_WIDTH As Double = 8.43
        Friend Const DEFAULT_ROW_HEIGHT As Double = 12.75

        Private ReadOnly moBook As Workbook
        Private msName As String
        Private ReadOnly moCells As New Dictionary(Of Long, Cell)()
        Private ReadOnly moColumnWidths As New Dictionary(Of Integer, Double)()
        Private ReadOnly moRowHeights As New Dictionary(Of Integer, Double)()
        Private ReadOnly moMerges As New List(Of Rectangle)()
        Private ReadOnly moShapes As SpreadsheetGear.Shapes.ShapeList
        Private ReadOnly moPageSetup As New PageSetup()
        Private mbDisplayHeadings As Boolean = True
        Private mbDisplayGridlines As Boolean = True
        Private mbProtected As Boolean
        Private moActiveCell As New Point(0, 0)

        Public Sub New(ByVal book As Workbook, ByVal name As String)
            moBook = book
            msName = name
            moShapes = New SpreadsheetGear.Shapes.ShapeList(Me)
        End Sub

#Region " ISheet, IWorksheet "

        Public Property Name As String Implements ISheet.Name
            Get
                Return msName
            End Get
            Set(ByVal value As String)
                msName = value
            End Set
        End Property

        Public ReadOnly Property Index As Integer Implements ISheet.Index
            Get
                Return moBook.SheetList.List.IndexOf(Me)
            End Get
        End Property

        Friend ReadOnly Property Book As Workbook
            Get
                Return moBook
            End Get
        End Property

        ''' <summary>Makes this the workbook's active sheet.</summary>
        Public Sub [Select]() Implements ISheet.Select
            moBook.SheetList.Active = Me
        End Sub

        Public ReadOnly Property Cells As IRange Implements IWorksheet.Cells
            Get
                Return New Range(Me, 0, 0, MAX_ROWS - 1, MAX_COLUMNS - 1)
            End Get
        End Property

        Public ReadOnly Property Range As IRange Implements IWorksheet.Range
            Get
                Return Cells
            End Get
        End Property

        ''' <summary>The smallest range holding every cell with a value or a format; A1 on an empty sheet.</summary>
        Public ReadOnly Property UsedRange As IRange Implements IWorksheet.UsedRange
            Get
                Dim loBounds As Rectangle = UsedBounds
                Return New Range(Me, loBounds.Top, loBounds.Left, loBounds.Bottom - 1, loBounds.Right - 1)
            End Get
        End Property

        Public ReadOnly Property Shapes As SpreadsheetGear.Shapes.IShapes Implements IWorksheet.Shapes
            Get
                Return moShapes
            End Get
        End Property

        Friend ReadOnly Property ShapeList As SpreadsheetGear.Shapes.ShapeList
            Get
                Return moShapes
            End Get
        End Property

        Public ReadOnly Property PageSetup As IPageSetup Implements IWorksheet.PageSetup
            Get
                Return moPageSetup
            End Get
        End Property

        Public Property DisplayHeadings As Boolean Implements IWorksheetWindowInfo.DisplayHeadings
            Get
                Return mbDisplayHeadings
            End Get
            Set(ByVal value As Boolean)
                mbDisplayHeadings = value
            End Set
        End Property

        Public Property DisplayGridlines As Boolean Implements IWorksheetWindowInfo.DisplayGridlines
            Get
                Return mbDisplayGridlines
            End Get
            Set(ByVal value As Boolean)
                mbDisplayGridlines = value
            End Set
        End Property

        ''' <summary>
        ''' Lifts the sheet's protection. The .xls reader keeps only whether a sheet is
        ''' protected, so the password is not checked.
        ''' </summary>
        Public Sub Unprotect(ByVal password As String) Implements IWorksheet.Unprotect
            mbProtected = False
        End Sub

        Friend Property IsProtected As Boolean
            Get
                Return mbProtected
            End Get
            Set(ByVal value As Boolean)
                mbProtected = value
            End Set
        End Property

        Friend Property ActiveCell As Point
            Get
                Return moActiveCell
            End Get
            Set(ByVal value As Point)
                moActiveCell = value
            End Set
        End Property

#End Region

#Region " Cells "

        Private Shared Function Key(ByVal row As Integer, ByVal column As Integer) As Long
            Return CLng(row) * MAX_COLUMNS + column
        End Function

        ''' <summary>The cell at a zero-based row and column, or Nothing when it was never written.</summary>
        Friend Function GetCell(ByVal row As Integer, ByVal column As Integer) As Cell
            Dim loCell As Cell = Nothing
            moCells.TryGetValue(Key(row, column), loCell)
            Return loCell
        End Function

        Friend Function GetOrAddCell(ByVal row As Integer, ByVal column As Integer) As Cell
            Dim loCell As Cell = GetCell(row, column)
            If loCell Is Nothing Then
                loCell = New Cell(row, column)
                moCells.Add(Key(row, column), loCell)
            End If
            Return loCell
        End Function

        ''' <summary>Drops the written cells inside an area (X column, Y row).</summary>
        Friend Sub RemoveCells(ByVal area As Rectangle)
            For Each loCell As Cell In New List(Of Cell)(moCells.Values)
                If area.Contains(loCell.Column, loCell.Row) Then moCells.Remove(Key(loCell.Row, loCell.Column))
            Next
        End Sub

        Friend ReadOnly Property AllCells As IEnumerable(Of Cell)
            Get
                Return moCells.Values
            End Get
        End Property

        ''' <summary>Rows and columns spanned by the written cells, as a rectangle (X column, Y row).</summary>
        Friend ReadOnly Property UsedBounds As Rectangle
            Get
                If moCells.Count = 0 Then Return New Rectangle(0, 0, 1, 1)
                Dim liTop As Integer = Integer.MaxValue, liLeft As Integer = Integer.MaxValue, liBottom As Integer = 0, liRight As Integer = 0
                For Each loCell As Cell In moCells.Values
                    liTop = Math.Min(liTop, loCell.Row)
                    liLeft = Math.Min(liLeft, loCell.Column)
                    liBottom = Math.Max(liBottom, loCell.Row)
                    liRight = Math.Max(liRight, loCell.Column)
                Next
                For Each loMerge As Rectangle In moMerges
                    liBottom = Math.Max(liBottom, loMerge.Bottom - 1)
                    liRight = Math.Max(liRight, loMerge.Right - 1)
                Next
                Return Rectangle.FromLTRB(liLeft, liTop, liRight + 1, liBottom + 1)
            End Get
        End Property

        ''' <summary>Merged areas as rectangles of cells (X column, Y row).</summary>
        Friend ReadOnly Property Merges As List(Of Rectangle)
            Get
                Return moMerges
            End Get
        End Property

        Friend Function MergeAt(ByVal row As Integer, ByVal column As Integer) As Rectangle
            For Each loMerge As Rectangle In moMerges
                If loMerge.Contains(column, row) Then Return loMerge
            Next
            Return Rectangle.Empty
        End Function

#End Region

#Region " Sizes in points "

        ''' <summary>Column width in characters of the default font.</summary>
        Friend Property ColumnWidth(ByVal column As Integer) As Double
            Get
                Dim ldWidth As Double
                If moColumnWidths.TryGetValue(column, ldWidth) Then Return ldWidth
                Return DEFAULT_COLUMN_WIDTH
            End Get
            Set(ByVal value As Double)
                moColumnWidths(column) = value
            End Set
        End Property

        Friend ReadOnly Property ColumnWidths As Dictionary(Of Integer, Double)
            Get
                Return moColumnWidths
            End Get
        End Property

        Friend Property RowHeight(ByVal row As Integer) As Double
            Get
                Dim ldHeight As Double
                If moRowHeights.TryGetValue(row, ldHeight) Then Return ldHeight
                Return DEFAULT_ROW_HEIGHT
            End Get
            Set(ByVal value As Double)
                moRowHeights(row) = value
            End Set
        End Property

        Friend ReadOnly Property RowHeights As Dictionary(Of Integer, Double)
            Get
                Return moRowHeights
            End Get
        End Property

        ''' <summary>A column's width in points: 7 pixels a character plus 5 of padding, at 96 dpi.</summary>
        Friend Function ColumnPoints(ByVal column As Integer) As Double
            Dim ldChars As Double = ColumnWidth(column)
            If ldChars <= 0 Then Return 0
            Return Math.Truncate(ldChars * 7 + 5) * 0.75
        End Function

        Friend Function ColumnLeft(ByVal column As Integer) As Double
            Dim ldLeft As Double = 0
            For liColumn As Integer = 0 To column - 1
                ldLeft += ColumnPoints(liColumn)
            Next
            Return ldLeft
        End Function

        Friend Function RowTop(ByVal row As Integer) As Double
            Dim ldTop As Double = 0
            For liRow As Integer = 0 To row - 1
                ldTop += RowHeight(liRow)
            Next
            Return ldTop
        End Function

        ''' <summary>The column holding a distance in points from the sheet's left edge, and the offset in it.</summary>
        Friend Function ColumnAt(ByVal left As Double, ByRef offset As Double) As Integer
            Dim liColumn As Integer = 0
            offset = left
            Do While liColumn < MAX_COLUMNS - 1 AndAlso offset >= ColumnPoints(liColumn)
                offset -= ColumnPoints(liColumn)
                liColumn += 1
            Loop
            Return liColumn
        End Function

        Friend Function RowAt(ByVal top As Double, ByRef offset As Double) As Integer
            Dim liRow As Integer = 0
            offset = top
            Do While liRow < MAX_ROWS - 1 AndAlso offset >= RowHeight(liRow)
                offset -= RowHeight(liRow)
                liRow += 1
            Loop
            Return liRow
        End Function

#End Region

    End Class

    ''' <summary>One written cell: its value and its own format.</summary>
    Friend Class Cell
        Public ReadOnly Row As Integer
        Public ReadOnly Column As Integer
        Public Value As Object
        Public Style As New CellStyle()

        Public Sub New(ByVal row As Integer, ByVal column As Integer)
            Me.Row = row
            Me.Column = column
        End Sub
    End Class

    ''' <summary>A cell's format: number format, font, fill, alignment and borders.</summary>
    Friend Class CellStyle
        Public NumberFormat As String = "General"
        Public FontName As String = "Arial"
        Public FontSize As Double = 10
        Public Bold As Boolean
        Public Italic As Boolean
        Public Underline As Boolean
        Public FontColor As Color = Color.Black
        ''' <summary>Color.Empty when the cell has no fill.</summary>
        Public FillColor As Color = Color.Empty
        Public HorizontalAlignment As HAlign = HAlign.General
        Public VerticalAlignment As VAlign = VAlign.Bottom
        Public WrapText As Boolean
        Public Locked As Boolean = True
        ''' <summary>Left, top, right and bottom edges.</summary>
        Public Borders As BorderStyle() = {New BorderStyle(), New BorderStyle(), New BorderStyle(), New BorderStyle()}

        Public Function Clone() As CellStyle
            Dim loCopy As CellStyle = DirectCast(Me.MemberwiseClone(), CellStyle)
            loCopy.Borders = Array.ConvertAll(Borders, Function(b) DirectCast(b.Clone(), BorderStyle))
            Return loCopy
        End Function
    End Class

    Friend Class BorderStyle
        Public LineStyle As LineStyle = LineStyle.None
        Public Weight As BorderWeight = BorderWeight.Thin
        Public Color As Color = Color.Black

        Public Function Clone() As Object
            Return Me.MemberwiseClone()
        End Function
    End Class

End Namespace
