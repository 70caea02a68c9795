' Holds the gallery form's construction, disposal, the controls it lays out and the private state
' its other members share. The controls fall into groups: a progress strip, a folder tree with
' classic and tile views, PowerPoint and Excel preview panels, a details list, a toolbar, and
' simple and advanced search panels. The constructor builds the designer controls first, then
' applies right-to-left mirroring from the global gbRTL flag and switches the starting view to
' tiles. The fields below record the current view, search mode, file paths, counters,
' overwrite-prompt state and references to child wizard forms.
Imports GaltaRio.DI_UserInterface.Common_DI_Functions
Imports Microsoft.Office.Interop.PowerPoint
Imports Microsoft.Office.Interop
Imports System.IO
Imports GaltaRio.UC.DI_UCIndDomSearchSuggestionControl
Imports GaltaRio.UC.DI_UCRTLControl
Imports System.ComponentModel
Imports GaltaRio.UC.DI_UCToolbarControl
Imports GaltaRio.Lib.DI_LibBAL.Utility
Imports GaltaRio.UC.DI_UCGalleryObjectPreviewControl
Imports GaltaRio.Lib.DI_LibBAL.UI.Presentations.Gallery
Imports GaltaRio.Lib.DI_LibBAL.UI.Presentations.Gallery.Search.Search
Imports GaltaRio.UC.DI_UCReportingPanel
Imports GaltaRio.UC.DI_UCProgessControl
Imports GaltaRio.Lib.DI_LibBAL.UI.Presentations.Gallery.Search.DBBuild
Imports GaltaRio.Lib.DI_LibBAL.UI.Presentations

Partial Public Class frmGallery
    Inherits RTLForm

