Imports System.Drawing.Drawing2D

Namespace GaltaRio.Lib.DI_LibBAL.UI.Presentations.Map

    ''' <summary>A layer of shapes read from a shapefile, keyed by area ID, with its style and label settings.
    ''' New Layer() carries the default label settings.</summary>
    <Serializable()> _
    Public Class Layer

#Region " Identity "

        Public Property ID As String = ""
        Public Property LayerName As String = ""
        ''' <summary>Folder of the layer's shapefile.</summary>
        Public Property LayerPath As String = ""
        Public Property LayerType As ShapeType = ShapeType.Polygon
        Public Property Visible As Boolean = True
        ''' <summary>True for the disputed-boundary layers.</summary>
        Public Property IsDIB As Boolean
        ''' <summary>True for a layer of sub-areas added by drilling down into an area of another layer.</summary>
        Public Property IsDrilledDown As Boolean
        ''' <summary>IDs of the layers added by drilling down into this one.</summary>
        Public Property DrilledDownLayers As List(Of String) = New List(Of String)
        ''' <summary>For a buffer layer, the layer whose areas it summarizes; "-1" for every layer.</summary>
        Public Property BufferTargetLayerId As String = "-1"
        ''' <summary>Bounding box of all shapes, in map coordinates.</summary>
        Public Property Extent As RectangleF

#End Region

#Region " Features "

        ''' <summary>Area ID to its shape.</summary>
        Public Property Records As Dictionary(Of String, Shape) = New Dictionary(Of String, Shape)
        ''' <summary>IDs of the selected areas.</summary>
        Public Property SelectedArea As List(Of String) = New List(Of String)

#End Region

#Region " Style "

        Public Property FillColor As Color = Color.FromArgb(255, 255, 255, 204)
        Public Property FillStyle As FillStyle = FillStyle.Solid
        Public Property BorderColor As Color = Color.Gray
        Public Property BorderStyle As DashStyle = DashStyle.Solid
        Public Property BorderSize As Single = 1
        Public Property MarkerSize As Integer = 6
        Public Property MarkerStyle As MarkerStyle = MarkerStyle.Circle
        Public Property MarkerFont As Font = New Font("Webdings", 6, FontStyle.Bold)
        Public Property MarkerChar As Char = "n"c

#End Region

#Region " Labels "

        Public Property LabelVisible As Boolean
        ''' <summary>The label fields as digits: 0 area ID, 1 area name, 2 data value, 3 unit, 4 subgroup, 5 time period.</summary>
        Public Property LabelField As String = "1"
        Public Property LabelMultirow As Boolean
        Public Property LabelIndented As Boolean
        Public Property LabelFont As Font = New Font("Arial", 8)
        Public Property LabelColor As Color = Color.Black
        Public Property LabelCase As LabelCase = LabelCase.Normal
        Public Property LabelCharacterSpacing As Integer
        Public Property ShowLabelEffects As Boolean
        Public Property LabelEffectSettings As LabelEffectSetting
        ''' <summary>Area ID to the label the user moved or restyled for that area.</summary>
        Public Property ModifiedLabels As Dictionary(Of String, CustomLabel) = New Dictionary(Of String, CustomLabel)

#End Region

    End Class

End Namespace
