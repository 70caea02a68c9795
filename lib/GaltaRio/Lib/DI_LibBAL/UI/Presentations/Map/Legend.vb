Namespace GaltaRio.Lib.DI_LibBAL.UI.Presentations.Map

    ''' <summary>One class of a theme: its value range, the count of areas in it and how they are drawn.</summary>
    <Serializable()> _
    Public Class Legend

        Public Property Caption As String = ""
        ''' <summary>The range text shown in the legend, e.g. "10 - 20".</summary>
        Public Property Title As String = ""
        Public Property RangeFrom As Decimal
        Public Property RangeTo As Decimal
        Public Property ShapeCount As Integer
        Public Property Color As Color = Color.White
        ''' <summary>A System.Drawing.Drawing2D.HatchStyle value, for hatch themes.</summary>
        Public Property FillStyle As Integer
        Public Property MarkerType As MarkerStyle = MarkerStyle.Circle
        Public Property MarkerSize As Integer = 10
        Public Property MarkerFont As Font = New Font("Webdings", 10)
        Public Property MarkerChar As Char = "n"c
        ''' <summary>Path of the image drawn for the areas of this class; "" draws MarkerChar.</summary>
        Public Property SymbolImage As String = ""
        Public Property LabelVisible As Boolean
        Public Property LabelField As String = "1"
        Public Property LabelMultiRow As Boolean
        Public Property LabelIndented As Boolean

        Public Function Clone() As Legend
            Dim oLegend As Legend = CType(Me.MemberwiseClone(), Legend)
            oLegend.MarkerFont = CType(Me.MarkerFont.Clone(), Font)
            Return oLegend
        End Function

    End Class

End Namespace