#Region " Windows Form Designer generated code "

    ''' <summary>
    ''' The constructor calls the base constructor, then InitializeComponent, and only then sets
    ''' mirroring and the view, so both settings apply to controls that already exist.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        Mirrored = gbRTL
        ' Field initializers run before this body, so this assignment overrides the ClassicView
        ' default declared on GalleryView, and a new form always starts in Tiles view.
        GalleryView = GalleryPresentationView.Tiles
    End Sub

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Managed components are released only on an explicit Dispose, where disposing is True,
        ' and not from a finalizer; components can be Nothing when the designer added no component
        ' that needs the container.
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        ' The base class is disposed whatever the value of disposing, so its own cleanup is never
        ' skipped.
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' The progress panel, label and bar work together to report long-running operations.
    ''' </summary>
    Friend WithEvents pnlProgressBar As System.Windows.Forms.Panel
    Friend WithEvents lblProgress As System.Windows.Forms.Label
    Friend WithEvents ProgressBar1 As System.Windows.Forms.ProgressBar
    Friend WithEvents pnlSearch As GaltaRio.UC.DI_UCRTLControl.RTLPanel
    Friend WithEvents pnlMenuOptions As GaltaRio.UC.DI_UCRTLControl.RTLPanel
    Friend WithEvents lblPublish As System.Windows.Forms.Label
    Friend WithEvents lblCopyToPowerPoint As System.Windows.Forms.Label
    Friend WithEvents lblReplicate As System.Windows.Forms.Label
    Friend WithEvents lblEdit As System.Windows.Forms.Label
    Friend WithEvents lblDelete As System.Windows.Forms.Label
    Friend WithEvents lblViews As System.Windows.Forms.Label
    Friend WithEvents lblSepEdit As System.Windows.Forms.Label
    Friend WithEvents lblSepDelete As System.Windows.Forms.Label
    Friend WithEvents lblSepViews As System.Windows.Forms.Label
    Friend WithEvents lblSepCopytoPowerpoint As System.Windows.Forms.Label
    Friend WithEvents lblSepReplicate As System.Windows.Forms.Label
    ''' <summary>
    ''' The classic view panel holds the folder tree, its header panel and the two gradient strips.
    ''' </summary>
    Friend WithEvents rtlPanelClassicView As GaltaRio.UC.DI_UCRTLControl.RTLPanel
    Friend WithEvents pnlFolders As GaltaRio.UC.DI_UCRTLControl.RTLPanel
    Friend WithEvents trvFolders As System.Windows.Forms.TreeView
    Friend WithEvents pnlTreeGrad2 As System.Windows.Forms.Panel
    Friend WithEvents pnlTreeGrad1 As System.Windows.Forms.Panel
    Friend WithEvents pnlTreeTop As GaltaRio.UC.DI_UCRTLControl.RTLPanel
    ''' <summary>
    ''' The PowerPoint preview area has a header label panel and a splitter that separates it from
    ''' its neighbours.
    ''' </summary>
    Friend WithEvents pnlPPT As GaltaRio.UC.DI_UCRTLControl.RTLPanel
    Friend WithEvents pnlPPTApp As System.Windows.Forms.Panel
    Friend WithEvents Panel4 As System.Windows.Forms.Panel
    Friend WithEvents Panel3 As System.Windows.Forms.Panel
    Friend WithEvents RtlPanel1 As GaltaRio.UC.DI_UCRTLControl.RTLPanel
    Friend WithEvents lblPanPPTHeader As GaltaRio.UC.DI_UCLabelPanelControl.DI5_LabelPanel
    ''' <summary>
    ''' The Excel preview area hosts the SpreadsheetGear workbook view moSpreadSheet, with its own
    ''' header and splitter.
    ''' </summary>
    Friend WithEvents pnlExcel As GaltaRio.UC.DI_UCRTLControl.RTLPanel
    Friend WithEvents pnlExlApp As System.Windows.Forms.Panel
    Friend WithEvents moSpreadSheet As SpreadsheetGear.Windows.Forms.WorkbookView
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents pnlExlHEader As GaltaRio.UC.DI_UCRTLControl.RTLPanel
    Friend WithEvents lblPanExlHeader As GaltaRio.UC.DI_UCLabelPanelControl.DI5_LabelPanel
    Friend WithEvents LblViewsDesc As System.Windows.Forms.Label
    Friend WithEvents spltPPT As GaltaRio.UC.DI_UCRTLControl.RTLSplitter
    Friend WithEvents rtlPnlDetails As GaltaRio.UC.DI_UCRTLControl.RTLPanel
    Friend WithEvents PicMenuSeperator As System.Windows.Forms.PictureBox
    ''' <summary>
    ''' The details list view shows five columns: name, date modified, open, edit and save as.
    ''' </summary>
    Friend WithEvents lsvDetails As GaltaRio.UC.DI_UCRTLControl.RTLListView
    Friend WithEvents lsvColName As System.Windows.Forms.ColumnHeader
    Friend WithEvents lsvColDateModified As System.Windows.Forms.ColumnHeader
    Friend WithEvents lsvColOpen As System.Windows.Forms.ColumnHeader
    Friend WithEvents lsvColEdit As System.Windows.Forms.ColumnHeader
    Friend WithEvents lstColSaveAs As System.Windows.Forms.ColumnHeader
    Friend WithEvents spltExcel As GaltaRio.UC.DI_UCRTLControl.RTLSplitter
    Friend WithEvents DI5_ToolBar1 As GaltaRio.UC.DI_UCToolbarControl.ToolBarControl
    Friend WithEvents pnlToolBarBottom As GaltaRio.UC.DI_UCRTLControl.RTLPanel
    Friend WithEvents pnlClassification As GaltaRio.UC.DI_UCRTLControl.RTLPanel
    Friend WithEvents picLogo As System.Windows.Forms.PictureBox
    Friend WithEvents pnlTop As GaltaRio.UC.DI_UCRTLControl.RTLPanel
    Friend WithEvents pnlSearchResult As GaltaRio.UC.DI_UCRTLControl.RTLPanel
    Friend WithEvents cboGallery As System.Windows.Forms.ComboBox
    Friend WithEvents pnlGalleryText As GaltaRio.UC.DI_UCRTLControl.RTLPanel
    Friend WithEvents lblGalleryText As System.Windows.Forms.Label
    Friend WithEvents pnlSearchAll As GaltaRio.UC.DI_UCRTLControl.RTLPanel
    Friend WithEvents lblSearchResult As System.Windows.Forms.Label
    ''' <summary>
    ''' The simple search control sits beside the gallery combo box and the select-all and clear-all
    ''' labels used on search results.
    ''' </summary>
    Friend WithEvents searchControl As GaltaRio.UC.DI_UCSearchControl.SearchControl
    Friend WithEvents lblClearAll As System.Windows.Forms.Label
    Friend WithEvents lblSelectAll As System.Windows.Forms.Label
    Friend WithEvents lblGalleryTextConstant As System.Windows.Forms.Label
    Friend WithEvents RtlPnlTileBase As GaltaRio.UC.DI_UCRTLControl.RTLPanel
    Friend WithEvents rtlPnlTiles As GaltaRio.UC.DI_UCRTLControl.RTLPanel
    ''' <summary>
    ''' The advanced search panel takes "all words" and "exact phrase" text and has its own search
    ''' and cancel buttons.
    ''' </summary>
    Friend WithEvents pnlAdvanced As GaltaRio.UC.DI_UCRTLControl.RTLPanel
    Friend WithEvents pnlAdvSearchText As GaltaRio.UC.DI_UCRTLControl.RTLPanel
    Friend WithEvents btnAdvCancel As System.Windows.Forms.Button
    Friend WithEvents txtWithAllWords As System.Windows.Forms.TextBox
    Friend WithEvents txtExactPhrase As System.Windows.Forms.TextBox
    Friend WithEvents btnAdvSearch As System.Windows.Forms.Button
    Friend WithEvents lblWithExactPhrase As System.Windows.Forms.Label
    Friend WithEvents lblWithAllWords As System.Windows.Forms.Label
    Friend WithEvents lblAdvCaption As System.Windows.Forms.Label
    Friend WithEvents picAdvLogo As System.Windows.Forms.PictureBox
    ''' <summary>
    ''' The tile explorer parent panel and its splitter divide the tile area from the rest of the
    ''' layout.
    ''' </summary>
    Friend WithEvents rtlpnlTileExplorerParent As GaltaRio.UC.DI_UCRTLControl.RTLPanel
    Friend WithEvents SplitterRtlTileView As GaltaRio.UC.DI_UCRTLControl.RTLSplitter

