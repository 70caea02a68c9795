' Holds the program-wide state of the desktop front end, together with the startup, shutdown and
' database-switching routines that act on it. Main shows the splash, opens the main window on a
' first page and runs the message loop until ExitApplication saves preferences and ends it.
' LoadAdaptationSettings and then LoadUserPrefrences fill the shared folder paths and preference
' objects that the other routines read, so they must run before anything builds a path from
' gsFldrStock, gsFldrSystem or goUserPreference. ChangeDatabase, SetDALObjects and
' UpdateGlobalVariables replace goDIConnection and goDIQueries, and ChangeDatabase then rebuilds
' the child forms of goFrmMain; the wizard launchers and preference event handlers find those
' forms by name among its MDI children. In Lite mode the adaptation's Stock, Gallery and Reports
' folders are first copied into the temp directory, and the paths point there.
Imports System.IO
Imports System.Runtime.InteropServices
Imports Microsoft.Win32
Imports System.Xml

Imports GaltaRio.Lib.DI_LibDAL.Queries
Imports GaltaRio.Lib.DI_LibDAL.Connection
Imports GaltaRio.Lib.DI_LibDAL.UserSelection
Imports GaltaRio.Lib.DI_LibBAL.Utility
Imports GaltaRio.Lib.DI_LibBAL.UI.Presentations.Map
Imports GaltaRio.Lib.DI_LibBAL.UI.Presentations.Table
Imports GaltaRio.Lib.DI_LibBAL.UI.Presentations.Graph
Imports GaltaRio.Lib.DI_LibBAL.UI.UserPreference
Imports GaltaRio.Lib.DI_LibBAL.UI.DataViewPage
Imports GaltaRio.Lib.DI_LibExcel

Public Module [Global]

    ''' <summary>
    ''' File names of the saved and the default grid layouts; ShowDataViewFormatForm builds the same
    ''' two names from literals under gsFldrSystem and gsFldrFileTemplates.
    ''' </summary>
    Public Const DI_APP_GRID_SEL As String = "UltraGridSelections.xml"
    Public Const DI_APP_GRID_SEL_DEF As String = "UltraGridSelections_Default.xml"
    ''' <summary>
    ''' Auto-complete file name, read from gsFldrSystem each time the top panel is reloaded after a
    ''' database or presentation change.
    ''' </summary>
    Public Const DI_SEARCH_AUTOCOMPLETE_FILE As String = "AutoComplete.xml"
    Public Const WS_EX_LAYOUTRTL As Integer = &H400000
    Public Const gbApplicationType As Boolean = False ' True-'DI Enterprise' | False - 'DI Lite'
    ''' <summary>
    ''' Password passed with the admin user in each Access connection detail built in this module,
    ''' both for a chosen .mdb file and for the default database in the Data folder.
    ''' </summary>
    Public Const gsMSACCESSPWD As String = "<ACCESS_DB_PASSWORD>"
    Public Const CLASSIFICATION_BAR_HEIGHT As Integer = 26
    ''' <summary>
    ''' Window message and flag values for the list-view header handling in ApplyColumnSort; they
    ''' travel through the SendMessage overloads together with the LVCOLUMN structure below.
    ''' </summary>
    Public Const LVM_GETHEADER As Integer = &H1000 + 31
    Public Const HDM_SETIMAGELIST As Integer = 4616
    Public Const LVM_SETCOLUMN As Integer = &H1000 + 26
    Public Const LVCF_FMT As Integer = &H1
    Public Const LVCF_IMAGE As Integer = &H10
    Public Const LVCFMT_IMAGE As Integer = &H800
    Public Const TOOLBAR_HEIGHT_BIG As Integer = 71
    Public Const TOOLBAR_HEIGHT_SMALL As Integer = 54
    Public Const IMG_SELECT_ALL As String = "select_all.png"
    Public Const IMG_SELECT_HIGHLIGHTED As String = "select_highlighted.png"
    Public Const IMG_SELECT_AUTO As String = "AutoSelect.png"
    Public Const IMG_REMOVE_ALL As String = "clear_all.png"
    Public Const IMG_REMOVE_HIGHLIGHTED As String = "clear_highlighted.png"

    Public Const CUSTOM_REPORTS_FOLDER As String = "Custom Reports"
    Public Const MAX_EXCEL_CELL_CHAR As Integer = 800

    ' Constants for DI Lite
    Friend Const DI_LITE As String = "Lite"
    ''' <summary>
    ''' Folder names used for the temporary Lite copy: Bin holds Stock, while Gallery and Reports
    ''' sit beside Bin directly under the Lite folder.
    ''' </summary>
    Friend Const BIN_FOLDER As String = "Bin"
    Friend Const STOCK_FOLDER As String = "Stock"
    Friend Const GALLERY_FOLDER As String = "Gallery"
    Friend Const REPORT_FOLDER As String = "Reports"

    ''' <summary>
    ''' File name that the Lite shortcut icon is copied to inside the temporary Stock folder; the
    ''' desktop shortcut takes its icon from that file.
    ''' </summary>
    Friend Const GALTARIO_ICON As String = "32 X 32 ico.ICO"
    ''' <summary>
    ''' Executable in the startup folder that the Lite desktop shortcut targets.
    ''' </summary>
    Friend Const DIEXE_NAME As String = "DI_UserInterface.exe"
    Friend Const SIDEBAR_FOLDER As String = "di Sidebar"
    Friend Const SIDEBAR_PREVIEW_IMAGE As String = "Preview.png"
    Friend Const DI_WORLDWIDE_GRAPHICS As String = "diWorldwide"
    Friend Const CACHE As String = "Cache"

    ' Sound flags
    Public Const SndAsync As Integer = 1
    ''' <summary>
    ''' Flags combined for PlaySound: PlayMusic ORs the asynchronous, file-name and loop flags, and
    ''' StopMusic sends the purge flag on its own.
    ''' </summary>
    Public Const SndFilename As Integer = 131072
    Public Const SndLoop As Integer = 8
    Public Const SndNoStop As Integer = 16
    Public Const SndPurge As Integer = 64
    Public Const SndSync As Integer = 0

    ''' <summary>
    ''' SendMessage with a plain integer lParam; ApplyColumnSort uses it to fetch the header handle
    ''' and to attach the 16x16 image list to that header.
    ''' </summary>
    <DllImport("User32.dll", EntryPoint:="SendMessage")>
    Public Function SendMessage(ByVal hWnd As IntPtr, ByVal Msg As Integer, ByVal wParam As Integer, ByVal lParam As Integer) As IntPtr
    End Function

    ''' <summary>
    ''' Overload that passes LVCOLUMN by reference, so the structure is marshalled and its address
    ''' travels as lParam.
    ''' </summary>
    <DllImport("User32", EntryPoint:="SendMessage", CharSet:=CharSet.Auto)>
    Public Function SendMessage(ByVal hWnd As IntPtr, ByVal msg As Integer, ByVal wParam As Integer, ByRef lParam As LVCOLUMN) As IntPtr
    End Function

    ''' <summary>
    ''' Mirror of the native list-view column structure; with sequential layout the field order and
    ''' types decide the memory layout, so they must stay as they are.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=8, CharSet:=CharSet.Auto)>
    Public Structure LVCOLUMN
        Public mask As Integer
        Public fmt As Integer
        Public cx As Integer
        Public pszText As IntPtr
        Public cchTextMax As Integer
        Public iSubItem As Integer
        Public iImage As Integer
        Public iOrder As Integer
    End Structure

    Public Enum ReplicateType
        Gallery = 0
        Report = 1
    End Enum

    ''' <summary>
    ''' Image indices into goFrmMain.imgLst_16x16; ApplyColumnSort puts IMG_IDX_SORT_ASC or
    ''' IMG_IDX_SORT_DESC on the list header, so these values must follow the order of images in
    ''' that list.
    ''' </summary>
    Public Enum Icons_16x16
        IMG_IDX_INDICATOR = 0
        IMG_IDX_UNIT = 1
        IMG_IDX_SUBGROUP = 2
        IMG_IDX_SOURCE = 3
        IMG_IDX_SOURCE_REC = 4
        IMG_IDX_TIME = 5
        IMG_IDX_AREA_AVL = 6
        IMG_IDX_AREA_SEL = 7
        IMG_IDX_CALC = 8
        IMG_IDX_SORT_ASC = 9
        IMG_IDX_SORT_DESC = 10
        IMG_IDX_BUT_UP = 11
        IMG_IDX_BUT_DOWN = 12
        IMG_IDX_FOLDER_CLOSED = 15
        IMG_IDX_FOLDER_OPEN = 16
        IMG_IDX_COMMENTS = 17
        IMG_IDX_REC_SRC = 18
        IMG_IDX_BLANK = 24
    End Enum

    ''' <summary>
    ''' Message identifiers; APPLICATION_ERROR equals the -1 that ShowErrorMessage passes to the
    ''' message box control.
    ''' </summary>
    Public Enum MessageStrings
        APPLICATION_ERROR = -1
        Confirm_to_exit = 1
        Confirm_to_delete = 2
        Entry_already_exists = 3
        Invalid_file_format = 4
        No_records_found = 5
        Select_Database = 6
        Connection_Failed = 7
        Connection_Success = 8
        Select_Rows = 9
        Enter_FileName = 10
        Restart_Application = 11
        Entry_cannot_be_blank = 12
        Invalid_Value = 13
        Overwrite = 14
        Save_File = 15
        Select_Language = 16
        Invalid_File_Selection = 17
        Invalid_Selections = 18
        File_Exists_Overwrite = 19
        Conversion_Completed = 20
        Select_Where_data_exists = 22
        Select_Indicator = 26
        Select_Time = 27
        Select_Area = 28
        Select_Source = 29
        Sum_of_all_Weight = 30
        Too_Many_Selections = 31
        File_In_Use = 32
        Convert_To_DI6Format = 44
        Invalid_Adaptation_Folder = 45
    End Enum

    ''' <summary>
    ''' geDXType holds one of these; Comments makes SetToolBar disable the Caption button and, on
    ''' the data page, the Filter and Delete buttons.
    ''' </summary>
    Public Enum DXType
        None = 0
        Comments = 1
    End Enum

    ' Enum for gradient colors for form background and toolbar
    Public Enum GRAD_EffectFor
        BACKGROUND = 1
        BOTTOM_LINE1 = 2
        BOTTOM_LINE2 = 3
        BARS = 4
        TOOLBAR = 5
    End Enum

    ' for setting text alignment in Map
    Public Enum Alignment
        Left = 1
        Center = 2
        Right = 3
    End Enum

    ''' <summary>
    ''' Chooses the branch of ChangeDatabase: offline opens a database file, online looks the
    ''' dataset up among the saved online connections.
    ''' </summary>
    Public Enum DBLocation
        online = 1
        offline = 2
    End Enum

    'Notes types
    Public Enum NOTES_TYPE
        DATA_VIEW = 41251 'Data View notes
        DATA_NID = 41252  'Selection notes
        FILTERCONDITION = 41253 'filter codition notes
        NOTDATA_VIEW = 41254 'All non-data entry notes
        DATA_VIEWSTART = 41255 'start of a data view
        ENDED = 41256 'end of a data view
        DEACTIVATE = 41257 'Form deactivated
        ACTIVATE = 41258  ' Form activated 
        CLEAR_FILTER = 41259 'clear filter 
        NOTE_INSERTED = 41260 ' Note inserted
        RESET_VIEW = 41261 ' Reset View
    End Enum


#Region " Global objects "

    ''' <summary>
    ''' Backing field of the goExcel property; WithEvents lets the Excel wrapper's open and close
    ''' events be re-raised as this module's ExcelWorkbookOpen and ExcelWorkbookClose.
    ''' </summary>
    Private WithEvents _goExcel As clsExcel

    ''' <summary>
    ''' Main window; Main, ChangeDatabase and the event handlers below search its MdiChildren by
    ''' form name, so child forms must keep names such as frmData, frmIndicator and frmHome.
    ''' </summary>
    Friend goFrmMain As frmMain
    Friend gofrmDVGridFormat As frmDataViewFormat
    ''' <summary>
    ''' Current connection and query builder, replaced as a pair by SetDALObjects and
    ''' UpdateGlobalVariables; ShowDataWizard treats both being Nothing as no database open.
    ''' </summary>
    Friend goDIConnection As DIConnection
    Friend goDIQueries As DIQueries
    ''' <summary>
    ''' Loaded from Adaptation.xml by LoadAdaptationSettings; its DirectoryLocation entries give the
    ''' folder names that the gsFldr paths are built from.
    ''' </summary>
    Friend goAdaptation As Adaptation
    ''' <summary>
    ''' Preferences loaded from Pref.xml in gsFldrSystem; WithEvents ties its content-changed events
    ''' to the handlers below that refresh the child forms.
    ''' </summary>
    Friend WithEvents goUserPreference As UserPreference

    ''' <summary>
    ''' Data view whose PagingProgress is forwarded to frmData and whose background loading
    ''' SetDALObjects cancels before it switches connection.
    ''' </summary>
    Friend WithEvents goDIDataView As DIDataView

    Friend goFreeText As GaltaRio.Lib.DI_LibBAL.Utility.Search.FreeText

    Friend goDataFilter As frmDataFilters

    ''' <summary>
    ''' Created when the module is first used; shown and hidden around connection changes and data
    ''' view generation.
    ''' </summary>
    Friend goWaitControl As New UC.DI_UCWaitControl.WaitControl

#End Region
    ''' <summary>
    ''' Right-to-left flag read by SetRTL and passed to label panels by SetLabelPanel.
    ''' </summary>
    Friend gbRTL As Boolean
#Region " Globally exposed properties "
    ' following properties are exposed to access image and file path from other module without traversing thourgh folders
    Friend gsFldrAdaptation As String = String.Empty      ' Adaptation folder path 
    Friend gsFldrAdaptaionImages As String = String.Empty      ' Adaptation Images folder path
    Friend gsFldrCommonImages As String = String.Empty              ' Common Images folder path 
    Friend gsFldrMapImages As String = String.Empty      ' Map Images folder path
    Friend gsFldrContent As String = String.Empty        ' Content folder path
    Friend gsFldrReports As String = String.Empty        ' Reports folder path
    Friend gsFldrLng As String = String.Empty            ' Language folder path
    Friend gsFldrSounds As String = String.Empty      ' Sounds folder path

    Friend gsFldrData As String = String.Empty           ' Data folder path  
    ''' <summary>
    ''' Stock holds the System, Selections and Graph folders, so gsFldrSystem, gsFldrSelection and
    ''' gsFldrGraphTemplate are built from it; in Lite mode it ends with a separator, otherwise it
    ''' comes from Path.Combine. gsFldrFileTemplates is where the default grid layout is read from.
    ''' </summary>
    Friend gsFldrStock As String = String.Empty, gsFldrFileTemplates As String = String.Empty
    Friend gsFldrGall As String = String.Empty          ' Gallery folder path
    Friend gsFldrMap As String = String.Empty            ' Map folder path
    Friend gsFldrSystem As String = String.Empty         ' System folder path
    Friend gsFldrSelection As String = String.Empty      ' Selection folder path
    Friend gsFldrGraphTemplate As String = String.Empty  ' Graph template folder path
    Friend gsFldrLastBrowsedDatabase As String = String.Empty ' Stores last browsed folder selected for 
    ' galtario6 conversion (in locate database)

    ' Di Sidebar folder path
    Friend gsFldrSidebar As String = String.Empty
    ' Profile folder path
    Friend gsFldrProfile As String = String.Empty

    ''' <summary>
    ''' Root under the user's temp folder for the Lite copies; IntializeGaltaRioLite creates it if
    ''' missing.
    ''' </summary>
    Friend GALTARIO_DIRECTORY As String = System.IO.Path.Combine(System.IO.Path.GetTempPath, "GaltaRio")

#End Region

    ''' <summary>
    ''' Set when the user declines conversion of an older database; the ChangeDatabase overloads set
    ''' it and do not reset it.
    ''' </summary>
    Friend gbUserCancelToConvertDB As Boolean = False
    ''' <summary>
    ''' Set when a chosen file fails the database validity check in ChangeDatabase; neither overload
    ''' resets it.
    ''' </summary>
    Friend gbIsInvalidDBSelected As Boolean = False

#Region " Global constant and dictionary objects "

    'Userselection
    Friend OriginalUserSelection As String = "Temp\OrgDataView.xml"

    Friend gdAdvSearchDictionary As New Dictionary(Of String, String)
    'Grid Global search variables 
    Friend gsSearchString As String = ""
    Friend gsUCSearchString As String = ""
    Friend gbResetFilter As Boolean = False
    Friend gbResetPivotColumn As Boolean = False
    Friend gbPresentationOpen As Boolean = False

    ' Makes sure DI Lite is used.
    ' Make sure this is false when a DI package is created
    Friend gsFldrLiteAdaptation As String = String.Empty
    ''' <summary>
    ''' Set only by IntializeGaltaRioLite. It switches the folder layout, captions and
    ''' registration behaviour.
    ''' </summary>
    Friend IsDILiteSetup As Boolean = False

    ' these folders are sub folders in the "GaltaRio" folder which is present in temp directory.
    'For Dilite Only 
    Private msAppTempPath As String = String.Empty
    ''' <summary>
    ''' Target of the Lite desktop shortcut, DI_UserInterface.exe in the startup folder.
    ''' msAppTempPath above starts as the Lite folder and is then moved to its Bin subfolder by
    ''' CreateBinAndStockDir.
    ''' </summary>
    Private msTargetPath As String = String.Empty
    ''' <summary>
    ''' Bin\Stock inside the Lite copy, set by CreateBinAndStockDir; LoadAdaptationSettings uses it
    ''' as gsFldrStock in Lite mode, and the shortcut icon is copied there.
    ''' </summary>
    Private msStockTempPath As String = String.Empty

    ' for locate Database when loading presentations from DI_Wizard
    Friend gbDIWizardMode As Boolean = False

    ' flag to decide whether or not the live update facility is available
    Friend gbLiveUpdateReady As Boolean = False
#End Region

    'to store keyword for gallery search
    Friend gsGalleryKeyword As String = String.Empty

    ' Members to store last saved/loaded presentation/template/shape/legend/custom-symbol folder
    Friend gsLastSavedPresentationLocation As String = String.Empty
    Friend gsLastSavedTemplateLocation As String = String.Empty
    Friend gsLastSavedShapeFileLocation As String = String.Empty
    Friend gsLastSavedLegendPalleteLocation As String = String.Empty
    Friend gsLastSavedCustomSymbolLocation As String = String.Empty

    ''' <summary>
    ''' Progress window shared by the conversion handlers; it is created with the module, disposed
    ''' and set to Nothing when conversion reports its maximum, and recreated by
    ''' ShowDbConversionProgressBar.
    ''' </summary>
    Private FormProgress As New UC.DI_UCProgessControl.ProgressFrom
    ''' <summary>
    ''' Total reported by ProcessStarted; ProcessInfo closes the progress window when a reported
    ''' value equals it.
    ''' </summary>
    Private ProgressFormMaxvalue As Integer = 0
    ''' <summary>
    ''' Guards ExitApplication so its shutdown steps run once; Main also reads it to skip the
    ''' message loop when the program has already been ended.
    ''' </summary>
    Friend bExitApplication As Boolean = False

    ''' <summary>
    ''' Filled by GetTemplatePath with the Charts folder under the user's templates folder.
    ''' </summary>
    Friend gsGraphTemplatePath As String = String.Empty

