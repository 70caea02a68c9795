Namespace GaltaRio.Lib.DI_LibBAL.UI.Presentations.Map

    ''' <summary>The classes of a theme, lowest range first; the last one is the missing-value class.</summary>
    <Serializable()> _
    Public Class Legends
        Inherits List(Of Legend)

        Public Function Clone() As Legends
            Dim oLegends As New Legends
            For Each oLegend As Legend In Me
                oLegends.Add(oLegend.Clone())
            Next
            Return oLegends
        End Function

    End Class

End Namespace
