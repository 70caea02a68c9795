Imports System.Drawing.Drawing2D

Namespace GaltaRio.Lib.DI_LibBAL.UI.Presentations.Map

    ''' <summary>How the areas of one value of a custom feature layer are drawn: symbol, label and fill.</summary>
    <Serializable()> _
    Public Class FeatureInfo

        Public Sub New(ByVal caption As String)
            Me.Caption = caption
        End Sub

        Public Property Caption As String = ""
        Public Property SymbolSet As Boolean
        Public Property SymbolChar As Char = "n"c
        Public Property SymbolFont As Font = New Font("Webdings", 10)
        Public Property SymbolColor As Color = Color.Black
        Public Property SymbolSize As Integer = 10
        ''' <summary>An image drawn instead of SymbolChar; Nothing draws the character.</summary>
        Public Property SymbolImage As Image
        Public Property LabelSet As Boolean
        Public Property LabelFont As Font = New Font("Arial", 8)
        Public Property LabelColor As Color = Color.Black
        Public Property FillSet As Boolean
        Public Property FillColor As Color = Color.LightGray
        Public Property FillStyle As FillStyle = FillStyle.Solid
        Public Property BorderColor As Color = Color.Black
        Public Property BorderStyle As DashStyle = DashStyle.Solid
        Public Property BorderSize As Single = 1

    End Class

End Namespace
