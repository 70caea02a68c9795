Imports System.IO
Imports System.Xml.Serialization

Namespace GaltaRio.Lib.DI_LibBAL.UI.UserPreference

    ''' <summary>
    ''' Settings of an adaptation (Adaptation.xml in the adaptation folder): program name and
    ''' version, the folders it uses (relative to the adaptation folder; those the program joins by
    ''' plain concatenation end with a separator), colours, home page, bottom panel buttons,
    ''' content files and presentation sizes. Saved and loaded with the XmlSerializer.
    ''' </summary>
    <Serializable()> _
    Public Class Adaptation

        Public Property ApplicationLevel As New ApplicationLevelSettings
        Public Property DirectoryLocation As New DirectoryLocationSettings
        Public Property General As New GeneralSettings
        Public Property Graphics As New GraphicsSettings
        Public Property CommandButtons As New CommandButtonsSettings
        Public Property Content As New ContentSettings
        Public Property HomePage As New HomePageSettings
        Public Property BottomPanel As New BottomPanelSettings
        Public Property Reports As New ReportsSettings
        Public Property Presentation As New PresentationSettings

#Region " Load / Save "

        ''' <summary>
        ''' Reads Adaptation.xml; throws when the file is missing or is not adaptation settings.
        ''' </summary>
        Public Shared Function Load(ByVal fileNameWPath As String) As Adaptation
            Using oReader As New StreamReader(fileNameWPath)
                Return CType(New XmlSerializer(GetType(Adaptation)).Deserialize(oReader), Adaptation)
            End Using
        End Function

        Public Sub Save(ByVal fileNameWPath As String)
            Using oWriter As New StreamWriter(fileNameWPath, False, System.Text.Encoding.UTF8)
                Dim oSerializer As New XmlSerializer(GetType(Adaptation))
                oSerializer.Serialize(oWriter, Me)
            End Using
        End Sub

#End Region

#Region " Sections "

        <Serializable()> _
        Public Class ApplicationLevelSettings
            Public Property ApplicationName As String = "GaltaRio"
            Public Property ApplicationVersion As String = "6.0"
            ''' <summary>
            ''' Language file name of the adaptation's own language, e.g. "DI_English [en]".
            ''' </summary>
            Public Property DefaultLanguage As String = "DI_English [en]"
        End Class

        <Serializable()> _
        Public Class DirectoryLocationSettings
            Public Property Stock As String = "Bin/Stock/"
            Public Property Reports As String = "Reports/"
            Public Property Gallery As String = "Gallery/"
            Public Property Adaptation As String = "Images/Adaptation/"
            Public Property Common As String = "Images/Common/"
            Public Property Language As String = "Language"
            Public Property Sounds As String = "Sounds/"
            Public Property Template As String = "Templates/"
            Public Property Data As String = "Data/"
            Public Property Content As String = "Content"
            Public Property Map As String = "Map/"
            Public Property SystemFolder As String = "System"
            Public Property Selections As String = "Selections"
            Public Property Profile As String = "Profile/"
            ''' <summary>
            ''' Folders searched for the Google Earth program.
            ''' </summary>
            Public Property GoogleEarthPath As New List(Of String)
        End Class

        <Serializable()> _
        Public Class GeneralSettings

            ''' <summary>
            ''' What the map's area information opens: a PDF file, the area profile, or both.
            ''' </summary>
            Public Enum MapInfo
                PDF = 0
                Profile = 1
                Both = 2
            End Enum

            Public Property ClearSpatialMapFolder As Boolean = False
            Public Property ClassicViewAvailable As Boolean = False
            Public Property ShowClassicImages As Boolean = False
            Public Property BigToolbar As Boolean = False
            Public Property DIBVisible As Boolean = False
            Public Property MapInformation As MapInfo = MapInfo.Profile
        End Class

        ''' <summary>
        ''' Colours as HTML strings.
        ''' </summary>
        <Serializable()> _
        Public Class GraphicsSettings
            Public Property GradiantBgColor As String = "#E8EEF7"
            Public Property GradiantColor As String() = New String() {"#FFFFFF", "#C9D7EE"}
            Public Property GradiantTableColor As String() = New String() {"#FFFFFF", "#DCE6F4"}
            Public Property SepratorColor As String = "#7F9DB9"
            Public Property ToolbarBgColor As String = "#DCE6F4"
            Public Property LinkColor As String = "#243E94"
            Public Property LinkSelectionColor As String = "#C00000"
            Public Property AreaMapCanvasColor As String = "#FFFFFF"
            Public Property AreaMapSelectColor As String = "#FF8040"
            Public Property AreaMapFillColor As String = "#D8E8FF"
        End Class

        <Serializable()> _
        Public Class CommandButtonsSettings
            Public Property CommandButtonStyle As New ButtonStyle

            <Serializable()> _
            Public Class ButtonStyle
                Public Property FontName As String = "Arial"
                Public Property FontSize As Single = 8
                Public Property FontStyle As System.Drawing.FontStyle = System.Drawing.FontStyle.Regular
            End Class
        End Class

        ''' <summary>
        ''' Content files are named "&lt;name&gt; &lt;language code&gt;.&lt;extension&gt;" in the
        ''' Content sub-folders.
        ''' </summary>
        <Serializable()> _
        Public Class ContentSettings
            Public Property SupportMail As String = String.Empty
            Public Property OrganizationFileName As String = "Organization"
            Public Property OrganizationFileExtension As String = "htm"
            Public Property ProductFileName As String = "Product"
            Public Property ProductFileExtension As String = "htm"
            Public Property HelpFileName As String = "Help"
            Public Property HelpFileExtension As String = "htm"
            Public Property TourFileName As String = "Tour"
            Public Property TourFileExtension As String = "htm"
            Public Property LinkFileName As String = "Link"
            Public Property LinkFileExtension As String = "htm"
            Public Property VersionSite As String = String.Empty
        End Class

        <Serializable()> _
        Public Class HomePageSettings
            Public Property ShowHomePageLink As Boolean = False
            Public Property ShowHomePageBgImage As Boolean = False
            Public Property HomePageBgColor As String = "#FFFFFF"
            Public Property HomePageTopBgColor As String = "#FFFFFF"
            Public Property HomePageMiddleBgColor As String = "#FFFFFF"
            Public Property HomePageBottomBgColor As String = "#FFFFFF"
            Public Property HomePageHeadColor As String = "#243E94"
            Public Property HomePageHeadOptionColor As String = "#000000"
            Public Property HomePageBottomOptionColor As String = "#000000"
        End Class

        <Serializable()> _
        Public Class BottomPanelSettings
            Public Property Buttons As New BottomPanelButtons
        End Class

        ''' <summary>
        ''' The bottom panel's buttons, found by the value of one of their properties.
        ''' </summary>
        <Serializable()> _
        Public Class BottomPanelButtons
            Inherits List(Of BottomPanelButton)

            ''' <summary>
            ''' First button whose property (e.g. "ID") has the value, or Nothing.
            ''' </summary>
            Public Overloads Function Item(ByVal propertyName As String, ByVal value As String) As BottomPanelButton
                Dim oProperty As Reflection.PropertyInfo = GetType(BottomPanelButton).GetProperty(propertyName)
                If oProperty Is Nothing Then Throw New ArgumentException("No such button property.", "propertyName")
                For Each oButton As BottomPanelButton In Me
                    Dim oValue As Object = oProperty.GetValue(oButton, Nothing)
                    If oValue IsNot Nothing AndAlso String.Compare(oValue.ToString(), value, True) = 0 Then
                        Return oButton
                    End If
                Next
                Return Nothing
            End Function
        End Class

        ''' <summary>
        ''' A bottom panel button: a picture from the adaptation images' BottomPanel folder, a
        ''' caption (a language key) and what a click does.
        ''' </summary>
        <Serializable()> _
        Public Class BottomPanelButton

            Public Enum ActionType
                ''' <summary>Runs a program of the program folder.</summary>
                Application = 0
                ''' <summary>Opens a file or address ("file://" is relative to the adaptation).</summary>
                File = 1
                ''' <summary>One of the program's own windows, by ID.</summary>
                Inbuilt = 2
            End Enum

            Public Property ID As String = String.Empty
            Public Property Caption As String = String.Empty
            Public Property Image As String = String.Empty
            Public Property Action As ActionType = ActionType.Inbuilt
            Public Property ActionInfo As String = String.Empty
        End Class

        <Serializable()> _
        Public Class ReportsSettings
            ''' <summary>
            ''' Extensions of the saved selection files, e.g. "xml".
            ''' </summary>
            Public Property DataFiles As New List(Of String)
        End Class

        <Serializable()> _
        Public Class PresentationSettings
            Public Property ThumbnailImageSize As New System.Drawing.Size(160, 120)
            Public Property GalleryTileSize As New System.Drawing.Size(180, 170)
        End Class

#End Region

    End Class

End Namespace
