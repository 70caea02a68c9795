' Stand-in for SpreadsheetGear's WinForms workbook view: a scrolling control that paints the
' active worksheet (cells, headings, gridlines, shapes, sheet tabs), lets the user select and
' edit cells, and prints or previews the sheet through System.Drawing.Printing.
Imports System.ComponentModel
Imports System.Globalization

Namespace SpreadsheetGear.Windows.Forms

    ''' <summary>
    ''' Shows one worksheet at a time: positions are worked out in points and turned into pixels by
    ''' a points-per-pixel factor, which starts at 0.75 and is reset from the screen DPI once the
    ''' handle exists. Painting, hit-testing and scrolling all go through that factor, the heading
    ''' offset and the scroll offset, and SheetRenderer draws cells, shapes, printing and previews.
    ''' The user opens an in-cell text box by double-click, F2 or a typed character, only after
    ''' CanEdit passes and no CellBeginEdit handler cancels. Enter, Tab, losing focus, clicking and
    ''' scrolling commit the edit, while Escape and assigning a workbook drop it. GetLock and
    ''' ReleaseLock guard the workbook with a monitor, and each release repaints, marshalling to the
    ''' UI thread when called from elsewhere.
    ''' </summary>
    Public Class CellBeginEditEventArgs
        Inherits CancelEventArgs
    End Class

    Public Class WorkbookView
        Inherits UserControl

        Private Const HEADING_WIDTH As Single = 30
        Private Const TAB_HEIGHT As Integer = 20

        Public Event CellBeginEdit(ByVal sender As Object, ByVal e As CellBeginEditEventArgs)

        Private moBook As Workbook
        Private mfPointsPerPixel As Single = 0.75F
        Private ReadOnly moLock As New Object()
        Private WithEvents moEditor As TextBox
        Private moEditCell As Point

        Public Sub New()
            Me.DoubleBuffered = True
            Me.AutoScroll = True
            Me.BackColor = Color.White
            Me.SetStyle(ControlStyles.ResizeRedraw Or ControlStyles.Selectable, True)
            ' A new view holds an empty workbook of one blank sheet until code sets another.
            moBook = DirectCast(Factory.GetWorkbook(), Workbook)
        End Sub

        Public Sub New(ByVal workbook As IWorkbook)
            Me.New()
            Me.ActiveWorkbook = workbook
        End Sub

#Region " Properties "

        ''' <summary>The shown workbook; Nothing until one is set, and again once it is closed.</summary>
        <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
        Public Property ActiveWorkbook As IWorkbook
            Get
                If moBook IsNot Nothing AndAlso moBook.IsClosed Then moBook = Nothing
                Return moBook
            End Get
            Set(ByVal value As IWorkbook)
                EndEdit(False)
                moBook = DirectCast(value, Workbook)
                Me.AutoScrollPosition = Point.Empty
                UpdateScrollSize()
                Me.Invalidate()
            End Set
        End Property

        <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
        Public ReadOnly Property ActiveWorksheet As IWorksheet
            Get
                Return Sheet
            End Get
        End Property

        Private ReadOnly Property Sheet As Worksheet
            Get
                If ActiveWorkbook Is Nothing Then Return Nothing
                Return moBook.SheetList.Active
            End Get
        End Property

        <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
        Public ReadOnly Property ActiveCell As IRange
            Get
                If Sheet Is Nothing Then Return Nothing
                Return New Range(Sheet, Sheet.ActiveCell.Y, Sheet.ActiveCell.X, Sheet.ActiveCell.Y, Sheet.ActiveCell.X)
            End Get
        End Property

        <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
        Public ReadOnly Property ActiveWorkbookWindowInfo As IWorkbookWindowInfo
            Get
                If ActiveWorkbook Is Nothing Then Return Nothing
                Return moBook
            End Get
        End Property

        <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
        Public ReadOnly Property ActiveWorksheetWindowInfo As IWorksheetWindowInfo
            Get
                If Sheet Is Nothing Then Return Nothing
                Return Sheet
            End Get
        End Property

        ''' <summary>The designer's saved workbook-set settings; kept as given.</summary>
        <Browsable(False)>
        Public Property WorkbookSetState As String

        ''' <summary>False stops the user from editing cells.</summary>
        Public Property AllowEditCommands As Boolean = True
        ''' <summary>
        ''' These flags are only stored in this stub and nothing here reads them, whereas in
        ''' SpreadsheetGear they decide whether the explorer and designer dialogs can be opened from
        ''' the view and whether it calculates in the background.
        ''' </summary>
        Public Property AllowRangeExplorer As Boolean = True
        Public Property AllowShapeExplorer As Boolean = True
        Public Property AllowWorkbookDesigner As Boolean = True
        Public Property AllowWorkbookExplorer As Boolean = True
        Public Property BackgroundCalculation As Boolean = True

#End Region

#Region " Lock "

        ''' <summary>Takes the view's lock for the calling thread; calls may nest.</summary>
        Public Sub GetLock()
            Threading.Monitor.Enter(moLock)
        End Sub

        ''' <summary>Releases the lock and shows what changed.</summary>
        Public Sub ReleaseLock()
            If Threading.Monitor.IsEntered(moLock) Then Threading.Monitor.Exit(moLock)
            ' Shown at each release, also when a caller left an earlier lock unreleased.
            If Me.IsHandleCreated Then
                If Me.InvokeRequired Then
                    Me.BeginInvoke(New MethodInvoker(AddressOf Refresh))
                Else
                    UpdateScrollSize()
                    Me.Invalidate()
                End If
            End If
        End Sub

#End Region

#Region " Layout "

        Private ReadOnly Property ShowHeadings As Boolean
            Get
                Return Sheet IsNot Nothing AndAlso Sheet.DisplayHeadings
            End Get
        End Property

        Private ReadOnly Property ShowTabs As Boolean
            Get
                Return ActiveWorkbook IsNot Nothing AndAlso moBook.DisplayWorkbookTabs
            End Get
        End Property

        ''' <summary>Where the cells start, in points, below and right of the headings.</summary>
        Private ReadOnly Property CellOrigin As PointF
            Get
                If Not ShowHeadings Then Return PointF.Empty
                Return New PointF(HEADING_WIDTH, CSng(Worksheet.DEFAULT_ROW_HEIGHT))
            End Get
        End Property

        Private Sub UpdateScrollSize()
            If Sheet Is Nothing Then
                Me.AutoScrollMinSize = Size.Empty
                Return
            End If
            Dim loContent As Rectangle = SheetRenderer.ContentBounds(Sheet)
            Dim ldWidth As Double = Sheet.ColumnLeft(loContent.Right + 2) + CellOrigin.X
            Dim ldHeight As Double = Sheet.RowTop(loContent.Bottom + 2) + CellOrigin.Y
            Me.AutoScrollMinSize = New Size(CInt(ldWidth / mfPointsPerPixel), CInt(ldHeight / mfPointsPerPixel) + If(ShowTabs, TAB_HEIGHT, 0))
        End Sub

        ''' <summary>The scroll offset in points.</summary>
        Private ReadOnly Property ScrollPoints As PointF
            Get
                Return New PointF(-Me.AutoScrollPosition.X * mfPointsPerPixel, -Me.AutoScrollPosition.Y * mfPointsPerPixel)
            End Get
        End Property

        ''' <summary>The cell under a point of the control, or (-1, -1) outside the cells.</summary>
        Private Function CellAt(ByVal location As Point) As Point
            Dim loOrigin As PointF = CellOrigin
            Dim ldX As Double = location.X * mfPointsPerPixel - loOrigin.X
            Dim ldY As Double = location.Y * mfPointsPerPixel - loOrigin.Y
            If ldX < 0 OrElse ldY < 0 OrElse (ShowTabs AndAlso location.Y >= Me.ClientSize.Height - TAB_HEIGHT) Then Return New Point(-1, -1)
            Dim ldOffset As Double
            Dim liColumn As Integer = Sheet.ColumnAt(ldX + ScrollPoints.X, ldOffset)
            Dim liRow As Integer = Sheet.RowAt(ldY + ScrollPoints.Y, ldOffset)
            Return New Point(liColumn, liRow)
        End Function

        ''' <summary>A cell's rectangle in pixels of the control.</summary>
        Private Function CellBounds(ByVal cell As Point) As Rectangle
            Dim loOrigin As PointF = CellOrigin
            Dim loArea As Rectangle = Sheet.MergeAt(cell.Y, cell.X)
            If loArea.IsEmpty Then loArea = New Rectangle(cell, New Size(1, 1))
            Dim ldLeft As Double = Sheet.ColumnLeft(loArea.Left) - ScrollPoints.X + loOrigin.X
            Dim ldTop As Double = Sheet.RowTop(loArea.Top) - ScrollPoints.Y + loOrigin.Y
            Dim ldRight As Double = Sheet.ColumnLeft(loArea.Right) - ScrollPoints.X + loOrigin.X
            Dim ldBottom As Double = Sheet.RowTop(loArea.Bottom) - ScrollPoints.Y + loOrigin.Y
            Return Rectangle.FromLTRB(CInt(ldLeft / mfPointsPerPixel), CInt(ldTop / mfPointsPerPixel), CInt(ldRight / mfPointsPerPixel), CInt(ldBottom / mfPointsPerPixel))
        End Function

        Private Function TabBounds(ByVal index As Integer) As Rectangle
            Dim liLeft As Integer = 2
            Using g As Graphics = Me.CreateGraphics()
                For i As Integer = 0 To index
                    Dim liWidth As Integer = TextRenderer.MeasureText(g, moBook.SheetList.List(i).Name, Me.Font).Width + 12
                    If i = index Then Return New Rectangle(liLeft, Me.ClientSize.Height - TAB_HEIGHT, liWidth, TAB_HEIGHT - 1)
                    liLeft += liWidth
                Next
            End Using
            Return Rectangle.Empty
        End Function

#End Region

#Region " Painting "

        Protected Overrides Sub OnHandleCreated(ByVal e As EventArgs)
            MyBase.OnHandleCreated(e)
            Using g As Graphics = Me.CreateGraphics()
                mfPointsPerPixel = 72.0F / g.DpiX
            End Using
            UpdateScrollSize()
        End Sub

        Protected Overrides Sub OnScroll(ByVal se As ScrollEventArgs)
            EndEdit(True)
            MyBase.OnScroll(se)
            Me.Invalidate()
        End Sub

        Protected Overrides Sub OnMouseWheel(ByVal e As MouseEventArgs)
            EndEdit(True)
            MyBase.OnMouseWheel(e)
            Me.Invalidate()
        End Sub

        Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
            MyBase.OnPaint(e)
            If Sheet Is Nothing Then Return
            Dim g As Graphics = e.Graphics
            Dim loState As Drawing2D.GraphicsState = g.Save()
            g.PageUnit = GraphicsUnit.Pixel
            SheetRenderer.ScaleToPoints(g, 72.0F / mfPointsPerPixel)

            Dim loOrigin As PointF = CellOrigin
            Dim loScroll As PointF = ScrollPoints
            Dim lfVisibleWidth As Single = Me.ClientSize.Width * mfPointsPerPixel
            Dim lfVisibleHeight As Single = (Me.ClientSize.Height - If(ShowTabs, TAB_HEIGHT, 0)) * mfPointsPerPixel
            Dim ldOffset As Double
            Dim liColumn1 As Integer = Sheet.ColumnAt(loScroll.X, ldOffset)
            Dim liRow1 As Integer = Sheet.RowAt(loScroll.Y, ldOffset)
            Dim liColumn2 As Integer = Sheet.ColumnAt(loScroll.X + lfVisibleWidth, ldOffset)
            Dim liRow2 As Integer = Sheet.RowAt(loScroll.Y + lfVisibleHeight, ldOffset)

            g.SetClip(New RectangleF(loOrigin.X, loOrigin.Y, lfVisibleWidth - loOrigin.X, lfVisibleHeight - loOrigin.Y))
            g.TranslateTransform(loOrigin.X - loScroll.X, loOrigin.Y - loScroll.Y)
            SheetRenderer.DrawCells(g, Sheet, liRow1, liColumn1, liRow2, liColumn2, Sheet.DisplayGridlines)
            If moBook.DisplayDrawingObjects = DisplayDrawingObjects.DisplayShapes Then SheetRenderer.DrawShapes(g, Sheet)
            Dim loActive As Rectangle = Sheet.MergeAt(Sheet.ActiveCell.Y, Sheet.ActiveCell.X)
            If loActive.IsEmpty Then loActive = New Rectangle(Sheet.ActiveCell, New Size(1, 1))
            If Me.Focused Then
                Using loPen As New Pen(Color.Black, 1.5F)
                    g.DrawRectangle(loPen, CSng(Sheet.ColumnLeft(loActive.Left)), CSng(Sheet.RowTop(loActive.Top)), CSng(Sheet.ColumnLeft(loActive.Right) - Sheet.ColumnLeft(loActive.Left)), CSng(Sheet.RowTop(loActive.Bottom) - Sheet.RowTop(loActive.Top)))
                End Using
            End If
            g.TranslateTransform(loScroll.X - loOrigin.X, loScroll.Y - loOrigin.Y)
            g.ResetClip()

            If ShowHeadings Then DrawHeadings(g, liRow1, liColumn1, liRow2, liColumn2, lfVisibleWidth, lfVisibleHeight)
            g.Restore(loState)
            If ShowTabs Then DrawTabs(g)
        End Sub

        Private Sub DrawHeadings(ByVal g As Graphics, ByVal row1 As Integer, ByVal column1 As Integer, ByVal row2 As Integer, ByVal column2 As Integer, ByVal width As Single, ByVal height As Single)
            Dim loOrigin As PointF = CellOrigin
            Dim loScroll As PointF = ScrollPoints
            Using loFont As New Font("Arial", 8, GraphicsUnit.World), loFormat As New StringFormat() With {.Alignment = StringAlignment.Center, .LineAlignment = StringAlignment.Center}
                g.FillRectangle(SystemBrushes.Control, 0, 0, width, loOrigin.Y)
                g.FillRectangle(SystemBrushes.Control, 0, 0, loOrigin.X, height)
                For c As Integer = column1 To column2
                    Dim lfLeft As Single = CSng(Sheet.ColumnLeft(c) - loScroll.X + loOrigin.X)
                    Dim loBox As New RectangleF(lfLeft, 0, CSng(Sheet.ColumnPoints(c)), loOrigin.Y)
                    g.DrawRectangle(SystemPens.ControlDark, loBox.X, loBox.Y, loBox.Width, loBox.Height)
                    g.DrawString(Range.ColumnName(c), loFont, SystemBrushes.ControlText, loBox, loFormat)
                Next
                For r As Integer = row1 To row2
                    Dim lfTop As Single = CSng(Sheet.RowTop(r) - loScroll.Y + loOrigin.Y)
                    Dim loBox As New RectangleF(0, lfTop, loOrigin.X, CSng(Sheet.RowHeight(r)))
                    g.DrawRectangle(SystemPens.ControlDark, loBox.X, loBox.Y, loBox.Width, loBox.Height)
                    g.DrawString((r + 1).ToString(CultureInfo.InvariantCulture), loFont, SystemBrushes.ControlText, loBox, loFormat)
                Next
                g.FillRectangle(SystemBrushes.Control, 0, 0, loOrigin.X, loOrigin.Y)
            End Using
        End Sub

        Private Sub DrawTabs(ByVal g As Graphics)
            g.FillRectangle(SystemBrushes.Control, 0, Me.ClientSize.Height - TAB_HEIGHT, Me.ClientSize.Width, TAB_HEIGHT)
            For i As Integer = 0 To moBook.SheetList.Count - 1
                Dim loTab As Rectangle = TabBounds(i)
                Dim lbActive As Boolean = moBook.SheetList.List(i) Is Sheet
                g.FillRectangle(If(lbActive, Brushes.White, SystemBrushes.ControlLight), loTab)
                g.DrawRectangle(SystemPens.ControlDark, loTab)
                TextRenderer.DrawText(g, moBook.SheetList.List(i).Name, Me.Font, loTab, SystemColors.ControlText, TextFormatFlags.HorizontalCenter Or TextFormatFlags.VerticalCenter)
            Next
        End Sub

#End Region

#Region " Selecting and editing "

        Protected Overrides Sub OnMouseDown(ByVal e As MouseEventArgs)
            MyBase.OnMouseDown(e)
            Me.Focus()
            If Sheet Is Nothing Then Return
            EndEdit(True)
            If ShowTabs AndAlso e.Y >= Me.ClientSize.Height - TAB_HEIGHT Then
                For i As Integer = 0 To moBook.SheetList.Count - 1
                    If TabBounds(i).Contains(e.Location) Then
                        moBook.SheetList.List(i).Select()
                        Me.AutoScrollPosition = Point.Empty
                        UpdateScrollSize()
                        Me.Invalidate()
                    End If
                Next
                Return
            End If
            Dim loCell As Point = CellAt(e.Location)
            If loCell.X >= 0 Then
                Sheet.ActiveCell = loCell
                Me.Invalidate()
            End If
        End Sub

        Protected Overrides Sub OnMouseDoubleClick(ByVal e As MouseEventArgs)
            MyBase.OnMouseDoubleClick(e)
            If Sheet IsNot Nothing AndAlso CellAt(e.Location).X >= 0 Then BeginEdit(Nothing)
        End Sub

        Protected Overrides Sub OnGotFocus(ByVal e As EventArgs)
            MyBase.OnGotFocus(e)
            Me.Invalidate()
        End Sub

        Protected Overrides Sub OnLostFocus(ByVal e As EventArgs)
            MyBase.OnLostFocus(e)
            Me.Invalidate()
        End Sub

        Protected Overrides Function IsInputKey(ByVal keyData As Keys) As Boolean
            Select Case keyData And Keys.KeyCode
                Case Keys.Left, Keys.Right, Keys.Up, Keys.Down, Keys.Enter, Keys.Tab
                    Return True
            End Select
            Return MyBase.IsInputKey(keyData)
        End Function

        Protected Overrides Sub OnKeyDown(ByVal e As KeyEventArgs)
            MyBase.OnKeyDown(e)
            If Sheet Is Nothing OrElse e.Handled Then Return
            Dim loCell As Point = Sheet.ActiveCell
            Select Case e.KeyCode
                Case Keys.Left : loCell.X = Math.Max(0, loCell.X - 1)
                Case Keys.Right, Keys.Tab : loCell.X = Math.Min(Worksheet.MAX_COLUMNS - 1, loCell.X + 1)
                Case Keys.Up : loCell.Y = Math.Max(0, loCell.Y - 1)
                Case Keys.Down, Keys.Enter : loCell.Y = Math.Min(Worksheet.MAX_ROWS - 1, loCell.Y + 1)
                Case Keys.F2
                    BeginEdit(Nothing)
                    Return
                Case Keys.Delete
                    If CanEdit() Then
                        Dim loTarget As Cell = Sheet.GetCell(loCell.Y, loCell.X)
                        If loTarget IsNot Nothing Then loTarget.Value = Nothing
                        Me.Invalidate()
                    End If
                    Return
                Case Else
                    Return
            End Select
            e.Handled = True
            Sheet.ActiveCell = loCell
            ScrollToCell(loCell)
            Me.Invalidate()
        End Sub

        Protected Overrides Sub OnKeyPress(ByVal e As KeyPressEventArgs)
            MyBase.OnKeyPress(e)
            If Sheet IsNot Nothing AndAlso Not e.Handled AndAlso Not Char.IsControl(e.KeyChar) Then
                e.Handled = True
                BeginEdit(e.KeyChar.ToString())
            End If
        End Sub

        Private Sub ScrollToCell(ByVal cell As Point)
            Dim loBounds As Rectangle = CellBounds(cell)
            Dim loOrigin As New Point(CInt(CellOrigin.X / mfPointsPerPixel), CInt(CellOrigin.Y / mfPointsPerPixel))
            Dim loScroll As New Point(-Me.AutoScrollPosition.X, -Me.AutoScrollPosition.Y)
            If loBounds.Right > Me.ClientSize.Width Then loScroll.X += loBounds.Right - Me.ClientSize.Width
            If loBounds.Left < loOrigin.X Then loScroll.X -= loOrigin.X - loBounds.Left
            Dim liBottom As Integer = Me.ClientSize.Height - If(ShowTabs, TAB_HEIGHT, 0)
            If loBounds.Bottom > liBottom Then loScroll.Y += loBounds.Bottom - liBottom
            If loBounds.Top < loOrigin.Y Then loScroll.Y -= loOrigin.Y - loBounds.Top
            If loScroll.X > Me.AutoScrollMinSize.Width OrElse loScroll.Y > Me.AutoScrollMinSize.Height Then
                Me.AutoScrollMinSize = New Size(Math.Max(Me.AutoScrollMinSize.Width, loScroll.X + Me.ClientSize.Width), Math.Max(Me.AutoScrollMinSize.Height, loScroll.Y + Me.ClientSize.Height))
            End If
            Me.AutoScrollPosition = loScroll
        End Sub

        ''' <summary>Whether the active cell may be edited: editing allowed and the cell not locked on a protected sheet.</summary>
        Private Function CanEdit() As Boolean
            If Not AllowEditCommands Then Return False
            If Sheet.IsProtected Then
                Dim loCell As Cell = Sheet.GetCell(Sheet.ActiveCell.Y, Sheet.ActiveCell.X)
                If loCell Is Nothing OrElse loCell.Style.Locked Then Return False
            End If
            Dim loArgs As New CellBeginEditEventArgs()
            RaiseEvent CellBeginEdit(Me, loArgs)
            Return Not loArgs.Cancel
        End Function

        ''' <summary>Opens an editor over the active cell, holding the typed text or the cell's value.</summary>
        Private Sub BeginEdit(ByVal typed As String)
            If moEditor IsNot Nothing OrElse Not CanEdit() Then Return
            moEditCell = Sheet.ActiveCell
            ScrollToCell(moEditCell)
            Dim loCell As Cell = Sheet.GetCell(moEditCell.Y, moEditCell.X)
            moEditor = New TextBox()
            moEditor.BorderStyle = BorderStyle.FixedSingle
            moEditor.Bounds = CellBounds(moEditCell)
            If loCell IsNot Nothing Then moEditor.Font = New Font(SheetRenderer.CellFont(loCell.Style).FontFamily, CSng(loCell.Style.FontSize))
            If typed IsNot Nothing Then
                moEditor.Text = typed
            ElseIf loCell IsNot Nothing AndAlso loCell.Value IsNot Nothing Then
                moEditor.Text = If(TypeOf loCell.Value Is Double, CDbl(loCell.Value).ToString("R", CultureInfo.CurrentCulture), Range.FormatValue(loCell.Value, "General"))
            End If
            Me.Controls.Add(moEditor)
            moEditor.Focus()
            moEditor.SelectionStart = moEditor.TextLength
        End Sub

        ''' <summary>Closes the editor; with commit, its text becomes the cell's value (a number when it reads as one).</summary>
        Private Sub EndEdit(ByVal commit As Boolean)
            If moEditor Is Nothing Then Return
            Dim loEditor As TextBox = moEditor
            moEditor = Nothing
            If commit AndAlso Sheet IsNot Nothing Then
                Dim ldNumber As Double
                Dim loValue As Object = loEditor.Text
                If loEditor.Text = String.Empty Then
                    loValue = Nothing
                ElseIf Double.TryParse(loEditor.Text, NumberStyles.Float Or NumberStyles.AllowThousands, CultureInfo.CurrentCulture, ldNumber) Then
                    loValue = ldNumber
                End If
                Sheet.GetOrAddCell(moEditCell.Y, moEditCell.X).Value = loValue
                UpdateScrollSize()
            End If
            Me.Controls.Remove(loEditor)
            loEditor.Dispose()
            Me.Focus()
            Me.Invalidate()
        End Sub

        Private Sub moEditor_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles moEditor.KeyDown
            Select Case e.KeyCode
                Case Keys.Enter, Keys.Tab
                    e.SuppressKeyPress = True
                    EndEdit(True)
                    OnKeyDown(New KeyEventArgs(e.KeyData))
                Case Keys.Escape
                    e.SuppressKeyPress = True
                    EndEdit(False)
            End Select
        End Sub

        Private Sub moEditor_LostFocus(ByVal sender As Object, ByVal e As EventArgs) Handles moEditor.LostFocus
            If moEditor Is sender Then EndEdit(True)
        End Sub

#End Region

#Region " Printing "

        ''' <summary>Prints the active sheet, after the print dialog when showDialog is True.</summary>
        Public Sub Print(ByVal showDialog As Boolean)
            If Sheet Is Nothing Then Throw New InvalidOperationException("There is no workbook to print.")
            SheetRenderer.Print(moBook, Sheet, showDialog, Me)
        End Sub

        Public Sub PrintPreview()
            If Sheet Is Nothing Then Throw New InvalidOperationException("There is no workbook to print.")
            SheetRenderer.PrintPreview(moBook, Sheet, Me)
        End Sub

#End Region

    End Class

End Namespace
