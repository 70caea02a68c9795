' Stand-in for Excel automation (Microsoft.Office.Interop.Excel, "Excel.Application"): a host
' that holds the workbooks, sheets and cells the program puts in, as the in-memory workbooks of
' the SpreadsheetGear stand-in, and writes .xls files where the program saves. Rows and columns
' are counted from 1, as in Excel. There is no Excel window: Visible and the display flags are
' kept as given.
Imports System.Runtime.InteropServices
Imports SG = SpreadsheetGear

Namespace Microsoft.Office.Interop.Excel

#Region " Constants "

    Public Enum XlHAlign
        xlHAlignCenter = -4108
        xlHAlignLeft = -4131
        xlHAlignRight = -4152
    End Enum

    Public Enum Constants
        xlLeft = -4131
        xlRight = -4152
    End Enum

    Public Enum XlFindLookIn
        xlValues = -4163
    End Enum

    Public Enum XlLookAt
        xlWhole = 1
        xlPart = 2
    End Enum

    Public Enum XlSearchOrder
        xlByRows = 1
        xlByColumns = 2
    End Enum

    Public Enum XlSearchDirection
        xlPrevious = 2
    End Enum

    Public Enum XlPageOrientation
        xlPortrait = 1
        xlLandscape = 2
    End Enum

    Public Enum XlBuiltInDialog
        xlDialogPrint = 8
    End Enum

    Public Enum XlChartType
        xlLine = 4
        xlPie = 5
        xlColumnClustered = 51
        xlBarClustered = 57
        xlRadar = -4151
    End Enum

#End Region

#Region " Application "

    <ComVisible(True), ProgId("Excel.Application")>
    Public Class Application

        Private ReadOnly moWorkbooks As Workbooks
        Private ReadOnly moDialogs As Dialogs
        Private ReadOnly moWindow As Window
        Private ReadOnly moCommandBars As New CommandBars()

        Public Sub New()
            moWorkbooks = New Workbooks(Me)
            moDialogs = New Dialogs(Me)
            moWindow = New Window(Me)
        End Sub

        Public ReadOnly Property Workbooks As Workbooks
            Get
                Return moWorkbooks
            End Get
        End Property

        ''' <summary>The workbook opened or added last and still open; Nothing when none is.</summary>
        Public ReadOnly Property ActiveWorkbook As Workbook
            Get
                Return moWorkbooks.Active
            End Get
        End Property

        Public ReadOnly Property ActiveSheet As Object
            Get
                If ActiveWorkbook Is Nothing Then Return Nothing
                Return ActiveWorkbook.ActiveSheet
            End Get
        End Property

        Public ReadOnly Property Worksheets As Sheets
            Get
                Return ActiveWorkbook.Worksheets
            End Get
        End Property

        Public ReadOnly Property Sheets As Sheets
            Get
                Return ActiveWorkbook.Sheets
            End Get
        End Property

        Public ReadOnly Property Charts As Charts
            Get
                Return ActiveWorkbook.Charts
            End Get
        End Property

        ''' <summary>The chart last activated or selected.</summary>
        Public Property ActiveChart As Chart

        ''' <summary>What was selected last: a range, a chart area or a set of shapes.</summary>
        Public Property Selection As Object

        Public ReadOnly Property Dialogs As Dialogs
            Get
                Return moDialogs
            End Get
        End Property

        Public ReadOnly Property ActiveWindow As Window
            Get
                Return moWindow
            End Get
        End Property

        Public Property Visible As Boolean
        Public Property DisplayAlerts As Boolean = True
        Public Property DisplayStatusBar As Boolean = True
        Public Property DisplayFormulaBar As Boolean = True
        Public Property DisplayExcel4Menus As Boolean
        Public Property DisplayFunctionToolTips As Boolean = True

        Public ReadOnly Property CommandBars As CommandBars
            Get
                Return moCommandBars
            End Get
        End Property

        ''' <summary>
        ''' Every open workbook is closed without saving and without asking, whatever DisplayAlerts
        ''' holds; Excel asks about unsaved changes while DisplayAlerts is True.
        ''' </summary>
        Public Sub Quit()
            For Each loBook As Workbook In New List(Of Workbook)(moWorkbooks.List)
                loBook.Close(False)
            Next
        End Sub

    End Class

    Public Class CommandBars
        Public ReadOnly Property ActiveMenuBar As New CommandBar()
    End Class

    Public Class CommandBar
        Public Property Enabled As Boolean = True
    End Class

    Public Class Workbooks
        Implements IEnumerable

        Private ReadOnly moApplication As Application
        Friend ReadOnly List As New List(Of Workbook)()

        Friend Sub New(ByVal application As Application)
            moApplication = application
        End Sub

        Friend ReadOnly Property Active As Workbook
            Get
                If List.Count = 0 Then Return Nothing
                Return List(List.Count - 1)
            End Get
        End Property

        Public ReadOnly Property Count As Integer
            Get
                Return List.Count
            End Get
        End Property

        ''' <summary>The workbook at a position counted from 1.</summary>
        Default Public ReadOnly Property Item(ByVal index As Integer) As Workbook
            Get
                Return List(index - 1)
            End Get
        End Property

        Public Function Add() As Workbook
            Dim loBook As New Workbook(moApplication, SG.Factory.GetWorkbook())
            List.Add(loBook)
            Return loBook
        End Function

        Public Function Open(ByVal Filename As String) As Workbook
            Dim loBook As New Workbook(moApplication, SG.Factory.GetWorkbook(Filename))
            List.Add(loBook)
            Return loBook
        End Function

        ''' <summary>Closes every workbook without saving.</summary>
        Public Sub Close()
            For Each loBook As Workbook In New List(Of Workbook)(List)
                loBook.Close(False)
            Next
        End Sub

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return New List(Of Workbook)(List).GetEnumerator()
        End Function

    End Class

    Public Class Dialogs

        Private ReadOnly moApplication As Application

        Friend Sub New(ByVal application As Application)
            moApplication = application
        End Sub

        Default Public ReadOnly Property Item(ByVal index As XlBuiltInDialog) As Dialog
            Get
                ' The index is ignored, so any built-in dialog asked for is the print dialog of
                ' the active sheet; Excel gives the dialog that was named.
                Return New Dialog(moApplication)
            End Get
        End Property

    End Class

    ''' <summary>The print dialog, for the active sheet.</summary>
    Public Class Dialog

        Private ReadOnly moApplication As Application

        Friend Sub New(ByVal application As Application)
            moApplication = application
        End Sub

        Public Function Show() As Boolean
            Dim loBook As Workbook = moApplication.ActiveWorkbook
            SG.SheetRenderer.Print(loBook.Book, DirectCast(loBook.Book.ActiveWorksheet, SG.Worksheet), True, Nothing)
            ' This always returns True; Excel's Show returns False when the user cancels the
            ' dialog.
            Return True
        End Function

    End Class

    Public Class Window

        Private ReadOnly moApplication As Application

        Friend Sub New(ByVal application As Application)
            moApplication = application
        End Sub

        Public Property Zoom As Object = 100

        ''' <summary>
        ''' SelectedSheets is the window itself, so PrintPreview shows only the active sheet; in
        ''' Excel it is a Sheets collection holding every selected sheet.
        ''' </summary>
        Public ReadOnly Property SelectedSheets As Window
            Get
                Return Me
            End Get
        End Property

        Public Sub PrintPreview()
            Dim loBook As Workbook = moApplication.ActiveWorkbook
            SG.SheetRenderer.PrintPreview(loBook.Book, DirectCast(loBook.Book.ActiveWorksheet, SG.Worksheet), Nothing)
        End Sub

    End Class

