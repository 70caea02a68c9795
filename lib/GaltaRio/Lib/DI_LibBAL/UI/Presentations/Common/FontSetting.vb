Imports System.Xml.Serialization

Namespace GaltaRio.Lib.DI_LibBAL.UI.Presentations.Common

    ''' <summary>
    ''' Font, colours, alignment, border and the display flags of one element of a presentation
    ''' (the "FontTemplate" of a style template section, or the format of one area level).
    ''' Colours are kept as HTML text in the XML.
    ''' </summary>
    Public Class FontSetting

        ''' <summary>Border drawn around a cell or chart element. None and NoBorder are one value.</summary>
        Public Enum CellBorderStyle
            None = 0
            NoBorder = 0
            ContinuousLine = 1
            Sunken = 2
        End Enum

#Region "Constructors"

        Public Sub New()
        End Sub

        Public Sub New(ByVal fontName As String, ByVal fontStyle As FontStyle, ByVal fontSize As Single, ByVal foreColor As Color, ByVal backColor As Color, ByVal textAlignment As StringAlignment)
            Me.FontName = fontName
            Me.FontStyle = fontStyle
            Me.FontSize = fontSize
            Me.ForeColor = foreColor
            Me.BackColor = backColor
            Me.TextAlignment = textAlignment
        End Sub

        Public Sub New(ByVal fontName As String, ByVal fontStyle As FontStyle, ByVal fontSize As Single, ByVal foreColor As Color, ByVal backColor As Color, ByVal textAlignment As StringAlignment, ByVal show As Boolean)
            Me.New(fontName, fontStyle, fontSize, foreColor, backColor, textAlignment)
            Me.Show = show
        End Sub

        Public Sub New(ByVal font As Font, ByVal foreColor As Color, ByVal backColor As Color)
            Me.New(font.Name, font.Style, font.Size, foreColor, backColor, StringAlignment.Near)
        End Sub

#End Region

#Region "Font and colours"

        Public Property FontName As String = "Arial"
        Public Property FontStyle As FontStyle = FontStyle.Regular
        Public Property FontSize As Single = 8
        Public Property TextAlignment As StringAlignment = StringAlignment.Near

        <XmlIgnore()>
        Public Property ForeColor As Color = Color.Black

        <XmlIgnore()>
        Public Property BackColor As Color = Color.White

        <XmlElement("ForeColor")>
        Public Property ForeColorHtml As String
            Get
                Return ToHtml(ForeColor)
            End Get
            Set(ByVal value As String)
                ForeColor = ColorTranslator.FromHtml(value)
            End Set
        End Property

        <XmlElement("BackColor")>
        Public Property BackColorHtml As String
            Get
                Return ToHtml(BackColor)
            End Get
            Set(ByVal value As String)
                BackColor = ColorTranslator.FromHtml(value)
            End Set
        End Property

        Public Property ShowBackColor As Boolean

        ''' <summary>A colour as HTML text, always "#RRGGBB" for an opaque colour so that equal colours give equal text.</summary>
        Friend Shared Function ToHtml(ByVal color As Color) As String
            If color.A < 255 Then Return ColorTranslator.ToHtml(color)
            Return String.Format("#{0:X2}{1:X2}{2:X2}", color.R, color.G, color.B)
        End Function

        ''' <summary>Alternate row colours (HTML), used when ShowAlternateColor is on.</summary>
        Public Property ShowAlternateColor As Boolean
        Public Property AlternateBackColor1 As String = "#FFFFFF"
        Public Property AlternateBackColor2 As String = "#F0F0F0"

#End Region

#Region "Border and size"

        Public Property BorderStyle As CellBorderStyle = CellBorderStyle.None
        Public Property BorderSize As Integer = 1
        Public Property BorderColor As String = "#000000"
        Public Property RowHeight As Integer
        Public Property ColumnWidth As Integer = 100
        Public Property WordWrap As Boolean

#End Region

#Region "Display"

        Public Property Show As Boolean = True
        Public Property Inline As Boolean
        Public Property TableFootnoteInLine As FootNoteDisplayStyle = FootNoteDisplayStyle.Separate
        Public Property GraphFootnoteInLine As FootNoteDisplayStyle = FootNoteDisplayStyle.Hidden

        Public Property FormatDataValue As Boolean
        Public Property RoundDataValues As Boolean
        Public Property DecimalPlace As Integer = 2

#End Region

    End Class

End Namespace
