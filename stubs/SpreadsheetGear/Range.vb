' Stand-in for SpreadsheetGear (the in-memory workbook engine): ranges of cells with their
' values, text, formats and sizes. Rows and columns are zero-based.
Imports System.Globalization

Namespace SpreadsheetGear

    Public Enum HAlign
        General = 0
        Left = 1
        Center = 2
        Right = 3
    End Enum

    Public Enum VAlign
        Top = 0
        Center = 1
        Bottom = 2
    End Enum

    Partial Public Interface IRange
        Default ReadOnly Property Item(ByVal row As Integer, ByVal column As Integer) As IRange
        Default ReadOnly Property Item(ByVal address As String) As IRange
        ReadOnly Property Address As String
        ReadOnly Property Row As Integer
        Property Value As Object
        Property RowHeight As Double
        ReadOnly Property Width As Double
        ReadOnly Property Height As Double
        Sub [Select]()
    End Interface

    Partial Friend Class Range
        Implements IRange

        Private ReadOnly moSheet As Worksheet
        Private ReadOnly miRow1 As Integer
        Private ReadOnly miColumn1 As Integer
        Private ReadOnly miRow2 As Integer
        Private ReadOnly miColumn2 As Integer

        Public Sub New(ByVal sheet As Worksheet, ByVal row1 As Integer, ByVal column1 As Integer, ByVal row2 As Integer, ByVal column2 As Integer)
            moSheet = sheet
            miRow1 = Math.Min(row1, row2)
            miColumn1 = Math.Min(column1, column2)
            miRow2 = Math.Max(row1, row2)
            miColumn2 = Math.Max(column1, column2)
        End Sub

#Region " Addresses "

        ''' <summary>"A" for column 0, "AA" for column 26.</summary>
        Friend Shared Function ColumnName(ByVal column As Integer) As String
            Dim lsName As String = String.Empty
            column += 1
            Do While column > 0
                Dim liDigit As Integer = (column - 1) Mod 26
                lsName = ChrW(AscW("A"c) + liDigit) & lsName
                column = (column - liDigit - 1) \ 26
            Loop
            Return lsName
        End Function

        ''' <summary>Reads "B3", "$B$3", "A1:C9", "A:C" or "2:4" into zero-based corners.</summary>
        Friend Shared Sub ParseAddress(ByVal address As String, ByRef row1 As Integer, ByRef column1 As Integer, ByRef row2 As Integer, ByRef column2 As Integer)
            Dim lsParts As String() = address.Replace("$", "").ToUpperInvariant().Split(":"c)
            ParseCell(lsParts(0), row1, column1, True)
            ParseCell(lsParts(lsParts.Length - 1), row2, column2, False)
        End Sub

        Private Shared Sub ParseCell(ByVal text As String, ByRef row As Integer, ByRef column As Integer, ByVal isStart As Boolean)
            Dim liSplit As Integer = 0
            Do While liSplit < text.Length AndAlso Char.IsLetter(text(liSplit))
                liSplit += 1
            Loop
            If liSplit = 0 Then
                column = If(isStart, 0, SpreadsheetGear.Worksheet.MAX_COLUMNS - 1)
            Else
                column = 0
                For Each lcLetter As Char In text.Substring(0, liSplit)
                    column = column * 26 + (AscW(lcLetter) - AscW("A"c) + 1)
                Next
                column -= 1
            End If
            If liSplit = text.Length Then
                row = If(isStart, 0, SpreadsheetGear.Worksheet.MAX_ROWS - 1)
            Else
                row = Integer.Parse(text.Substring(liSplit), CultureInfo.InvariantCulture) - 1
            End If
            If column < 0 OrElse row < 0 Then Throw New ArgumentException("Invalid cell address: " & text)
        End Sub

        Public ReadOnly Property Address As String Implements IRange.Address
            Get
                Dim lsAddress As String = "$" & ColumnName(miColumn1) & "$" & (miRow1 + 1)
                If miRow2 <> miRow1 OrElse miColumn2 <> miColumn1 Then
                    lsAddress &= ":$" & ColumnName(miColumn2) & "$" & (miRow2 + 1)
                End If
                Return lsAddress
            End Get
        End Property