#End Region

#Region " Private Attributes "

    Private moPPT As clsPowerPoint
    Private mbShowPPT As Boolean
    ''' <summary>
    ''' This field is typed as Object, so calls made through it are late bound and resolved only at
    ''' run time.
    ''' </summary>
    Private mPptPresentation As Object
    Private msCurrentFileName As String
    ''' <summary>
    ''' Tree node selection after the tree is filled is enabled by default.
    ''' </summary>
    Private SelectNodeAfterTreeFill As Boolean = True
    Private ResizeExcelPanel As Boolean = False
    Private PreviousViewType As GalleryPresentationView
    ''' <summary>
    ''' This path is computed once per form instance, so a later change to gsFldrFileTemplates does
    ''' not reach it; with gsFldrFileTemplates "C:\T" it becomes "C:\T\Metadata\Mask".
    ''' </summary>
    Private msMaskFolder As String = System.IO.Path.Combine(gsFldrFileTemplates, "Metadata\Mask")
    ''' <summary>
    ''' Searches default to FullSearch until another SearchType is assigned.
    ''' </summary>
    Private GallerySearchType As GallerySearch.SearchType = GallerySearch.SearchType.FullSearch
    ''' <summary>
    ''' Each form instance creates its own GalleryDBBuild when it is constructed.
    ''' </summary>
    Private GalleryDbBuild As GaltaRio.Lib.DI_LibBAL.UI.Presentations.Gallery.Search.DBBuild.GalleryDBBuild = New GaltaRio.Lib.DI_LibBAL.UI.Presentations.Gallery.Search.DBBuild.GalleryDBBuild()
    Private ResizeTilePanel As Boolean = False
    ''' <summary>
    ''' This ClassicView default is replaced by Tiles in the constructor.
    ''' </summary>
    Private GalleryView As GalleryPresentationView = GalleryPresentationView.ClassicView

#End Region

#Region " New Code Added "