#Region " DX related "
    ''' <summary>
    ''' Makes Main open frmIndicator as the first page instead of the home page.
    ''' </summary>
    Public gbDX_DockWindow As Boolean = False
    ''' <summary>
    ''' When Comments, SetToolBar disables the Caption button and, on the data page, Filter and
    ''' Delete.
    ''' </summary>
    Public geDXType As DXType = DXType.None
    Public gbIconExists As Boolean = False ' For checking whether Icons imagining can be generated neatly
    Public gbNotesInserted As Boolean = False
    Public giDX_FrmWidth As Integer
    Public giDX_FrmHeight As Integer
#End Region

#Region " Sidebar related "
    ''' <summary>
    ''' Makes Main open frmData first, and makes the table, graph and map launchers open the file at
    ''' gsSidebarPresentationFilePath in frmData when its type equals gsSidebarPresentationType.
    ''' </summary>
    Public gbSidebarSpecialMode As Boolean = False
    Public gsSidebarPresentationFilePath As String = String.Empty
    Public gsSidebarPresentationType As GaltaRio.Lib.DI_LibBAL.UI.Presentations.Presentation.PresentationType
#End Region

#Region " Excel "
    ''' <summary>
    ''' Raised from the handlers of the Excel wrapper's own events, so other code can listen here
    ''' without holding the wrapper.
    ''' </summary>
    Public Event ExcelWorkbookClose()
    Public Event ExcelWorkbookOpen()
#End Region

#Region " DI Lite setup "

    ''' <summary>
    ''' Switches the program into Lite mode: creates the temp root, names the Lite folder after the
    ''' first adaptation folder found under the startup folder, stores the paths on
    ''' SubApplicationInfo and builds the temporary copy. gsFldrAdaptation must be set before
    ''' DILiteSetup runs, because the copy reads from it.
    ''' </summary>
    Public Sub IntializeGaltaRioLite()
        If Not Directory.Exists(GALTARIO_DIRECTORY) Then
            Directory.CreateDirectory(GALTARIO_DIRECTORY)
        End If

        ' The Lite folder is named after the adaptation folder plus " Lite". Example:
        ' <startup>\Census gives %TEMP%\GaltaRio\Census Lite. With no adaptation found, the
        ' name is just " Lite".
        gsFldrLiteAdaptation = Path.Combine(GALTARIO_DIRECTORY, GetCurrentDir(GetAdaptationFolder(Application.StartupPath)) & " Lite")
        ' The desktop shortcut made later by LoadAdaptationSettings points at this file.
        msTargetPath = Path.Combine(Application.StartupPath, DIEXE_NAME)
        gsFldrAdaptation = GetAdaptationFolder(Application.StartupPath)

        SubApplicationInfo.IsDILiteSetup = True
        SubApplicationInfo.LiteAdaptationPath = gsFldrLiteAdaptation
        SubApplicationInfo.AdaptationFolderPath = gsFldrAdaptation

        IsDILiteSetup = True
        DILiteSetup()
    End Sub

    ''' <summary>
    ''' True when the path exists as a directory; a value that cannot be used as a path gives False
    ''' instead of an exception.
    ''' </summary>
    Private Function IsGaltarioLiteExists(ByVal adaptationPath As Object) As Boolean
        Dim isExists As Boolean = False
        Try
            If Directory.Exists(CStr(adaptationPath)) Then
                isExists = True
            End If
        Catch ex As Exception
            isExists = False
        End Try
        Return isExists
    End Function

    ''' <summary>
    ''' A folder counts as an adaptation when it holds Adaptation.xml and Adaptation.Load returns an
    ''' object for it; a file that fails to load gives False.
    ''' </summary>
    Private Function IsAdaptationFolder(ByVal dirName As Object) As Boolean
        Dim isAdaptation As Boolean = False
        Dim adaptationInfo As Adaptation
        Try
            If File.Exists(Path.Combine(CStr(dirName), "Adaptation.xml")) Then
                adaptationInfo = Adaptation.Load(Path.Combine(CStr(dirName), "Adaptation.xml"))
                If Not IsNothing(adaptationInfo) Then
                    isAdaptation = True
                End If
            End If
        Catch ex As Exception
            isAdaptation = False
        End Try
        Return isAdaptation
    End Function

    ''' <summary>
    ''' Returns the first direct subfolder of dirName that passes IsAdaptationFolder, in the order
    ''' Directory.GetDirectories lists them, or an empty string when none passes or dirName cannot
    ''' be read. Only one level is searched.
    ''' </summary>
    Public Function GetAdaptationFolder(ByVal dirName As String) As String
        Dim adaptationFolder As String = String.Empty
        Dim subDirectories() As String
        Try
            subDirectories = Directory.GetDirectories(dirName)
            For Each subDirectory As String In subDirectories
                If subDirectory.Length > 0 Then
                    If IsAdaptationFolder(subDirectory) Then
                        adaptationFolder = subDirectory
                        Exit For
                    End If
                End If
            Next
        Catch ex As Exception
            adaptationFolder = String.Empty
        End Try
        Return adaptationFolder
    End Function

    ''' <summary>
    ''' Returns the last segment of a path split on the directory separator, e.g. C:\App\Census
    ''' gives Census; an error gives an empty string.
    ''' </summary>
    Private Function GetCurrentDir(ByVal dirName As String) As String
        Dim currentDir As String = String.Empty
        Try
            Dim dirParts(0) As String
            dirParts = GaltaRio.Lib.DI_LibBAL.Utility.DICommon.SplitString(dirName, Path.DirectorySeparatorChar)
            If dirParts.Length > 0 Then
                currentDir = dirParts(dirParts.Length - 1)
            End If
        Catch ex As Exception
            currentDir = String.Empty
        End Try
        Return currentDir
    End Function

    ''' <summary>
    ''' Mirrors the subfolder tree of dirName under destinationFolder: for each subfolder it creates
    ''' the matching folder, copies that subfolder's files and hands it to NavigateDirectory for the
    ''' next level down. CopyFiles is called for subfolders here, not for dirName itself. Any error
    ''' ends the copy without notice.
    ''' </summary>
    Private Sub CopyDirectory(ByVal dirName As String, ByVal destinationFolder As String)
        Dim subDirectories() As String
        Dim currentDirName As String
        Try
            ReDim subDirectories(0)
            subDirectories = Directory.GetDirectories(dirName)
            For Each subDirectory As String In subDirectories
                currentDirName = GetCurrentDir(subDirectory)
                If Not Directory.Exists(Path.Combine(destinationFolder, currentDirName)) Then
                    Directory.CreateDirectory(Path.Combine(destinationFolder, currentDirName))
                End If
                CopyFiles(subDirectory, Path.Combine(destinationFolder, currentDirName))
                ' NavigateDirectory and this method call each other alternately, so each deeper
                ' level is handled once, by one of the two.
                NavigateDirectory(subDirectory, Path.Combine(destinationFolder, currentDirName))
            Next
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Other half of the recursion: for each subfolder it creates the target, lets CopyDirectory
    ''' handle that subfolder's children, then copies the subfolder's own files.
    ''' </summary>
    Private Sub NavigateDirectory(ByVal dirName As String, ByVal desPath As String)
        Dim subDirectories() As String
        Dim currentDirName As String
        Try
            ReDim subDirectories(0)
            subDirectories = Directory.GetDirectories(dirName)
            For Each subDirectory As String In subDirectories
                currentDirName = GetCurrentDir(subDirectory)
                If Not Directory.Exists(Path.Combine(desPath, currentDirName)) Then
                    Directory.CreateDirectory(Path.Combine(desPath, currentDirName))
                End If
                CopyDirectory(subDirectory, Path.Combine(desPath, currentDirName))
                CopyFiles(subDirectory, Path.Combine(desPath, currentDirName))
            Next
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Copies the files directly in srcPath that are not yet in desPath, leaving out .exe, .dll and
    ''' .manifest files by lower-cased extension. Existing targets are left untouched, so rerunning
    ''' the Lite setup keeps earlier copies and adds only new files. Each copy's attributes are
    ''' reset to Normal, so flags such as read-only taken over from the source do not block later
    ''' overwrites or deletes.
    ''' </summary>
    Private Sub CopyFiles(ByVal srcPath As String, ByVal desPath As String)
        Dim srcFiles() As String
        Try
            ReDim srcFiles(0)
            srcFiles = Directory.GetFiles(srcPath)
            For Each srcFile As String In srcFiles
                If Not File.Exists(Path.Combine(desPath, Path.GetFileName(srcFile))) Then
                    If Path.GetExtension(srcFile).ToLower() <> ".exe" And Path.GetExtension(srcFile).ToLower() <> ".dll" And Path.GetExtension(srcFile).ToLower() <> ".manifest" Then
                        File.Copy(srcFile, Path.Combine(desPath, Path.GetFileName(srcFile)))
                        File.SetAttributes(Path.Combine(desPath, Path.GetFileName(srcFile)), FileAttributes.Normal)
                    End If
                End If
            Next
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Must run after CreateDILiteDirectory: it moves msAppTempPath to &lt;Lite&gt;\Bin and sets
    ''' msStockTempPath to &lt;Lite&gt;\Bin\Stock. A second call would look for Bin inside Bin,
    ''' because msAppTempPath has already moved.
    ''' </summary>
    Private Sub CreateBinAndStockDir()
        Try
            If Not Directory.Exists(Path.Combine(msAppTempPath, BIN_FOLDER)) Then
                Directory.CreateDirectory(Path.Combine(msAppTempPath, BIN_FOLDER))
            End If
            msAppTempPath = Path.Combine(msAppTempPath, BIN_FOLDER)

            If Not Directory.Exists(Path.Combine(msAppTempPath, STOCK_FOLDER)) Then
                Directory.CreateDirectory(Path.Combine(msAppTempPath, STOCK_FOLDER))
            End If
            msStockTempPath = Path.Combine(msAppTempPath, STOCK_FOLDER)
        Catch ex As Exception

        End Try
    End Sub

    Private Sub CreateFolder(ByVal folderPath As String)
        If Not Directory.Exists(folderPath) Then
            Directory.CreateDirectory(folderPath)
        End If
    End Sub

    ''' <summary>
    ''' Creates the Lite folder if missing and stores it in msAppTempPath, which
    ''' CreateBinAndStockDir then extends.
    ''' </summary>
    Private Sub CreateDILiteDirectory(ByVal adaptationPath As String)
        Try
            If Not IsGaltarioLiteExists(adaptationPath) Then
                Directory.CreateDirectory(adaptationPath)
            End If
            msAppTempPath = adaptationPath
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Builds the Lite copy in a fixed order: the Lite folder, then Bin\Stock filled from the
    ''' adaptation's Bin\Stock, then Gallery and Reports. liteAdaptationPath is captured before
    ''' CreateBinAndStockDir moves msAppTempPath, so Gallery and Reports land in the Lite folder and
    ''' not inside Bin.
    ''' </summary>
    Private Sub DILiteSetup()
        Dim liteAdaptationPath As String = String.Empty

        CreateDILiteDirectory(gsFldrLiteAdaptation)
        liteAdaptationPath = msAppTempPath

        CreateBinAndStockDir()
        CopyDirectory(Path.Combine(gsFldrAdaptation, "Bin\Stock"), msStockTempPath)

        CreateFolder(Path.Combine(liteAdaptationPath, GALLERY_FOLDER))
        CopyDirectory(Path.Combine(gsFldrAdaptation, GALLERY_FOLDER), Path.Combine(liteAdaptationPath, GALLERY_FOLDER))

        CreateFolder(Path.Combine(liteAdaptationPath, REPORT_FOLDER))
        CopyDirectory(Path.Combine(gsFldrAdaptation, REPORT_FOLDER), Path.Combine(liteAdaptationPath, REPORT_FOLDER))
    End Sub

    ''' <summary>
    ''' Creates a desktop link through Windows Script Host named after the Lite folder, e.g. Census
    ''' Lite.lnk, with the icon from the temporary Stock folder and DI_UserInterface.exe as target.
    ''' Failures are ignored, so the link may simply be absent.
    ''' </summary>
    Private Sub CreateShortCutOnDesktop()
        Dim desktopFolder As String
        Dim shortcut As IWshRuntimeLibrary.IWshShortcut
        Dim wshShell As IWshRuntimeLibrary.WshShell
        Try
            wshShell = New IWshRuntimeLibrary.WshShellClass()
            desktopFolder = CStr(wshShell.SpecialFolders.Item("Desktop"))
            shortcut = CType(wshShell.CreateShortcut(Path.Combine(desktopFolder, GetCurrentDir(gsFldrLiteAdaptation) & ".lnk")), IWshRuntimeLibrary.IWshShortcut)
            shortcut.IconLocation = Path.Combine(msStockTempPath, GALTARIO_ICON)
            shortcut.TargetPath = msTargetPath
            shortcut.Save()
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Uses the same desktop folder and link name as CreateShortCutOnDesktop; the two must stay in
    ''' step or a new link is made on each start.
    ''' </summary>
    Private Function IsShortcutExist() As Boolean
        Dim desktopFolder As String
        Dim wshShell As IWshRuntimeLibrary.WshShell = New IWshRuntimeLibrary.WshShellClass()
        desktopFolder = CStr(wshShell.SpecialFolders.Item("Desktop"))
        If File.Exists(Path.Combine(desktopFolder, GetCurrentDir(gsFldrLiteAdaptation) & ".lnk")) Then
            Return True
        Else
            Return False
        End If
    End Function

#End Region

    ' Start program execution (important)
    <STAThread()>
    Public Sub Main()

        ' Using error handler to capture all the application wide exceptions. 

        Try

            ' The splash dialog runs first, and goFrmMain is used directly after it closes, so it
            ' must be assigned by then. Any exception from startup or from the message loop is
            ' shown, and the Finally runs ExitApplication on both outcomes.
            Dim oFrmSplash As frmSplash
            Try
                oFrmSplash = New frmSplash
                oFrmSplash.ShowDialog()
                oFrmSplash.Dispose()

                goFrmMain.WindowState = FormWindowState.Maximized
                goFrmMain.ApplyLanguageSettings(True)
                goFrmMain.Show()
                ' First page: frmIndicator when docked, frmData in sidebar special mode, frmHome
                ' otherwise.
                If gbDX_DockWindow Then
                    goFrmMain.ShowRequiredPage("frmIndicator")
                Else
                    If gbSidebarSpecialMode Then
                        goFrmMain.ShowRequiredPage("frmData")
                    Else
                        goFrmMain.ShowRequiredPage("frmHome")
                    End If
                End If
                ' Application.Run is given no form, so closing the main window alone does not
                ' end the loop. Only Application.Exit, as in ExitApplication, returns here. The
                ' first page may already have ended the program (sidebar special mode), and then
                ' no loop is started.
                If Not bExitApplication Then Application.Run()
                ' The code execution can come here only when the application is closed
            Catch ex As Exception
                ShowErrorMessage(ex)

            End Try

        Finally
            ' Runs after normal and failed ends alike; when ExitApplication already ran, this call
            ' does nothing because of bExitApplication.
            ExitApplication()
        End Try
    End Sub

    ' following sub is used explicitly when the application is being closed
    ' Ideally this sub should be called at all places that may lead to application ending
    Friend Sub ExitApplication()

        ' Shutdown order: hide the window, optionally clear spatial maps, save preferences and the
        ' auto-complete list, start live update, close Excel, then mark the worldwide user
        ' offline. The flag is set before any step, so a nested call returns at once; an exception
        ' stops the remaining steps, is shown, and the message loop is still ended.
        If Not bExitApplication Then
            bExitApplication = True
            Try
                goFrmMain.Hide()
                If goAdaptation.General.ClearSpatialMapFolder Then
                    ClearSpatialMapFolder()
                End If
                ' Saved to the same Pref.xml that LoadUserPrefrences reads at the next start, so
                ' settings changed during the session are kept.
                goUserPreference.Save(gsFldrSystem & "\Pref.xml")

                goFrmMain.TopPanelControl.SaveFTSAutoCompleteCollectionToFile()

                InvokeUpdateClient()

                ' Close the excel
                If Not IsNothing(goExcel) Or (goUserPreference.General.ShowExcel) Then
                    goExcel.Close()
                End If

                ' An empty id means no worldwide registration, and the status call is skipped.
                Dim userGuid As String = GetWorldWideUserGID()
                If userGuid.Length > 0 Then
                    UpdateWorldWideStatus(False, userGuid)
                End If

            Catch ex As Exception
                ShowErrorMessage(ex)
            End Try

            ' Exceptions above are shown and then shutdown continues, so the message loop
            ' still ends. Under Mono, Exit from inside a modal dialog (the About box's live update)
            ' ends only the dialog's loop; the main loop then ends when it next runs idle.
            AddHandler Application.Idle, Sub(sender As Object, e As EventArgs) Application.Exit()
            Application.Exit()
        End If

    End Sub

    ''' <summary>
    ''' Deletes the files directly in &lt;Stock&gt;Map\SpatialMaps; the per-database subfolders made
    ''' by GetSpatialMapFolder are not entered. Errors are ignored.
    ''' </summary>
    Private Sub ClearSpatialMapFolder()
        Try
            Dim theMapFiles() As String = Directory.GetFiles(gsFldrStock & "Map\SpatialMaps")
            Dim i As Integer
            For i = 0 To theMapFiles.Length - 1
                File.Delete(theMapFiles(i))
            Next
        Catch ex As Exception


        End Try
    End Sub

    ''' <summary>
    ''' Starts diLiveUpdate.exe from the startup folder when gbLiveUpdateReady is set and the file
    ''' exists. For a startup folder S the arguments are /u S\LiveUpdate /b S\Backup /App S. The
    ''' process is started and not waited on.
    ''' </summary>
    Public Sub InvokeUpdateClient(Optional ByVal bShowNoUpdateMsg As Boolean = False)

        Dim AppLiveupdate As String = Application.StartupPath & "\diLiveUpdate.exe"
        Dim backupPath As String = Path.Combine(Application.StartupPath, "Backup")
        Dim LiveUpdatePath As String = Path.Combine(Application.StartupPath, "LiveUpdate")

        If gbLiveUpdateReady AndAlso IO.File.Exists(AppLiveupdate) Then
            Dim liveupdate_Proc As Process

            Dim oProcInfo As New ProcessStartInfo(AppLiveupdate)
            oProcInfo.WindowStyle = ProcessWindowStyle.Normal
            oProcInfo.Arguments = "/u " & LiveUpdatePath & " /b " & backupPath & " /App " & Application.StartupPath

            liveupdate_Proc = Process.Start(oProcInfo)
        End If
    End Sub

    ''' <summary>
    ''' Offers worldwide registration and then records this install online. With
    ''' checkIfRegistrationOffered the form appears only when DIAdaptations.xml says the user was
    ''' not yet offered it and the internet is reachable; without it the form appears at once. Lite
    ''' mode skips the form in both cases. When a user id exists, the last used adaptation is
    ''' registered once and the status is set online, with errors ignored.
    ''' </summary>
    Friend Sub ProcessWorldwideRegistration(ByVal checkIfRegistrationOffered As Boolean)
        Dim userGuid As String
        ' diWorldwide 
        If Not IsDILiteSetup AndAlso checkIfRegistrationOffered Then
            'Show registration if the users clicks 'No' or 'I will later' 
            ' in the welcome screen of CD package, and when live update upgrades the 
            ' application to version 6.0, only if internet is available.
            If Not IsUserOfferedRegisteration() Then

                If GaltaRio.Lib.DI_LibBAL.Utility.DICommon.CheckInternetConnectivity Then
                    diWorldWideRegistrationForm()
                End If
            End If
        ElseIf Not IsDILiteSetup Then
            'Show registration if the user clicks on the Register link on Home
            'page. Do not check for IsUserOfferedRegisteration in this case.
            diWorldWideRegistrationForm()
        End If

        ' Change the user status when the application closes
        userGuid = GetWorldWideUserGID()
        Try
            If Not String.IsNullOrEmpty(userGuid) Then
                Dim DiAdaptationFile As String = Path.Combine(Application.StartupPath, "DIAdaptations.xml")
                ' DIAdaptations.xml keeps the names of adaptations already reported, so an
                ' adaptation is sent once, then added to that list and saved.
                Dim diAdp As DIAdaptations = DIAdaptations.Load(DiAdaptationFile)
                'If not already registered, register this user.
                If Not diAdp.WorldWideAdaptations.Contains(diAdp.LastUsedAdaptation.AdaptationName) Then
                    DIWorldwide.SetUserAdaptationInfo(userGuid, diAdp.LastUsedAdaptation.AdaptationName, diAdp.LastUsedAdaptation.AdaptationVersion)
                    diAdp.WorldWideAdaptations.Add(diAdp.LastUsedAdaptation.AdaptationName)
                    diAdp.Save(DiAdaptationFile)
                End If

            End If

        Catch ex As Exception

        End Try

        Try
            If Not String.IsNullOrEmpty(userGuid) Then
                UpdateWorldWideStatus(True, userGuid)
            End If
        Catch ex As Exception

        End Try
    End Sub

    Friend Sub diWorldWideRegistrationForm()
        Dim diRegstrnForm As New frmRegistration
        diRegstrnForm.ShowDialog()
        diRegstrnForm.Dispose()
    End Sub

    ''' <summary>
    ''' Reads WorldWideUserRegisteredComplete from DIAdaptations.xml in the startup folder; a
    ''' missing or unreadable file counts as not offered, so the registration form will be shown.
    ''' </summary>
    Friend Function IsUserOfferedRegisteration() As Boolean

        Dim isReisteredOrFailed As Boolean = False

        Try
            Dim diAdaptationFile As String = IO.Path.Combine(Application.StartupPath, "DIAdaptations.xml")
            Dim diAdp As DIAdaptations = DIAdaptations.Load(diAdaptationFile)
            If Not IsNothing(diAdp) Then
                isReisteredOrFailed = diAdp.WorldWideUserRegisteredComplete
            End If
        Catch e As Exception
            Console.WriteLine(e.Message().ToString())
        End Try

        ' Following flag will be set to true when user successfully or unsuccessfully registers
        Return isReisteredOrFailed
    End Function

    ' Returns globaly unique ID for the user in the World Wide site
    Friend Function GetWorldWideUserGID() As String

        ' Empty on any failure, including a missing file; callers test for an empty string before
        ' contacting the worldwide service.
        Dim userGID As String = String.Empty

        Try
            Dim diAdaptationFile As String = IO.Path.Combine(Application.StartupPath, "DIAdaptations.xml")
            Dim diAdp As DIAdaptations = DIAdaptations.Load(diAdaptationFile)
            If Not String.IsNullOrEmpty(diAdp.WorldwideUserGId) Then
                userGID = diAdp.WorldwideUserGId
            End If
        Catch e As Exception

        End Try

        Return userGID
    End Function

    ' flag true for online, 
    Friend Sub UpdateWorldWideStatus(ByVal online As Boolean, ByVal userGUID As String)

        ' Errors from the remote status call are swallowed, so startup and shutdown go on when
        ' offline.
        Try
            If Not String.IsNullOrEmpty(userGUID) Then
                DIWorldwide.SetWorldwideUserStatus(online, userGUID)
            End If
        Catch ex As Exception

        End Try

    End Sub


    ''' <summary>
    ''' Fills the global folder paths from Adaptation.xml. Stock, Reports and Gallery depend on Lite
    ''' mode, the other folders always sit under the adaptation folder, and System, Selections and
    ''' Graph are built under Stock, so Stock must be set before them. Ends by applying the
    ''' adaptation colours through SetControlsLayout.
    ''' </summary>
    Public Sub LoadAdaptationSettings()

        gsFldrSidebar = IO.Path.Combine(Application.StartupPath, SIDEBAR_FOLDER)

        ' A missing Adaptation.xml is replaced by one with default values, so the Load below has a
        ' file to read.
        If Not File.Exists(Path.Combine(gsFldrAdaptation, "Adaptation.xml")) Then
            goAdaptation = New Adaptation
            goAdaptation.Save(Path.Combine(gsFldrAdaptation, "Adaptation.xml"))
        End If


        goAdaptation = Adaptation.Load(Path.Combine(gsFldrAdaptation, "Adaptation.xml"))

        ' if Lite setup allows to read Lite paths
        ' Tree structure is different from non lite setups
        ' For lite Adaptation and Data folder are inside Temp folder
        If IsDILiteSetup Then
            ' In Lite mode Stock, Reports and Gallery come from the temp copy made by
            ' DILiteSetup, which must already have run. This path ends with a separator because
            ' other code concatenates onto gsFldrStock; "/" also serves the native image calls.
            gsFldrStock = msStockTempPath & "/"
            gsFldrReports = IO.Path.Combine(gsFldrLiteAdaptation, goAdaptation.DirectoryLocation.Reports)
            gsFldrGall = IO.Path.Combine(gsFldrLiteAdaptation, goAdaptation.DirectoryLocation.Gallery)
        Else
            gsFldrStock = IO.Path.Combine(gsFldrAdaptation, goAdaptation.DirectoryLocation.Stock)
            gsFldrReports = IO.Path.Combine(gsFldrAdaptation, goAdaptation.DirectoryLocation.Reports)
            gsFldrGall = IO.Path.Combine(gsFldrAdaptation, goAdaptation.DirectoryLocation.Gallery)
        End If

        ' following paths are present in the common folder and are not affected by Lite and
        ' Non Lite settings
        gsFldrAdaptaionImages = IO.Path.Combine(gsFldrAdaptation, goAdaptation.DirectoryLocation.Adaptation)
        gsFldrCommonImages = IO.Path.Combine(gsFldrAdaptation, goAdaptation.DirectoryLocation.Common)
        gsFldrLng = IO.Path.Combine(gsFldrAdaptation, goAdaptation.DirectoryLocation.Language)
        gsFldrSounds = IO.Path.Combine(gsFldrAdaptation, goAdaptation.DirectoryLocation.Sounds)
        gsFldrFileTemplates = IO.Path.Combine(gsFldrAdaptation, goAdaptation.DirectoryLocation.Template)
        gsFldrData = IO.Path.Combine(gsFldrAdaptation, goAdaptation.DirectoryLocation.Data)

        ' Map images sit in the Common folder's Map subfolder; the trailing slash is kept as part
        ' of the stored path.
        gsFldrMapImages = IO.Path.Combine(gsFldrAdaptation, IO.Path.Combine(goAdaptation.DirectoryLocation.Common, "Map/"))
        gsFldrContent = IO.Path.Combine(gsFldrAdaptation, goAdaptation.DirectoryLocation.Content) ' Content folder path
        gsFldrMap = IO.Path.Combine(gsFldrAdaptation, goAdaptation.DirectoryLocation.Map)          ' Map folder path
        ' System and Selections are made below Stock, so in Lite mode they live in the temporary
        ' copy while the other folders stay in the adaptation.
        gsFldrSystem = IO.Path.Combine(gsFldrStock, goAdaptation.DirectoryLocation.SystemFolder)       ' System folder path
        gsFldrSelection = IO.Path.Combine(gsFldrStock, goAdaptation.DirectoryLocation.Selections)   ' Selection folder path
        gsFldrGraphTemplate = IO.Path.Combine(gsFldrStock, "Graph")  ' Graph template folder path
        gsFldrProfile = IO.Path.Combine(gsFldrAdaptation, goAdaptation.DirectoryLocation.Profile)

        ' System must exist because Pref.xml and the auto-complete file are written there.
        If Not IO.Directory.Exists(gsFldrSystem) Then
            IO.Directory.CreateDirectory(gsFldrSystem)
        End If

        If Not IO.Directory.Exists(gsFldrSelection) Then
            IO.Directory.CreateDirectory(gsFldrSelection)
        End If

        If IsDILiteSetup Then
            ' Lite only: each .ico in the adaptation's Shortcut folder is copied over the Stock
            ' icon, so the last one listed wins; the target's attributes are reset first so a
            ' read-only copy can be overwritten. The folder listing sits outside the Try, so a
            ' missing Shortcut folder raises to the caller. Afterwards a desktop link is made only
            ' if none exists yet.
            Dim allFiles() As String = IO.Directory.GetFiles(IO.Path.Combine(gsFldrAdaptaionImages, "Shortcut"))
            Try

                If allFiles.Length > 0 Then
                    For Each sFile As String In allFiles
                        If Path.GetExtension(sFile).ToLower() = ".ico" Then
                            If File.Exists(sFile) Then
                                If File.Exists(Path.Combine(msStockTempPath, GALTARIO_ICON)) Then
                                    File.SetAttributes(Path.Combine(msStockTempPath, GALTARIO_ICON), FileAttributes.Normal)
                                End If
                                File.Copy(sFile, Path.Combine(msStockTempPath, GALTARIO_ICON), True)
                            End If
                        End If
                    Next
                End If
            Catch ex As Exception

            End Try

            ' create icon file on desktop (if not exist)
            If Not IsShortcutExist() Then
                CreateShortCutOnDesktop()
            End If
        Else
            ' call following method for setting the information about adaptation folder 
            ' in registry file
            DIAdaptations.SetDIAdaptations(Application.StartupPath, goAdaptation.ApplicationLevel.ApplicationName, goAdaptation.ApplicationLevel.ApplicationVersion, gsFldrAdaptation)
        End If

        SetControlsLayout()

    End Sub

    ''' <summary>
    ''' Loads Pref.xml from gsFldrSystem, creating a default one if missing, then overrides values
    ''' that must not carry over between sessions: classic view when the adaptation forbids it,
    ''' adaptation path, page number, data view filters and Excel use. It needs
    ''' LoadAdaptationSettings first, for gsFldrSystem, gsFldrLng and goAdaptation.
    ''' </summary>
    Friend Sub LoadUserPrefrences(Optional ByVal bChangeData As Boolean = True)

        If Not File.Exists(Path.Combine(gsFldrSystem, "Pref.xml")) Then
            goUserPreference = New UserPreference(Path.Combine(gsFldrAdaptation, "Language"))
            goUserPreference.Save(Path.Combine(gsFldrSystem, "Pref.xml"))
        End If

        goUserPreference = UserPreference.Load(Path.Combine(gsFldrSystem, "Pref.xml"), gsFldrLng)

        If Not IsNothing(goAdaptation) AndAlso Not goAdaptation.General.ClassicViewAvailable Then
            goUserPreference.General.ClassicView = False
        End If

        ' if DILite setup mode then set the adaptation path in the preference
        ' as the path is different for Lite and Non Lite setups
        If IsDILiteSetup Then
            goUserPreference.General.AdaptationPath = gsFldrLiteAdaptation
        Else
            goUserPreference.General.AdaptationPath = gsFldrAdaptation
        End If

        ' A remembered gallery location replaces the one built from Adaptation.xml.
        If Not String.IsNullOrEmpty(goUserPreference.General.LastGalleryLocation) Then
            gsFldrGall = goUserPreference.General.LastGalleryLocation
        End If

        ' Data view sorting falls back to the newest time period first.
        If String.IsNullOrEmpty(goUserPreference.DataView.SortFields) Then
            goUserPreference.DataView.SortFields = "TimePeriod DESC"
        End If

        ' to reset pagenumber
        goUserPreference.General.PageNumber = 1

        ' to reset the presentation filters
        goUserPreference.UserSelection.DataViewFilters.Reset()

        ' Excel stays on only when the preference asks for it and DICommon reports Excel present;
        ' with it off, goExcel creates no new instance.
        If goUserPreference.General.ShowExcel AndAlso GaltaRio.Lib.DI_LibBAL.Utility.DICommon.IsOfficeApplicationExist("excel") Then
            goUserPreference.General.ShowExcel = True
        Else
            goUserPreference.General.ShowExcel = False
        End If

        'Loading language values into memory once
        DILanguage.Open(gsLanguageFilePath)
        ' The message box control reads the same language file, so its texts follow the interface
        ' language.
        UC.DI_UCMessageBoxControl.MessageBoxControl.XmlLanguageFilePath = gsLanguageFilePath

        If IsDILiteSetup Then
            ' The caption prefix, e.g. <name> Lite <version>, matches the one GenerateDataview and
            ' ChangeDatabase put on the main window.
            GaltaRio.Lib.DI_LibBAL.Utility.DICommon.ApplicationName = goAdaptation.ApplicationLevel.ApplicationName & " Lite " & goAdaptation.ApplicationLevel.ApplicationVersion
        Else
            GaltaRio.Lib.DI_LibBAL.Utility.DICommon.ApplicationName = goAdaptation.ApplicationLevel.ApplicationName & " " & goAdaptation.ApplicationLevel.ApplicationVersion
        End If
        GetTemplatePath()

        ' Handle UserSelectionChangeEvent
        AddHandler goUserPreference.UserSelection.UserSelectionChangeEvent, AddressOf ClearCache
    End Sub

    Friend Sub SavePrefrences()
        goUserPreference.Save(Path.Combine(gsFldrSystem, "Pref.xml"))
    End Sub


#Region "Cache functions"

    ''' <summary>
    ''' Runs on each UserSelectionChangeEvent, as wired in LoadUserPrefrences: closes the open Excel
    ''' workbook, then deletes each file in Stock\temp\Cache so previews are rebuilt from the new
    ''' selection.
    ''' </summary>
    Friend Sub ClearCache()
        If Not IsNothing(goExcel) AndAlso Not IsNothing(goExcel.ExcelApp) Then
            goExcel.CloseWorkbook()
        End If
        If Directory.Exists(Path.Combine(gsFldrStock, "temp\Cache")) Then
            Dim CacheFiles() As String = Directory.GetFiles(Path.Combine(gsFldrStock, "temp\Cache"))
            For Each sFile As String In CacheFiles
                File.Delete(sFile)
            Next
        End If
    End Sub

    ''' <summary>
    ''' Clear graph cache
    ''' </summary>
    ''' <remarks></remarks>
    Friend Sub ClearGraphCache()
        ' Deletes only cache files whose names start with graph, ignoring case, such as the
        ' Graph.xml and Graph.xls written by LaunchGraphWizard; table files stay.
        If Directory.Exists(Path.Combine(gsFldrStock, "temp\Cache")) Then
            Dim CacheFiles() As String = Directory.GetFiles(Path.Combine(gsFldrStock, "temp\Cache"))
            For Each sFile As String In CacheFiles
                If Path.GetFileNameWithoutExtension(sFile).ToLower.StartsWith("graph") Then
                    File.Delete(sFile)
                End If
            Next
        End If
    End Sub


    Friend Sub DeleteTableCache()

    End Sub