#End Region

#Region " Cells of the range "

        ''' <summary>The cell at a row and column counted from the range's top left corner.</summary>
        Default Public ReadOnly Property Item(ByVal row As Integer, ByVal column As Integer) As IRange Implements IRange.Item
            Get
                Return New Range(moSheet, miRow1 + row, miColumn1 + column, miRow1 + row, miColumn1 + column)
            End Get
        End Property

        ''' <summary>The cells at an address, counted from the range's top left corner.</summary>
        Default Public ReadOnly Property Item(ByVal address As String) As IRange Implements IRange.Item
            Get
                Dim liRow1, liColumn1, liRow2, liColumn2 As Integer
                ParseAddress(address, liRow1, liColumn1, liRow2, liColumn2)
                Return New Range(moSheet, miRow1 + liRow1, miColumn1 + liColumn1, miRow1 + liRow2, miColumn1 + liColumn2)
            End Get
        End Property

        Friend ReadOnly Property Sheet As Worksheet
            Get
                Return moSheet
            End Get
        End Property

        Public ReadOnly Property Row As Integer Implements IRange.Row
            Get
                Return miRow1
            End Get
        End Property

        Public ReadOnly Property Column As Integer
            Get
                Return miColumn1
            End Get
        End Property

        Friend ReadOnly Property LastRow As Integer
            Get
                Return miRow2
            End Get
        End Property

        Friend ReadOnly Property LastColumn As Integer
            Get
                Return miColumn2
            End Get
        End Property

        Public ReadOnly Property RowCount As Integer
            Get
                Return miRow2 - miRow1 + 1
            End Get
        End Property

        Public ReadOnly Property ColumnCount As Integer
            Get
                Return miColumn2 - miColumn1 + 1
            End Get
        End Property

#End Region

