Namespace GaltaRio.Lib.DI_LibBAL.UI.Presentations.Map

    ''' <summary>The value a theme shows for one area (Theme.AreaIndexes, keyed by area ID).</summary>
    <Serializable()> _
    Public Class AreaInfo

        Public Property AreaName As String = ""
        Public Property Time As String = ""
        Public Property DataValue As Decimal

    End Class

End Namespace