#End Region

#Region "delegates for table and graph"

    ' handles the data and indicator content changed events
    ' will be called when any selection for table, graph or map is changed
    ' in the prefrence page
    Private Sub DataAffected() Handles goUserPreference.DataContentChangedEvent
        ' Looks for frmdata among the MDI children and updates its data when it is the active
        ' control or the change affects the graph or map view; the handler returns after the first
        ' update, and a frmdata that fails the test is skipped.
        For loopVar As Integer = 0 To Global.GaltaRio.DI_UserInterface.goFrmMain.MdiChildren.Length - 1
            If goFrmMain.MdiChildren(loopVar).Name.ToLower = "frmdata" Then
                If goFrmMain.ActiveControl.Name.ToLower = "frmdata" OrElse goUserPreference.UserPreferenceChanged = GaltaRio.Lib.DI_LibBAL.UI.UserPreference.UserPreference.AffectedDataview.GraphMapview Then
                    DirectCast(goFrmMain.MdiChildren(loopVar), frmData).UpdateDataContent()
                    Return
                End If
            End If

        Next

    End Sub

    ' handles the layout changed event
    ' will be called when any layout changes are made in the grid in the grid page
    Private Sub DataLayoutAffected() Handles goUserPreference.DataLayoutChangedEvent
        ' Same test as DataAffected, but reapplies the grid layout.
        For loopVar As Integer = 0 To Global.GaltaRio.DI_UserInterface.goFrmMain.MdiChildren.Length - 1
            If goFrmMain.MdiChildren(loopVar).Name.ToLower = "frmdata" Then
                If goFrmMain.ActiveControl.Name.ToLower = "frmdata" OrElse goUserPreference.UserPreferenceChanged = GaltaRio.Lib.DI_LibBAL.UI.UserPreference.UserPreference.AffectedDataview.GraphMapview Then
                    DirectCast(goFrmMain.MdiChildren(loopVar), frmData).UpdateLayout()
                    Return
                End If
            End If
        Next
    End Sub

    Private Sub goUserPreference_PreviewChangedEvent1(ByVal presentationType As GaltaRio.Lib.DI_LibBAL.UI.Presentations.Presentation.PresentationType) Handles goUserPreference.PreviewChangedEvent
        ' Same test again; the event's presentation type is passed on to UpdatePreviews.
        For loopVar As Integer = 0 To Global.GaltaRio.DI_UserInterface.goFrmMain.MdiChildren.Length - 1
            If goFrmMain.MdiChildren(loopVar).Name.ToLower = "frmdata" Then
                If goFrmMain.ActiveControl.Name.ToLower = "frmdata" OrElse goUserPreference.UserPreferenceChanged = GaltaRio.Lib.DI_LibBAL.UI.UserPreference.UserPreference.AffectedDataview.GraphMapview Then
                    DirectCast(goFrmMain.MdiChildren(loopVar), frmData).UpdatePreviews(presentationType)
                    Return
                End If
            End If
        Next
    End Sub

#End Region

#Region " DIDataView handlers "
    Private Sub goDIDataView_PagingProgress(ByVal PageExecuted As Integer, ByVal TotalPages As Integer) Handles goDIDataView.PagingProgress
        ' Forwards paging progress to the first frmData child, with no active-form check.
        For loopVar As Integer = 0 To Global.GaltaRio.DI_UserInterface.goFrmMain.MdiChildren.Length - 1
            If goFrmMain.MdiChildren(loopVar).Name.ToLower = "frmdata" Then
                DirectCast(goFrmMain.MdiChildren(loopVar), frmData).DIDataView_PagingProgress(PageExecuted, TotalPages)
                Return
            End If
        Next
    End Sub
#End Region

    Private Sub IndicatorAffected() Handles goUserPreference.IndicatorContentChangedEvent
        ' Reactivates frmIndicator with True after its content changed; TimePeriodAffected and
        ' AreaAffected do the same for frmTime and frmArea.
        For loopVar As Integer = 0 To Global.GaltaRio.DI_UserInterface.goFrmMain.MdiChildren.Length - 1
            If goFrmMain.MdiChildren(loopVar).Name.ToLower = "frmindicator" Then
                DirectCast(goFrmMain.MdiChildren(loopVar), frmIndicator).ActivateForm(True)
                Return
            End If
        Next
    End Sub

    Private Sub TimePeriodAffected() Handles goUserPreference.TimePeriodContentChangedEvent
        For loopVar As Integer = 0 To Global.GaltaRio.DI_UserInterface.goFrmMain.MdiChildren.Length - 1
            If goFrmMain.MdiChildren(loopVar).Name.ToLower = "frmtime" Then
                DirectCast(goFrmMain.MdiChildren(loopVar), frmTime).ActivateForm(True)
                Return
            End If
        Next
    End Sub

    Private Sub AreaAffected() Handles goUserPreference.AreaContentChangedEvent
        For loopVar As Integer = 0 To Global.GaltaRio.DI_UserInterface.goFrmMain.MdiChildren.Length - 1
            If goFrmMain.MdiChildren(loopVar).Name.ToLower = "frmarea" Then
                DirectCast(goFrmMain.MdiChildren(loopVar), frmArea).ActivateForm(True)
                Return
            End If
        Next
    End Sub

    ''' <summary>
    ''' Copies font settings from the user's language preference and the adaptation's command button
    ''' style into CommonUtility, which shared controls read.
    ''' </summary>
    Friend Function SetCommonControlsProperties()
        ' Set font for common controls
        GaltaRio.UC.Common.CommonUtility.AppFontName = goUserPreference.Language.FontName
        GaltaRio.UC.Common.CommonUtility.AppFontSize = goUserPreference.Language.FontSize
        GaltaRio.UC.Common.CommonUtility.AppFontStyle = goUserPreference.Language.FontStyle

        ' Set font for buttons in common controls
        GaltaRio.UC.Common.CommonUtility.ButtonFont = goAdaptation.CommandButtons.CommandButtonStyle.FontName
        GaltaRio.UC.Common.CommonUtility.ButtonFontSize = goAdaptation.CommandButtons.CommandButtonStyle.FontSize
        GaltaRio.UC.Common.CommonUtility.ButtonFontStyle = goAdaptation.CommandButtons.CommandButtonStyle.FontStyle

    End Function

    ' Returns the content file for the interface language, or for the default language
    ' if the former does not exist
    Friend Function GetContentFileName(ByVal folderName As String, ByVal fileName As String, ByVal fileExtension As String) As String
        ' Builds '<fileName> <code>.<ext>' in folderName, e.g. Help, htm and code en give Help
        ' en.htm. When that file is missing the default language's code is used instead, and that
        ' fallback path is returned without a check.
        Dim contentFilePath As String
        contentFilePath = Path.Combine(folderName, fileName & " " & goUserPreference.Language.InterfaceLanguageCode & "." & fileExtension)

        If String.IsNullOrEmpty(contentFilePath) OrElse Not File.Exists(contentFilePath) Then
            contentFilePath = Path.Combine(folderName, fileName & " " & DILanguage.GetLanguageCode(goAdaptation.ApplicationLevel.DefaultLanguage) & "." & fileExtension)
        End If

        Return contentFilePath
    End Function

