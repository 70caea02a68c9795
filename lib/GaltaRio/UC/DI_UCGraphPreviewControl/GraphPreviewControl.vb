Imports GaltaRio.Lib.DI_LibBAL.UI.DataViewPage
Imports GaltaRio.Lib.DI_LibBAL.UI.Presentations.Graph
Imports GaltaRio.Lib.DI_LibBAL.UI.UserPreference
Imports GaltaRio.Lib.DI_LibDAL.Connection
Imports GaltaRio.Lib.DI_LibDAL.Queries
Imports GaltaRio.Lib.DI_LibExcel

Namespace GaltaRio.UC.DI_UCGraphPreviewControl

    ''' <summary>The data view's graph preview: a thumbnail of the default chart, with its chart type.</summary>
    Public Class GraphPreviewControl
        Inherits Common.PreviewPanel

        Public Event FullMode_Clicked(ByVal sender As Object)
        Public Event ChartTypeChanged(ByVal chartType As SpreadsheetGear.Charts.ChartType)

        Public Property ExcelFilePath As String = String.Empty
        Public Property ExcelTemplateFolder As String = String.Empty
        Public Property TemplateFilePath As String = String.Empty
        Public Property Graph As GraphPresentation
        Public Property GraphExcel As clsExcel

        Private meChartType As SpreadsheetGear.Charts.ChartType = SpreadsheetGear.Charts.ChartType.ColumnClustered
        Private msTempFolder As String = String.Empty
        Private miRecordLimit As Integer
        Private msFormatFolder As String = String.Empty
        Private msGalleryDatabase As String = String.Empty
        Private moThumbnailSize As Size
        Private mbShowExcel As Boolean

        ''' <summary>The chart type of the preview; a change is reported by ChartTypeChanged.</summary>
        Public Property ChartType() As SpreadsheetGear.Charts.ChartType
            Get
                Return meChartType
            End Get
            Set(ByVal value As SpreadsheetGear.Charts.ChartType)
                If value = meChartType Then Exit Property
                meChartType = value
                RaiseEvent ChartTypeChanged(value)
            End Set
        End Property

        Public Sub LoadGraphPreviewControl(ByVal tempFolder As String, ByVal showPreview As Boolean, ByVal recordLimit As Integer, ByVal formatFolder As String, ByVal galleryDatabase As String, ByVal thumbnailSize As Size, ByVal showExcel As Boolean)
            msTempFolder = tempFolder
            Me.Visible = showPreview
            miRecordLimit = recordLimit
            msFormatFolder = formatFolder
            msGalleryDatabase = galleryDatabase
            moThumbnailSize = thumbnailSize
            mbShowExcel = showExcel
        End Sub

        ''' <summary>Makes the default chart of the data view and draws its thumbnail.</summary>
        Public Sub SetGraphPreview(ByVal dataView As DIDataView, ByVal dbConnection As DIConnection, ByVal dbQueries As DIQueries, ByVal userPreference As UserPreference)
            ' Building and drawing the chart belongs to the data view previews job (B D17).
            Throw New NotImplementedException()
        End Sub

        ''' <summary>Draws the chart of a saved graph workbook as the preview.</summary>
        Public Sub DrawSpreadsheetGearImage(ByVal workbookPath As String)
            Throw New NotImplementedException()
        End Sub

        ''' <summary>Shows the placeholder used when there are too many records for a preview.</summary>
        Public Sub ShowDummyImage()
            ShowLoaderImage()
        End Sub

        ''' <summary>Puts the chart type of the preview's graph into ChartType.</summary>
        Public Sub ChangeToolbarChartType()
            If Graph Is Nothing Then Exit Sub
            ChartType = GraphPresentation.GetSpreadsheetChartTypeFromXlChartType(Graph.TablePresentation.ChartType)
        End Sub

        Protected Overrides Sub OnFullModeClicked()
            RaiseEvent FullMode_Clicked(Me)
        End Sub

    End Class

End Namespace
