' Constructor and disposal for the map form. The constructor records a weak reference to each new
' form in a shared list under a lock. It then sets the form's default state fields, copies the
' global connection, query and user-preference objects, and builds the designer controls.
' Right-to-left mirroring from gbRTL is applied afterwards. Dispose frees the designer component
' container before the base form cleans up.
Imports System.Drawing.Drawing2D
Imports System.Windows.Forms
Imports GaltaRio.Lib.DI_LibDAL.Connection
Imports GaltaRio.Lib.DI_LibBAL.UI.Toolbar
Imports GaltaRio.Lib.DI_LibBAL.Utility
Imports GaltaRio.UC
Imports GaltaRio.Lib.DI_LibBAL.UI
Imports GaltaRio.Lib.DI_LibExcel.DI_GridXLS
Imports GaltaRio.Lib.DI_LibBAL.UI.Presentations
Imports GaltaRio.Lib.DI_LibBAL.Lookup
Imports GaltaRio.Lib.DI_LibBAL.Metadata
Imports GaltaRio.Lib.DI_LibBAL.Utility.Enumerations
Imports GaltaRio.Lib.DI_LibBAL.Presentation

Partial Public Class frmMap
    Inherits UC.DI_UCRTLControl.RTLForm

    ''' <summary>
    ''' Shared by all frmMap instances; WeakReference entries let registered forms still be
    ''' collected.
    ''' </summary>
    Private Shared __ENCList As New ArrayList()
    Private Shared LastTimePeriodNId As Integer = -1

    Public Sub New()
        MyBase.New()
        ' ArrayList is not synchronized, so the lock stops concurrent constructions from
        ' corrupting the shared list.
        SyncLock __ENCList
            __ENCList.Add(New WeakReference(Me))
        End SyncLock

        mb_Paint = True
        PresentationSavedFileName = String.Empty
        IsLayerNodeProcessing = False
        ms_LabelAreaId = ""
        ms_LableLayerId = ""
        ms_ThemeId = ""
        mi_ActiveTheme = -1
        mi_ActiveLayer = -1
        ms_ActiveLayerId = ""
        mi_ActiveInset = -1
        mi_CurrentStep = 3
        mi_KeyPessRow = -1
        mi_KeyPessCol = -1
        moStatusBar = New ProgressStatus()
        meMapAction = MapAction.Pointer
        msGalleryPath = gsFldrGall
        msExcelPath = ""
        IsHoveringOverMap = False
        RaiseFormatSettingEvents = True
        LastAreaLevel = -1
        EarthBrowserType = EarthBrowser.WorldWind
        ThemePreserved = Nothing
        TemplatePreserved = Nothing
        Thumbnail_Extension = ".jpg"
        ApplySavedPrintSettings = False
        _WizardMode = GaltaRio.Lib.DI_LibBAL.UI.Presentations.Presentation.WizardMode.Normal
        _ReportName = String.Empty
        _PresentationPath = String.Empty
        _PopupMode = False
        ' These are reference copies taken once, so a later reassignment of the global variables
        ' does not reach this form.
        _DbConnection = goDIConnection
        _DbQuery = goDIQueries
        _DbUserPreference = goUserPreference

        'This call is required by the Windows Form Designer.
        InitializeComponent()
        '-- Fix for Arabic
        Me.Mirrored = gbRTL
        DI5_NavBar.diprop_RTL = gbRTL
        'Add any initialization after the InitializeComponent() call

    End Sub

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Managed components are released only on an explicit Dispose, not when called from a
        ' finalizer.
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

End Class