#Region "Variables for Gallery Changes"
    ''' <summary>
    ''' The dictionary maps an Int32 key to a string, and Add throws on a duplicate key.
    ''' </summary>
    Private GalleryPresentaions As Dictionary(Of Int32, String) = New Dictionary(Of Int32, String)
    Private FrmOpenPresentaionLargeIcon As frmGalleryOpenPresentation
    ''' <summary>
    ''' The path resolves to GalleryPresentation.mdb directly under gsFldrSystem, fixed at
    ''' construction.
    ''' </summary>
    Private GalleryDatabashPath As String = System.IO.Path.Combine(gsFldrSystem, "GalleryPresentation.mdb")
    Private BALGallerySearch As GaltaRio.Lib.DI_LibBAL.UI.Presentations.Gallery.Search.Search.GallerySearch
    ''' <summary>
    ''' The list is an untyped ArrayList, so items read from it need casting.
    ''' </summary>
    Private CheckedPresentations As New ArrayList()
    ''' <summary>
    ''' These folder and file names are plain mutable string fields rather than constants, so code
    ''' can reassign them.
    ''' </summary>
    Private THUMBNAIL_EXTENSION As String = ".jpg"
    Private MHTFiles As String = "MHTFiles"
    Private Presentations As String = "Presentations"
    Private Thumbnails As String = "Thumbnails"
    Private LOGO_IMAGE As String = "digallery_logo.png"
    Private GalleryFolderIconFileName As String = "diglicon"
    ''' <summary>
    ''' The nested Combine calls build gsFldrAdaptaionImages\TopPanel\gallery_normal.png; with
    ''' "C:\A" the result is "C:\A\TopPanel\gallery_normal.png".
    ''' </summary>
    Private DefaultGalleryFolderImagePath As String = System.IO.Path.Combine(System.IO.Path.Combine(gsFldrAdaptaionImages, "TopPanel"), "gallery_normal.png")
    Private GalleryImageFldrName As String = "diGallery"
    Private GallleryImageFolderPath As String = String.Empty
    ''' <summary>
    ''' WithEvents lets Handles clauses follow whatever preview control instance is assigned to this
    ''' field.
    ''' </summary>
    Private WithEvents GalleryObjPreviewCtrl As GalleryObjectPreviewControl
    ''' <summary>
    ''' Presentation totals, search result count, search duration and the last gallery id all start
    ''' at zero.
    ''' </summary>
    Private TotalPresentations As Integer = 0
    Private SearchResultCount As Integer = 0
    Private SearchTimeSpan As Double = 0
    Private LastUsedGalleryId As Integer = 0
    ''' <summary>
    ''' Both gallery-change flags start False.
    ''' </summary>
    Private bSearchOnGalleryChange As Boolean = False
    Private bGalleryChanged As Boolean = False
#End Region

#End Region

#Region " Read Only Variables "
    ''' <summary>
    ''' The table, graph and map wizard forms and the refresh form are declared WithEvents, so
    ''' assigning an instance connects its Handles-based event handlers.
    ''' </summary>
    Private WithEvents frmTable As frmTable1
    Private WithEvents frmGraph As frmGraphWizard
    Private WithEvents frmMap As frmMap
    Private WithEvents PresentationRefresh As frmPresentationRefresh
    Private moDatabaseChange As frmDatabaseChange
    Private MapShapeCount As Integer = 0
    Private LegendWidth As Integer = 0
    Private iTotShapes As Integer = 0
    ''' <summary>
    ''' The overwrite prompt starts enabled, with no overwrite agreed, so the first conflict asks
    ''' the user.
    ''' </summary>
    Private ShowOverWriteMessage As Boolean = True
    Private UserResponseToOverWrite As Boolean = False
    ''' <summary>
    ''' Thumbnail placement starts at the origin, coordinates (0, 0).
    ''' </summary>
    Private NextThumbnailXAxis As Integer = 0
    Private NextThumbnailYAxis As Integer = 0
    Private bFormLoad As Boolean = False
    Private ProgressControl As ProgressFrom
    ''' <summary>
    ''' A separate WorkbookView is created for each form, independent of the designer's
    ''' moSpreadSheet.
    ''' </summary>
    Private _Spreadsheet As New SpreadsheetGear.Windows.Forms.WorkbookView
    Private ShowGalleryFolderExplorer As Boolean = False
    Private ShowGalleryFolderExplorerIconView As Boolean = True
    Private SelectedGalleryInExplorer As String = String.Empty
    ''' <summary>
    ''' Folder objects default to 100 by 100 pixels.
    ''' </summary>
    Private FolderObjectWidth As Integer = 100
    Private FolderObjectHeight As Integer = 100
    Private bDIWizardModeHandlingRequired As Boolean = True
    ''' <summary>
    ''' The inset height defaults to 5.
    ''' </summary>
    Private InsetHeight As Integer = 5
#End Region

#Region "New code added"
    ''' <summary>
    ''' Data view generation and database change are both off by default, and the presentation path
    ''' and document name start empty.
    ''' </summary>
    Private _IsGenerateDataview As Boolean = False
    Private _PresentationPath As String = String.Empty
    Private _IsDatabaseChange As Boolean = False
    Private _DocumentName As String = String.Empty
#End Region

End Class