#Region " Values "

        ''' <summary>
        ''' A one-cell range gives its value (a Double, String, Boolean or Nothing); a larger one
        ''' gives an Object(,) of its cells. Setting an array fills the cells from it; setting a
        ''' single value writes it to every cell. Numbers and dates are held as Double.
        ''' </summary>
        Public Property Value As Object Implements IRange.Value
            Get
                If RowCount = 1 AndAlso ColumnCount = 1 Then Return CellValue(miRow1, miColumn1)
                Dim loValues(RowCount - 1, ColumnCount - 1) As Object
                For liRow As Integer = 0 To RowCount - 1
                    For liColumn As Integer = 0 To ColumnCount - 1
                        loValues(liRow, liColumn) = CellValue(miRow1 + liRow, miColumn1 + liColumn)
                    Next
                Next
                Return loValues
            End Get
            Set(ByVal value As Object)
                Dim loArray As Array = TryCast(value, Array)
                For liRow As Integer = 0 To RowCount - 1
                    For liColumn As Integer = 0 To ColumnCount - 1
                        Dim loValue As Object = value
                        If loArray IsNot Nothing AndAlso loArray.Rank = 2 Then
                            If liRow > loArray.GetUpperBound(0) - loArray.GetLowerBound(0) OrElse liColumn > loArray.GetUpperBound(1) - loArray.GetLowerBound(1) Then Continue For
                            loValue = loArray.GetValue(loArray.GetLowerBound(0) + liRow, loArray.GetLowerBound(1) + liColumn)
                        ElseIf loArray IsNot Nothing Then
                            If liColumn > loArray.Length - 1 Then Continue For
                            loValue = loArray.GetValue(loArray.GetLowerBound(0) + liColumn)
                        End If
                        moSheet.GetOrAddCell(miRow1 + liRow, miColumn1 + liColumn).Value = ToCellValue(loValue)
                    Next
                Next
            End Set
        End Property

        Private Function CellValue(ByVal row As Integer, ByVal column As Integer) As Object
            Dim loCell As Cell = moSheet.GetCell(row, column)
            Return If(loCell Is Nothing, Nothing, loCell.Value)
        End Function

        Friend Shared Function ToCellValue(ByVal value As Object) As Object
            If value Is Nothing OrElse TypeOf value Is DBNull Then Return Nothing
            If TypeOf value Is String OrElse TypeOf value Is Boolean OrElse TypeOf value Is Double Then Return value
            If TypeOf value Is DateTime Then Return CDate(value).ToOADate()
            If TypeOf value Is Char Then Return value.ToString()
            If TypeOf value Is IConvertible AndAlso IsNumeric(value) Then Return Convert.ToDouble(value, CultureInfo.InvariantCulture)
            Return value.ToString()
        End Function

        Private Shared ReadOnly moFormatter As New NPOI.SS.UserModel.DataFormatter(CultureInfo.InvariantCulture)

        Friend Shared Function FormatValue(ByVal value As Object, ByVal numberFormat As String) As String
            If value Is Nothing Then Return String.Empty
            If TypeOf value Is Boolean Then Return If(CBool(value), "TRUE", "FALSE")
            If TypeOf value Is Double Then
                If String.IsNullOrEmpty(numberFormat) OrElse numberFormat = "General" Then
                    ' For the General format this stub prints up to ten decimal places in the
                    ' current culture, so 1E+20 comes out as 100000000000000000000, unlike Excel's
                    ' General format, which keeps about eleven characters and switches to
                    ' scientific notation for large numbers.
                    Return CDbl(value).ToString("0.##########", CultureInfo.CurrentCulture)
                End If
                Return moFormatter.FormatRawCellContents(CDbl(value), -1, numberFormat)
            End If
            Return value.ToString()
        End Function

#End Region

#Region " Sizes "

        ''' <summary>The first row's height in points; setting it sets every row of the range.</summary>
        Public Property RowHeight As Double Implements IRange.RowHeight
            Get
                Return moSheet.RowHeight(miRow1)
            End Get
            Set(ByVal value As Double)
                For liRow As Integer = miRow1 To miRow2
                    moSheet.RowHeight(liRow) = value
                Next
            End Set
        End Property

        ''' <summary>The first column's width in characters; setting it sets every column of the range.</summary>
        Public Property ColumnWidth As Double
            Get
                Return moSheet.ColumnWidth(miColumn1)
            End Get
            Set(ByVal value As Double)
                For liColumn As Integer = miColumn1 To miColumn2
                    moSheet.ColumnWidth(liColumn) = value
                Next
            End Set
        End Property

        Public ReadOnly Property Left As Double
            Get
                Return moSheet.ColumnLeft(miColumn1)
            End Get
        End Property

        Public ReadOnly Property Top As Double
            Get
                Return moSheet.RowTop(miRow1)
            End Get
        End Property

        ''' <summary>Width in points.</summary>
        Public ReadOnly Property Width As Double Implements IRange.Width
            Get
                Return moSheet.ColumnLeft(miColumn2 + 1) - moSheet.ColumnLeft(miColumn1)
            End Get
        End Property

        ''' <summary>Height in points.</summary>
        Public ReadOnly Property Height As Double Implements IRange.Height
            Get
                Return moSheet.RowTop(miRow2 + 1) - moSheet.RowTop(miRow1)
            End Get
        End Property

#End Region

        ''' <summary>Makes the range's sheet active and its top left cell the active cell.</summary>
        Public Sub [Select]() Implements IRange.Select
            moSheet.Select()
            moSheet.ActiveCell = New Point(miColumn1, miRow1)
        End Sub

    End Class

End Namespace
