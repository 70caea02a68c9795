' Stand-in for SpreadsheetGear (the in-memory workbook engine): the format of a range (font,
' fill, alignment, wrapping, number format, borders, column width), merging and clearing. Setting
' a format sets it on every cell of the range; reading it gives the top left cell's.
Namespace SpreadsheetGear

    Partial Public Interface IRange
        ''' <summary>The cells from row1, column1 to row2, column2, counted from the range's top left corner.</summary>
        Default ReadOnly Property Item(ByVal row1 As Integer, ByVal column1 As Integer, ByVal row2 As Integer, ByVal column2 As Integer) As IRange
        ReadOnly Property Font As IFont
        ReadOnly Property Interior As IInterior
        ReadOnly Property Borders As IBorders
        Property HorizontalAlignment As HAlign
        Property VerticalAlignment As VAlign
        Property WrapText As Boolean
        Property NumberFormat As String
        Property ColumnWidth As Double
        Sub Merge()
        Sub Clear()
    End Interface

    Public Interface IFont
        Property Name As String
        Property Size As Double
        Property Bold As Boolean
        Property Italic As Boolean
        Property Underline As Boolean
        Property Color As Color
    End Interface

    Public Interface IInterior
        Property Color As Color
    End Interface

    ''' <summary>The four edges of every cell of the range.</summary>
    Public Interface IBorders
        Property LineStyle As LineStyle
        Property Weight As BorderWeight
        Property Color As Color
    End Interface

    Partial Friend Class Range
        Implements IFont, IInterior, IBorders

        Private ReadOnly Property FirstStyle As CellStyle
            Get
                Dim loCell As Cell = moSheet.GetCell(miRow1, miColumn1)
                Return If(loCell Is Nothing, New CellStyle(), loCell.Style)
            End Get
        End Property

        Private Sub SetStyle(ByVal change As Action(Of CellStyle))
            For liRow As Integer = miRow1 To miRow2
                For liColumn As Integer = miColumn1 To miColumn2
                    change(moSheet.GetOrAddCell(liRow, liColumn).Style)
                Next
            Next
        End Sub

        Default Public ReadOnly Property Item(ByVal row1 As Integer, ByVal column1 As Integer, ByVal row2 As Integer, ByVal column2 As Integer) As IRange Implements IRange.Item
            Get
                Return New Range(moSheet, miRow1 + row1, miColumn1 + column1, miRow1 + row2, miColumn1 + column2)
            End Get
        End Property

        Public ReadOnly Property Font As IFont Implements IRange.Font
            Get
                Return Me
            End Get
        End Property

        Public ReadOnly Property Interior As IInterior Implements IRange.Interior
            Get
                Return Me
            End Get
        End Property

        Public ReadOnly Property Borders As IBorders Implements IRange.Borders
            Get
                Return Me
            End Get
        End Property

        Public Property HorizontalAlignment As HAlign Implements IRange.HorizontalAlignment
            Get
                Return FirstStyle.HorizontalAlignment
            End Get
            Set(ByVal value As HAlign)
                SetStyle(Sub(s) s.HorizontalAlignment = value)
            End Set
        End Property

        Public Property VerticalAlignment As VAlign Implements IRange.VerticalAlignment
            Get
                Return FirstStyle.VerticalAlignment
            End Get
            Set(ByVal value As VAlign)
                SetStyle(Sub(s) s.VerticalAlignment = value)
            End Set
        End Property

        Public Property WrapText As Boolean Implements IRange.WrapText
            Get
                Return FirstStyle.WrapText
            End Get
            Set(ByVal value As Boolean)
                SetStyle(Sub(s) s.WrapText = value)
            End Set
        End Property

        Public Property NumberFormat As String Implements IRange.NumberFormat
            Get
                ' When the cells of the range hold different number formats, this stub still gives
                ' the top left cell's, while SpreadsheetGear gives null.
                Return FirstStyle.NumberFormat
            End Get
            Set(ByVal value As String)
                SetStyle(Sub(s) s.NumberFormat = value)
            End Set
        End Property

        Private Property RangeColumnWidth As Double Implements IRange.ColumnWidth
            Get
                Return ColumnWidth
            End Get
            Set(ByVal value As Double)
                ColumnWidth = value
            End Set
        End Property

        ''' <summary>Joins the range into one merged area, replacing the merged areas it overlaps.</summary>
        Public Sub Merge() Implements IRange.Merge
            Dim loArea As Rectangle = Rectangle.FromLTRB(miColumn1, miRow1, miColumn2 + 1, miRow2 + 1)
            moSheet.Merges.RemoveAll(Function(m) m.IntersectsWith(loArea))
            moSheet.Merges.Add(loArea)
        End Sub

        ''' <summary>Empties the range: the values and formats of its cells, and the merged areas it overlaps.</summary>
        Public Sub Clear() Implements IRange.Clear
            Dim loArea As Rectangle = Rectangle.FromLTRB(miColumn1, miRow1, miColumn2 + 1, miRow2 + 1)
            moSheet.RemoveCells(loArea)
            moSheet.Merges.RemoveAll(Function(m) m.IntersectsWith(loArea))
        End Sub

