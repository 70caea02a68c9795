Namespace GaltaRio.Lib.DI_LibBAL.UI.Presentations.Map

    ''' <summary>A label the user has moved or restyled for one area of a layer (Layer.ModifiedLabels).</summary>
    <Serializable()> _
    Public Class CustomLabel

        Public Property AreaId As String = ""
        Public Property Caption As String = ""
        Public Property Visible As Boolean = True
        Public Property LabelField As String = "1"
        Public Property MultiRow As Boolean
        Public Property Indent As Boolean
        Public Property LabelFont As Font = New Font("Arial", 8)
        Public Property ForeColor As Color = Color.Black
        Public Property LabelCase As LabelCase = LabelCase.Normal
        Public Property LabelCharacterSpacing As Integer
        Public Property LeaderVisible As Boolean
        Public Property LeaderColor As Color = Color.Black
        ''' <summary>A System.Drawing.Drawing2D.DashStyle value.</summary>
        Public Property LeaderStyle As Integer
        Public Property LeaderWidth As Integer = 1
        ''' <summary>The label's box, in map coordinates.</summary>
        Public Property PlaceHolder As RectangleF
        ''' <summary>The point the leader line starts from, in map coordinates.</summary>
        Public Property DrawPoint As PointF

    End Class

End Namespace