#End Region

#Region " Workbook "

    Public Interface _Workbook
        ReadOnly Property FullName As String
        ReadOnly Property Charts As Charts
        Sub Save()
        Sub Close(Optional ByVal SaveChanges As Object = Nothing)
    End Interface

    Public Class Workbook
        Implements _Workbook

        Private ReadOnly moApplication As Application
        Friend ReadOnly Book As SG.Workbook

        Friend Sub New(ByVal application As Application, ByVal book As SG.IWorkbook)
            moApplication = application
            Me.Book = DirectCast(book, SG.Workbook)
        End Sub

        Friend ReadOnly Property Application As Application
            Get
                Return moApplication
            End Get
        End Property

        Public ReadOnly Property FullName As String Implements _Workbook.FullName
            Get
                Return Book.FullName
            End Get
        End Property

        ''' <summary>
        ''' Worksheets and Sheets give the same collection here; in Excel, Sheets also holds chart
        ''' sheets.
        ''' </summary>
        Public ReadOnly Property Worksheets As Sheets
            Get
                Return New Sheets(Me)
            End Get
        End Property

        Public ReadOnly Property Sheets As Sheets
            Get
                Return New Sheets(Me)
            End Get
        End Property

        Public ReadOnly Property ActiveSheet As Object
            Get
                Return New Worksheet(Me, DirectCast(Book.ActiveWorksheet, SG.Worksheet))
            End Get
        End Property

        ''' <summary>The charts on the workbook's sheets, in sheet order.</summary>
        Public ReadOnly Property Charts As Charts Implements _Workbook.Charts
            Get
                ' This gathers the charts embedded on worksheets; Excel's Workbook.Charts holds
                ' only chart sheets.
                Return New Charts(Me)
            End Get
        End Property

        Public Sub Save() Implements _Workbook.Save
            Book.Save()
        End Sub

        ''' <summary>An entry of the workbook's colour palette, counted from 1, as an OLE colour.</summary>
        Public ReadOnly Property Colors(ByVal Index As Object) As Object
            Get
                Return ColorTranslator.ToOle(Book.Colors(CInt(Index) - 1))
            End Get
        End Property

        ''' <summary>Saves as .xls, or as a web archive (.mht) for xlWebArchive.</summary>
        Public Sub SaveAs(ByVal Filename As Object, Optional ByVal FileFormat As Object = Nothing)
            ' Any FileFormat other than 45 is written as .xls (Excel8); Excel saves in whatever
            ' format it is asked for.
            If FileFormat IsNot Nothing AndAlso CInt(FileFormat) = XL_WEB_ARCHIVE Then
                WriteWebArchive(CStr(Filename))
            Else
                Book.SaveAs(CStr(Filename), SG.FileFormat.Excel8)
            End If
        End Sub

        Private Const XL_WEB_ARCHIVE As Integer = 45

        ''' <summary>
        ''' Writes a single-file web page (MIME multipart/related): one HTML page showing each
        ''' sheet's cells and shapes as a picture, the pictures as PNG parts.
        ''' </summary>
        Private Sub WriteWebArchive(ByVal filename As String)
            Const BOUNDARY As String = "----=_NextPart_Workbook"
            Dim loHtml As New System.Text.StringBuilder("<html><body>")
            Dim loParts As New System.Text.StringBuilder()
            For Each loSheet As SG.Worksheet In Book.SheetList.List
                Dim loContent As Rectangle = SG.SheetRenderer.ContentBounds(loSheet)
                Dim loArea As New RectangleF(0, 0, CSng(loSheet.ColumnLeft(loContent.Right)), CSng(loSheet.RowTop(loContent.Bottom)))
                Dim lsName As String = "sheet" & (loSheet.Index + 1) & ".png"
                loHtml.AppendFormat("<h3>{0}</h3><img src=""{1}""/>", System.Web.HttpUtility.HtmlEncode(loSheet.Name), lsName)
                Using loImage As Bitmap = SG.SheetRenderer.RenderImage(Book, loSheet, loArea), loStream As New IO.MemoryStream()
                    loImage.Save(loStream, Imaging.ImageFormat.Png)
                    loParts.AppendFormat("--{0}{1}Content-Location: {2}{1}Content-Transfer-Encoding: base64{1}Content-Type: image/png{1}{1}{3}{1}{1}", BOUNDARY, vbCrLf, lsName, Convert.ToBase64String(loStream.ToArray(), Base64FormattingOptions.InsertLineBreaks))
                End Using
            Next
            loHtml.Append("</body></html>")
            Using loWriter As New IO.StreamWriter(filename, False, New System.Text.UTF8Encoding(False))
                loWriter.Write("MIME-Version: 1.0" & vbCrLf & "Content-Type: multipart/related; boundary=""" & BOUNDARY & """; type=""text/html""" & vbCrLf & vbCrLf)
                loWriter.Write("--" & BOUNDARY & vbCrLf & "Content-Location: workbook.htm" & vbCrLf & "Content-Type: text/html; charset=""utf-8""" & vbCrLf & vbCrLf & loHtml.ToString() & vbCrLf & vbCrLf)
                loWriter.Write(loParts.ToString())
                loWriter.Write("--" & BOUNDARY & "--" & vbCrLf)
            End Using
        End Sub

        ''' <summary>Closes the workbook, saving it first when SaveChanges is True.</summary>
        Public Sub Close(Optional ByVal SaveChanges As Object = Nothing) Implements _Workbook.Close
            ' With SaveChanges left out, the workbook closes without saving; Excel asks the user
            ' about unsaved changes.
            If SaveChanges IsNot Nothing AndAlso CBool(SaveChanges) Then Save()
            Book.Close()
            moApplication.Workbooks.List.Remove(Me)
        End Sub

    End Class

    Public Class Sheets

        Private ReadOnly moWorkbook As Workbook

        Friend Sub New(ByVal workbook As Workbook)
            moWorkbook = workbook
        End Sub

        Public ReadOnly Property Count As Integer
            Get
                Return moWorkbook.Book.Worksheets.Count
            End Get
        End Property

        ''' <summary>The sheet at a position counted from 1, or of a name.</summary>
        Default Public ReadOnly Property Item(ByVal index As Object) As Worksheet
            Get
                Dim loSheet As SG.IWorksheet = If(TypeOf index Is String, moWorkbook.Book.Worksheets(CStr(index)), moWorkbook.Book.Worksheets(CInt(index) - 1))
                Return New Worksheet(moWorkbook, DirectCast(loSheet, SG.Worksheet))
            End Get
        End Property


    End Class

#End Region

#Region " Worksheet and range "

    Public Class Worksheet

        Private ReadOnly moWorkbook As Workbook
        Friend ReadOnly Sheet As SG.Worksheet

        Friend Sub New(ByVal workbook As Workbook, ByVal sheet As SG.Worksheet)
            moWorkbook = workbook
            Me.Sheet = sheet
        End Sub

        Friend ReadOnly Property Workbook As Workbook
            Get
                Return moWorkbook
            End Get
        End Property

        Public Property Name As String
            Get
                Return Sheet.Name
            End Get
            Set(ByVal value As String)
                Sheet.Name = value
            End Set
        End Property

        Public ReadOnly Property Cells As Range
            Get
                Return New Range(Me, DirectCast(Sheet.Cells, SG.Range))
            End Get
        End Property

        ''' <summary>An address, or the block between two cells.</summary>
        Public ReadOnly Property Range(ByVal Cell1 As Object, Optional ByVal Cell2 As Object = Nothing) As Range
            Get
                Dim loFirst As SG.Range = ToRange(Cell1)
                If Cell2 Is Nothing Then Return New Range(Me, loFirst)
                Dim loSecond As SG.Range = ToRange(Cell2)
                Return New Range(Me, New SG.Range(Sheet, Math.Min(loFirst.Row, loSecond.Row), Math.Min(loFirst.Column, loSecond.Column), Math.Max(loFirst.LastRow, loSecond.LastRow), Math.Max(loFirst.LastColumn, loSecond.LastColumn)))
            End Get
        End Property

        Private Function ToRange(ByVal cell As Object) As SG.Range
            If TypeOf cell Is Range Then Return DirectCast(cell, Range).Cells
            Return DirectCast(Sheet.Cells(CStr(cell)), SG.Range)
        End Function

        Public ReadOnly Property UsedRange As Range
            Get
                Return New Range(Me, DirectCast(Sheet.UsedRange, SG.Range))
            End Get
        End Property

        Public ReadOnly Property Shapes As Shapes
            Get
                Return New Shapes(Me)
            End Get
        End Property

        Public ReadOnly Property PageSetup As PageSetup
            Get
                Return New PageSetup(DirectCast(Sheet.PageSetup, SG.PageSetup))
            End Get
        End Property

        ''' <summary>The sheet's charts, or the one at a position counted from 1.</summary>
        Public Function ChartObjects(Optional ByVal Index As Object = Nothing) As Object
            ' Excel's ChartObjects gives ChartObject containers whose Chart property holds the
            ' chart; here the charts themselves are returned, and Chart.Chart returns the same
            ' object, so code that reads .Chart still works.
            Dim loCharts As New Charts(moWorkbook, Sheet)
            If Index Is Nothing Then Return loCharts
            Return loCharts(Index)
        End Function

        Public Sub Activate()
            Sheet.Select()
        End Sub

        Public Sub [Select]()
            Sheet.Select()
        End Sub

    End Class

    Public Class Range

        Private ReadOnly moSheet As Worksheet
        Friend ReadOnly Cells As SG.Range

        Friend Sub New(ByVal sheet As Worksheet, ByVal cells As SG.Range)
            moSheet = sheet
            Me.Cells = cells
        End Sub

        ''' <summary>The cell at a row and column counted from 1 at the range's top left corner.</summary>
        Default Public ReadOnly Property Item(ByVal RowIndex As Object, Optional ByVal ColumnIndex As Object = Nothing) As Range
            Get
                ' With one index, this picks that row of the first column, so Item(2) on A1:C3
                ' gives A2; Excel counts a single index along each row first, which gives B1.
                Return New Range(moSheet, DirectCast(Cells(CInt(RowIndex) - 1, If(ColumnIndex Is Nothing, 0, CInt(ColumnIndex) - 1)), SG.Range))
            End Get
        End Property

        ''' <summary>A cell's value; an Object(,) counted from 1 for a larger range.</summary>
        Public Property Value As Object
            Get
                Dim loValue As Object = Cells.Value
                Dim loArray As Object(,) = TryCast(loValue, Object(,))
                If loArray Is Nothing Then Return loValue
                Dim loResult As Object(,) = DirectCast(Array.CreateInstance(GetType(Object), New Integer() {loArray.GetLength(0), loArray.GetLength(1)}, New Integer() {1, 1}), Object(,))
                For r As Integer = 0 To loArray.GetLength(0) - 1
                    For c As Integer = 0 To loArray.GetLength(1) - 1
                        loResult(r + 1, c + 1) = loArray(r, c)
                    Next
                Next
                Return loResult
            End Get
            Set(ByVal value As Object)
                Cells.Value = value
            End Set
        End Property

        Public ReadOnly Property Font As Font
            Get
                Return New Font(Cells)
            End Get
        End Property

        Public ReadOnly Property Interior As Interior
            Get
                Return New Interior(Cells)
            End Get
        End Property

        Public Property ColumnWidth As Object
            Get
                Return Cells.ColumnWidth
            End Get
            Set(ByVal value As Object)
                Cells.ColumnWidth = CDbl(value)
            End Set
        End Property

        Public Property HorizontalAlignment As Object
            Get
                Select Case CellStyle(Cells).HorizontalAlignment
                    Case SG.HAlign.Left : Return XlHAlign.xlHAlignLeft
                    Case SG.HAlign.Center : Return XlHAlign.xlHAlignCenter
                    Case SG.HAlign.Right : Return XlHAlign.xlHAlignRight
                End Select
                Return 1
            End Get
            Set(ByVal value As Object)
                Dim leAlign As SG.HAlign = SG.HAlign.General
                Select Case CInt(value)
                    Case XlHAlign.xlHAlignLeft : leAlign = SG.HAlign.Left
                    Case XlHAlign.xlHAlignCenter : leAlign = SG.HAlign.Center
                    Case XlHAlign.xlHAlignRight : leAlign = SG.HAlign.Right
                End Select
                ForEachCell(Sub(c) c.Style.HorizontalAlignment = leAlign)
            End Set
        End Property

        ''' <summary>The format of a range's top left cell; the default one while it is unwritten.</summary>
        Friend Shared Function CellStyle(ByVal cells As SG.Range) As SG.CellStyle
            Dim loCell As SG.Cell = cells.Sheet.GetCell(cells.Row, cells.Column)
            Return If(loCell Is Nothing, New SG.CellStyle(), loCell.Style)
        End Function

        Friend Sub ForEachCell(ByVal action As Action(Of SG.Cell))
            For r As Integer = Cells.Row To Cells.LastRow
                For c As Integer = Cells.Column To Cells.LastColumn
                    action(Cells.Sheet.GetOrAddCell(r, c))
                Next
            Next
        End Sub

        ''' <summary>The range's rows; Count gives how many.</summary>
        Public ReadOnly Property Rows As Range
            Get
                Return Me
            End Get
        End Property

        Public ReadOnly Property Columns As RangeColumns
            Get
                Return New RangeColumns(Me)
            End Get
        End Property

        ''' <summary>
        ''' Count is the number of rows even for a range with several columns, because Rows returns
        ''' the range itself; Excel's Range.Count is the number of cells, 9 for A1:C3, and only
        ''' Rows.Count gives 3.
        ''' </summary>
        Public ReadOnly Property Count As Integer
            Get
                Return Cells.RowCount
            End Get
        End Property

        Public ReadOnly Property Row As Integer
            Get
                Return Cells.Row + 1
            End Get
        End Property

        Public ReadOnly Property Column As Integer
            Get
                Return Cells.Column + 1
            End Get
        End Property

        Public ReadOnly Property Address As String
            Get
                Return Cells.Address
            End Get
        End Property

        Public ReadOnly Property EntireRow As Range
            Get
                Return New Range(moSheet, New SG.Range(Cells.Sheet, Cells.Row, 0, Cells.LastRow, SG.Worksheet.MAX_COLUMNS - 1))
            End Get
        End Property

        ''' <summary>
        ''' Merges the range into one cell. A whole row is merged across its used columns, as the
        ''' .xls format cannot hold a merge wider than that usefully.
        ''' </summary>
        Public Sub Merge()
            Dim liLastColumn As Integer = Cells.LastColumn
            If Cells.ColumnCount = SG.Worksheet.MAX_COLUMNS Then liLastColumn = Math.Max(Cells.Column, Cells.Sheet.UsedBounds.Right - 1)
            Cells.Sheet.Merges.Add(Rectangle.FromLTRB(Cells.Column, Cells.Row, liLastColumn + 1, Cells.LastRow + 1))
        End Sub

        Public Sub [Select]()
            Cells.Select()
            moSheet.Workbook.Application.Selection = Me
        End Sub

        ''' <summary>Puts a picture of the range on the clipboard.</summary>
        Public Sub Copy()
            ' Only a picture goes on the clipboard, not the cells' values or text; Excel's Copy
            ' copies the cells so they can be pasted as data.
            Dim loArea As New RectangleF(CSng(Cells.Left), CSng(Cells.Top), CSng(Cells.Width), CSng(Cells.Height))
            Microsoft.Office.Core.ClipboardPicture.SetImage(SG.SheetRenderer.RenderImage(Cells.Sheet.Book, Cells.Sheet, loArea))
        End Sub

        ''' <summary>
        ''' The first cell after After, in the search order and direction, whose value's text
        ''' holds What (xlPart) or equals it (xlWhole); "*" matches any value. Nothing when none does.
        ''' </summary>
        Public Function Find(ByVal What As Object, Optional ByVal After As Object = Nothing, Optional ByVal LookIn As Object = Nothing, Optional ByVal LookAt As Object = Nothing, Optional ByVal SearchOrder As Object = Nothing, Optional ByVal SearchDirection As Object = Nothing) As Range
            ' LookIn is ignored and the formatted text is always searched; "*" works only when it
            ' is the whole of What, whereas Excel treats * and ? as wildcards anywhere in What.
            Dim lsWhat As String = CStr(What)
            Dim lbWhole As Boolean = LookAt IsNot Nothing AndAlso CInt(LookAt) = XlLookAt.xlWhole
            Dim lbByColumns As Boolean = SearchOrder IsNot Nothing AndAlso CInt(SearchOrder) = XlSearchOrder.xlByColumns
            Dim lbPrevious As Boolean = SearchDirection IsNot Nothing AndAlso CInt(SearchDirection) = XlSearchDirection.xlPrevious
            Dim loFound As New List(Of SG.Cell)()
            For Each loCell As SG.Cell In Cells.Sheet.AllCells
                If loCell.Value Is Nothing OrElse loCell.Row < Cells.Row OrElse loCell.Row > Cells.LastRow OrElse loCell.Column < Cells.Column OrElse loCell.Column > Cells.LastColumn Then Continue For
                Dim lsText As String = SG.Range.FormatValue(loCell.Value, loCell.Style.NumberFormat)
                If lsWhat = "*" OrElse If(lbWhole, String.Equals(lsText, lsWhat, StringComparison.OrdinalIgnoreCase), lsText.IndexOf(lsWhat, StringComparison.OrdinalIgnoreCase) >= 0) Then loFound.Add(loCell)
            Next
            If loFound.Count = 0 Then Return Nothing
            Dim lfOrder = Function(c As SG.Cell) As Long
                              Return If(lbByColumns, CLng(c.Column) * SG.Worksheet.MAX_ROWS + c.Row, CLng(c.Row) * SG.Worksheet.MAX_COLUMNS + c.Column)
                          End Function
            loFound.Sort(Function(a, b) lfOrder(a).CompareTo(lfOrder(b)))
            If lbPrevious Then loFound.Reverse()
            ' Without After, the search starts at the first match in order, which may be the
            ' range's top left cell; Excel starts after that cell, so it finds that cell last.
            Dim liStart As Integer = 0
            If After IsNot Nothing Then
                Dim loAfter As SG.Range = DirectCast(After, Range).Cells
                Dim liAfter As Long = If(lbByColumns, CLng(loAfter.Column) * SG.Worksheet.MAX_ROWS + loAfter.Row, CLng(loAfter.Row) * SG.Worksheet.MAX_COLUMNS + loAfter.Column)
                liStart = loFound.FindIndex(Function(c) If(lbPrevious, lfOrder(c) < liAfter, lfOrder(c) > liAfter))
                If liStart < 0 Then liStart = 0
            End If
            Dim loCellFound As SG.Cell = loFound(liStart)
            Return New Range(moSheet, New SG.Range(Cells.Sheet, loCellFound.Row, loCellFound.Column, loCellFound.Row, loCellFound.Column))
        End Function


    End Class

    ''' <summary>The columns of a range, which can be fitted to their text.</summary>
    Public Class RangeColumns

        Private ReadOnly moRange As Range

        Friend Sub New(ByVal range As Range)
            moRange = range
        End Sub

        Public ReadOnly Property Count As Integer
            Get
                Return moRange.Cells.ColumnCount
            End Get
        End Property

        ''' <summary>Sets each column as wide as the longest text shown in its cells of the range.</summary>
        Public Sub AutoFit()
            Dim loCells As SG.Range = moRange.Cells
            Using loImage As New Bitmap(1, 1), g As Graphics = Graphics.FromImage(loImage)
                g.PageUnit = GraphicsUnit.Pixel
                SG.SheetRenderer.ScaleToPoints(g, g.DpiX)
                For c As Integer = loCells.Column To loCells.LastColumn
                    Dim ldWidth As Double = 0
                    For Each loCell As SG.Cell In loCells.Sheet.AllCells
                        If loCell.Column <> c OrElse loCell.Row < loCells.Row OrElse loCell.Row > loCells.LastRow OrElse loCell.Value Is Nothing Then Continue For
                        Dim lsText As String = SG.Range.FormatValue(loCell.Value, loCell.Style.NumberFormat)
                        ldWidth = Math.Max(ldWidth, g.MeasureString(lsText, SG.SheetRenderer.CellFont(loCell.Style)).Width)
                    Next
                    ' Points back to characters of 7 pixels plus 5 of padding.
                    If ldWidth > 0 Then loCells.Sheet.ColumnWidth(c) = Math.Min(255, Math.Max(0, (ldWidth / 0.75 - 5) / 7 + 1))
                Next
            End Using
        End Sub

    End Class

    Public Class Font

        Private ReadOnly moCells As SG.Range

        Friend Sub New(ByVal cells As SG.Range)
            moCells = cells
        End Sub

        Private ReadOnly Property Style As SG.CellStyle
            Get
                Return Range.CellStyle(moCells)
            End Get
        End Property

        Private Sub SetAll(ByVal action As Action(Of SG.CellStyle))
            For r As Integer = moCells.Row To moCells.LastRow
                For c As Integer = moCells.Column To moCells.LastColumn
                    action(moCells.Sheet.GetOrAddCell(r, c).Style)
                Next
            Next
        End Sub

        Public Property Bold As Object
            Get
                ' This reads the top left cell only; Excel returns Null when the range mixes bold
                ' and plain cells.
                Return Style.Bold
            End Get
            Set(ByVal value As Object)
                SetAll(Sub(s) s.Bold = CBool(value))
            End Set
        End Property

    End Class

    Public Class Interior

        Private ReadOnly moCells As SG.Range

        Friend Sub New(ByVal cells As SG.Range)
            moCells = cells
        End Sub

        ''' <summary>The fill as an OLE colour (red in the low byte).</summary>
        Public Property Color As Object
            Get
                Return ColorTranslator.ToOle(Range.CellStyle(moCells).FillColor)
            End Get
            Set(ByVal value As Object)
                Dim loColor As System.Drawing.Color = If(TypeOf value Is System.Drawing.Color, DirectCast(value, System.Drawing.Color), ColorTranslator.FromOle(CInt(value)))
                For r As Integer = moCells.Row To moCells.LastRow
                    For c As Integer = moCells.Column To moCells.LastColumn
                        moCells.Sheet.GetOrAddCell(r, c).Style.FillColor = loColor
                    Next
                Next
            End Set
        End Property

    End Class

    Public Class PageSetup

        Private ReadOnly moSetup As SG.PageSetup

        Friend Sub New(ByVal setup As SG.PageSetup)
            moSetup = setup
        End Sub

        Public Property Orientation As XlPageOrientation
            Get
                Return If(moSetup.Orientation = SG.PageOrientation.Landscape, XlPageOrientation.xlLandscape, XlPageOrientation.xlPortrait)
            End Get
            Set(ByVal value As XlPageOrientation)
                moSetup.Orientation = If(value = XlPageOrientation.xlLandscape, SG.PageOrientation.Landscape, SG.PageOrientation.Portrait)
            End Set
        End Property

        Public Property PaperSize As Integer
            Get
                Return CInt(moSetup.PaperSize)
            End Get
            Set(ByVal value As Integer)
                moSetup.PaperSize = CType(value, SG.PaperSize)
            End Set
        End Property

        ''' <summary>False lets the page count follow the fit settings; a number is a percentage, kept as given.</summary>
        Public Property Zoom As Object = 100

        ''' <summary>One page wide and tall prints the sheet scaled onto one page.</summary>
        Public Property FitToPagesWide As Object
            Get
                Return If(moSetup.FitToPages, 1, 0)
            End Get
            Set(ByVal value As Object)
                ' Wide and tall share one flag, so setting either one sets both, and any value
                ' other than 1 turns fitting off; in Excel they are separate page counts, so
                ' FitToPagesWide = 2 means two pages across.
                moSetup.FitToPages = (CInt(value) = 1)
            End Set
        End Property

        Public Property FitToPagesTall As Object
            Get
                Return If(moSetup.FitToPages, 1, 0)
            End Get
            Set(ByVal value As Object)
                moSetup.FitToPages = (CInt(value) = 1)
            End Set
        End Property

    End Class

