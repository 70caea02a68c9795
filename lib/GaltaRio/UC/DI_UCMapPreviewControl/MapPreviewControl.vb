Imports GaltaRio.Lib.DI_LibBAL.UI.DataViewPage
Imports GaltaRio.Lib.DI_LibBAL.UI.UserPreference
Imports GaltaRio.Lib.DI_LibDAL.Connection
Imports GaltaRio.Lib.DI_LibDAL.Queries

Namespace GaltaRio.UC.DI_UCMapPreviewControl

    ''' <summary>The data view's map preview: a thumbnail of the thematic map of the data view.</summary>
    Public Class MapPreviewControl
        Inherits Common.PreviewPanel

        Public Event FullModeClicked(ByVal sender As Object)

        Public Property Map As GaltaRio.Lib.DI_LibBAL.UI.Presentations.Map.Map
        Public Property MapFirstColor As Color = Color.LightYellow
        Public Property MapSecondColor As Color = Color.Yellow
        Public Property MapThirdColor As Color = Color.Orange
        Public Property MapFourthColor As Color = Color.Red
        Public Property DIBFolderPath As String = String.Empty
        Public Property GalleryDatabaseFilePath As String = String.Empty
        Public Property MaskFolderPath As String = String.Empty
        Public Property AutoHideToolbar As Boolean
        Public Property ShowToolbarDefaultIcon As Boolean

        Private msTempFolder As String = String.Empty
        Private msSpatialMapFolder As String = String.Empty
        Private msCustomFeatureFolder As String = String.Empty
        Private msLanguageFile As String = String.Empty

        Public Sub LoadMapPreviewControl(ByVal tempFolder As String, ByVal spatialMapFolder As String, ByVal customFeatureLayersFolder As String, ByVal languageFile As String)
            msTempFolder = tempFolder
            msSpatialMapFolder = spatialMapFolder
            msCustomFeatureFolder = customFeatureLayersFolder
            msLanguageFile = languageFile
        End Sub

        ''' <summary>Makes the thematic map of the data view and draws its thumbnail.</summary>
        Public Sub SetMapPreview(ByVal dataView As DIDataView, ByVal dbConnection As DIConnection, ByVal dbQueries As DIQueries, ByVal userPreference As UserPreference)
            ' Building and drawing the map belongs to the data view previews job (B D17).
            Throw New NotImplementedException()
        End Sub

        ''' <summary>Draws the preview again from Map.</summary>
        Public Sub RefreshMap()
            Throw New NotImplementedException()
        End Sub

        Protected Overrides Sub OnFullModeClicked()
            RaiseEvent FullModeClicked(Me)
        End Sub

    End Class

End Namespace
