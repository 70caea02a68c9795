Imports System.IO
Imports System.Xml.Serialization

Namespace GaltaRio.Lib.DI_LibBAL.UI.Presentations.Common

    ''' <summary>
    ''' The format template of a table, graph or map: one section per element, each with its
    ''' FontTemplate. Saved as XML in the Stock\Format folder.
    ''' </summary>
    Public Class StyleTemplate

#Region "Constructors"

        Public Sub New()
        End Sub

        ''' <summary>The defaults of a presentation type.</summary>
        Public Sub New(ByVal presentationType As Presentation.PresentationType, ByVal showExcel As Boolean)
            ' Each section's FontTemplate is replaced while its other flags keep their defaults.
            ' This works because the property initializers run before this body, so every section
            ' already exists. Column headers are bold and centred, row labels are near-aligned,
            ' and content is far-aligned.
            TitleSetting.FontTemplate = New FontSetting("Arial", FontStyle.Bold, 12, Color.Black, Color.White, StringAlignment.Center)
            SubTitleSetting.FontTemplate = New FontSetting("Arial", FontStyle.Bold, 10, Color.Black, Color.White, StringAlignment.Center)
            ' The column headers and both aggregate rows get backgrounds with equal red, green and
            ' blue parts, so they are greys that differ only in shade.
            ColumnSetting.FontTemplate = New FontSetting("Arial", FontStyle.Bold, 8, Color.Black, Color.FromArgb(&HCC, &HCC, &HCC), StringAlignment.Center)
            RowSetting.FontTemplate = New FontSetting("Arial", FontStyle.Regular, 8, Color.Black, Color.White, StringAlignment.Near)
            ' StringAlignment.Far places content at the end of the cell, which is the right side
            ' for left-to-right text.
            ContentSetting.FontTemplate = New FontSetting("Arial", FontStyle.Regular, 8, Color.Black, Color.White, StringAlignment.Far)
            SubAggregateSetting.FontTemplate = New FontSetting("Arial", FontStyle.Bold, 8, Color.Black, Color.FromArgb(&HEE, &HEE, &HEE), StringAlignment.Far)
            GroupAggregateSetting.FontTemplate = New FontSetting("Arial", FontStyle.Bold, 8, Color.Black, Color.FromArgb(&HDD, &HDD, &HDD), StringAlignment.Far)
            GroupHeaderSetting.FontTemplate = New FontSetting("Arial", FontStyle.Bold, 8, Color.Black, Color.White, StringAlignment.Near)
            ' Only Graph and Map change anything further; any other presentation type keeps just
            ' the fonts set above.
            Select Case presentationType
                Case Presentation.PresentationType.Graph
                    ' The chart legend sits at the bottom; a graph shows no footnotes by default.
                    Legends.ElementPosition = SpreadsheetGear.Charts.LegendPosition.Bottom
                    ' For a graph, the footnotes, comments and denominator sections start hidden,
                    ' and their fonts are still set.
                    Footnotes.Show = False
                    Comments.Show = False
                    Denominator.Show = False
                Case Presentation.PresentationType.Map
                    ' For a map, the legend title gets a bold 9-point font. For any other type it
                    ' keeps the default FontSetting of 8-point regular Arial.
                    LegendTitle.FontTemplate = New FontSetting("Arial", FontStyle.Bold, 9, Color.Black, Color.White, StringAlignment.Near)
            End Select
        End Sub

#End Region

#Region "Sections"

        ''' <summary>
        ''' The initializers create every section, so none is Nothing after construction; when
        ''' loaded XML lacks an element, that section keeps its default instead.
        ''' </summary>
        Public Property TitleSetting As New ElementSetting()
        Public Property SubTitleSetting As New ElementSetting()
        Public Property ColumnSetting As New ElementSetting()
        Public Property RowSetting As New ElementSetting()
        Public Property ContentSetting As New ElementSetting()
        Public Property SubAggregateSetting As New ElementSetting()
        Public Property GroupAggregateSetting As New ElementSetting()
        Public Property GroupHeaderSetting As New ElementSetting()
        Public Property Legends As New ElementSetting()
        Public Property LegendTitle As New ElementSetting()
        Public Property Footnotes As New ElementSetting()
        Public Property Comments As New ElementSetting()
        Public Property Denominator As New ElementSetting()
        Public Property PlotArea As New ElementSetting()
        Public Property ChartArea As New ElementSetting()
        Public Property XAxisSeriesLabel As New ElementSetting()
        Public Property LabelFontSetting As New ElementSetting()
        Public Property DisclaimerFont As New ElementSetting()
        Public Property Grid As New GridSetting()
        Public Property XAxis As New AxisSetting()
        Public Property YAxis As New AxisSetting()

        ''' <summary>
        ''' This is a single template-wide flag, separate from the BorderStyle kept in each
        ''' section's FontSetting.
        ''' </summary>
        Public Property ShowBorderLines As Boolean = True

        ''' <summary>Row formats per area level (reports).</summary>
        Public Property LevelFormat As New AreaLevelFormats()