#Region "Language Functions"
    ' Forms filepath for the language xml file based on 
    ' interface language setting in the user prefrence
    Friend Property gsLanguageFilePath() As String
        Get
            ' The getter rebuilds the path from gsFldrLng and the current interface language on
            ' every read, so a value given to the setter is replaced on the next read; e.g.
            ' language English gives <Language folder>\English.xml.
            _LanguageFilePath = Path.Combine(gsFldrLng, goUserPreference.Language.InterfaceLanguage & ".xml")
            Return _LanguageFilePath
        End Get
        Set(ByVal Value As String)
            _LanguageFilePath = Value
        End Set
    End Property

    Private _LanguageFilePath As String

    Friend ReadOnly Property DisputedBoundariesMapFolder() As String
        Get
            ' Folder under the startup path named by DICommon.DefaultFolder.DIBMapFolder; it is
            ' created on read, except in Lite mode.
            Dim dirInfo As String = Path.Combine(Application.StartupPath, GaltaRio.Lib.DI_LibBAL.Utility.DICommon.DefaultFolder.DIBMapFolder)
            If Not Directory.Exists(dirInfo) AndAlso Not IsDILiteSetup Then
                Directory.CreateDirectory(dirInfo)
            End If

            Return dirInfo
        End Get
    End Property

    ' Command line arguments handling
    Public Function GetCommandLineArgs(ByVal sCmdLnArg As String) As String()

        ' Returns the adaptation folder, then a template or presentation path, and for a
        ' presentation call a third element with its template. Flags /a, /t, /p and /pt followed
        ' by a space become * and the text is split on it. Example: /a C:\App\Census /t
        ' C:\T\tpl.xls splits into an empty part, 'C:\App\Census ' and 'C:\T\tpl.xls', giving
        ' C:\App\Census and C:\T\tpl.xls.
        Dim sArgs(1) As String
        Dim sTempCmdLineArgs As String = sCmdLnArg
        Dim sAdaptationFolder As String = ""
        Dim sApplicationMsg As String = "*"
        Dim sTemplateFileLocaton As String = ""


        sArgs(0) = "" 'By Default No Argument is Passed for Adaptation Folder
        sArgs(1) = "" 'By Default No Argument is Passed for Template FileName : Graph or Table Template FileName

        If sCmdLnArg.Trim() <> "" Then
            ' Logic to Parse Command Line Argument To Get Adaptation Folder and Template FileLocation 
            ' only If Adaptation Folder and TemplateFile locations are passed as Command Line Argument 

            Try
                ' Replacing /a , /t , /p , /pt occurences of argument with '*'
                ' so that the string can be easily split using '*' as the delimiter
                sCmdLnArg = sCmdLnArg.Replace("/a ", sApplicationMsg.ToString)
                sCmdLnArg = sCmdLnArg.Replace("/t ", sApplicationMsg.ToString)
                sCmdLnArg = sCmdLnArg.Replace("/p ", sApplicationMsg.ToString)
                sCmdLnArg = sCmdLnArg.Replace("/pt ", sApplicationMsg.ToString)
                Dim sTempArgs() As String = sCmdLnArg.Split(sApplicationMsg)

                ' if presentation and template locations are passed as Command Line Argument 
                ' then the length will be '4' after spliting from '*' delimiter

                If sTempArgs.Length = 4 Then
                    ' Four parts come from a /p ... /pt ... call, e.g. /a X /p P /pt T splits into
                    ' '', 'X ', 'P ' and 'T'; the array grows to three elements so the template
                    ' path has a slot.
                    ReDim Preserve sArgs(2)
                End If

                ' With no flag at all the split gives a single part, this index fails and the
                ' Catch returns two empty strings.
                sAdaptationFolder = sTempArgs(1)

                ' The test runs against the original text because the flags in sCmdLnArg are
                ' already replaced. The flag is looked for with its space, as above, so "/pt"
                ' and a path such as "/tmp/..." do not count, and a presentation-plus-type call
                ' reaches the ElseIf.
                If sTempCmdLineArgs.Contains("/t ") Then
                    If sTempArgs.Length > 2 Then
                        sTemplateFileLocaton = sTempArgs(2)
                        sTemplateFileLocaton = sTemplateFileLocaton.Replace("""", "")
                        sTemplateFileLocaton = sTemplateFileLocaton.Replace(" ", "")
                    End If
                    sArgs(1) = sTemplateFileLocaton
                ElseIf sTempCmdLineArgs.Contains("/p") AndAlso sTempCmdLineArgs.Contains("/pt") Then

                    ' presentation path (without the quotes a path with spaces comes in) and the template path
                    sArgs(1) = sTempArgs(2).Trim.Replace("""", "")
                    sArgs(2) = sTempArgs(3).Trim

                End If
                ' Remove last back slash

                If sAdaptationFolder.EndsWith("\") Or sAdaptationFolder.EndsWith("/") Or sAdaptationFolder.EndsWith(" ") Then
                    ' Removes one trailing character only: C:\App\Census\ becomes C:\App\Census,
                    ' and a trailing space left by the split is removed the same way.
                    sAdaptationFolder = sAdaptationFolder.Substring(0, sAdaptationFolder.Length - 1)
                End If

                sArgs(0) = sAdaptationFolder

            Catch ex As Exception
                sArgs(0) = ""
                sArgs(1) = ""
            End Try
        End If
        Return sArgs

    End Function

    ' This function will return the language file as an XmlDocument
    Friend Function GetLanguageFile() As XmlDocument

        ' Loads the whole language file on each call; code that needs several strings should keep
        ' the returned document and pass it to GetLngStringValue.
        Dim objLngXmlDoc As New XmlDocument

        objLngXmlDoc.Load(gsLanguageFilePath)

        ' Return the xml document
        GetLanguageFile = objLngXmlDoc

        objLngXmlDoc = Nothing

    End Function

    ' This function returns the language string for the given key
    ' This function receives the XmlDocument object (reference)
    ' as one parameter
    ' This function is used to improve performance as the application does not need to
    ' load the file every time.
    Friend Function GetLngStringValue(ByVal languageXmlDoc As XmlDocument, _
                                      ByVal itemKey As String) As String

        ' Keys are looked up in upper case through GetElementById, which finds an element only
        ' when its attribute is declared as an ID type in the document's DTD; a missing key gives
        ' an empty string.
        If Not (languageXmlDoc.GetElementById(itemKey.ToUpper()) Is Nothing) Then
            Return languageXmlDoc.GetElementById(itemKey.ToUpper()).Attributes("value").Value()
        Else
            Return ""
        End If

    End Function
#End Region

#Region "Control Layout Functions"
    ' To set text direction for mirrored forms
    Public Sub SetRTL(ByVal oFrm As Object, Optional ByVal bFormAlso As Boolean = True)
        ' Only controls placed directly on the form are visited, and only the four RTL control
        ' types get Mirrored and RightToLeft set. Calls are late bound, so oFrm must expose
        ' Mirrored and Controls.
        Dim ctrl As Object

        If (bFormAlso) Then
            oFrm.Mirrored = gbRTL
        End If

        For Each ctrl In oFrm.Controls
            If TypeOf (ctrl) Is UC.DI_UCRTLControl.RTLListView Or TypeOf (ctrl) Is UC.DI_UCRTLControl.RTLPanel Or TypeOf (ctrl) Is UC.DI_UCRTLControl.RTLTabControl Or TypeOf (ctrl) Is UC.DI_UCRTLControl.RTLTabPage Then
                ctrl.Mirrored = gbRTL
                If gbRTL Then
                    ctrl.RightToLeft = RightToLeft.Yes
                Else
                    ctrl.RightToLeft = RightToLeft.No
                End If
            End If
        Next
    End Sub
#End Region

#Region " TextWidth calculating funciton - Used in clsDataView "

    ''' <summary>
    ''' Measures the text in the preference font at bold style, using a 1x1 bitmap only to get a
    ''' Graphics, and rounds the width to an Integer.
    ''' </summary>
    Public Function GetTextWidth(ByVal sText As String) As Integer
        GetTextWidth = 0
        Dim bmpStr As Bitmap
        Dim gphStr As Graphics
        bmpStr = New Bitmap(1, 1)
        gphStr = Graphics.FromImage(bmpStr)
        GetTextWidth = CInt(gphStr.MeasureString(sText, New Font(goUserPreference.Language.FontName, goUserPreference.Language.FontSize, FontStyle.Bold)).Width)
        bmpStr.Dispose()
        gphStr.Dispose()
    End Function
#End Region

#Region "Preload forms"

    ' routine to preload the data according to user settings
    Public Sub PreloadForms(ByVal loadHome As Boolean, ByVal loadIndicator As Boolean, _
                                            ByVal loadTime As Boolean, _
                                            ByVal loadArea As Boolean, _
                                            ByVal loadData As Boolean, _
                                            ByVal loadSource As Boolean)
        ' Each flag adds one child form in the order home, indicator, time, area, data, source;
        ' ChangeDatabase passes False for home because it keeps the existing one.
        If loadHome Then
            AddThisChildForm(New frmHome())
        End If
        If loadIndicator Then
            AddThisChildForm(New frmIndicator())
        End If
        If loadTime Then
            AddThisChildForm(New frmTime())
        End If
        If loadArea Then
            AddThisChildForm(New frmArea())
        End If
        If loadData Then
            AddThisChildForm(New frmData())
        End If
        If loadSource Then
            AddThisChildForm(New frmSource())
        End If


    End Sub

    ''' <summary>
    ''' Late bound: the form must offer MdiParent, ActivateForm and Dock. frmData is activated with
    ''' False and the others with no argument, while layout of the main window is suspended.
    ''' </summary>
    Private Sub AddThisChildForm(ByVal oForm As Object)
        ' for suspending the layout of the form. Will Minimizes redrawing of the form

        goFrmMain.SuspendLayout()

        ' set the parent of the form
        ' set borderstyle of the form to none
        oForm.MdiParent = goFrmMain
        oForm.ControlBox = False
        oForm.FormBorderStyle = FormBorderStyle.None

        If oForm.name = "frmData" Then
            oForm.ActivateForm(False)
        Else
            oForm.ActivateForm()
        End If


        oForm.Dock = DockStyle.Fill

        ' Resume the form layout
        goFrmMain.ResumeLayout()
    End Sub

    Public Sub FadeInForm(ByRef frmForm As Form)

    End Sub
    Public Sub FadeOutForm(ByRef frmForm As Form)

    End Sub
#End Region

    ' returns the frmData object for the plugged frmData
    ' to the workflow
#Region "Get frmData from its mdi child form"
    ''' <summary>
    ''' Returns the last MDI child named frmData, ignoring case, or Nothing when there is none.
    ''' </summary>
    Friend Function GetfrmDataFromMdiChildForm() As frmData
        GetfrmDataFromMdiChildForm = Nothing
        For i As Integer = 0 To goFrmMain.MdiChildren.Length - 1
            If goFrmMain.MdiChildren(i).Name.ToLower = "frmData".ToLower Then
                GetfrmDataFromMdiChildForm = CType(goFrmMain.MdiChildren(i), frmData)
            End If
        Next

        Return GetfrmDataFromMdiChildForm

    End Function
#End Region

#Region "Open wizards"

    ' function to show gallery wizard
    Public Sub ShowGallery()
        ' In wizard mode the gallery opens filtered by gsGalleryKeyword. A data view is generated
        ' only when the gallery asks for it and names a presentation file. Errors go to the
        ' console, and a full collection runs afterwards in every case.
        Dim galleryForm As frmGallery
        Try
            galleryForm = New frmGallery
            If gbDIWizardMode Then
                galleryForm.SetGalleryForDiWizard(gsGalleryKeyword)
            End If

            galleryForm.ShowDialog()
            If galleryForm.IsGenerateDataview AndAlso Not String.IsNullOrEmpty(galleryForm.PresentationPath) Then
                galleryForm.Refresh()
                GenerateDataview(galleryForm.PresentationPath, galleryForm.IsDatabaseChange)
            End If
            galleryForm.Dispose()
            galleryForm = Nothing
        Catch ex As Exception
            Console.Write(ex.Message)
        Finally
            System.GC.Collect()
        End Try

    End Sub

    ' function to show table wizard
    Public Sub ShowDataWizard()
        Try

            ' The database window is offered only when neither the connection nor the query object
            ' exists; the wizard then opens only if both are present, so cancelling that window
            ' skips the wizard.
            If IsNothing(goDIConnection) AndAlso IsNothing(goDIQueries) Then
                goFrmMain.OpenDatabaseWindow()
            End If
            If Not IsNothing(goDIConnection) AndAlso Not IsNothing(goDIQueries) Then
                Dim dataWizardForm As New frmDataWizard1()
                dataWizardForm.ShowDialog()
            End If
        Catch ex As Exception
            Console.Write(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Makes a data view from a saved presentation. Without a database change the presentation's
    ''' selection is cloned before and after its GIds are mapped to NIds in the current database;
    ''' when CompareIndicatorTimePeriodArea returns True for the two clones, No_records_found is
    ''' shown and nothing changes. Otherwise that selection is copied into the global preferences.
    ''' With a database change only the top panel is reloaded. Both paths then reset filters,
    ''' refresh the forms, open frmdata and set the caption.
    ''' </summary>
    Friend Sub GenerateDataview(ByVal presentationPath As String, ByVal changeDatabase As Boolean)
        Try

            goWaitControl.ShowWaitAnimator()

            Dim layoutUserselection As UserSelection
            Dim presentationUserselection As UserSelection

            'if database is not going to change between an existing presentation and a
            'a new presentation to be created, there has to be some consistency check. 
            'Hence this block of code is copying the indicator, area & time selection from 
            'the stock presentation to new selection.
            If Not changeDatabase Then

                Dim presentationType As GaltaRio.Lib.DI_LibBAL.UI.Presentations.Presentation.PresentationType
                presentationType = GaltaRio.Lib.DI_LibBAL.UI.Presentations.Presentation.GetPresentationType(presentationPath)
                Dim serializeText As String = GaltaRio.Lib.DI_LibBAL.UI.Presentations.Presentation.GetSerializedPresentationText(presentationPath, presentationType, goUserPreference.General.ShowExcel)

                If Not String.IsNullOrEmpty(serializeText) Then

                    Dim tablePresentation As TablePresentation
                    Dim graphPresentation As GraphPresentation
                    Dim mapPresentation As Map

                    If presentationType = GaltaRio.Lib.DI_LibBAL.UI.Presentations.Presentation.PresentationType.Table Then
                        tablePresentation = GaltaRio.Lib.DI_LibBAL.UI.Presentations.Table.TablePresentation.LoadFromSerializeText(serializeText)
                    ElseIf presentationType = GaltaRio.Lib.DI_LibBAL.UI.Presentations.Presentation.PresentationType.Graph Then
                        graphPresentation = GaltaRio.Lib.DI_LibBAL.UI.Presentations.Graph.GraphPresentation.LoadFromSerializeText(serializeText)
                    ElseIf presentationType = GaltaRio.Lib.DI_LibBAL.UI.Presentations.Presentation.PresentationType.Map Then
                        mapPresentation = GaltaRio.Lib.DI_LibBAL.UI.Presentations.Map.Map.LoadFromSerializeText(serializeText)
                    End If

                    ' None of the three presentations loaded, for instance because the type is
                    ' none of them, so Invalid_Selections is shown.
                    If IsNothing(tablePresentation) And IsNothing(graphPresentation) And IsNothing(mapPresentation) Then
                        goWaitControl.HideWaitAnimator()
                        UC.DI_UCMessageBoxControl.MessageBoxControl.ShowMsg(UC.DI_UCMessageBoxControl.DIMessage.Invalid_Selections, UC.DI_UCMessageBoxControl.Msg_IconType.Warning, UC.DI_UCMessageBoxControl.Msg_ButtonType.OK, True)
                        Exit Sub
                    End If

                    If presentationType = GaltaRio.Lib.DI_LibBAL.UI.Presentations.Presentation.PresentationType.Table Then
                        ' The clone taken before UpdateNIdsFromGIds keeps the saved ids, the
                        ' second one holds them as mapped to this database.
                        layoutUserselection = tablePresentation.UserPreference.UserSelection.Clone
                        tablePresentation.UserPreference.UserSelection.UpdateNIdsFromGIds(goDIConnection, goDIQueries)
                        presentationUserselection = tablePresentation.UserPreference.UserSelection.Clone
                    ElseIf presentationType = GaltaRio.Lib.DI_LibBAL.UI.Presentations.Presentation.PresentationType.Graph Then
                        layoutUserselection = graphPresentation.TablePresentation.UserPreference.UserSelection.Clone
                        graphPresentation.TablePresentation.UserPreference.UserSelection.UpdateNIdsFromGIds(goDIConnection, goDIQueries)
                        presentationUserselection = graphPresentation.TablePresentation.UserPreference.UserSelection.Clone
                    ElseIf presentationType = GaltaRio.Lib.DI_LibBAL.UI.Presentations.Presentation.PresentationType.Map Then
                        layoutUserselection = mapPresentation.UserPreference.UserSelection.Clone
                        mapPresentation.UserPreference.UserSelection.UpdateNIdsFromGIds(goDIConnection, goDIQueries)
                        presentationUserselection = mapPresentation.UserPreference.UserSelection.Clone
                    End If

                    If UserSelection.CompareIndicatorTimePeriodArea(layoutUserselection, presentationUserselection) Then
                        goWaitControl.HideWaitAnimator()
                        UC.DI_UCMessageBoxControl.MessageBoxControl.ShowMsg(UC.DI_UCMessageBoxControl.DIMessage.No_records_found, UC.DI_UCMessageBoxControl.Msg_IconType.Warning, UC.DI_UCMessageBoxControl.Msg_ButtonType.OK, True)
                        Exit Sub
                    End If

                    If Not IsNothing(tablePresentation) Then
                        goUserPreference.UserSelection.CopyUserSelection(tablePresentation.UserPreference.UserSelection)
                    ElseIf Not IsNothing(graphPresentation) Then
                        goUserPreference.UserSelection.CopyUserSelection(graphPresentation.TablePresentation.UserPreference.UserSelection)
                    ElseIf Not IsNothing(mapPresentation) Then
                        goUserPreference.UserSelection.CopyUserSelection(mapPresentation.UserPreference.UserSelection)
                    End If
                End If
            Else
                Dim autoSearchFile As String = IO.Path.Combine(gsFldrSystem, DI_SEARCH_AUTOCOMPLETE_FILE)
                goFrmMain.TopPanelControl.LoadTopPanelControl(goDIConnection, goDIQueries, goUserPreference, gsFldrAdaptaionImages, gsFldrData, autoSearchFile)
            End If

            goUserPreference.UserSelection.DataViewFilters.Reset()

            goUserPreference.UserSelection.UserSelectionChanged = True
            UpdateForms()

            goFrmMain.ShowRequiredPage("frmdata")
            Dim title As String = String.Empty
            ' Access databases are titled by file name, e.g. C:\Data\Survey.mdb gives Survey;
            ' other servers by dataset name.
            If goUserPreference.Database.SelectedConnectionDetail.ServerType = DIServerType.MSAccess Then
                title = IO.Path.GetFileNameWithoutExtension(goUserPreference.Database.SelectedConnectionDetail.DbName)
            Else
                title = goUserPreference.Database.SelectedDatasetName
            End If

            ' changing caption on application window.
            If IsDILiteSetup Then
                goFrmMain.Text = goAdaptation.ApplicationLevel.ApplicationName & " Lite " & goAdaptation.ApplicationLevel.ApplicationVersion & " - " & title
            Else
                goFrmMain.Text = goAdaptation.ApplicationLevel.ApplicationName & " " & goAdaptation.ApplicationLevel.ApplicationVersion & " - " & title
            End If

            goWaitControl.HideWaitAnimator()

        Catch ex As Exception
            ' Any failure on the way ends with Invalid_file_format, after the wait animator is
            ' hidden.
            goWaitControl.HideWaitAnimator()
            UC.DI_UCMessageBoxControl.MessageBoxControl.ShowMsg(UC.DI_UCMessageBoxControl.DIMessage.Invalid_file_format, UC.DI_UCMessageBoxControl.Msg_IconType.Warning, UC.DI_UCMessageBoxControl.Msg_ButtonType.OK, True)
        End Try

    End Sub

#End Region




#Region "Show      "
#Region "  Show Methds  "
    ' function to show image
    Public Sub ShowImages()
        ' Opens Stock\Images in the shell. The folder is filled only when it does not exist yet:
        ' images from ClassicView\Flash\Images and then Flash\Images of the adaptation images
        ' folder are copied, skipping bg.jpg, and a name already taken by the first pass gets a
        ' New_ prefix, e.g. logo.png becomes New_logo.png. Once the folder exists, later changes
        ' in those sources are not picked up.
        Dim sImageFolderBuilder As String = Path.Combine(gsFldrStock, "Images")
        If Directory.Exists(sImageFolderBuilder) Then
        Else
            Directory.CreateDirectory(sImageFolderBuilder)

            If gsFldrAdaptaionImages.Length > 0 Then
                Dim sFlashImgFolderClassic As String = gsFldrAdaptaionImages & "/ClassicView\Flash\Images"

                If Directory.Exists(sFlashImgFolderClassic) Then
                    Dim dirInFoClassic As New DirectoryInfo(sFlashImgFolderClassic)

                    For Each imageFile As FileInfo In dirInFoClassic.GetFiles()
                        If imageFile.Name.ToLower = "bg.jpg" Then
                        Else
                            File.Copy(imageFile.FullName, sImageFolderBuilder & "/" & imageFile.Name)
                        End If
                    Next
                End If

            End If

            If gsFldrCommonImages.Length > 0 Then

                Dim sFlashImgFolder As String = gsFldrAdaptaionImages & "/Flash\Images"

                If Directory.Exists(sFlashImgFolder) Then
                    Dim dirInFo As New DirectoryInfo(sFlashImgFolder)

                    For Each imageFile As FileInfo In dirInFo.GetFiles()
                        If imageFile.Name.ToLower = "bg.jpg" Then
                        Else
                            If File.Exists(sImageFolderBuilder & "/" & imageFile.Name) Then
                                File.Copy(imageFile.FullName, sImageFolderBuilder & "/New_" & imageFile.Name)
                            Else
                                File.Copy(imageFile.FullName, sImageFolderBuilder & "/" & imageFile.Name)
                            End If
                        End If
                    Next
                End If
            End If

        End If

        Try
            RunApplication(sImageFolderBuilder)
        Catch ex As Exception

        End Try

    End Sub

    Public Sub ShowSupport()

        ' Opens a mail message to the support address from the adaptation content settings.
        OpenEmail(goAdaptation.Content.SupportMail)

    End Sub
    Private Function OpenEmail(ByVal EmailAddress As String, Optional ByVal Subject As String = "", Optional ByVal Body As String = "") As Boolean
        Dim Success As Boolean = True
        Dim URL As String = EmailAddress

        ' Adds the mailto: scheme unless the text already starts with it, ignoring case, then
        ' appends ?subject= and body with ? or &, so address X, subject S and body B give
        ' mailto:X?subject=S&body=B. Values are inserted as given.
        URL = If(LCase(Left(URL, 7)) <> "mailto:", "mailto:" & URL, URL)
        URL = If(Subject <> "", URL & "?subject=" & Subject, URL)

        If Body <> "" Then
            URL = URL & (IIf(Subject = "", "?", "&") & "body=" + Body)
        End If

        Try
            RunApplication(URL)
        Catch
            Success = False
        End Try

        Return Success
    End Function

    ' function to show Reports
    Public Sub ShowReports()
        Dim reportForm As New frmReports()
        reportForm.ShowDialog()
        reportForm.Dispose()
        reportForm = Nothing

    End Sub
#End Region

#End Region

#Region "Control UI layout related functione"
    ''' <summary>
    ''' BACKGROUND, BOTTOM_LINE1 and BOTTOM_LINE2 set the control's BackColor from the adaptation's
    ''' gradient colours. BARS and TOOLBAR paint a gradient over the paint event's clip rectangle
    ''' and return without touching BackColor, so they need e from a Paint handler; without it the
    ''' drawing fails inside the Try and nothing is drawn.
    ''' </summary>
    Public Sub SetControlGradientEffect(ByVal oCtrl As Control, ByVal eGRAD_EffectFor As GRAD_EffectFor, _
                                        Optional ByVal e As Windows.Forms.PaintEventArgs = Nothing)
        Dim ctrlBackColor As Color
        Select Case eGRAD_EffectFor
            Case GRAD_EffectFor.BACKGROUND
                ctrlBackColor = ColorTranslator.FromHtml(goAdaptation.Graphics.GradiantBgColor)
            Case GRAD_EffectFor.BOTTOM_LINE1
                ctrlBackColor = ColorTranslator.FromHtml(goAdaptation.Graphics.GradiantColor(0))
            Case GRAD_EffectFor.BOTTOM_LINE2
                ctrlBackColor = ColorTranslator.FromHtml(goAdaptation.Graphics.GradiantColor(1))
            Case GRAD_EffectFor.BARS

                'Added try/catch to avoid exceptions while painting
                Try
                    If TypeOf (oCtrl) Is Splitter Then DirectCast(oCtrl, Splitter).SuspendLayout()
                    If TypeOf (oCtrl) Is Panel Then DirectCast(oCtrl, Panel).SuspendLayout()

                    ' Draw the user selction panel
                    Dim linGrBrsh1 As Drawing2D.LinearGradientBrush = _
                        New Drawing2D.LinearGradientBrush( _
                        e.ClipRectangle, _
                        ColorTranslator.FromHtml(goAdaptation.Graphics.GradiantColor(0)), _
                        ColorTranslator.FromHtml(goAdaptation.Graphics.GradiantColor(1)), _
                        Drawing2D.LinearGradientMode.Horizontal _
                        )
                    e.Graphics.FillRegion(linGrBrsh1, New Region(e.ClipRectangle))


                    If TypeOf (oCtrl) Is Splitter Then DirectCast(oCtrl, Splitter).ResumeLayout()
                    If TypeOf (oCtrl) Is Panel Then DirectCast(oCtrl, Panel).ResumeLayout()
                Catch
                End Try
                Exit Sub

            Case GRAD_EffectFor.TOOLBAR
                'Added try/catch to avoid exceptions while painting
                Try
                    ' Same as BARS but vertical, and oCtrl must be a Panel; any other control
                    ' fails the cast and nothing is drawn.
                    DirectCast(oCtrl, Panel).SuspendLayout()

                    'paint toolbar
                    Dim linGrBrsh2 As Drawing2D.LinearGradientBrush = _
                        New Drawing2D.LinearGradientBrush( _
                        e.ClipRectangle, _
                        ColorTranslator.FromHtml(goAdaptation.Graphics.GradiantColor(0)), _
                        ColorTranslator.FromHtml(goAdaptation.Graphics.GradiantColor(1)), _
                        Drawing2D.LinearGradientMode.Vertical _
                        )
                    e.Graphics.FillRegion(linGrBrsh2, New Region(e.ClipRectangle))

                    DirectCast(oCtrl, Panel).ResumeLayout()
                Catch
                End Try
                Exit Sub
        End Select
        oCtrl.BackColor = ctrlBackColor
    End Sub

#End Region

#Region "Resize splitters paint method based on the current theme"
    ''' <summary>
    ''' Only splitters placed directly on the form get the adaptation separator colour and a fixed
    ''' size of five pixels in both directions; nested ones are left alone.
    ''' </summary>
    Public Sub SetSplitters(ByVal oFrm As Form)
        For Each ctrlOnform As Control In oFrm.Controls
            If TypeOf (ctrlOnform) Is Splitter Then
                With ctrlOnform
                    .BackColor = ColorTranslator.FromHtml(goAdaptation.Graphics.SepratorColor)
                    .Width = 5
                    .Height = 5
                End With
            End If
        Next
    End Sub
#End Region

#Region "Set Background gradient and Separator colors for controls without specifying fill selection"
    ''' <summary>
    ''' Pushes the adaptation's separator, background and toolbar gradient colours into the shared
    ''' CommonUtility settings; LoadAdaptationSettings calls it last, once goAdaptation is loaded.
    ''' </summary>
    Public Sub SetControlsLayout()
        ' Set separators color
        GaltaRio.UC.Common.CommonUtility.SeparatorColor = goAdaptation.Graphics.SepratorColor

        'Background gradient without specifying fill selection
        GaltaRio.UC.Common.CommonUtility.GradientBackColor = ColorTranslator.FromHtml(goAdaptation.Graphics.GradiantBgColor)
        GaltaRio.UC.Common.CommonUtility.GradientBackColor1 = ColorTranslator.FromHtml(goAdaptation.Graphics.GradiantColor(0))
        GaltaRio.UC.Common.CommonUtility.GradientBackColor2 = ColorTranslator.FromHtml(goAdaptation.Graphics.GradiantColor(1))

        GaltaRio.UC.Common.CommonUtility.GradientBackColorToolbar1 = ColorTranslator.FromHtml(goAdaptation.Graphics.GradiantTableColor(0))
        GaltaRio.UC.Common.CommonUtility.GradientBackColorToolbar2 = ColorTranslator.FromHtml(goAdaptation.Graphics.GradiantTableColor(1))
    End Sub
#End Region

#Region "Exception routine"
    ' handles all the exceptions
    ' all the exceptions should be caught to ensure that the application do not close on the user
    Public Sub ShowErrorMessage(ByVal ex As Exception)
        ' -1 selects APPLICATION_ERROR, and the exception goes along for the details.
        UC.DI_UCMessageBoxControl.MessageBoxControl.ShowMsg(-1, UC.DI_UCMessageBoxControl.Msg_IconType.Error, UC.DI_UCMessageBoxControl.Msg_ButtonType.OK, False, ex)
    End Sub
#End Region

#Region " Colum sorting routines "
    ''' <summary>
    ''' Toggles the list between ascending and descending, where any state other than ascending
    ''' becomes ascending, sorts by ColNum, and then marks only that column's header with the
    ''' matching arrow image.
    ''' </summary>
    Public Sub ApplyColumnSort(ByVal lst As ListView, ByVal ColNum As Integer)
        Dim HeaderNum As IntPtr
        Dim colIndex As Integer
        Dim result As IntPtr
        Dim newColumn As LVCOLUMN
        Dim newImageIndex As Integer

        'adjust the sort arrows when the selected column is changed
        With lst
            If .Sorting = SortOrder.Ascending Then
                .Sorting = SortOrder.Descending
                newImageIndex = Icons_16x16.IMG_IDX_SORT_DESC
            Else
                .Sorting = SortOrder.Ascending
                newImageIndex = Icons_16x16.IMG_IDX_SORT_ASC
            End If
            .ListViewItemSorter = New UC.Common.ColumnSorter(.Sorting, ColNum)
            .Sort()
        End With

        'get the handle to the header
        'if necessary, assign an image list to the header
        HeaderNum = SendMessage(lst.Handle, LVM_GETHEADER, 0, 0)
        ' Attaches goFrmMain.imgLst_16x16 to the header, so the Icons_16x16 indices refer to that
        ' list.
        result = SendMessage(HeaderNum, HDM_SETIMAGELIST, 0, goFrmMain.imgLst_16x16.Handle.ToInt32)


        For colIndex = 0 To lst.Columns.Count - 1
            'set up what we want for the new column config
            newColumn.mask = LVCF_IMAGE Or LVCF_FMT
            ' The mask names only the image and format members, so the zeroed width, order and
            ' text below are not applied to the column.
            newColumn.fmt = LVCFMT_IMAGE
            If colIndex = ColNum Then
                newColumn.iImage = newImageIndex
            Else
                newColumn.iImage = -1           'don't show an image
            End If
            'prevent this column from being clipped
            newColumn.cchTextMax = 0
            newColumn.cx = 0
            newColumn.iOrder = 0
            newColumn.iSubItem = 0
            newColumn.pszText = Nothing

            ' The column index goes in wParam and the structure by reference in lParam.
            result = SendMessage(lst.Handle, LVM_SETCOLUMN, colIndex, newColumn)
        Next colIndex
    End Sub
#End Region

#Region "Set Label Panel Value"
    ' To set language and layout settings for the label 
    ' panel control. 
    ' Removes the line repeated at several places in 
    ' all the forms
    Public Sub SetLabelPanel( _
        ByVal oLblPanelCtrl As UC.DI_UCLabelPanelControl.DI5_LabelPanel, _
        ByVal sText As String, Optional ByVal sExtraText As String = "")

        ' The key is looked up in upper case in a freshly loaded language file. The text becomes
        ' 'Text (Extra)' when both exist, the extra text alone when the key gives nothing, or the
        ' looked-up text alone. The control is then set to 19 pixels high, whatever height was
        ' passed to dimet_SetText.
        Dim lHeight As Integer = 100
        Dim sTextValue As String = ""
        If sText.Length > 0 Then
            sTextValue = GetLngStringValue(GetLanguageFile(), sText.ToUpper)

        End If
        If sExtraText.Length > 0 Then
            If sTextValue.Length > 0 Then
                oLblPanelCtrl.dimet_SetText(sTextValue & " (" & sExtraText & ")", goUserPreference.Language.FontName, goUserPreference.Language.FontSize, goUserPreference.Language.FontStyle, gbRTL, lHeight)
            Else
                oLblPanelCtrl.dimet_SetText((sExtraText), goUserPreference.Language.FontName, goUserPreference.Language.FontSize, goUserPreference.Language.FontStyle, gbRTL, lHeight)
            End If

        Else
            oLblPanelCtrl.dimet_SetText(sTextValue, goUserPreference.Language.FontName, goUserPreference.Language.FontSize, goUserPreference.Language.FontStyle, gbRTL, lHeight)
        End If
        'set Height of the Label panel control
        oLblPanelCtrl.Height = 19

    End Sub

#End Region

#Region "Function to generate sql codiotion removing quetios in the string (if any) in text"
    ' Return string after doubling the quotes;
    ' this is used while creating sql query for selected 
    ' condition for the attribute.

    Public Function RemoveQuotes(ByVal sStr As String) As String
        'replacing ' with '' so that query does not break due to in-use quotes
        RemoveQuotes = Replace(sStr, "'", "''")
    End Function

#End Region

#Region " BuildRangeColor "
    ' Returns string array of given pallete of color
    ' by calculating colours from start color to end color with 'iBreaks' number of breaks.
    Public Function BuildRangeColor(ByVal p_StartColor As Color, _
                                    ByVal p_EndColor As Color, _
                                    ByVal iBreaks As Integer) As String()

        ' Each step is the absolute per-channel difference divided by iBreaks - 1, applied up or
        ' down from the start colour; the first and last entries are the exact end colours.
        ' Example: black to (255,0,0) with 4 breaks gives a red step of 85 and #000000, #550000,
        ' #AA0000, #FF0000. With 1 break only the start colour is returned, and 0 gives an empty
        ' array.
        Dim RetStrArray(iBreaks - 1) As String
        Dim gi As Integer
        Dim iRed1 As Int16 = p_StartColor.R
        Dim iGrn1 As Int16 = p_StartColor.G
        Dim iBlu1 As Int16 = p_StartColor.B
        Dim iRed2 As Int16 = p_EndColor.R
        Dim iGrn2 As Int16 = p_EndColor.G
        Dim iBlu2 As Int16 = p_EndColor.B

        Dim dRed As Single = Convert.ToSingle(Math.Abs((iRed1 - iRed2) / (iBreaks - 1)))
        Dim dGrn As Single = Convert.ToSingle(Math.Abs((iGrn1 - iGrn2) / (iBreaks - 1)))
        Dim dBlu As Single = Convert.ToSingle(Math.Abs((iBlu1 - iBlu2) / (iBreaks - 1)))

        Dim iR As Int16
        Dim iG As Int16
        Dim iB As Int16

        For gi = 1 To iBreaks
            If gi = 1 Then
                iR = p_StartColor.R
                iG = p_StartColor.G
                iB = p_StartColor.B
            ElseIf gi = iBreaks Then
                iR = p_EndColor.R
                iG = p_EndColor.G
                iB = p_EndColor.B
            Else
                If iRed1 > iRed2 Then
                    ' Convert.ToInt16 rounds the Single to the nearest whole value, with halves
                    ' going to the even one.
                    iR = Convert.ToInt16(iRed1 - (dRed * (gi - 1)))
                Else
                    iR = Convert.ToInt16(iRed1 + (dRed * (gi - 1)))
                End If
                If iGrn1 > iGrn2 Then
                    iG = Convert.ToInt16(iGrn1 - (dGrn * (gi - 1)))
                Else
                    iG = Convert.ToInt16(iGrn1 + (dGrn * (gi - 1)))
                End If
                If iBlu1 > iBlu2 Then
                    iB = Convert.ToInt16(iBlu1 - (dBlu * (gi - 1)))
                Else
                    iB = Convert.ToInt16(iBlu1 + (dBlu * (gi - 1)))
                End If
            End If

            RetStrArray(gi - 1) = ColorTranslator.ToHtml(Color.FromArgb(CType(Math.Abs(iR), Integer), CType(Math.Abs(iG), Integer), CType(Math.Abs(iB), Integer)))

        Next

        Return RetStrArray
    End Function
#End Region

    ''' <summary>
    ''' Returns one part of a delimited value: the first part normally, the second when bFootNoteNid
    ''' is True; e.g. 12_34 gives 12 or 34. A missing part gives an empty string.
    ''' </summary>
    Public Function GetValue(ByVal sConcatenatedVal As String, _
                             Optional ByVal bFootNoteNid As Boolean = False, Optional ByVal sDelimiter As String = "_") As String
        GetValue = ""
        Dim iIndex As Integer = IIf(bFootNoteNid = True, 1, 0)
        Dim sArrConcatenateVal() As String = Split(sConcatenatedVal, sDelimiter)
        Try
            GetValue = sArrConcatenateVal(iIndex)
        Catch ex As Exception
            GetValue = ""
        End Try
        sArrConcatenateVal = Nothing

    End Function

#Region " Refill forms "
    ''' <summary>
    ''' Reloads the selections of the chosen forms found among the MDI children, matching names in
    ''' lower case; each reload runs inside that form's own layout suspension and the main window's.
    ''' </summary>
    Public Sub RefillIndicatorAreaTimeSource(Optional ByVal refillIndicator As Boolean = True, Optional ByVal refillArea As Boolean = True, Optional ByVal refillTimePeriod As Boolean = True, Optional ByVal refillSource As Boolean = True)
        goFrmMain.SuspendLayout()
        Dim oForm As Form
        For Each oForm In goFrmMain.MdiChildren
            Select Case oForm.Name.ToLower
                Case "frmIndicator".ToLower
                    If refillIndicator Then
                        With DirectCast(oForm, frmIndicator)
                            .SuspendLayout()
                            .ReloadSelections()
                            .ResumeLayout()
                        End With
                    End If
                Case "frmTime".ToLower
                    If refillTimePeriod Then
                        With DirectCast(oForm, frmTime)
                            .SuspendLayout()
                            .ReloadSelections()
                            .ResumeLayout()
                        End With
                    End If
                Case "frmArea".ToLower
                    If refillArea Then
                        With DirectCast(oForm, frmArea)
                            .SuspendLayout()
                            .ReloadSelections()
                            .ResumeLayout()
                        End With
                    End If
                Case "frmSource".ToLower
                    If refillSource Then
                        With DirectCast(oForm, frmSource)
                            .SuspendLayout()
                            .ReloadSelections()
                            .ResumeLayout()
                        End With
                    End If
            End Select
        Next
        goFrmMain.ResumeLayout()
    End Sub
#End Region

#Region "Change Decimal Symbol"
    ' function to properly enter decimal symbol in table cell 
    ' in case of ALL option.
    Function SetDecimalSeparator(ByVal sNumberString As String, _
                                 Optional ByVal sDecimalSeparator As String = "") _
                                         As String
        ' Replaces each '.' with the given separator, or with the current culture's when none is
        ' given; e.g. 3.5 with ',' gives 3,5. The new text is returned only when
        ' DICommon.IsNumeric accepts it, otherwise the input comes back unchanged.
        Dim sNewNumberString As String = sNumberString
        If sDecimalSeparator.Trim().Length = 0 Then
            sDecimalSeparator = Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator
        End If
        sNewNumberString = Replace(sNewNumberString, ".", sDecimalSeparator)
        If (GaltaRio.Lib.DI_LibBAL.Utility.DICommon.IsNumeric(sNewNumberString)) Then
            Return sNewNumberString
        Else
            Return sNumberString
        End If
    End Function

#End Region

#Region "Run any application based on file path"
    ' Generic function to open various applications 
    ' based on the file name passed to this function.

    Public Sub RunApplication(ByVal sFileName As String)

        ' Runs through the shell, so documents, folders and mailto links open in their
        ' associated program. A failure is shown as Invalid_file_format. Mono's shell-open hands
        ' nothing to the desktop, so off Windows the desktop's own opener (xdg-open) takes it, with
        ' the path's backslashes as slashes (xdg-open maps none).
        Dim oProcInfo As New ProcessStartInfo(sFileName)
        If Environment.OSVersion.Platform = PlatformID.Unix Then oProcInfo = New ProcessStartInfo("xdg-open", """" & sFileName.Replace("\", "/") & """")
        oProcInfo.WindowStyle = ProcessWindowStyle.Normal
        Try
            Dim oProcess As Process = Process.Start(oProcInfo)
        Catch ex As Exception
            UC.DI_UCMessageBoxControl.MessageBoxControl.ShowMsg(UC.DI_UCMessageBoxControl.DIMessage.Invalid_file_format, UC.DI_UCMessageBoxControl.Msg_IconType.Warning, UC.DI_UCMessageBoxControl.Msg_ButtonType.OK, True)
        End Try
    End Sub

#End Region

#Region " Scale images based on pixel values1 "
    ''' <summary>
    ''' Stretches the whole source into exactly width by height, ignoring aspect ratio, with bicubic
    ''' interpolation; e.g. 400x300 into 100x100 shrinks the width four times and the height three
    ''' times. The 24-bit format has no alpha channel, so the result has no transparency.
    ''' </summary>
    Friend Function ScaleByPixels(ByVal imgPhoto As Image,
                                            ByVal width As Int32,
                                            ByVal height As Int32) As Image

        Dim sourceWidth As Integer = imgPhoto.Width
        Dim sourceHeight As Integer = imgPhoto.Height
        Dim sourceX As Integer = 0
        Dim sourceY As Integer = 0
        Dim destX As Integer = 0
        Dim destY As Integer = 0

        Dim bmPhoto As New Bitmap(width, height,
                                  System.Drawing.Imaging.PixelFormat.Format24bppRgb)
        ' libgdiplus reads a JPEG without a stored density as 0 dpi (GDI+ as 96), which SetResolution refuses.
        If imgPhoto.HorizontalResolution > 0 Then bmPhoto.SetResolution(imgPhoto.HorizontalResolution, imgPhoto.VerticalResolution)

        Dim grPhoto As Graphics = Graphics.FromImage(bmPhoto)
        grPhoto.InterpolationMode =
                Drawing2D.InterpolationMode.HighQualityBicubic

        grPhoto.DrawImage(imgPhoto,
            New Rectangle(destX, destY, width, height),
            New Rectangle(sourceX, sourceY, sourceWidth, sourceHeight),
            GraphicsUnit.Pixel)
        grPhoto.Dispose()

        Return bmPhoto
    End Function

#End Region

#Region " Map related functions "

#Region " Map text label aligment related "

    ''' <summary>
    ''' Map text allignment for Enumarator 
    ''' </summary>
    ''' <param name="alignmentIndex"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Friend Function MapAlignmentEnum(ByVal alignmentIndex As Integer) As Drawing.StringAlignment
        ' 0, 1 and 2 map to Near, Center and Far; any other value gives Center.
        Dim objDrawStringAlign As Drawing.StringAlignment = Drawing.StringAlignment.Center
        Try
            Select Case alignmentIndex
                Case 0
                    objDrawStringAlign = StringAlignment.Near
                Case 1
                    objDrawStringAlign = StringAlignment.Center
                Case 2
                    objDrawStringAlign = StringAlignment.Far
            End Select
        Catch ex As Exception

        End Try
        Return objDrawStringAlign
    End Function

    ''' <summary>
    ''' Map text allignment for Language Value 
    ''' </summary>
    ''' <param name="textalignment"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Friend Function MapStringAlignmentEnum(ByVal textalignment As Drawing.StringAlignment) As String
        ' Returns the language text for the alignment, looked up by the Alignment enum names
        ' Right, Center and Left; for other values the text looked up from
        ' Map.TextAlignment.center is kept.
        Dim sAlignment As String = GaltaRio.Lib.DI_LibBAL.Utility.DILanguage.GetLanguageString(Global.GaltaRio.Lib.DI_LibBAL.UI.Presentations.Map.Map.TextAlignment.center)
        Try
            Select Case textalignment
                Case StringAlignment.Far
                    sAlignment = GaltaRio.Lib.DI_LibBAL.Utility.DILanguage.GetLanguageString(Global.GaltaRio.DI_UserInterface.Global.Alignment.Right.ToString)
                Case StringAlignment.Center
                    sAlignment = GaltaRio.Lib.DI_LibBAL.Utility.DILanguage.GetLanguageString(Global.GaltaRio.DI_UserInterface.Global.Alignment.Center.ToString)
                Case StringAlignment.Near
                    sAlignment = GaltaRio.Lib.DI_LibBAL.Utility.DILanguage.GetLanguageString(Global.GaltaRio.DI_UserInterface.Global.Alignment.Left.ToString)
            End Select
        Catch ex As Exception

        End Try
        Return sAlignment
    End Function
#End Region

#End Region

#Region "Clear UserSelection"
    ''' <summary>
    ''' Clear user selection 
    ''' </summary>
    ''' <remarks></remarks>
    Friend Sub NewSearch()

        ' ShowIUS is saved and restored around Reset, so this display setting survives clearing
        ' the selection.
        Dim showIUS As Boolean = goUserPreference.UserSelection.ShowIUS
        goUserPreference.UserSelection.Reset()
        goUserPreference.UserSelection.ShowIUS = showIUS

        ' Clear the indicator area and time page 
        RefillIndicatorAreaTimeSource(True, True, True, True)

        ' Clear the search page also
        goFrmMain.TopPanelControl.ClearFreeTextSearch()


    End Sub

#End Region

#Region "Get template path "
    Friend Sub GetTemplatePath()
        Dim reg As RegistryKey
        Dim sgetTemplatePath As String = "AppData\Roaming\Microsoft\Templates\Charts"
        Dim RegValue() As String
        Try
            reg = Registry.CurrentUser.OpenSubKey("Software\Microsoft\Windows\CurrentVersion\Explorer\Shell Folders")
            gsGraphTemplatePath = IO.Path.Combine(reg.GetValue("Templates").ToString(), "Charts")

            RegValue = GaltaRio.Lib.DI_LibBAL.Utility.DICommon.SplitString(gsGraphTemplatePath, "\")
            gsGraphTemplatePath = RegValue(0) + "\"
            For i As Integer = 1 To 2
                gsGraphTemplatePath = IO.Path.Combine(gsGraphTemplatePath, RegValue(i))

            Next

            gsGraphTemplatePath = IO.Path.Combine(gsGraphTemplatePath, sgetTemplatePath)
        Catch ex As Exception

        End Try
    End Sub
#End Region

#Region "set tool bar as per requirement"
    Friend Sub SetToolBar(ByRef ToolBarControl As UC.DI_UCToolbarControl.ToolBarControl, _
                          ByVal formType As GaltaRio.Lib.DI_LibBAL.Controls.TopPanelBAL.ButtonType)

        ' Each toolbar gets the gradient type and the adaptation background. Selection pages
        ' (indicator, time, area, source) hide the editing and output buttons, the data page hides
        ' Copy and NewRow, and Comments mode disables Caption and, on the data page, Filter and
        ' Delete. Home and Search load the toolbar with free-text search of that kind; Source also
        ' disables Copy and Export.
        With ToolBarControl

            .Type = UC.DI_UCToolbarControl.ToolBarType.THEME_GRADIENT

            ' set back color as per the adaptation file
            .BackColor = ColorTranslator.FromHtml(goAdaptation.Graphics.ToolbarBgColor)

            If geDXType = DXType.Comments Then
                .Buttons(UC.DI_UCToolbarControl.ButtonTypes.Caption).Enabled = False
            End If

            Select Case formType
                Case GaltaRio.Lib.DI_LibBAL.Controls.TopPanelBAL.ButtonType.Indicator, _
                     GaltaRio.Lib.DI_LibBAL.Controls.TopPanelBAL.ButtonType.Time, _
                     GaltaRio.Lib.DI_LibBAL.Controls.TopPanelBAL.ButtonType.Area, _
                     GaltaRio.Lib.DI_LibBAL.Controls.TopPanelBAL.ButtonType.Source

                    .Buttons(UC.DI_UCToolbarControl.ButtonTypes.NewWindow).Visible = False
                    .Buttons(UC.DI_UCToolbarControl.ButtonTypes.Cut).Visible = False
                    .Buttons(UC.DI_UCToolbarControl.ButtonTypes.Paste).Visible = False
                    .Buttons(UC.DI_UCToolbarControl.ButtonTypes.ShowHide).Visible = False
                    .Buttons(UC.DI_UCToolbarControl.ButtonTypes.Print).Visible = False
                    .Buttons(UC.DI_UCToolbarControl.ButtonTypes.Filter).Visible = False
                    .Buttons(UC.DI_UCToolbarControl.ButtonTypes.Delete).Visible = False


                Case GaltaRio.Lib.DI_LibBAL.Controls.TopPanelBAL.ButtonType.Data
                    .Buttons(UC.DI_UCToolbarControl.ButtonTypes.Copy).Visible = False
                    .Buttons(UC.DI_UCToolbarControl.ButtonTypes.NewRow).Visible = False

                    If geDXType = DXType.Comments Then
                        .Buttons(UC.DI_UCToolbarControl.ButtonTypes.Filter).Enabled = False
                        .Buttons(UC.DI_UCToolbarControl.ButtonTypes.Delete).Enabled = False
                    End If

            End Select

            If formType = GaltaRio.Lib.DI_LibBAL.Controls.TopPanelBAL.ButtonType.Home Then
                .LoadToolBarControl(goDIConnection, goDIQueries, GaltaRio.Lib.DI_LibBAL.Utility.Search.FreeText.SearchType.Home)
            ElseIf formType = GaltaRio.Lib.DI_LibBAL.Controls.TopPanelBAL.ButtonType.Search Then
                .LoadToolBarControl(goDIConnection, goDIQueries, GaltaRio.Lib.DI_LibBAL.Utility.Search.FreeText.SearchType.Search)
            ElseIf formType = GaltaRio.Lib.DI_LibBAL.Controls.TopPanelBAL.ButtonType.Source Then
                .Buttons(UC.DI_UCToolbarControl.ButtonTypes.Copy).Enabled = False
                .Buttons(UC.DI_UCToolbarControl.ButtonTypes.Export).Enabled = False
                .LoadToolBarControl()
            Else
                .LoadToolBarControl()
            End If


        End With
    End Sub
#End Region

    ''' <summary>
    ''' Plays the selection sound on a new thread when sound is not muted, so the caller does not
    ''' wait.
    ''' </summary>
    Public Sub PlaySelSound()
        If goUserPreference.Sound.Mute = False Then
            Dim PlayThread As New Threading.Thread(AddressOf PlayMusic)
            PlayThread.Start()
        End If
    End Sub

    Public Sub PlayMusic()
        Dim result As Long
        ' The sound path is the sounds folder and the preference file name joined by plain
        ' concatenation. PlaySound gets the asynchronous, file-name and loop flags, so the sound
        ' repeats until StopMusic purges it; a zero result gives a beep instead.
        Dim sSoundFile As String = gsFldrSounds & goUserPreference.Sound.SoundFile

        result = PlaySound(sSoundFile, 0, SndAsync Or SndFilename Or SndLoop)

        If result = 0& Then
            Beep()
        End If
    End Sub

    Public Sub StopMusic()
        ' Runs only with a sound file set and sound unmuted; SndPurge stops what PlayMusic
        ' started.
        If Not String.IsNullOrEmpty(goUserPreference.Sound.SoundFile) And Not goUserPreference.Sound.Mute Then
            Dim sSoundFile As String = gsFldrSounds & goUserPreference.Sound.SoundFile
            PlaySound(sSoundFile, 0, SndPurge)
        End If
    End Sub

    ''' <summary>
    ''' Returns Nothing for an empty name, a missing file or an undecodable image. Otherwise the
    ''' image is drawn into a canvas no larger than the image in each direction and re-read from PNG
    ''' bytes; e.g. 300x200 with a 100x100 limit is squeezed into 100x100, while 50x40 stays 50x40.
    ''' </summary>
    Public Function GetImage(ByVal sFile As String, ByVal iWidth As Integer, ByVal iHeight As Integer) As Image
        If sFile = "" Or Not File.Exists(sFile) Then
            Return Nothing
        Else
            Dim img As Image, bmp As Bitmap, g As Graphics, ms As MemoryStream
            Dim file As New FileStream(sFile, FileMode.Open, FileAccess.Read)

            Try
                img = Image.FromStream(file)

                file.Dispose()
                file = Nothing
            Catch ex As Exception
                file.Dispose()
                file = Nothing
                img = Nothing
                Return Nothing
            End Try

            bmp = New Bitmap(System.Math.Min(img.Width, iWidth), System.Math.Min(img.Height, iHeight))
            g = Graphics.FromImage(bmp)
            ms = New MemoryStream()
            GetImage = Nothing

            g.Clear(Color.Transparent)
            g.DrawImage(img, 0, 0, System.Math.Min(img.Width, iWidth), System.Math.Min(img.Height, iHeight))

            bmp.Save(ms, System.Drawing.Imaging.ImageFormat.Png)

            GetImage = Image.FromStream(ms)

            bmp.Dispose()
            bmp = Nothing
            g.Dispose()
            g = Nothing
            ms.Dispose()
            ms = Nothing
            img.Dispose()
            img = Nothing
        End If
    End Function

    ''' <summary>
    ''' Draws the text centred in a transparent bitmap of imgSize with antialiasing and returns it
    ''' re-read from PNG bytes, so the result does not share the bitmap disposed here.
    ''' </summary>
    Public Function GetSymbolImg(ByVal sText As String, ByVal oFont As Font, ByVal Clr As Color, ByVal imgSize As Size) As Image
        Dim img As Bitmap = New Bitmap(imgSize.Width, imgSize.Height)
        Dim gImg As Graphics = Graphics.FromImage(img)
        Dim ms As New MemoryStream()
        Dim sf As StringFormat = New StringFormat()
        sf.Alignment = StringAlignment.Center
        sf.LineAlignment = StringAlignment.Center
        Try
            gImg.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias
            gImg.FillRectangle(Brushes.Transparent, New Rectangle(0, 0, img.Width, img.Height))
            gImg.DrawString(sText, oFont, New SolidBrush(Clr), img.Width / 2, img.Height / 2, sf)

            img.Save(ms, System.Drawing.Imaging.ImageFormat.Png)
        Catch ex As Exception
            Debug.WriteLine(ex.Message)
        End Try

        GetSymbolImg = Image.FromStream(ms)

        sf.Dispose()
        sf = Nothing
        img.Dispose()
        img = Nothing
        gImg.Dispose()
        gImg = Nothing
        ms.Dispose()
        ms = Nothing
    End Function

    ''' <summary>
    ''' Makes a legend swatch: fills imgSize with a solid, transparent or hatch fill and draws the
    ''' border inset; a zero border size makes the pen transparent. Any FillStyle other than
    ''' SolidFill and Transparent is cast to a HatchStyle, so those values must match HatchStyle
    ''' numbers.
    ''' </summary>
    Public Function GetSymbolImg(ByVal FillColor As Color, _
                                ByVal FillStyle As GaltaRio.Lib.DI_LibBAL.UI.Presentations.Map.FillStyle, _
                                ByVal BorderColor As Color, _
                                ByVal BorderStyle As Drawing2D.DashStyle, _
                                ByVal BorderSize As Single, _
                                ByVal imgSize As Size) As Image
        Dim img As Bitmap = New Bitmap(imgSize.Width, imgSize.Height)
        Dim gImg As Graphics = Graphics.FromImage(img)
        Dim ms As New MemoryStream()
        Dim pn As Pen, sb As Brush
        pn = New Pen(BorderColor, BorderSize)
        Try
            If BorderSize = 0 Then
                pn.Color = Color.Transparent
            End If
            pn.DashStyle = BorderStyle
            pn.Alignment = Drawing2D.PenAlignment.Inset
            If FillStyle = GaltaRio.Lib.DI_LibBAL.UI.Presentations.Map.FillStyle.SolidFill Then
                sb = New SolidBrush(FillColor)
            ElseIf FillStyle = GaltaRio.Lib.DI_LibBAL.UI.Presentations.Map.FillStyle.Transparent Then
                sb = New SolidBrush(Color.Transparent)
            Else
                sb = New Drawing2D.HatchBrush(CType(FillStyle, System.Drawing.Drawing2D.HatchStyle), FillColor, Color.Transparent)
            End If
            gImg.FillRectangle(sb, 0, 0, imgSize.Width, imgSize.Height)
            ' One pixel less in width and height keeps the right and bottom border edges inside
            ' the bitmap.
            gImg.DrawRectangle(pn, 0, 0, imgSize.Width - 1, imgSize.Height - 1)

            img.Save(ms, System.Drawing.Imaging.ImageFormat.Png)
        Catch ex As Exception
            Debug.WriteLine(ex.Message)
        End Try

        GetSymbolImg = Image.FromStream(ms)

        pn.Dispose()
        pn = Nothing
        sb.Dispose()
        sb = Nothing
        img.Dispose()
        img = Nothing
        gImg.Dispose()
        gImg = Nothing
        ms.Dispose()
        ms = Nothing
    End Function

    'Load the icon image from database
    Friend Function LoadImage(ByVal elementNId As Integer, ByVal elementType As IconElementType) As Image
        ' Reads the Element_Icon bytes of the first row that the icon query returns for the
        ' element and decodes them; no row or any error gives Nothing.
        Dim objImage As Image = Nothing
        Try
            Dim sQuery As String = goDIQueries.Icon.GetIcon(elementNId.ToString(), elementType)
            Dim objIconDataTable As DataTable = goDIConnection.ExecuteDataTable(sQuery)
            If Not IsNothing(objIconDataTable) AndAlso objIconDataTable.Rows.Count > 0 Then
                Dim myByte() As Byte = CType(objIconDataTable.Rows(0).Item("Element_Icon"), Byte())
                Dim memStream As New IO.MemoryStream(myByte)
                objImage = Image.FromStream(memStream)
                memStream.Dispose()
            End If
        Catch ex As Exception

        End Try
        Return objImage
    End Function

    ''' <summary>
    ''' Calls ActivateForm(True) on each selection form and on frmdata under the main window's
    ''' layout suspension, then brings frmdata to the front and marks the Data button in the top
    ''' panel. With no frmdata only the reactivation happens.
    ''' </summary>
    Public Sub UpdateForms()
        Dim activeDataForm As Object = Nothing
        Dim tmpForm As Object

        goFrmMain.SuspendLayout()

        For loopVar As Integer = 0 To Global.GaltaRio.DI_UserInterface.goFrmMain.MdiChildren.Length - 1
            tmpForm = Nothing
            Select Case goFrmMain.MdiChildren(loopVar).Name.ToLower()
                Case "frmindicator", "frmarea", "frmtime", "frmsource", "frmdata"

                    tmpForm = goFrmMain.MdiChildren(loopVar)
            End Select

            If Not IsNothing(tmpForm) Then
                tmpForm.ActivateForm(True)
                If tmpForm.name.tolower = "frmdata" Then
                    activeDataForm = goFrmMain.MdiChildren(loopVar)
                End If
            End If
        Next

        If Not IsNothing(activeDataForm) Then
            activeDataForm.Activate()
            goFrmMain.TopPanelControl.SelectedButtonType = GaltaRio.Lib.DI_LibBAL.Controls.TopPanelBAL.ButtonType.Data
        End If
        goFrmMain.ResumeLayout()
    End Sub

    ''' <summary>
    ''' Shows the database browser modally; after a cancel, or when the selected database name is
    ''' empty, the local reference is kept, otherwise it is dropped.
    ''' </summary>
    Public Sub ShowOpenDatabase()
        Dim dbBrowser As New frmDatabaseBrowser()
        dbBrowser.ShowDialog()

        ' Following check will make the dataset browser form visible
        ' in the condition when there is no dataset selected, and user clicks cancel

        If dbBrowser.mbCanceled OrElse (Not IsNothing(goUserPreference.Database.SelectedConnectionDetail) AndAlso String.IsNullOrEmpty(goUserPreference.Database.SelectedConnectionDetail.DbName)) Then
            ' assume this scope to be executed when the application is launched 
            ' without any dataset
        Else

            dbBrowser = Nothing

        End If
    End Sub

    ''' <summary>
    ''' Switches to a database given by file name (offline) or by connection name and dataset prefix
    ''' (online). Offline, .mdb files open through MS Access and other files through SQL Express;
    ''' reopening the current connection returns early, an invalid file shows Invalid_file_format,
    ''' and an older format is converted on request. The choice is then stored, the selection reset,
    ''' the connection rebuilt by SetDALObjects and each child form except home replaced.
    ''' </summary>
    Friend Sub ChangeDatabase(ByVal eLocation As DBLocation, ByVal dbName As String, Optional ByVal connectionName As String = "", Optional ByVal datasetPrefix As String = "")

        Dim isDi6DB As Boolean = False
        ' Changing database
        ' note offline/online convention is only applicable to diversity.mdb 
        ' dataset. for rest of the datasets behaviour will always be online
        If eLocation = DBLocation.offline Then
            Dim DBConnectionDetails As DIConnectionDetails
            If Path.GetExtension(dbName) = ".mdb" Then
                DBConnectionDetails = New DIConnectionDetails(DIServerType.MSAccess, "", "", dbName, "admin", gsMSACCESSPWD)
            Else
                DBConnectionDetails = New DIConnectionDetails(DIServerType.MSAccessSqlExpress, "." & goUserPreference.Database.SqlExpressInstanceName, "", dbName, "", "")
            End If

            ' Compared before validation, so picking the database already open does nothing and
            ' keeps the current forms.
            If Not IsNothing(goUserPreference.Database.SelectedConnectionDetail) AndAlso DBConnectionDetails.Equals(goUserPreference.Database.SelectedConnectionDetail) Then
                Return
            End If

            Dim databasePath As String = String.Empty

            If Not GaltaRio.Lib.DI_LibBAL.Utility.DICommon.ISVaildGaltaRioDatabase(DBConnectionDetails) Then
                UC.DI_UCMessageBoxControl.MessageBoxControl.ShowMsg(UC.DI_UCMessageBoxControl.DIMessage.Invalid_file_format, UC.DI_UCMessageBoxControl.Msg_IconType.Warning, UC.DI_UCMessageBoxControl.Msg_ButtonType.OK, True)
                gbIsInvalidDBSelected = True
                'Exit function if the selected Access Db is not valid db.
                Return
            End If

            ' Older databases need conversion: Yes converts a copy and continues with the file the
            ' user saved it as; No sets gbUserCancelToConvertDB and leaves the current database
            ' open. An empty path from conversion means failure or cancel.
            If Not GaltaRio.Lib.DI_LibBAL.Utility.DICommon.ISGaltaRio6Database(dbName) Then
                Dim btnClicked As Integer
                btnClicked = UC.DI_UCMessageBoxControl.MessageBoxControl.ShowMsg(UC.DI_UCMessageBoxControl.DIMessage.Convert_To_DI6Format, UC.DI_UCMessageBoxControl.Msg_IconType.Question, UC.DI_UCMessageBoxControl.Msg_ButtonType.Yes_No, True)
                If btnClicked = UC.DI_UCMessageBoxControl.Msg_Buttons.Yes Then
                    databasePath = ConvertToDI6Database(dbName)
                    If String.IsNullOrEmpty(databasePath) Then
                        'Generation of DI6 Database failed Or
                        'User canceled the Database Conversion Process.
                        Return
                    End If

                    dbName = databasePath
                    isDi6DB = True
                Else
                    gbUserCancelToConvertDB = True
                    Return
                End If
            Else
                isDi6DB = True
            End If

            Dim serverType As Integer
            If Path.GetExtension(dbName) = ".mdb" Then
                goUserPreference.Database.SelectedConnectionDetail = New DIConnectionDetails(DIServerType.MSAccess, "", "", dbName, "admin", gsMSACCESSPWD)
                serverType = DIServerType.MSAccess
            Else
                goUserPreference.Database.SelectedConnectionDetail = New DIConnectionDetails(DIServerType.MSAccessSqlExpress, "." & goUserPreference.Database.SqlExpressInstanceName, "", dbName, "", "")
                serverType = DIServerType.MSAccessSqlExpress
            End If

            ' Stored as '<server type number>{[]}<path>'; online entries use a three-part form
            ' with the connection position and prefix instead.
            goUserPreference.Database.SelectedDbInfo = serverType.ToString() & "{[]}" & dbName
            goUserPreference.Database.SelectedConnectionName = String.Empty
            goUserPreference.Database.SelectedDatasetName = String.Empty
            goUserPreference.Database.SelectedDatasetPrefix = String.Empty
            goUserPreference.Database.DatabaseLanguage = String.Empty
            If IsDILiteSetup Then
                goFrmMain.Text = goAdaptation.ApplicationLevel.ApplicationName & " Lite " & goAdaptation.ApplicationLevel.ApplicationVersion & " - " & Path.GetFileNameWithoutExtension(goUserPreference.Database.SelectedConnectionDetail.DbName)
            Else
                goFrmMain.Text = goAdaptation.ApplicationLevel.ApplicationName & " " & goAdaptation.ApplicationLevel.ApplicationVersion & " - " & Path.GetFileNameWithoutExtension(goUserPreference.Database.SelectedConnectionDetail.DbName)
            End If
        Else

            ' another condition occurs where selected dataset information 
            ' might not be stored in prefrence file
            Dim iSiNo As Integer = 0
            ' Finds the connection by name and the dataset by prefix, both ignoring case; the
            ' middle part of SelectedDbInfo is the connection's position in OnlineDatabaseDetails,
            ' e.g. 2 for the third. When nothing matches the selection is unchanged, but the rest
            ' of the method still runs.
            For Each onlineConnectionInfo As UserPreference.DatabasePreference.OnlineConnectionDetail In goUserPreference.Database.OnlineDatabaseDetails
                If String.Compare(onlineConnectionInfo.Connection, connectionName, True) = 0 Then
                    For i As Integer = 0 To onlineConnectionInfo.OnlineDatasetInfo.Count - 1
                        If String.Compare(onlineConnectionInfo.OnlineDatasetInfo(i).Prefix, datasetPrefix, True) = 0 Then
                            If Not IsNothing(goUserPreference.Database.SelectedConnectionDetail) AndAlso (onlineConnectionInfo.DIConnectionDetails.Equals(goUserPreference.Database.SelectedConnectionDetail) And goUserPreference.Database.SelectedDatasetName.ToLower = dbName.ToLower) Then
                                Return
                            End If

                            ' Update current connection.
                            goUserPreference.Database.SelectedConnectionDetail = onlineConnectionInfo.DIConnectionDetails
                            goUserPreference.Database.SelectedConnectionName = connectionName
                            goUserPreference.Database.SelectedDatasetName = dbName
                            ' The prefix is stored with a trailing underscore, e.g. ABC becomes
                            ' ABC_, the same form SetDALObjects gives default prefixes.
                            goUserPreference.Database.SelectedDatasetPrefix = datasetPrefix & "_"
                            goUserPreference.Database.DatabaseLanguage = String.Empty

                            Dim serverType As Integer = onlineConnectionInfo.DIConnectionDetails.ServerType
                            goUserPreference.Database.SelectedDbInfo = serverType.ToString() & "{[]}" & iSiNo.ToString() & "{[]}" & datasetPrefix
                        End If
                    Next

                End If
                iSiNo = iSiNo + 1

            Next

            If IsDILiteSetup Then
                goFrmMain.Text = goAdaptation.ApplicationLevel.ApplicationName & " Lite " & goAdaptation.ApplicationLevel.ApplicationVersion & " - " & goUserPreference.Database.SelectedDatasetName
            Else
                goFrmMain.Text = goAdaptation.ApplicationLevel.ApplicationName & " " & goAdaptation.ApplicationLevel.ApplicationVersion & " - " & goUserPreference.Database.SelectedDatasetName
            End If

        End If

        ' Runs for both branches: the selection is cleared and the language emptied, so
        ' SetDALObjects takes the dataset's default language.
        goUserPreference.UserSelection.Reset()
        goUserPreference.Database.DatabaseLanguage = String.Empty

        ' to set default pivot column 
        gbResetPivotColumn = True

        ' to set new database connection
        goWaitControl.ShowWaitAnimator()
        SetDALObjects()
        goWaitControl.HideWaitAnimator()

        ' Show UI objects
        Dim objfrmMain As frmMain = goFrmMain
        objfrmMain.SuspendLayout()

        If Not IsNothing(goDIConnection) Then

            ' every time a database is opened the system reopens the data forms

            Dim currentForm As String = objfrmMain.ActiveMdiChild.Name
            Try
                ' Each child except home is disposed and later rebuilt by PreloadForms, so no form
                ' built on the old connection is reused; home is kept, which is why PreloadForms
                ' is told not to add it.
                For Each frm As Form In objfrmMain.MdiChildren
                    If Not frm.Name.ToLower = "frmHome".ToLower Then
                        frm.Dispose()
                    End If
                Next
            Catch ex As Exception
                ShowErrorMessage(ex)
            End Try

            ' to save the pref file after new database is set
            SavePrefrences()

            ' preload all the forms after database change
            PreloadForms(False, True, True, True, True, True)
            ' The top panel's free-text search is reloaded against the new connection only for a
            ' database in the current format.
            If isDi6DB Then
                Dim autoSearchFile As String = IO.Path.Combine(gsFldrSystem, DI_SEARCH_AUTOCOMPLETE_FILE)
                objfrmMain.TopPanelControl.LoadTopPanelControl(goDIConnection, goDIQueries, goUserPreference, gsFldrAdaptaionImages, gsFldrData, autoSearchFile)
            End If

            ' to show top panel
            objfrmMain.ShowTopPanel()


            ' Home stays on screen if it was showing; any other page is replaced by frmIndicator,
            ' because the previous forms were disposed.
            If currentForm.ToLower = "frmHome".ToLower Then
                currentForm = "frmHome"
            Else
                currentForm = "frmIndicator"
            End If
            ' to show the required page
            objfrmMain.ShowRequiredPage(currentForm)
        End If

        objfrmMain.ResumeLayout()

    End Sub

    ''' <summary>
    ''' Runs the format converter on an opened database with False passed to DoConversion; an
    ''' exception is shown and reported as failure, and callers then stop setting up the connection.
    ''' </summary>
    Friend Function SilentlyConvertIntoLatestFormat(ByVal dbConnection As DIConnection, ByVal dbQueries As DIQueries) As Boolean
        Dim convertionResult As Boolean = False
        Try
            Dim dbConverter As New GaltaRio.Lib.DI_LibBAL.Converter.Database.DBConverterDecorator(dbConnection, dbQueries)
            convertionResult = dbConverter.DoConversion(False)
        Catch ex As Exception
            UC.DI_UCMessageBoxControl.MessageBoxControl.ShowErrorMessage(ex)
        End Try
        Return convertionResult
    End Function

    ''' <summary>
    ''' Works like the file-name overload but takes ready connection details. Offline, the details'
    ''' DbName may be replaced by the converted file's path. Online, the dataset name comes from
    ''' AvlDB_Name of the DIDataSets row whose AvlDB_Prefix matches, falling back to DbName, using a
    ''' temporary connection that is disposed afterwards. Online datasets count as current format,
    ''' so the top panel is reloaded.
    ''' </summary>
    Friend Sub ChangeDatabase(ByVal eLocation As DBLocation, ByVal connectionName As String, ByVal DBConnectionDetails As DIConnectionDetails, ByVal datasetPrefix As String)
        Dim isDi70Db As Boolean = False
        Dim databasePath As String = String.Empty
        ' Changing database
        ' note offline/online convention is only applicable to diversity.mdb 
        ' dataset. for rest of the datasets behaviour will always be online
        If eLocation = DBLocation.offline Then

            If Not IsNothing(goUserPreference.Database.SelectedConnectionDetail) AndAlso DBConnectionDetails.Equals(goUserPreference.Database.SelectedConnectionDetail) Then
                Return
            End If

            databasePath = DBConnectionDetails.DbName

            If Not GaltaRio.Lib.DI_LibBAL.Utility.DICommon.ISVaildGaltaRioDatabase(DBConnectionDetails) Then
                UC.DI_UCMessageBoxControl.MessageBoxControl.ShowMsg(UC.DI_UCMessageBoxControl.DIMessage.Invalid_file_format, UC.DI_UCMessageBoxControl.Msg_IconType.Warning, UC.DI_UCMessageBoxControl.Msg_ButtonType.OK, True)
                gbIsInvalidDBSelected = True
                'Exit function if the selected Access Db is not valid db.
                Return

            End If

            DBConnectionDetails.DbName = databasePath
            If Not GaltaRio.Lib.DI_LibBAL.Utility.DICommon.ISGaltaRio6Database(DBConnectionDetails.DbName) Then
                Dim btnClicked As Integer
                btnClicked = UC.DI_UCMessageBoxControl.MessageBoxControl.ShowMsg(UC.DI_UCMessageBoxControl.DIMessage.Convert_To_DI6Format, UC.DI_UCMessageBoxControl.Msg_IconType.Question, UC.DI_UCMessageBoxControl.Msg_ButtonType.Yes_No, True)
                If btnClicked = UC.DI_UCMessageBoxControl.Msg_Buttons.Yes Then
                    databasePath = ConvertToDI6Database(DBConnectionDetails.DbName)
                    If String.IsNullOrEmpty(databasePath) Then
                        'Generation of DI6 Database failed Or
                        'User canceled the Database Conversion Process.
                        Return
                    End If
                    DBConnectionDetails.DbName = databasePath
                    isDi70Db = True
                Else
                    gbUserCancelToConvertDB = True
                    Return
                End If
            Else
                isDi70Db = True
            End If

            Dim serverType As Integer
            If Path.GetExtension(DBConnectionDetails.DbName) = ".mdb" Then
                goUserPreference.Database.SelectedConnectionDetail = New DIConnectionDetails(DIServerType.MSAccess, "", "", DBConnectionDetails.DbName, "admin", gsMSACCESSPWD)
                serverType = DIServerType.MSAccess
            Else
                goUserPreference.Database.SelectedConnectionDetail = New DIConnectionDetails(DIServerType.MSAccessSqlExpress, "." & goUserPreference.Database.SqlExpressInstanceName, "", DBConnectionDetails.DbName, "", "")
                serverType = DIServerType.MSAccessSqlExpress
            End If

            goUserPreference.Database.SelectedDbInfo = serverType.ToString() & "{[]}" & DBConnectionDetails.DbName
            goUserPreference.Database.SelectedConnectionName = String.Empty
            goUserPreference.Database.SelectedDatasetName = String.Empty
            goUserPreference.Database.SelectedDatasetPrefix = String.Empty
            goUserPreference.Database.DatabaseLanguage = String.Empty

            If IsDILiteSetup Then
                goFrmMain.Text = goAdaptation.ApplicationLevel.ApplicationName & " Lite " & goAdaptation.ApplicationLevel.ApplicationVersion & " - " & Path.GetFileNameWithoutExtension(goUserPreference.Database.SelectedConnectionDetail.DbName)
            Else
                goFrmMain.Text = goAdaptation.ApplicationLevel.ApplicationName & " " & goAdaptation.ApplicationLevel.ApplicationVersion & " - " & Path.GetFileNameWithoutExtension(goUserPreference.Database.SelectedConnectionDetail.DbName)
            End If

        Else
            Dim iDBNo As Integer = 0

            For Each onlineConnectionDetail As UserPreference.DatabasePreference.OnlineConnectionDetail In goUserPreference.Database.OnlineDatabaseDetails
                If String.Compare(onlineConnectionDetail.Connection, connectionName, True) = 0 Then
                    For i As Integer = 0 To onlineConnectionDetail.OnlineDatasetInfo.Count - 1
                        If String.Compare(onlineConnectionDetail.OnlineDatasetInfo(i).Prefix, datasetPrefix, True) = 0 Then

                            Dim DbConnection As New DIConnection(onlineConnectionDetail.DIConnectionDetails)
                            Dim dsTable As DataTable = DbConnection.DIDataSets
                            ' The prefix goes through RemoveQuotes so an apostrophe does not break
                            ' the DataTable filter expression.
                            Dim row() As DataRow = dsTable.Select("AvlDB_Prefix = '" & RemoveQuotes(datasetPrefix) & "'")

                            If Not IsNothing(goUserPreference.Database.SelectedConnectionDetail) AndAlso (onlineConnectionDetail.DIConnectionDetails.Equals(goUserPreference.Database.SelectedConnectionDetail) And goUserPreference.Database.SelectedDatasetName.ToLower = DBConnectionDetails.DbName.ToLower) Then
                                Return
                            End If

                            ' Update current connection.
                            goUserPreference.Database.SelectedConnectionDetail = onlineConnectionDetail.DIConnectionDetails
                            goUserPreference.Database.SelectedConnectionName = connectionName

                            If row.Length > 0 Then
                                goUserPreference.Database.SelectedDatasetName = row(0)("AvlDB_Name").ToString
                            Else
                                goUserPreference.Database.SelectedDatasetName = DBConnectionDetails.DbName
                            End If

                            goUserPreference.Database.SelectedDatasetPrefix = datasetPrefix & "_"
                            goUserPreference.Database.DatabaseLanguage = String.Empty

                            Dim serverType As Integer = onlineConnectionDetail.DIConnectionDetails.ServerType
                            goUserPreference.Database.SelectedDbInfo = serverType.ToString() & "{[]}" & iDBNo.ToString() & "{[]}" & datasetPrefix

                            'Disposing dataset table object and its connection object
                            dsTable.Dispose()
                            DbConnection.Dispose()
                        End If
                    Next
                End If
                iDBNo = iDBNo + 1
            Next

            If IsDILiteSetup Then
                goFrmMain.Text = goAdaptation.ApplicationLevel.ApplicationName & " Lite " & goAdaptation.ApplicationLevel.ApplicationVersion & " - " & goUserPreference.Database.SelectedDatasetName
            Else
                goFrmMain.Text = goAdaptation.ApplicationLevel.ApplicationName & " " & goAdaptation.ApplicationLevel.ApplicationVersion & " - " & goUserPreference.Database.SelectedDatasetName
            End If

            isDi70Db = True
        End If

        goUserPreference.UserSelection.Reset()
        goUserPreference.Database.DatabaseLanguage = String.Empty

        ' to set default pivot column 
        gbResetPivotColumn = True

        ' to set new database connection
        goWaitControl.ShowWaitAnimator()
        SetDALObjects()
        goWaitControl.HideWaitAnimator()

        ' Show UI objects
        Dim objfrmMain As frmMain = goFrmMain
        objfrmMain.SuspendLayout()
        If Not IsNothing(goDIConnection) Then

            ' every time a database is opened the system reopens the data forms

            Dim currentForm As String = objfrmMain.ActiveMdiChild.Name
            Try
                For Each frm As Form In objfrmMain.MdiChildren
                    If Not frm.Name.ToLower = "frmHome".ToLower Then
                        frm.Dispose()
                    End If
                Next
            Catch ex As Exception
                ShowErrorMessage(ex)
            End Try

            ' When the opened connection's DbName holds an apostrophe and a path was kept from the
            ' offline branch, the connection parameters are pointed at that path.
            If goDIConnection.ConnectionStringParameters.DbName.Contains("'") AndAlso databasePath <> String.Empty Then
                goDIConnection.ConnectionStringParameters.DbName = databasePath
            End If

            ' to save the pref file after new database is set
            SavePrefrences()

            ' preload all the forms after database change
            PreloadForms(False, True, True, True, True, True)
            If isDi70Db Then
                Dim autoSearchFile As String = IO.Path.Combine(gsFldrSystem, DI_SEARCH_AUTOCOMPLETE_FILE)
                objfrmMain.TopPanelControl.LoadTopPanelControl(goDIConnection, goDIQueries, goUserPreference, gsFldrAdaptaionImages, gsFldrData, autoSearchFile)
            End If

            ' to show top panel
            objfrmMain.ShowTopPanel()


            If currentForm.ToLower = "frmHome".ToLower Then
                currentForm = "frmHome"
            Else
                currentForm = "frmIndicator"
            End If
            ' to show the required page
            objfrmMain.ShowRequiredPage(currentForm)
        End If

        objfrmMain.ResumeLayout()

    End Sub

    ''' <summary>
    ''' Rebuilds goDIConnection and goDIQueries from the selected connection detail. With no
    ''' selection, or a missing Access file, the default database in the Data folder is used if
    ''' DefaultDbInfo names an existing file; otherwise it returns and the old connection stays.
    ''' After connecting it fills a missing dataset prefix and language from the database's
    ''' defaults, upgrades the database format and, for Access, starts shape file extraction.
    ''' </summary>
    Public Sub SetDALObjects()
        gbIconExists = False ' For checking whether Icon image can be generated neatly.
        If IsNothing(goUserPreference.Database.SelectedConnectionDetail) OrElse String.IsNullOrEmpty(goUserPreference.Database.SelectedConnectionDetail.DbName) Then
            If Not String.IsNullOrEmpty(goUserPreference.Database.DefaultDbInfo) AndAlso IO.File.Exists(Path.Combine(gsFldrData, goUserPreference.Database.DefaultDbInfo)) Then
                goUserPreference.Database.SelectedConnectionDetail = New DIConnectionDetails(DIServerType.MSAccess, "", "", Path.Combine(gsFldrData, goUserPreference.Database.DefaultDbInfo), "admin", gsMSACCESSPWD)
            Else
                ' no database is selected by the user
                '  in such case user has to select db explicitly
                Return
            End If
        End If

        If goUserPreference.Database.SelectedConnectionDetail.ServerType = DIServerType.MSAccess And Not IO.File.Exists(goUserPreference.Database.SelectedConnectionDetail.DbName) Then
            If Not String.IsNullOrEmpty(goUserPreference.Database.DefaultDbInfo) AndAlso IO.File.Exists(Path.Combine(gsFldrData, goUserPreference.Database.DefaultDbInfo)) Then
                goUserPreference.Database.SelectedConnectionDetail = New DIConnectionDetails(DIServerType.MSAccess, "", "", Path.Combine(gsFldrData, goUserPreference.Database.DefaultDbInfo), "admin", gsMSACCESSPWD)
            Else
                ' the database selected by the user is not available
                '  in such case user has to select db explicitly
                Return
            End If
        End If

        Dim selectedConnectonDetails As DIConnectionDetails = goUserPreference.Database.SelectedConnectionDetail

        Try

            ' Cancel Re-loading of data in the current dataview in background
            If Not IsNothing(goDIDataView) Then
                ' Background loading on the old connection is cancelled before that connection is
                ' disposed.
                goDIDataView.CancelBackgroundProcess()
            End If

            ' dispose the already existing data connection
            If Not IsNothing(goDIConnection) Then
                goDIConnection.Dispose()
            End If

            ' if all the validation is succesfull
            ' Change connection
            goDIConnection = Nothing
            ' goDIConnection is Nothing until this succeeds, so a failed connect leaves no
            ' connection and ends the method.
            goDIConnection = New DIConnection(selectedConnectonDetails.ServerType, selectedConnectonDetails.ServerName, selectedConnectonDetails.PortNo, selectedConnectonDetails.DbName, selectedConnectonDetails.UserName, selectedConnectonDetails.Password)
            goDIConnection.ConnectionStringParameters.DbName = selectedConnectonDetails.DbName

        Catch ex As Exception
            Exit Sub
        End Try

        selectedConnectonDetails = Nothing

        ' In case the datasetprefix is not set then set it based on the default dataset
        If String.IsNullOrEmpty(goUserPreference.Database.SelectedDatasetPrefix) Then
            Dim DsTable As DataTable = goDIConnection.DIDataSets
            ' The first row with a non-zero AvlDB_Default supplies the dataset name and the prefix
            ' with '_' appended.
            Dim defaultRows() As DataRow = DsTable.Select("AvlDB_Default <> 0")

            If defaultRows.Length > 0 Then
                goUserPreference.Database.SelectedDatasetName = defaultRows(0)("AvlDB_Name")
                goUserPreference.Database.SelectedDatasetPrefix = defaultRows(0)("AvlDB_Prefix") & "_"
            End If
        End If

        If String.IsNullOrEmpty(goUserPreference.Database.DatabaseLanguage) Then
            goUserPreference.Database.DatabaseLanguage = goDIConnection.DILanguageCodeDefault(goUserPreference.Database.SelectedDatasetPrefix)
        End If

        ' by now we have connection details and dataset information. we need to set
        ' global db connection and using this connection we can set the db queries object
        goDIQueries = New DIQueries(goUserPreference.Database.SelectedDatasetPrefix, goUserPreference.Database.DatabaseLanguage)

        ' this should be called so that the database versions can be upgraded
        If Not SilentlyConvertIntoLatestFormat(goDIConnection, goDIQueries) Then
            'Exit this if conversion DB is failed or user cancelled the DBConversion
            Exit Sub
        End If

        ' Get and set FreeText object
        goFreeText = New GaltaRio.Lib.DI_LibBAL.Utility.Search.FreeText(goDIConnection, goDIQueries)
        Try
            ' gbIconExists becomes True when the first cell of the icon record count is above
            ' zero; errors leave it False as set at the start.
            Dim DtView As DataView = goDIConnection.ExecuteDataTable(goDIQueries.Icon.GetRecordCount).DefaultView

            If Not IsNothing(DtView) AndAlso DtView.Item(0).Item(0) > 0 Then
                gbIconExists = True
            End If
        Catch ex As Exception

        End Try

        ' Extract the shape files asynchronously
        If goDIConnection.ConnectionStringParameters.ServerType = DIServerType.MSAccess Then
            ' Shape files are extracted on a lowest-priority thread, so this method returns
            ' without waiting for them.
            Dim extractShapeFilesThrd As New System.Threading.Thread(AddressOf ExtractShapeFiles)
            extractShapeFilesThrd.Priority = System.Threading.ThreadPriority.Lowest
            extractShapeFilesThrd.Start()
        End If


    End Sub

    Private Sub ExtractShapeFiles()
        Try
            ' A connection of its own is opened from the global one's parameters, so the thread
            ' does not share goDIConnection; it uses goDIQueries as it stands when the thread
            ' runs.
            Dim myCon As New DIConnection(goDIConnection.ConnectionStringParameters)

            Map.ExtractAllShapeFiles(myCon, goDIQueries, GetSpatialMapFolder(myCon))
            myCon.Dispose()
        Catch ex As Exception
            Throw
        End Try
    End Sub


    Friend Function GetSpatialMapFolder(ByVal _DBConnection As DIConnection) As String

        ' Per-database folder below <Stock>Map\SpatialMaps named after the database file, e.g.
        ' Survey.mdb gives ...\SpatialMaps\Survey, created if missing; with no connection or on
        ' error the shared base folder is returned.
        Dim sSpatialMapFolder As String = gsFldrStock & "Map\SpatialMaps"

        ' add the database folder only if spatial maps are present
        Try
            If Not IsNothing(_DBConnection) Then
                sSpatialMapFolder = Path.Combine(sSpatialMapFolder, Path.GetFileNameWithoutExtension(_DBConnection.ConnectionStringParameters.DbName))
                If Not Directory.Exists(sSpatialMapFolder) Then
                    Directory.CreateDirectory(sSpatialMapFolder)
                End If
            End If
        Catch
            ' use default spatialmaps folder in case there are some errors 
        End Try


        Return sSpatialMapFolder

    End Function



#Region "Show Data View Grid Formating form"
    ' functon to show data view grid forms
    Public Sub ShowDataViewFormatForm(ByVal oUltraGrid As Infragistics.Win.UltraWinGrid.UltraGrid)
        ' One format form is kept in gofrmDVGridFormat and reused; each call points it at the grid
        ' and at the saved layout in System and the default layout in the template folder, whose
        ' names equal DI_APP_GRID_SEL and DI_APP_GRID_SEL_DEF.
        If gofrmDVGridFormat Is Nothing Then
            gofrmDVGridFormat = New frmDataViewFormat
        End If

        gofrmDVGridFormat.SaveLayoutLocation = gsFldrSystem & "\" & "UltraGridSelections.xml"
        gofrmDVGridFormat.DefaultLayoutLocation = gsFldrFileTemplates & "\" & "UltraGridSelections_Default.xml"
        gofrmDVGridFormat.UltraGridControl = oUltraGrid
        gofrmDVGridFormat.ShowDialog()
    End Sub
#End Region

    Public Sub ShowMetadataInfo(ByVal indicatorNId As Integer, ByVal areaNId As Integer, ByVal sourceNId As Integer)

        Try
            ' The metadata form gets the current connection and queries and Stock\temp for its
            ' temporary files; errors go to the console.
            Dim metadataForm As New UC.DI_UCMetadataInfoControl.MetaDataInformationForm
            metadataForm.DBConnection = goDIConnection
            metadataForm.DBQueries = goDIQueries
            metadataForm.TempFolderPath = Path.Combine(gsFldrStock, "temp")
            metadataForm.DisplayMetaInfo(indicatorNId, areaNId, sourceNId)
            metadataForm.ShowDialog()
            metadataForm.Dispose()
        Catch ex As Exception
            Console.Write(ex.Message)
        End Try

    End Sub

#Region " DI5 to DI6 database conversion related "

    ''' <summary>
    ''' Returns DI6 compitable databasePath
    ''' </summary>
    ''' <param name="databasePath"></param>
    ''' <remarks></remarks>
    Private Function ConvertToDI6Database(ByVal databasePath As String) As String
        ' Converts a copy at Stock\Temp\TempDB.mdb, overwriting any earlier copy, so the source
        ' file is only read. On success the user picks where to save it, starting in the last
        ' browsed folder or the Data folder, with a default name such as DI6 - Survey for
        ' Survey.mdb. The saved file's name is recorded inside its default dataset and the chosen
        ' path is returned; cancel, failure or an error returns an empty string.
        Dim sDi6DBPath As String = String.Empty
        Dim tempDbPath As String = IO.Path.Combine(gsFldrStock, "Temp\TempDB.mdb")
        Try
            If Not String.IsNullOrEmpty(databasePath) Then
                IO.File.Copy(databasePath, tempDbPath, True)

                Dim dbConverterDecorator As New GaltaRio.Lib.DI_LibBAL.Converter.Database.DBConverterDecorator(tempDbPath)
                ' The two handlers drive the shared progress window, which
                ' ShowDbConversionProgressBar shows just before conversion starts.
                AddHandler dbConverterDecorator.ProcessInfo, AddressOf ConvertToDI6Db_ProcessInfo
                AddHandler dbConverterDecorator.ProcessStarted, AddressOf ConvertToDI6Db_ProcessStarted
                Dim bGenrated As Boolean
                ShowDbConversionProgressBar()
                bGenrated = dbConverterDecorator.DoConversion(False)

                If bGenrated Then
                    ' the converted database is saved to the path chosen by the user
                    With goFrmMain.SaveFileDialog1
                        .SupportMultiDottedExtensions = True
                        .FileName = "DI6 - " & IO.Path.GetFileNameWithoutExtension(databasePath)
                        .OverwritePrompt = True

                        .CheckPathExists = True
                        .AddExtension = True
                        .DefaultExt = ".mdb"
                        .Filter = "Microsoft Access(*.mdb)|*.mdb"

                        If String.IsNullOrEmpty(gsFldrLastBrowsedDatabase) Then
                            .InitialDirectory = gsFldrData
                        Else
                            .InitialDirectory = gsFldrLastBrowsedDatabase
                        End If
                        If .ShowDialog() = DialogResult.OK Then
                            gsFldrLastBrowsedDatabase = Path.GetDirectoryName(.FileName)
                            IO.File.Copy(tempDbPath, .FileName, True)

                            'Change the database Name in the database
                            Dim _dbConnection As New DIConnection(DIServerType.MSAccess, String.Empty, String.Empty, .FileName, String.Empty, String.Empty)
                            Try
                                _dbConnection.InsertNewDBFileName(_dbConnection.DIDataSetDefault(), System.IO.Path.GetFileName(.FileName))
                            Catch ex As Exception

                            Finally
                                If Not IsNothing(_dbConnection) Then
                                    _dbConnection.Dispose()
                                End If
                            End Try

                            sDi6DBPath = .FileName

                        End If
                    End With
                End If
            End If
        Catch ex As Exception
            'Error Ocurred Hence return EMPTY dbpath reference
            sDi6DBPath = String.Empty
        End Try
        Return sDi6DBPath

    End Function

    Private Sub ConvertToDI6Db_ProcessInfo(ByVal number As Integer)
        Try
            ' The form is closed only when a reported value equals the maximum exactly. It is
            ' then set to Nothing and recreated for the next conversion. Dispose closes it even
            ' while the database browser is modal (Mono ignores Close then).
            If number = ProgressFormMaxvalue Then
                FormProgress.HideProgressbar()
                FormProgress.Dispose()
                FormProgress = Nothing
            Else
                FormProgress.SetProgressBarValue(number)
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Records the total and starts the bar over 0 to number; DoEvents processes pending messages
    ''' so the window can draw. If the window was already disposed, nothing happens.
    ''' </summary>
    Private Sub ConvertToDI6Db_ProcessStarted(ByVal number As Integer)
        Try

            If Not IsNothing(FormProgress) Then
                ProgressFormMaxvalue = number
                FormProgress.Row1.Text = String.Empty
                FormProgress.RunProgressBar(0, number)
                Application.DoEvents()
            End If
        Catch ex As Exception

        End Try
    End Sub

    Private Sub ShowDbConversionProgressBar()

        Try

            ' Reuses the window if it still exists, or makes a new one when an earlier conversion
            ' disposed it; it is shown on top and centred.
            If Not IsNothing(FormProgress) Then
                FormProgress.TopMost = True
                FormProgress.StartPosition = FormStartPosition.CenterScreen
                FormProgress.Show()
            Else
                FormProgress = New UC.DI_UCProgessControl.ProgressFrom
                FormProgress.TopMost = True
                FormProgress.StartPosition = FormStartPosition.CenterScreen
                FormProgress.Show()
            End If

            Application.DoEvents()
        Catch ex As Exception

        End Try
    End Sub

#End Region

#Region "Tool wizard and launchers"
    ''' <summary>
    ''' Opens the table wizard for the current data view. No records shows No_records_found, and
    ''' more than TablePresentationLimit shows Too_Many_Selections, e.g. 600 records against a limit
    ''' of 500. The parameters share names with the globals and hide them here. When the preview
    ''' already has an Excel file, the cached Table.xls and Table.xml are deleted and the preview's
    ''' presentation is handed to the wizard.
    ''' </summary>
    Friend Sub LaunchTableWizard(ByVal goDIConnection As DIConnection, ByVal goDIQueries As DIQueries, ByVal goDIDataView As DIDataView, ByVal goUserPreference As UserPreference, ByVal TablePreviewControl As UC.DI_UCTablePreviewControl.TablePreviewControl, ByVal showDenominator As Boolean)

        Dim tableForm As frmTable1

        If goDIDataView.PresentationRecordCount > 0 Then
            If goDIDataView.PresentationRecordCount > goUserPreference.DataView.TablePresentationLimit Then
                UC.DI_UCMessageBoxControl.MessageBoxControl.ShowMsg(UC.DI_UCMessageBoxControl.DIMessage.Too_Many_Selections, UC.DI_UCMessageBoxControl.Msg_IconType.Warning, UC.DI_UCMessageBoxControl.Msg_ButtonType.OK, True)
            Else
                tableForm = New frmTable1


                Try
                    ' for generating excel file set proper connections for 'TablepreviewControl.TableState'
                    ' and then generate excel file
                    If Not String.IsNullOrEmpty(TablePreviewControl.ExcelFileName) Then
                        ' if cached file name is present then remove it from the cache directory
                        ' for rest of the process we will use the cached file name for table preview dialog box 
                        ' and as well for the table preview control
                        If IO.Directory.Exists(IO.Path.Combine(gsFldrStock, "Temp\Cache")) Then
                            If File.Exists(IO.Path.Combine(IO.Path.Combine(gsFldrStock, "Temp\Cache"), "Table.xls")) Then
                                File.Delete(IO.Path.Combine(IO.Path.Combine(gsFldrStock, "Temp\Cache"), "Table.xls"))
                            End If
                            If File.Exists(IO.Path.Combine(IO.Path.Combine(gsFldrStock, "Temp\Cache"), "Table.xml")) Then
                                File.Delete(IO.Path.Combine(IO.Path.Combine(gsFldrStock, "Temp\Cache"), "Table.xml"))
                            End If

                        End If

                        ' The preview's selection gets its GIds refreshed from NIds before the
                        ' wizard reads it.
                        TablePreviewControl.TablePresentation.UserPreference.UserSelection.UpdateGIdsFromNIds(goDIConnection, goDIQueries)

                        tableForm.TablePresentation = TablePreviewControl.TablePresentation

                        tableForm.ExcelFileName = TablePreviewControl.ExcelFileName


                    End If
                Catch ex As Exception

                End Try

                ' In sidebar special mode with a table presentation, frmData opens the sidebar
                ' file and the wizard is not shown.
                If gbSidebarSpecialMode AndAlso gsSidebarPresentationType = GaltaRio.Lib.DI_LibBAL.UI.Presentations.Presentation.PresentationType.Table Then
                    For i As Integer = 0 To goFrmMain.MdiChildren.Length - 1
                        If goFrmMain.MdiChildren(i).Name.ToLower = "frmdata" Then
                            DirectCast(goFrmMain.MdiChildren(i), frmData).OpenPresentationInSidebarMode(GaltaRio.Lib.DI_LibBAL.UI.Presentations.Presentation.PresentationType.Table, gsSidebarPresentationFilePath)
                            Exit For
                        End If
                    Next

                Else

                    tableForm.ShowDenominator = showDenominator
                    tableForm.DbConnection = goDIConnection
                    tableForm.DbQuery = goDIQueries
                    tableForm.DbUserPreference = goUserPreference
                    tableForm.DbDataview = goDIDataView
                    tableForm.ShowDialog()

                    ' The preview takes the wizard's result only when the data view has fewer
                    ' records than TablePreviewLimit; otherwise it only reapplies its language
                    ' settings.
                    If goDIDataView.RecordCount < goUserPreference.DataView.TablePreviewLimit Then

                        TablePreviewControl.TablePresentation = tableForm.TablePresentation
                        TablePreviewControl.ExcelFileName = System.IO.Path.GetFileName(tableForm.ExcelFileName)

                    Else
                        TablePreviewControl.ApplyLanguageSettings()
                    End If

                    tableForm.Dispose()
                    tableForm = Nothing
                    System.GC.Collect()

                End If


            End If
        Else
            UC.DI_UCMessageBoxControl.MessageBoxControl.ShowMsg(UC.DI_UCMessageBoxControl.DIMessage.No_records_found, UC.DI_UCMessageBoxControl.Msg_IconType.Warning, UC.DI_UCMessageBoxControl.Msg_ButtonType.OK, True)
        End If
    End Sub

    ''' <summary>
    ''' Same limits and sidebar handling as the table launcher, with GraphPresentationLimit. When
    ''' the preview already has a chart, the cache folder gets a fresh Graph.xml saved from the
    ''' preview and a copy of its Excel file from Stock\Temp\Graph; the open workbook is closed
    ''' afterwards when Excel is in use.
    ''' </summary>
    Friend Sub LaunchGraphWizard(ByVal goDIConnection As DIConnection, ByVal goDIQueries As DIQueries, ByVal goDIDataView As DIDataView, ByVal goUserPreference As UserPreference, ByVal GraphPreviewControl As UC.DI_UCGraphPreviewControl.GraphPreviewControl, ByVal showDenominator As Boolean)

        Dim graphForm As frmGraphWizard

        If goDIDataView.PresentationRecordCount > 0 Then
            If goDIDataView.PresentationRecordCount > goUserPreference.DataView.GraphPresentationLimit Then
                UC.DI_UCMessageBoxControl.MessageBoxControl.ShowMsg(UC.DI_UCMessageBoxControl.DIMessage.Too_Many_Selections, UC.DI_UCMessageBoxControl.Msg_IconType.Warning, UC.DI_UCMessageBoxControl.Msg_ButtonType.OK, True)
            Else
                graphForm = New frmGraphWizard()


                Try
                    If Not String.IsNullOrEmpty(GraphPreviewControl.ExcelFilePath) Then

                        If Directory.Exists(Path.Combine(gsFldrStock, "Temp\Cache")) Then
                            If File.Exists(Path.Combine(Path.Combine(gsFldrStock, "Temp\Cache"), "Graph.xml")) Then
                                File.Delete(Path.Combine(Path.Combine(gsFldrStock, "Temp\Cache"), "Graph.xml"))
                            End If
                            If File.Exists(Path.Combine(Path.Combine(gsFldrStock, "Temp\Cache"), "Graph.xls")) Then
                                File.Delete(Path.Combine(Path.Combine(gsFldrStock, "Temp\Cache"), "Graph.xls"))
                            End If
                        Else
                            Directory.CreateDirectory(Path.Combine(gsFldrStock, "Temp\Cache"))
                        End If
                        ' this code will help to show the correct user selection on screen form 
                        GraphPreviewControl.Graph.TablePresentation.UserPreference.UserSelection.UpdateGIdsFromNIds(goDIConnection, goDIQueries)
                        GraphPreviewControl.Graph.Save(Path.Combine(Path.Combine(gsFldrStock, "Temp\Cache"), "Graph.xml"))

                        If File.Exists(Path.Combine(Path.Combine(gsFldrStock, "Temp\Graph"), GraphPreviewControl.ExcelFilePath)) Then
                            File.Copy(Path.Combine(Path.Combine(gsFldrStock, "Temp\Graph"), GraphPreviewControl.ExcelFilePath), Path.Combine(Path.Combine(gsFldrStock, "Temp\Cache"), "Graph.xls"))
                        End If
                    End If

                Catch ex As Exception

                Finally
                    ' Freeing up only after drawing the chart image
                    If goUserPreference.General.ShowExcel Then
                        goExcel.CloseWorkbook()
                    End If
                End Try

                If gbSidebarSpecialMode AndAlso gsSidebarPresentationType = GaltaRio.Lib.DI_LibBAL.UI.Presentations.Presentation.PresentationType.Graph Then
                    For i As Integer = 0 To goFrmMain.MdiChildren.Length - 1
                        If goFrmMain.MdiChildren(i).Name.ToLower = "frmdata" Then
                            DirectCast(goFrmMain.MdiChildren(i), frmData).OpenPresentationInSidebarMode(GaltaRio.Lib.DI_LibBAL.UI.Presentations.Presentation.PresentationType.Graph, gsSidebarPresentationFilePath)
                            Exit For
                        End If
                    Next
                Else

                    graphForm.IncludeDenominator = showDenominator

                    graphForm.DbConnection = goDIConnection
                    graphForm.DbQuery = goDIQueries
                    graphForm.DbUserPreference = goUserPreference
                    graphForm.DbDataview = goDIDataView
                    graphForm.ShowDialog()
                    ' A wizard that ended in its Load (too many records, no data) made no graph,
                    ' and the preview keeps its own.
                    If IsNothing(graphForm.GraphPresentation) Then
                        graphForm.Dispose()
                        Exit Sub
                    End If
                    GraphPreviewControl.Graph = graphForm.GraphPresentation

                    ' Within GraphPreviewLimit the preview shows the new chart, through its Excel
                    ' file when Excel is used, otherwise as an image drawn from the file in
                    ' Stock\Temp\Graph after the cache is saved. Above the limit only the chart
                    ' type and the cache are updated.
                    If goUserPreference.DataView.GraphPreviewLimit >= goDIDataView.PresentationRecordCount Then
                        If goUserPreference.General.ShowExcel Then
                            GraphPreviewControl.ExcelFilePath = System.IO.Path.GetFileName(graphForm.ExcelFileName)
                        Else
                            GraphPreviewControl.ChangeToolbarChartType()
                            SaveGraphCache(graphForm)
                            GraphPreviewControl.DrawSpreadsheetGearImage(Path.Combine(Path.Combine(gsFldrStock, "Temp\Graph"), graphForm.ExcelFileName))
                            GraphPreviewControl.ExcelFilePath = System.IO.Path.GetFileName(graphForm.ExcelFileName)
                        End If

                    Else
                        GraphPreviewControl.ChartType = GraphPresentation.GetSpreadsheetChartTypeFromXlChartType(goUserPreference.Chart.ChartType)
                        SaveGraphCache(graphForm)
                        GraphPreviewControl.ApplyLanguageSettings()
                    End If

                    graphForm.Dispose()
                    graphForm = Nothing
                    System.GC.Collect()
                End If

            End If
        Else
            UC.DI_UCMessageBoxControl.MessageBoxControl.ShowMsg(UC.DI_UCMessageBoxControl.DIMessage.No_records_found, UC.DI_UCMessageBoxControl.Msg_IconType.Warning, UC.DI_UCMessageBoxControl.Msg_ButtonType.OK, True)
        End If
    End Sub

    ''' <summary>
    ''' The wizard works on the preview's own Map object, and the preview is refreshed after the
    ''' dialog or after the sidebar file is opened. Maps have no record limit here, only the empty
    ''' check.
    ''' </summary>
    Friend Sub LaunchMapWizard(ByVal goDIConnection As DIConnection, ByVal goDIQueries As DIQueries, ByVal goDIDataView As DIDataView, ByVal goUserPreference As UserPreference, ByVal MapPreviewControl As UC.DI_UCMapPreviewControl.MapPreviewControl, ByVal showDenominator As Boolean)

        If goDIDataView.PresentationRecordCount > 0 Then

            Dim mapForm As New frmMap
            mapForm.Map = MapPreviewControl.Map

            If gbSidebarSpecialMode AndAlso gsSidebarPresentationType = GaltaRio.Lib.DI_LibBAL.UI.Presentations.Presentation.PresentationType.Map Then
                For i As Integer = 0 To goFrmMain.MdiChildren.Length - 1
                    If goFrmMain.MdiChildren(i).Name.ToLower = "frmdata" Then
                        DirectCast(goFrmMain.MdiChildren(i), frmData).OpenPresentationInSidebarMode(GaltaRio.Lib.DI_LibBAL.UI.Presentations.Presentation.PresentationType.Map, gsSidebarPresentationFilePath)
                        Exit For
                    End If
                Next
            Else
                mapForm.DbConnection = goDIConnection
                mapForm.DbQuery = goDIQueries
                mapForm.DbUserPreference = goUserPreference
                mapForm.Map.DIDataView = goDIDataView
                mapForm.ShowDialog()
                mapForm = Nothing
            End If

            MapPreviewControl.RefreshMap()

        Else
            UC.DI_UCMessageBoxControl.MessageBoxControl.ShowMsg(UC.DI_UCMessageBoxControl.DIMessage.No_records_found, UC.DI_UCMessageBoxControl.Msg_IconType.Warning, UC.DI_UCMessageBoxControl.Msg_ButtonType.OK, True)
        End If

    End Sub

#End Region

#Region "Auto open Presentation"

    ''' <summary>
    ''' When the selected dataset from the dataset browser is not 
    ''' compatible with the presentation than update the corresponding 
    ''' global objects 
    ''' </summary>
    ''' <param name="presentationFilePath"></param>
    ''' <remarks></remarks>
    Public Sub UpdateGlobalVariables(presentationFilePath As String)
        ' Loads the presentation to get its saved preferences. When ValidateConnection rejects the
        ' current connection against the presentation's, the database settings and data view
        ' preferences are copied over, the connection and queries rebuilt and upgraded, and the
        ' top panel reloaded. A failed upgrade stops before the selection copy; otherwise the
        ' presentation's selection is copied into goUserPreference. An unknown type leaves
        ' everything unchanged.
        Dim presentationType As GaltaRio.Lib.DI_LibBAL.UI.Presentations.Presentation.PresentationType = GaltaRio.Lib.DI_LibBAL.UI.Presentations.Presentation.GetPresentationType(presentationFilePath)
        Dim serializedPresentationText As String = GaltaRio.Lib.DI_LibBAL.UI.Presentations.Presentation.GetSerializedPresentationText(presentationFilePath, presentationType, goUserPreference.General.ShowExcel)
        Dim userPref As UserPreference = Nothing

        Select Case presentationType

            Case GaltaRio.Lib.DI_LibBAL.UI.Presentations.Presentation.PresentationType.Table
                Dim _presentation As TablePresentation = TablePresentation.LoadFromSerializeText(serializedPresentationText)
                userPref = _presentation.UserPreference
            Case GaltaRio.Lib.DI_LibBAL.UI.Presentations.Presentation.PresentationType.Graph
                Dim _graphPresentation As GraphPresentation = GraphPresentation.LoadFromSerializeText(serializedPresentationText)
                userPref = _graphPresentation.TablePresentation.UserPreference
            Case GaltaRio.Lib.DI_LibBAL.UI.Presentations.Presentation.PresentationType.Map
                Dim _map As Map = Map.LoadFromSerializeText(serializedPresentationText)
                userPref = _map.UserPreference
        End Select

        If Not IsNothing(userPref) Then

            ' if the connection is not compatible then dispose the connection
            ' two possibilites
            ' 1. presentation on offline diversity.mdb
            ' 2. presentation is on online database.
            If Not GaltaRio.Lib.DI_LibBAL.UI.Presentations.Presentation.ValidateConnection(goDIConnection, userPref.Database.SelectedConnectionDetail) Then

                ' overriding userPreference database and dataview 
                goUserPreference.Database.SelectedConnectionDetail = userPref.Database.SelectedConnectionDetail
                goUserPreference.Database.SelectedConnectionName = userPref.Database.SelectedConnectionName
                goUserPreference.Database.SelectedDatasetName = userPref.Database.SelectedDatasetName
                goUserPreference.Database.SelectedDatasetName = userPref.Database.SelectedDatasetName
                goUserPreference.Database.SelectedDatasetPrefix = userPref.Database.SelectedDatasetPrefix
                goUserPreference.Database.SelectedDbInfo = userPref.Database.SelectedDbInfo
                goUserPreference.Database.DatabaseLanguage = userPref.Database.DatabaseLanguage
                goUserPreference.DataView = userPref.DataView

                ' disconnect the present database connection and make a new connection
                Try
                    ' Errors while disposing are ignored, so the new connection is made
                    ' regardless.
                    goDIConnection.Dispose()
                    goDIQueries.Dispose()
                Catch ex As Exception

                End Try
                goDIConnection = New DIConnection(goUserPreference.Database.SelectedConnectionDetail)
                goDIQueries = New DIQueries(goUserPreference.Database.SelectedDatasetPrefix, goUserPreference.Database.DatabaseLanguage)

                'This should be called so that the database versions can be upgraded
                If Not SilentlyConvertIntoLatestFormat(goDIConnection, goDIQueries) Then
                    'Exit this if conversion DB is failed or user cancelled the DBConversion
                    Exit Sub
                End If
                Dim autoSearchFile As String = IO.Path.Combine(gsFldrSystem, DI_SEARCH_AUTOCOMPLETE_FILE)
                goFrmMain.TopPanelControl.LoadTopPanelControl(goDIConnection, goDIQueries, goUserPreference, gsFldrAdaptaionImages, gsFldrData, autoSearchFile)

            End If

            ' updating userPreference userselection
            goUserPreference.UserSelection.CopyUserSelection(userPref.UserSelection)

        End If

    End Sub

#End Region

    ''' <summary>
    ''' Only in PreviewChart mode: saves the wizard's graph as Graph.xml in its cache folder and
    ''' copies its Excel file from Stock\Temp\Graph as Graph.xls, overwriting; errors are ignored.
    ''' </summary>
    Private Sub SaveGraphCache(ByVal oGraph As frmGraphWizard)
        ' Save the current setting in cache
        Try
            If oGraph.WizardMode = GaltaRio.Lib.DI_LibBAL.UI.Presentations.Presentation.WizardMode.PreviewChart Then
                If Not Directory.Exists(oGraph.msFldrCache) Then
                    Directory.CreateDirectory(oGraph.msFldrCache)
                End If
                oGraph.GraphPresentation.Save(Path.Combine(oGraph.msFldrCache, "Graph.xml"))
                File.Copy(Path.Combine(Path.Combine(gsFldrStock, "Temp\Graph"), oGraph.ExcelFileName), Path.Combine(oGraph.msFldrCache, "Graph.xls"), True)
            End If
        Catch ex As Exception

        End Try
    End Sub

    'Interacting with goExcel to handle application level events related to Excel
    Private Sub _goExcel_ExcelWorkBookClose() Handles _goExcel.ExcelWorkBookClose
        ' Relays the wrapper's close event, and the handler below its open event, to listeners of
        ' this module's events.
        RaiseEvent ExcelWorkbookClose()
    End Sub

    Private Sub _goExcel_ExcelWorkBookOpen() Handles _goExcel.ExcelWorkBookOpen
        RaiseEvent ExcelWorkbookOpen()
    End Sub

    ''' <summary>
    ''' Gets the Excel wrapper lazily when ShowExcel is on and parents its window into
    ''' goFrmMain.pnlExcelParent. A missing wrapper, application or Visible value causes a fresh
    ''' GetInstance; if that check throws, the old one is closed and replaced. With ShowExcel off,
    ''' whatever _goExcel already holds is returned, possibly Nothing, which is why ClearCache tests
    ''' for Nothing.
    ''' </summary>
    Friend ReadOnly Property goExcel As clsExcel
        Get
            If goUserPreference.General.ShowExcel Then
                Try

                    If IsNothing(_goExcel) OrElse IsNothing(_goExcel.ExcelApp) OrElse IsNothing(_goExcel.ExcelApp.Visible) Then
                        _goExcel = clsExcel.GetInstance
                        _goExcel.SetParent(goFrmMain.pnlExcelParent.Handle.ToInt32)
                    End If

                Catch ex As Exception
                    _goExcel.Close()
                    _goExcel = clsExcel.GetInstance
                    _goExcel.SetParent(goFrmMain.pnlExcelParent.Handle.ToInt32)
                End Try
            End If

            Return _goExcel

        End Get
    End Property
End Module
