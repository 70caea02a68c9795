Imports System.IO
Imports GaltaRio.Lib.DI_LibBAL.UI.DataViewPage
Imports GaltaRio.Lib.DI_LibBAL.UI.UserPreference
Imports GaltaRio.Lib.DI_LibDAL.Connection
Imports GaltaRio.Lib.DI_LibDAL.Queries

Namespace GaltaRio.UC.DI_UCMapPreviewControl

    ''' <summary>The data view's map preview: a thumbnail of the thematic map of the data view.</summary>
    Public Class MapPreviewControl
        Inherits Common.PreviewPanel

        ''' <summary>
        ''' Raised only from the OnFullModeClicked override below, with this control as its single
        ''' argument.
        ''' </summary>
        Public Event FullModeClicked(ByVal sender As Object)

        Public Property Map As GaltaRio.Lib.DI_LibBAL.UI.Presentations.Map.Map
        ''' <summary>
        ''' SetMapPreview copies the four legend colours onto each new Map it builds, so changing
        ''' them later has no effect until SetMapPreview runs again; RefreshMap does not read them.
        ''' </summary>
        Public Property MapFirstColor As Color = Color.LightYellow
        Public Property MapSecondColor As Color = Color.Yellow
        Public Property MapThirdColor As Color = Color.Orange
        Public Property MapFourthColor As Color = Color.Red
        ''' <summary>
        ''' Like the colours, copied onto the map only in SetMapPreview.
        ''' </summary>
        Public Property DIBFolderPath As String = String.Empty
        Public Property GalleryDatabaseFilePath As String = String.Empty
        Public Property MaskFolderPath As String = String.Empty
        Public Property AutoHideToolbar As Boolean
        Public Property ShowToolbarDefaultIcon As Boolean

        ''' <summary>
        ''' RefreshMap has the map write its image to this base name in the temp folder and reads it
        ''' back from there, e.g. &lt;temp&gt;\MapPreview.png.
        ''' </summary>
        Private Const PREVIEW_NAME As String = "MapPreview"
        Private msTempFolder As String = String.Empty
        Private msSpatialMapFolder As String = String.Empty
        Private msCustomFeatureFolder As String = String.Empty
        Private msLanguageFile As String = String.Empty

        ''' <summary>
        ''' Needs to run before SetMapPreview and RefreshMap. Until then all four folders are empty
        ''' strings, and those are what Initialize and the preview image path would get.
        ''' </summary>
        Public Sub LoadMapPreviewControl(ByVal tempFolder As String, ByVal spatialMapFolder As String, ByVal customFeatureLayersFolder As String, ByVal languageFile As String)
            msTempFolder = tempFolder
            msSpatialMapFolder = spatialMapFolder
            msCustomFeatureFolder = customFeatureLayersFolder
            msLanguageFile = languageFile
        End Sub

        ''' <summary>
        ''' Makes the thematic map of the data view (the map layers of its areas, coloured by
        ''' the first indicator's values in the four legend colours) and draws its thumbnail.
        ''' </summary>
        Public Sub SetMapPreview(ByVal dataView As DIDataView, ByVal dbConnection As DIConnection, ByVal dbQueries As DIQueries, ByVal userPreference As UserPreference)
            Dim oMap As New GaltaRio.Lib.DI_LibBAL.UI.Presentations.Map.Map(dataView, dbConnection, dbQueries, userPreference)
            ' The map is sized to the preview picture but never below 100 by 100, so a 60 by 240
            ' picture gives a 100 by 240 map.
            oMap.Width = Math.Max(picPreview.Width, 100)
            oMap.Height = Math.Max(picPreview.Height, 100)
            oMap.FirstColor = MapFirstColor
            oMap.SecondColor = MapSecondColor
            oMap.ThirdColor = MapThirdColor
            oMap.FourthColor = MapFourthColor
            oMap.SpatialMapFolder = msSpatialMapFolder
            oMap.DIBFolderPath = DIBFolderPath
            oMap.Initialize(msTempFolder, msSpatialMapFolder, msCustomFeatureFolder)
            ' Map is replaced only after Initialize returns. If the constructor or Initialize
            ' throws, the earlier Map and its preview stay as they were.
            Map = oMap
            RefreshMap()
        End Sub

        ''' <summary>Draws the preview again from Map.</summary>
        Public Sub RefreshMap()
            If Map Is Nothing Then Exit Sub
            ' The next line reads the image from the temp folder under PREVIEW_NAME and ".png", so
            ' this call is relied on to write exactly that file.
            Map.GetMapImage(msTempFolder, PREVIEW_NAME, "png", False)
            ' Image.FromFile keeps the file locked while the image lives. The preview therefore
            ' gets a Bitmap copy and the loaded image is disposed, which lets the next refresh
            ' overwrite the same file.
            Using oImage As Image = Image.FromFile(Path.Combine(msTempFolder, PREVIEW_NAME & ".png"))
                ShowPreview(New Bitmap(oImage))
            End Using
        End Sub

        Protected Overrides Function PresentationFile() As String
            ' Without a map there is no presentation file, and an empty string is returned.
            If Map Is Nothing Then Return String.Empty
            Return Map.GeneratePresentation(msTempFolder)
        End Function

        Protected Overrides Sub OnFullModeClicked()
            RaiseEvent FullModeClicked(Me)
        End Sub

    End Class

End Namespace