#End Region

#Region "Persistence"

        ''' <summary>
        ''' A missing file or malformed XML raises an exception from StreamReader or XmlSerializer;
        ''' nothing is caught here.
        ''' </summary>
        Public Shared Function LoadStyleTemplate(ByVal fileNameWPath As String) As StyleTemplate
            Using oReader As New StreamReader(fileNameWPath)
                Return CType(New XmlSerializer(GetType(StyleTemplate)).Deserialize(oReader), StyleTemplate)
            End Using
        End Function

        ''' <summary>Writes the given template (not necessarily this one) to the file.</summary>
        Public Sub SaveStyleTemplate(ByVal fileNameWPath As String, ByVal styleTemplate As StyleTemplate)
            ' StreamWriter with append set to False replaces any existing file, so the file holds
            ' only this one template.
            Using oWriter As New StreamWriter(fileNameWPath, False)
                Call New XmlSerializer(GetType(StyleTemplate)).Serialize(oWriter, styleTemplate)
            End Using
        End Sub

        ''' <summary>
        ''' Deleting an absent file is a no-op, so calling this twice is harmless.
        ''' </summary>
        Public Shared Sub DeleteStyleTemplate(ByVal fileNameWPath As String)
            If File.Exists(fileNameWPath) Then File.Delete(fileNameWPath)
        End Sub

        ''' <summary>
        ''' The copy is deep because it is a full XML round trip. Colours survive through their HTML
        ''' properties but come back as plain ARGB values rather than named colours. Callers must
        ''' cast the Object result.
        ''' </summary>
        Public Function Clone() As Object
            Dim oSerializer As New XmlSerializer(GetType(StyleTemplate))
            Using oStream As New MemoryStream()
                oSerializer.Serialize(oStream, Me)
                ' The stream is rewound to the start; otherwise Deserialize would begin reading at
                ' the end of what was just written and fail.
                oStream.Position = 0
                Return oSerializer.Deserialize(oStream)
            End Using
        End Function

#End Region

    End Class

    ''' <summary>One element of a style template: its font template and display flags.</summary>
    Public Class ElementSetting

        Public Property FontTemplate As New FontSetting()
        Public Property Show As Boolean = True
        Public Property ElementAlignment As StringAlignment = StringAlignment.Center
        ''' <summary>
        ''' The value is SpreadsheetGear's LegendPosition and defaults to Right; the Graph
        ''' constructor moves Legends to Bottom.
        ''' </summary>
        Public Property ElementPosition As SpreadsheetGear.Charts.LegendPosition = SpreadsheetGear.Charts.LegendPosition.Right

        ''' <summary>Legend: show the captions, the ranges, and the missing-value entry.</summary>
        Public Property ShowCaption As Boolean = True
        Public Property ShowRange As Boolean = True
        Public Property ShowMissingLegend As Boolean = True

        ''' <summary>Sub-aggregates: aggregate areas by their parent area.</summary>
        Public Property AggregateAreaByParent As Boolean

    End Class

    ''' <summary>The grid lines of a graph.</summary>
    Public Class GridSetting

        Public Property Show As Boolean = True
        Public Property LineStyle As LineDrawStyle = LineDrawStyle.Solid
        Public Property LineWidth As Integer = 1
        ''' <summary>
        ''' This is HTML colour text, like FontSetting's BorderColor, not a Color value.
        ''' </summary>
        Public Property LineColor As String = "#C0C0C0"

    End Class

    ''' <summary>An axis of a graph.</summary>
    Public Class AxisSetting

        Public Property Show As Boolean = True
        Public Property ShowLabel As Boolean = True
        Public Property FontTemplate As New FontSetting()
        ''' <summary>
        ''' CustomOrientation and TextRotated share the value 3, so either one names the same
        ''' orientation.
        ''' </summary>
        Public Property Orientation As TextOrientation = TextOrientation.Horizontal
        Public Property OrientationAngle As Integer
        Public Property Extent As Integer

    End Class

End Namespace
