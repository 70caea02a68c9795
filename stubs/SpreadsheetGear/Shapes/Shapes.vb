' Stand-in for SpreadsheetGear (the in-memory workbook engine): the drawing objects of a
' worksheet (pictures, rectangles, charts), placed in points and drawn with System.Drawing.
Imports System.IO

Namespace SpreadsheetGear.Shapes

    Public Enum AutoShapeType
        Rectangle = 1
    End Enum

    Public Interface IShapes
        Inherits IEnumerable
        ReadOnly Property Count As Integer
        Default ReadOnly Property Item(ByVal index As Integer) As IShape
        Function AddPicture(ByVal filename As String, ByVal left As Double, ByVal top As Double, ByVal width As Double, ByVal height As Double) As IShape
        Function AddShape(ByVal type As AutoShapeType, ByVal left As Double, ByVal top As Double, ByVal width As Double, ByVal height As Double) As IShape
        Function AddChart(ByVal left As Double, ByVal top As Double, ByVal width As Double, ByVal height As Double) As IShape
    End Interface

    Public Interface IShape
        Property Name As String
        Property Left As Double
        Property Top As Double
        Property Width As Double
        Property Height As Double
        ReadOnly Property BottomRightCell As IRange
        ReadOnly Property Fill As IFillFormat
        ReadOnly Property Line As ILineFormat
        ''' <summary>The shape's chart; Nothing for a shape that is not a chart.</summary>
        ReadOnly Property Chart As SpreadsheetGear.Charts.IChart
        Sub Delete()
        ''' <summary>A picture of the shape alone, width by height pixels at 96 dots to the inch.</summary>
        Function GetImage(ByVal width As Integer, ByVal height As Integer) As Image
    End Interface

    Public Interface IFillFormat
        ReadOnly Property ForeColor As IColorFormat
    End Interface

    Public Interface ILineFormat
        ReadOnly Property ForeColor As IColorFormat
        ''' <summary>Line width in points.</summary>
        Property Weight As Double
    End Interface

    Public Interface IColorFormat
        Property RGB As Color
    End Interface

    Friend Class ShapeList
        Implements IShapes

        Private ReadOnly moSheet As Worksheet
        Private ReadOnly moList As New List(Of Shape)()

        Public Sub New(ByVal sheet As Worksheet)
            moSheet = sheet
        End Sub

        Friend ReadOnly Property List As List(Of Shape)
            Get
                Return moList
            End Get
        End Property

        Friend ReadOnly Property Sheet As Worksheet
            Get
                Return moSheet
            End Get
        End Property

        Public ReadOnly Property Count As Integer Implements IShapes.Count
            Get
                Return moList.Count
            End Get
        End Property

        Default Public ReadOnly Property Item(ByVal index As Integer) As IShape Implements IShapes.Item
            Get
                Return moList(index)
            End Get
        End Property

        Public Function AddPicture(ByVal filename As String, ByVal left As Double, ByVal top As Double, ByVal width As Double, ByVal height As Double) As IShape Implements IShapes.AddPicture
            Dim loShape As Shape = Add(ShapeKind.Picture, left, top, width, height)
            loShape.PictureData = File.ReadAllBytes(filename)
            loShape.Name = "Picture " & moList.Count
            Return loShape
        End Function

        ''' <summary>
        ''' This stub ignores the type argument and makes every auto shape a rectangle, while
        ''' SpreadsheetGear adds a shape of the type asked for.
        ''' </summary>
        Public Function AddShape(ByVal type As AutoShapeType, ByVal left As Double, ByVal top As Double, ByVal width As Double, ByVal height As Double) As IShape Implements IShapes.AddShape
            Dim loShape As Shape = Add(ShapeKind.Rectangle, left, top, width, height)
            loShape.Name = "Rectangle " & moList.Count
            Return loShape
        End Function

        Public Function AddChart(ByVal left As Double, ByVal top As Double, ByVal width As Double, ByVal height As Double) As IShape Implements IShapes.AddChart
            Dim loShape As Shape = Add(ShapeKind.Chart, left, top, width, height)
            loShape.ChartData = New SpreadsheetGear.Charts.Chart(moSheet)
            loShape.Name = "Chart " & moList.Count
            Return loShape
        End Function

        Friend Function Add(ByVal kind As ShapeKind, ByVal left As Double, ByVal top As Double, ByVal width As Double, ByVal height As Double) As Shape
            Dim loShape As New Shape(Me, kind)
            loShape.Left = left
            loShape.Top = top
            loShape.Width = width
            loShape.Height = height
            moList.Add(loShape)
            Return loShape
        End Function

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            ' A copy, so that a caller may delete shapes while it walks them.
            Return New List(Of Shape)(moList).GetEnumerator()
        End Function

    End Class

    Friend Enum ShapeKind
        Picture
        Rectangle
        Chart
    End Enum

    Friend Class Shape
        Implements IShape, IFillFormat, ILineFormat

        Private ReadOnly moOwner As ShapeList
        Private ReadOnly meKind As ShapeKind
        Private ReadOnly moFillColor As New ColorFormat(Color.White)
        Private ReadOnly moLineColor As New ColorFormat(Color.Black)
        Private moImage As Image

        Public Sub New(ByVal owner As ShapeList, ByVal kind As ShapeKind)
            moOwner = owner
            meKind = kind
        End Sub

        Friend ReadOnly Property Kind As ShapeKind
            Get
                Return meKind
            End Get
        End Property

        Friend PictureData As Byte()
        Friend ChartData As SpreadsheetGear.Charts.Chart

        Public Property Name As String = String.Empty Implements IShape.Name
        Public Property Left As Double Implements IShape.Left
        Public Property Top As Double Implements IShape.Top
        Public Property Width As Double Implements IShape.Width
        Public Property Height As Double Implements IShape.Height
        Public Property Weight As Double = 0.75 Implements ILineFormat.Weight

        ''' <summary>The cell under the shape's bottom right corner.</summary>
        Public ReadOnly Property BottomRightCell As IRange Implements IShape.BottomRightCell
            Get
                Dim ldOffset As Double
                Dim liRow As Integer = moOwner.Sheet.RowAt(Top + Height, ldOffset)
                Dim liColumn As Integer = moOwner.Sheet.ColumnAt(Left + Width, ldOffset)
                Return New Range(moOwner.Sheet, liRow, liColumn, liRow, liColumn)
            End Get
        End Property

        Public ReadOnly Property Fill As IFillFormat Implements IShape.Fill
            Get
                Return Me
            End Get
        End Property

        Public ReadOnly Property Line As ILineFormat Implements IShape.Line
            Get
                Return Me
            End Get
        End Property

        Private ReadOnly Property FillForeColor As IColorFormat Implements IFillFormat.ForeColor
            Get
                Return moFillColor
            End Get
        End Property

        Private ReadOnly Property LineForeColor As IColorFormat Implements ILineFormat.ForeColor
            Get
                Return moLineColor
            End Get
        End Property

        Friend ReadOnly Property FillColor As ColorFormat
            Get
                Return moFillColor
            End Get
        End Property

        Friend ReadOnly Property LineColor As ColorFormat
            Get
                Return moLineColor
            End Get
        End Property

        Public ReadOnly Property Chart As SpreadsheetGear.Charts.IChart Implements IShape.Chart
            Get
                Return ChartData
            End Get
        End Property

        Public Sub Delete() Implements IShape.Delete
            moOwner.List.Remove(Me)
        End Sub

        Public Function GetImage(ByVal width As Integer, ByVal height As Integer) As Image Implements IShape.GetImage
            ' A picture smaller than the shape is the shape drawn at its own size and shrunk.
            Dim ldScale As Double = Math.Min(1, Math.Min(width * 0.75 / Me.Width, height * 0.75 / Me.Height))
            Dim loImage As New Bitmap(Math.Max(1, width), Math.Max(1, height))
            loImage.SetResolution(96, 96)
            Using g As Graphics = Graphics.FromImage(loImage)
                g.Clear(Color.White)
                g.PageUnit = GraphicsUnit.Pixel
                g.ScaleTransform(CSng(96 / 72 * ldScale), CSng(96 / 72 * ldScale))
                Draw(g, New RectangleF(0, 0, CSng(width * 0.75 / ldScale), CSng(height * 0.75 / ldScale)))
            End Using
            Return loImage
        End Function

        ''' <summary>Draws the shape into a rectangle, on a Graphics whose world unit is the point.</summary>
        Friend Sub Draw(ByVal g As Graphics, ByVal bounds As RectangleF)
            Select Case meKind
                Case ShapeKind.Picture
                    If moImage Is Nothing AndAlso PictureData IsNot Nothing Then
                        moImage = Image.FromStream(New MemoryStream(PictureData))
                    End If
                    If moImage IsNot Nothing Then g.DrawImage(moImage, bounds)
                Case ShapeKind.Rectangle
                    Using loBrush As New SolidBrush(moFillColor.RGB)
                        g.FillRectangle(loBrush, bounds)
                    End Using
                    Using loPen As New Pen(moLineColor.RGB, CSng(Weight))
                        g.DrawRectangle(loPen, bounds.X, bounds.Y, bounds.Width, bounds.Height)
                    End Using
                Case ShapeKind.Chart
                    ChartData.Draw(g, bounds)
            End Select
        End Sub

    End Class

    Friend Class ColorFormat
        Implements IColorFormat

        Public Sub New(ByVal color As Color)
            RGB = color
        End Sub

        Public Property RGB As Color Implements IColorFormat.RGB
    End Class

End Namespace
