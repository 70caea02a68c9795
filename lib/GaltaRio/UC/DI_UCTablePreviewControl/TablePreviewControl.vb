Imports System.IO
Imports GaltaRio.Lib.DI_LibBAL.UI.DataViewPage
Imports GaltaRio.Lib.DI_LibBAL.UI.Presentations.Table
Imports GaltaRio.Lib.DI_LibBAL.UI.UserPreference
Imports GaltaRio.Lib.DI_LibDAL.Connection
Imports GaltaRio.Lib.DI_LibDAL.Queries

Namespace GaltaRio.UC.DI_UCTablePreviewControl

    ''' <summary>The data view's table preview: a thumbnail of the default table of the data view.</summary>
    Public Class TablePreviewControl
        Inherits Common.PreviewPanel

        Public Event FullMode_Clicked(ByVal sender As Object)

        Public Property ExcelFileName As String = String.Empty
        Public Property TablePresentation As TablePresentation

        Private msTempFolder As String = String.Empty
        Private miRecordLimit As Integer
        Private msGalleryDatabase As String = String.Empty
        Private moThumbnailSize As Size

        Public Sub LoadTablePreviewControl(ByVal tempFolder As String, ByVal showPreview As Boolean, ByVal recordLimit As Integer, ByVal galleryDatabase As String, ByVal thumbnailSize As Size)
            msTempFolder = tempFolder
            Me.Visible = showPreview
            miRecordLimit = recordLimit
            msGalleryDatabase = galleryDatabase
            moThumbnailSize = thumbnailSize
        End Sub

        ''' <summary>Makes the default table of the data view (a workbook in the temp folder) and draws its thumbnail.</summary>
        Public Sub SetTablePreview(ByVal dataView As DIDataView, ByVal dbConnection As DIConnection, ByVal dbQueries As DIQueries, ByVal userPreference As UserPreference, ByVal formatFolder As String)
            ' Creates the temp folder on first use so that GeneratePresentation has somewhere to
            ' write the workbook.
            If Not Directory.Exists(msTempFolder) Then Directory.CreateDirectory(msTempFolder)
            TablePresentation = New TablePresentation(dataView, dbConnection, dbQueries, userPreference, String.Empty)
            ' GeneratePresentation returns a file name, not a full path. It is joined with
            ' msTempFolder both here and in PresentationFile. Because of that,
            ' LoadTablePreviewControl must have set the folder and thumbnail size before this
            ' runs.
            ExcelFileName = TablePresentation.GeneratePresentation(msTempFolder)
            ShowPreview(TablePresentation.GetTableImage(Path.Combine(msTempFolder, ExcelFileName), moThumbnailSize))
        End Sub

        Protected Overrides Function PresentationFile() As String
            ' Until SetTablePreview has produced a workbook, no path is returned, so a caller
            ' never gets the bare temp folder.
            If String.IsNullOrEmpty(ExcelFileName) Then Return String.Empty
            Return Path.Combine(msTempFolder, ExcelFileName)
        End Function

        Protected Overrides Sub OnFullModeClicked()
            ' The control passes itself as sender, so a handler can reach ExcelFileName and
            ' TablePresentation from it.
            RaiseEvent FullMode_Clicked(Me)
        End Sub

    End Class

End Namespace
