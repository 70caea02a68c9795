Namespace GaltaRio.Lib.DI_LibBAL.UI.Presentations.Map

    ''' <summary>A saved view of the map: a name and the extent it shows.</summary>
    <Serializable()> _
    Public Class Inset

        Public Property Name As String = ""
        Public Property Extent As RectangleF
        Public Property Visible As Boolean = True
        <NonSerialized()> Private moInsetImage As Image

        ''' <summary>The last image drawn for this inset; Nothing until one is drawn.</summary>
        Public Property InsetImage As Image
            Get
                Return moInsetImage
            End Get
            Set(ByVal value As Image)
                moInsetImage = value
            End Set
        End Property

    End Class

End Namespace
