Namespace GaltaRio.Lib.DI_LibBAL.UI.Presentations.Map

    ''' <summary>Font, colour, angle and offset of the data or axis labels of a chart theme.</summary>
    <Serializable()> _
    Public Class CustomLabelSetting

        Public Property LabelFont As Font = New Font("Arial", 7)
        Public Property LabelColor As Color = Color.Black
        ''' <summary>Degrees; 0 horizontal, 90 vertical.</summary>
        Public Property TextOrientationAngle As Integer
        Public Property YOffset As Integer

    End Class

End Namespace