#End Region

#Region " Shapes and charts "

    Public Class Shapes

        Private ReadOnly moSheet As Worksheet

        Friend Sub New(ByVal sheet As Worksheet)
            moSheet = sheet
        End Sub

        Public ReadOnly Property Count As Integer
            Get
                Return moSheet.Sheet.Shapes.Count
            End Get
        End Property

        ''' <summary>The shape at a position counted from 1, or of a name.</summary>
        Default Public ReadOnly Property Item(ByVal Index As Object) As Shape
            Get
                If TypeOf Index Is String Then
                    For Each loShape As SG.Shapes.IShape In moSheet.Sheet.Shapes
                        If String.Equals(loShape.Name, CStr(Index), StringComparison.OrdinalIgnoreCase) Then Return New Shape(moSheet, loShape)
                    Next
                    Throw New ArgumentException("No shape is named " & CStr(Index) & ".")
                End If
                Return New Shape(moSheet, moSheet.Sheet.Shapes(CInt(Index) - 1))
            End Get
        End Property

        Public Sub SelectAll()
            moSheet.Workbook.Application.Selection = New ShapeRange(moSheet, New List(Of SG.Shapes.IShape)(moSheet.Sheet.ShapeList.List))
        End Sub

    End Class

    Public Class Shape

        Private ReadOnly moSheet As Worksheet
        Private ReadOnly moShape As SG.Shapes.IShape

        Friend Sub New(ByVal sheet As Worksheet, ByVal shape As SG.Shapes.IShape)
            moSheet = sheet
            moShape = shape
        End Sub

        Public Sub Delete()
            moShape.Delete()
        End Sub

        Public Sub [Select]()
            moSheet.Workbook.Application.Selection = New ShapeRange(moSheet, New List(Of SG.Shapes.IShape) From {moShape})
        End Sub

    End Class

    ''' <summary>Selected shapes; Copy puts their picture on the clipboard.</summary>
    Public Class ShapeRange

        Private ReadOnly moSheet As Worksheet
        Private ReadOnly moShapes As List(Of SG.Shapes.IShape)

        Friend Sub New(ByVal sheet As Worksheet, ByVal shapes As List(Of SG.Shapes.IShape))
            moSheet = sheet
            moShapes = shapes
        End Sub

        Public Sub Copy()
            If moShapes.Count = 0 Then Return
            Dim loArea As RectangleF = RectangleF.Empty
            For Each loShape As SG.Shapes.IShape In moShapes
                Dim loBounds As New RectangleF(CSng(loShape.Left), CSng(loShape.Top), CSng(loShape.Width), CSng(loShape.Height))
                loArea = If(loArea.IsEmpty, loBounds, RectangleF.Union(loArea, loBounds))
            Next
            Microsoft.Office.Core.ClipboardPicture.SetImage(SG.SheetRenderer.DrawToImage(loArea, Sub(g As Graphics)
                                                                       For Each loShape As SG.Shapes.Shape In moShapes
                                                                           loShape.Draw(g, New RectangleF(CSng(loShape.Left), CSng(loShape.Top), CSng(loShape.Width), CSng(loShape.Height)))
                                                                       Next
                                                                   End Sub))
        End Sub

    End Class

    ''' <summary>The charts of a workbook, or of one sheet, counted from 1.</summary>
    Public Class Charts

        Private ReadOnly moWorkbook As Workbook
        Private ReadOnly moList As New List(Of Chart)()

        Friend Sub New(ByVal workbook As Workbook, Optional ByVal sheet As SG.Worksheet = Nothing)
            moWorkbook = workbook
            For Each loSheet As SG.Worksheet In workbook.Book.SheetList.List
                If sheet IsNot Nothing AndAlso loSheet IsNot sheet Then Continue For
                For Each loShape As SG.Shapes.Shape In loSheet.ShapeList.List
                    If loShape.Kind = SG.Shapes.ShapeKind.Chart Then moList.Add(New Chart(New Worksheet(workbook, loSheet), loShape))
                Next
            Next
        End Sub

        Public ReadOnly Property Count As Integer
            Get
                Return moList.Count
            End Get
        End Property

        Default Public ReadOnly Property Item(ByVal Index As Object) As Chart
            Get
                Return moList(CInt(Index) - 1)
            End Get
        End Property

        ''' <summary>Selects the first chart.</summary>
        Public Sub [Select]()
            If moList.Count > 0 Then moList(0).Select()
        End Sub


    End Class

    Public Class Chart

        Private ReadOnly moSheet As Worksheet
        Private ReadOnly moShape As SG.Shapes.Shape

        Friend Sub New(ByVal sheet As Worksheet, ByVal shape As SG.Shapes.Shape)
            moSheet = sheet
            moShape = shape
        End Sub

        Public Property ChartType As XlChartType
            Get
                Select Case moShape.ChartData.ChartType
                    Case SG.Charts.ChartType.BarClustered : Return XlChartType.xlBarClustered
                    Case SG.Charts.ChartType.Line : Return XlChartType.xlLine
                    Case SG.Charts.ChartType.Pie : Return XlChartType.xlPie
                    Case SG.Charts.ChartType.Radar : Return XlChartType.xlRadar
                End Select
                Return XlChartType.xlColumnClustered
            End Get
            Set(ByVal value As XlChartType)
                Select Case value
                    Case XlChartType.xlBarClustered : moShape.ChartData.ChartType = SG.Charts.ChartType.BarClustered
                    Case XlChartType.xlLine : moShape.ChartData.ChartType = SG.Charts.ChartType.Line
                    Case XlChartType.xlPie : moShape.ChartData.ChartType = SG.Charts.ChartType.Pie
                    Case XlChartType.xlRadar : moShape.ChartData.ChartType = SG.Charts.ChartType.Radar
                    ' Chart types other than the four mapped above are stored, and later reported,
                    ' as clustered columns; Excel keeps each of its chart types.
                    Case Else : moShape.ChartData.ChartType = SG.Charts.ChartType.ColumnClustered
                End Select
            End Set
        End Property

        Public ReadOnly Property ChartArea As ChartArea
            Get
                Return New ChartArea(Me, moShape)
            End Get
        End Property

        Public ReadOnly Property Chart As Chart
            Get
                Return Me
            End Get
        End Property

        Public Sub Activate()
            moSheet.Activate()
            moSheet.Workbook.Application.ActiveChart = Me
        End Sub

        ''' <summary>Writes the chart's picture to a file; FilterName names the format ("PNG", "JPG", "GIF", "BMP").</summary>
        Public Function Export(ByVal Filename As String, Optional ByVal FilterName As Object = Nothing) As Boolean
            Dim leFormat As Imaging.ImageFormat = Imaging.ImageFormat.Png
            Select Case If(FilterName Is Nothing, "PNG", CStr(FilterName).ToUpperInvariant())
                Case "JPG", "JPEG" : leFormat = Imaging.ImageFormat.Jpeg
                Case "GIF" : leFormat = Imaging.ImageFormat.Gif
                Case "BMP" : leFormat = Imaging.ImageFormat.Bmp
            End Select
            Dim loArea As New RectangleF(0, 0, CSng(moShape.Width), CSng(moShape.Height))
            Using loImage As Bitmap = SG.SheetRenderer.DrawToImage(loArea, Sub(g As Graphics) moShape.Draw(g, loArea))
                loImage.Save(Filename, leFormat)
            End Using
            Return True
        End Function

        Public Sub [Select]()
            Activate()
        End Sub

    End Class

    ''' <summary>The whole area of a chart: its size in points, and its picture for the clipboard.</summary>
    Public Class ChartArea

        Private ReadOnly moChart As Chart
        Private ReadOnly moShape As SG.Shapes.Shape

        Friend Sub New(ByVal chart As Chart, ByVal shape As SG.Shapes.Shape)
            moChart = chart
            moShape = shape
        End Sub

        Public ReadOnly Property Width As Double
            Get
                Return moShape.Width
            End Get
        End Property

        Public ReadOnly Property Height As Double
            Get
                Return moShape.Height
            End Get
        End Property

        Public Sub [Select]()
            moChart.Activate()
        End Sub

        Public Sub Copy()
            Dim loArea As New RectangleF(0, 0, CSng(moShape.Width), CSng(moShape.Height))
            Microsoft.Office.Core.ClipboardPicture.SetImage(SG.SheetRenderer.DrawToImage(loArea, Sub(g As Graphics) moShape.Draw(g, loArea)))
        End Sub

    End Class

#End Region

End Namespace
