Namespace GaltaRio.UC.DI_UCTreeControl

    ''' <summary>A checked node of a tree: its element NId, caption and parent NId (kept in presentations).</summary>
    <Serializable()> _
    Public Class NodeInfo
        Public Property NId As Integer
        Public Property Name As String = String.Empty
        Public Property ParentNId As Integer = -1
    End Class

End Namespace
