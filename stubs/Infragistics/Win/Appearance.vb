' Stand-in for the Infragistics.Win Appearance and FontData objects: the colours, alignment, image
' and font weight that the grid stand-in (UltraWinGrid.UltraGrid) uses when it paints a cell,
' row or header. Gradient, border and trimming values are held only.
Imports System.ComponentModel

Namespace Infragistics.Win

    Public Class Appearance

        Private ReadOnly moBag As SettingBag
        Private ReadOnly moFontData As FontData

        Friend Event Changed As EventHandler

        Public Sub New()
            moBag = New SettingBag(AddressOf OnChanged)
            moFontData = New FontData(AddressOf OnChanged)
        End Sub

        Private Sub OnChanged()
            RaiseEvent Changed(Me, EventArgs.Empty)
        End Sub

        Public Property BackColor() As Color
            Get
                Return moBag.GetValue("BackColor", Color.Empty)
            End Get
            Set(ByVal value As Color)
                moBag.SetValue("BackColor", value)
            End Set
        End Property

        Public Property BackColor2() As Color
            Get
                Return moBag.GetValue("BackColor2", Color.Empty)
            End Get
            Set(ByVal value As Color)
                moBag.SetValue("BackColor2", value)
            End Set
        End Property

        Public Property ForeColor() As Color
            Get
                Return moBag.GetValue("ForeColor", Color.Empty)
            End Get
            Set(ByVal value As Color)
                moBag.SetValue("ForeColor", value)
            End Set
        End Property

        Public Property BorderColor() As Color
            Get
                Return moBag.GetValue("BorderColor", Color.Empty)
            End Get
            Set(ByVal value As Color)
                moBag.SetValue("BorderColor", value)
            End Set
        End Property

        Public Property BackGradientStyle() As GradientStyle
            Get
                Return moBag.GetValue("BackGradientStyle", GradientStyle.Default)
            End Get
            Set(ByVal value As GradientStyle)
                moBag.SetValue("BackGradientStyle", value)
            End Set
        End Property

        Public Property BackGradientAlignment() As GradientAlignment
            Get
                Return moBag.GetValue("BackGradientAlignment", GradientAlignment.Default)
            End Get
            Set(ByVal value As GradientAlignment)
                moBag.SetValue("BackGradientAlignment", value)
            End Set
        End Property

        Public Property TextHAlign() As HAlign
            Get
                Return moBag.GetValue("TextHAlign", HAlign.Default)
            End Get
            Set(ByVal value As HAlign)
                moBag.SetValue("TextHAlign", value)
            End Set
        End Property

        Public Property TextTrimming() As TextTrimming
            Get
                Return moBag.GetValue("TextTrimming", TextTrimming.Default)
            End Get
            Set(ByVal value As TextTrimming)
                moBag.SetValue("TextTrimming", value)
            End Set
        End Property

        Public Property Image() As System.Drawing.Image
            Get
                Return moBag.GetValue(Of System.Drawing.Image)("Image", Nothing)
            End Get
            Set(ByVal value As System.Drawing.Image)
                moBag.SetValue("Image", value)
            End Set
        End Property

        Public Property ImageHAlign() As HAlign
            Get
                Return moBag.GetValue("ImageHAlign", HAlign.Default)
            End Get
            Set(ByVal value As HAlign)
                moBag.SetValue("ImageHAlign", value)
            End Set
        End Property

        Public Property AlphaLevel() As Short
            Get
                Return moBag.GetValue(Of Short)("AlphaLevel", 0)
            End Get
            Set(ByVal value As Short)
                moBag.SetValue("AlphaLevel", value)
            End Set
        End Property

        Public ReadOnly Property FontData() As FontData
            Get
                Return moFontData
            End Get
        End Property

    End Class

    ''' <summary>
    ''' Only Bold and SizeInPoints exist here; the library's FontData also carries Name, Italic,
    ''' Underline and Strikeout.
    ''' </summary>
    <TypeConverter(GetType(ExpandableObjectConverter))>
    Public Class FontData

        Private ReadOnly moBag As SettingBag

        Friend Sub New(ByVal changed As Action)
            moBag = New SettingBag(changed)
        End Sub

        Public Property Bold() As DefaultableBoolean
            Get
                Return moBag.GetValue("Bold", DefaultableBoolean.Default)
            End Get
            Set(ByVal value As DefaultableBoolean)
                moBag.SetValue("Bold", value)
            End Set
        End Property

        Public Property SizeInPoints() As Single
            Get
                Return moBag.GetValue(Of Single)("SizeInPoints", 0)
            End Get
            Set(ByVal value As Single)
                moBag.SetValue("SizeInPoints", value)
            End Set
        End Property

    End Class

End Namespace