#Region " Font "

        Private Property FontName As String Implements IFont.Name
            Get
                Return FirstStyle.FontName
            End Get
            Set(ByVal value As String)
                SetStyle(Sub(s) s.FontName = value)
            End Set
        End Property

        Private Property FontSize As Double Implements IFont.Size
            Get
                Return FirstStyle.FontSize
            End Get
            Set(ByVal value As Double)
                SetStyle(Sub(s) s.FontSize = value)
            End Set
        End Property

        Private Property FontBold As Boolean Implements IFont.Bold
            Get
                Return FirstStyle.Bold
            End Get
            Set(ByVal value As Boolean)
                SetStyle(Sub(s) s.Bold = value)
            End Set
        End Property

        Private Property FontItalic As Boolean Implements IFont.Italic
            Get
                Return FirstStyle.Italic
            End Get
            Set(ByVal value As Boolean)
                SetStyle(Sub(s) s.Italic = value)
            End Set
        End Property

        Private Property FontUnderline As Boolean Implements IFont.Underline
            Get
                Return FirstStyle.Underline
            End Get
            Set(ByVal value As Boolean)
                SetStyle(Sub(s) s.Underline = value)
            End Set
        End Property

        Private Property FontColor As Color Implements IFont.Color
            Get
                Return FirstStyle.FontColor
            End Get
            Set(ByVal value As Color)
                SetStyle(Sub(s) s.FontColor = value)
            End Set
        End Property

#End Region

#Region " Fill and borders "

        Private Property FillColor As Color Implements IInterior.Color
            Get
                Return FirstStyle.FillColor
            End Get
            Set(ByVal value As Color)
                SetStyle(Sub(s) s.FillColor = value)
            End Set
        End Property

        Private Property BorderLineStyle As LineStyle Implements IBorders.LineStyle
            Get
                Return FirstStyle.Borders(0).LineStyle
            End Get
            Set(ByVal value As LineStyle)
                SetStyle(Sub(s) Array.ForEach(s.Borders, Sub(b) b.LineStyle = value))
            End Set
        End Property

        Private Property EdgeWeight As BorderWeight Implements IBorders.Weight
            Get
                Return FirstStyle.Borders(0).Weight
            End Get
            Set(ByVal value As BorderWeight)
                SetStyle(Sub(s) Array.ForEach(s.Borders, Sub(b) b.Weight = value))
            End Set
        End Property

        Private Property EdgeColor As Color Implements IBorders.Color
            Get
                Return FirstStyle.Borders(0).Color
            End Get
            Set(ByVal value As Color)
                SetStyle(Sub(s) Array.ForEach(s.Borders, Sub(b) b.Color = value))
            End Set
        End Property

#End Region

    End Class

End Namespace

Namespace SpreadsheetGear.Drawing

    ''' <summary>A picture of a range: its cells and the sheet's shapes, at 96 dots to the inch.</summary>
    Public Class Image

        Private ReadOnly moRange As Range

        Public Sub New(ByVal range As IRange)
            moRange = DirectCast(range, Range)
        End Sub

        Public Function GetBitmap() As Bitmap
            Dim loSheet As Worksheet = moRange.Sheet
            Return SheetRenderer.RenderImage(loSheet.Book, loSheet, New RectangleF(CSng(moRange.Left), CSng(moRange.Top), CSng(moRange.Width), CSng(moRange.Height)))
        End Function

    End Class

End Namespace
