' Declares the child controls and instance state of frmMap, a form derived from RTLForm, and
' contains no methods of its own. Because the class is Partial, every member here joins the single
' frmMap type at compile time, so any method of that type can read and write these fields
' directly. Controls are typed WithEvents, so handlers bound with Handles clauses follow whichever
' instance is assigned to each field. State fields have no initialisers, so they start at the
' language defaults: False for Boolean, 0 for numbers and enums, and Nothing for strings, arrays
' and objects.
Imports GaltaRio.Lib.DI_LibBAL.UI.Presentations
Imports GaltaRio.Lib.DI_LibBAL.UI
Imports GaltaRio.Lib.DI_LibBAL.BusinessCommon
Imports GaltaRio.Lib.DI_LibBAL.UI.Presentations.Common
Imports GaltaRio.Lib.DI_LibDAL.Connection
Imports GaltaRio.Lib.DI_LibDAL.Queries
Imports GaltaRio.Lib.DI_LibBAL.UI.UserPreference
Imports GaltaRio.Lib.DI_LibSdmx
Imports GaltaRio.Lib.DI_LibDAL.Utility
Imports GaltaRio.Lib.DI_LibBAL.Utility
Imports GaltaRio.Lib.DI_LibBAL.Utility.MappingGeometry
Imports GaltaRio.Lib.DI_LibBAL.UI.Presentations.Presentation
Imports GaltaRio.Lib.DI_LibBAL.UI.Presentations.PrsWizard.ChartWizard

Imports System.Drawing
Imports System.Drawing.Printing
Imports System.Drawing.Drawing2D
Imports System.Windows.Forms
Imports System.Threading
Imports System.ComponentModel

Imports System.Drawing.Imaging
Imports SpreadsheetGear.Windows.Forms
Imports SpreadsheetGear
Imports GaltaRio.Lib.DI_LibSdmx.IO

Partial Public Class frmMap
    Inherits GaltaRio.UC.DI_UCRTLControl.RTLForm

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Each Friend WithEvents field is visible to all code in the same assembly. Assigning a new
    ''' control to one of these fields detaches the Handles-bound handlers from the old instance and
    ''' attaches them to the new one, so replacing a control at runtime keeps its event wiring.
    ''' </summary>
    Friend WithEvents DI5_NavBar As GaltaRio.UC.DI_UCNavigationBarControl.DI5_NavigationBar
    Friend WithEvents pnlToolBar As GaltaRio.UC.DI_UCRTLControl.RTLPanel
    Friend WithEvents pnlLegend As GaltaRio.UC.DI_UCRTLControl.RTLPanel
    Friend WithEvents Splitter1 As GaltaRio.UC.DI_UCRTLControl.RTLSplitter
    Friend WithEvents pnlMap As GaltaRio.UC.DI_UCRTLControl.RTLPanel
    Friend WithEvents lblDrag As System.Windows.Forms.Label
    Friend WithEvents picMap As System.Windows.Forms.PictureBox
    Friend WithEvents pnlStep3 As GaltaRio.UC.DI_UCRTLControl.RTLPanel
    Friend WithEvents pnlStep1 As GaltaRio.UC.DI_UCRTLControl.RTLPanel
    Friend WithEvents lblTheme As System.Windows.Forms.Label
    Friend WithEvents cboTheme As System.Windows.Forms.ComboBox
    Friend WithEvents nudBreakCount As System.Windows.Forms.NumericUpDown
    Friend WithEvents txtMin As System.Windows.Forms.TextBox
    Friend WithEvents txtMax As System.Windows.Forms.TextBox
    Friend WithEvents ClrDlg As System.Windows.Forms.ColorDialog
    Friend WithEvents nudDotSize As System.Windows.Forms.NumericUpDown
    Friend WithEvents txtDotValue As System.Windows.Forms.TextBox
    Friend WithEvents cboDotStyle As System.Windows.Forms.ComboBox
    Friend WithEvents cboBreakMethod As System.Windows.Forms.ComboBox
    Friend WithEvents xptbsThemeLegend As SteepValley.Windows.Forms.ThemedControls.XPTaskBoxSpecial
    Friend WithEvents xptbsInsets As SteepValley.Windows.Forms.ThemedControls.XPTaskBoxSpecial
    Friend WithEvents OpenDlg As System.Windows.Forms.OpenFileDialog
    Friend WithEvents tcTimePeriod As GaltaRio.UC.DI_UCRTLControl.RTLTabControl
    Friend WithEvents TabPage11 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage12 As System.Windows.Forms.TabPage
    Friend WithEvents tcAreaLevel As GaltaRio.UC.DI_UCRTLControl.RTLTabControl
    Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage2 As System.Windows.Forms.TabPage
    Friend WithEvents pnlTimeArea As GaltaRio.UC.DI_UCRTLControl.RTLPanel
    Friend WithEvents lblBreakCount As System.Windows.Forms.Label
    Friend WithEvents lblMin As System.Windows.Forms.Label
    Friend WithEvents lblPrecision As System.Windows.Forms.Label
    Friend WithEvents lblMax As System.Windows.Forms.Label
    Friend WithEvents btnBreakApply As System.Windows.Forms.Button
    Friend WithEvents btnSmooth As System.Windows.Forms.Button
    Friend WithEvents oToolTip As System.Windows.Forms.ToolTip
    Friend WithEvents pnlStep2 As GaltaRio.UC.DI_UCRTLControl.RTLPanel
    Friend WithEvents pnlStep4 As GaltaRio.UC.DI_UCRTLControl.RTLPanel
    Friend WithEvents lblTitle As System.Windows.Forms.Label
    Friend WithEvents lblSubTitle As System.Windows.Forms.Label
    Friend WithEvents lblDisclaimer As System.Windows.Forms.Label
    Friend WithEvents lvChart As GaltaRio.UC.DI_UCRTLControl.RTLListView
    Friend WithEvents tbChartSize As System.Windows.Forms.TrackBar
    Friend WithEvents lblChartSize As System.Windows.Forms.Label
    ''' <summary>
    ''' cmLayer and the MenuItem fields use the classic ContextMenu API, so each item's clicks
    ''' arrive through that MenuItem's own Click event rather than through a strip-level ItemClicked
    ''' event.
    ''' </summary>
    Friend WithEvents cmLayer As System.Windows.Forms.ContextMenu
    Friend WithEvents MenuItem3 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem6 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem8 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem11 As System.Windows.Forms.MenuItem
    Friend WithEvents mnuZoomToLayer As System.Windows.Forms.MenuItem
    Friend WithEvents Splitter6 As GaltaRio.UC.DI_UCRTLControl.RTLSplitter
    Friend WithEvents pnlStep2Format As GaltaRio.UC.DI_UCRTLControl.RTLPanel
    Friend WithEvents lblFontColor As System.Windows.Forms.Label
    Friend WithEvents mnuMoveLayer As System.Windows.Forms.MenuItem
    Friend WithEvents mnuTop As System.Windows.Forms.MenuItem
    Friend WithEvents mnuUp As System.Windows.Forms.MenuItem
    Friend WithEvents mnuDown As System.Windows.Forms.MenuItem
    Friend WithEvents mnuBottom As System.Windows.Forms.MenuItem
    Friend WithEvents mnuLabelSettings As System.Windows.Forms.MenuItem
    Friend WithEvents mnuCFLEdit As System.Windows.Forms.MenuItem
    Friend WithEvents mnuLayerSettings As System.Windows.Forms.MenuItem
    Friend WithEvents mnuDelete As System.Windows.Forms.MenuItem
    Friend WithEvents cboMarkerStyle As System.Windows.Forms.ComboBox
    Friend WithEvents cboCustomCharacter As System.Windows.Forms.ComboBox
    Friend WithEvents cboCustomFont As System.Windows.Forms.ComboBox
    Friend WithEvents lblCustomFont As System.Windows.Forms.Label
    Friend WithEvents lblCustomCharacter As System.Windows.Forms.Label
    Friend WithEvents xptbsLayers As SteepValley.Windows.Forms.ThemedControls.XPTaskBoxSpecial
    Friend WithEvents pnlLayers As System.Windows.Forms.Panel
    ''' <summary>
    ''' The classic ToolBar raises one ButtonClick event for all of its buttons and passes the
    ''' pressed button in the event arguments. Handlers therefore tell the ToolBarButton fields
    ''' apart by comparing against them, and button images can come from an ImageList such as
    ''' ilLayer by index.
    ''' </summary>
    Friend WithEvents ilLayer As System.Windows.Forms.ImageList
    Friend WithEvents ToolBarButton5 As System.Windows.Forms.ToolBarButton
    Friend WithEvents tbLayers1 As System.Windows.Forms.ToolBar
    Friend WithEvents tbbLayerUp As System.Windows.Forms.ToolBarButton
    Friend WithEvents tbbLayerDown As System.Windows.Forms.ToolBarButton
    Friend WithEvents tbbLayerTop As System.Windows.Forms.ToolBarButton
    Friend WithEvents tbbLayerBotom As System.Windows.Forms.ToolBarButton
    Friend WithEvents tbbLayerZoom As System.Windows.Forms.ToolBarButton
    Friend WithEvents tbChartWidth As System.Windows.Forms.TrackBar
    Friend WithEvents chkFootnote As System.Windows.Forms.CheckBox
    Friend WithEvents tbbFeatureCFL As System.Windows.Forms.ToolBarButton
    Friend WithEvents dgvColorLegend As System.Windows.Forms.DataGridView
    Friend WithEvents btnChartReset As System.Windows.Forms.Button
    Friend WithEvents lblLeaderColor As System.Windows.Forms.Label
    Friend WithEvents cboLeaderStyle As System.Windows.Forms.ComboBox
    Friend WithEvents nudLeaderSize As System.Windows.Forms.NumericUpDown
    Friend WithEvents chkLeaderLine As System.Windows.Forms.CheckBox
    Friend WithEvents chkScale As System.Windows.Forms.CheckBox
    Friend WithEvents pnlStep1BarChartSize As GaltaRio.UC.DI_UCRTLControl.RTLPanel
    Friend WithEvents pnlStep1ChartSize As GaltaRio.UC.DI_UCRTLControl.RTLPanel
    Friend WithEvents lblPieSize As System.Windows.Forms.Label
    Friend WithEvents chkShowLegendCaption As System.Windows.Forms.CheckBox
    Friend WithEvents lnlCopyToClipBoard As System.Windows.Forms.LinkLabel
    Friend WithEvents btnChartDataLabelEdit As System.Windows.Forms.Button
    Friend WithEvents btnChartAxisLabelEdit As System.Windows.Forms.Button
    Friend WithEvents lblChartData As System.Windows.Forms.Label
    Friend WithEvents chkShowMissingLegend As System.Windows.Forms.CheckBox
    ''' <summary>
    ''' This is the only SpreadsheetGear control on the form, and the reason both SpreadsheetGear
    ''' namespaces are imported.
    ''' </summary>
    Friend WithEvents workbookInterface As SpreadsheetGear.Windows.Forms.WorkbookView

#Region "Variables"

    ''' <summary>
    ''' Holds at most one frmMapIdentify at a time, and it is Nothing until something assigns it.
    ''' </summary>
    Private mo_frmMapIdentify As frmMapIdentify
    Private mi_MouseX As Integer
    Private mi_MouseY As Integer
    Private mi_Distance As Integer
    Private mb_FormLoad As Boolean
    ''' <summary>
    ''' mb_Paint is the only Public state field, so code outside frmMap can set it, while every
    ''' other flag here can be changed only from within the class.
    ''' </summary>
    Public mb_Paint As Boolean
    Private PresentationSavedFileName As String
    Private IsLayerNodeProcessing As Boolean
    Private mb_SupressChangeEvent As Boolean
    Private mb_LabelNudging As Boolean
    Private mb_ChartNudging As Boolean
    Private mi_ChartLabelBuffer As Integer
    Private ms_LabelAreaId As String
    Private ms_LableLayerId As String
    Private ms_ThemeId As String
    ''' <summary>
    ''' The active theme, layer, layer type, layer id and inset are separate fields, and nothing in
    ''' the declarations ties them together. Code that changes mi_ActiveLayer must update
    ''' me_ActiveLayerType and ms_ActiveLayerId itself if they are to describe the same layer.
    ''' </summary>
    Private mi_ActiveTheme As Integer
    Private mi_ActiveLayer As Integer
    Private me_ActiveLayerType As LayerType
    Private ms_ActiveLayerId As String
    Private mi_ActiveInset As Integer
    Private mi_CurrentStep As Integer
    Private mi_KeyPessRow As Integer
    Private mi_KeyPessCol As Integer
    Private mb_KeyPress As Boolean
    Private mbTimePeriod As Boolean
    Private mbAreaLevel As Boolean
    Private moStatusBar As ProgressStatus
    ''' <summary>
    ''' An enum field starts at whichever MapAction member has the value 0, not at an unset state.
    ''' </summary>
    Private meMapAction As MapAction

    ''' <summary>
    ''' These paths start as Nothing rather than an empty string, so checks on them should use
    ''' String.IsNullOrEmpty or test for Nothing.
    ''' </summary>
    Private msGalleryPath As String
    Private msExcelPath As String
    ' Buffer Parameters
    Private msBufferName As String
    Private mfBufferRadius As Single
    ''' <summary>
    ''' The buffer point array is Nothing until assigned, so reading its Length or indexing it
    ''' before then throws a NullReferenceException.
    ''' </summary>
    Private moBufferPts() As PointF
    Private meBufferStyle As GaltaRio.Lib.DI_LibBAL.UI.Presentations.Map.BufferStyle
    Private msBufferTargetId As String


    Private HoveringAreaID As String
    ''' <summary>
    ''' Point is a structure, so HoveringCoordinates is never Nothing. It starts at (0, 0), a value
    ''' that a real mouse position can also take, so IsHoveringOverMap is the field that tells the
    ''' two apart.
    ''' </summary>
    Private HoveringCoordinates As Point
    Private IsHoveringOverMap As Boolean
    ''' <summary>
    ''' This flag starts as False, so it is off until code sets it to True.
    ''' </summary>
    Private RaiseFormatSettingEvents As Boolean
    Private LastAreaLevel As Integer
    Private EarthBrowserType As EarthBrowser


    'Thread for theme and legend
    Private ThreadLayerLegend As Threading.Thread
    ''' <summary>
    ''' Unlike the designer panels, pnlLayerLegend is not declared WithEvents, so Handles clauses
    ''' cannot bind to it and its handlers must be attached with AddHandler. WinForms controls may
    ''' be touched only on the thread that created them, so a worker Thread updating this panel has
    ''' to marshal through Invoke or BeginInvoke.
    ''' </summary>
    Private pnlLayerLegend As GaltaRio.UC.DI_UCRTLControl.RTLPanel
    ''' <summary>
    ''' ThemePreserved and TemplatePreserved are Nothing until assigned, so code restoring from them
    ''' must check for Nothing first.
    ''' </summary>
    Private ThemePreserved As GaltaRio.Lib.DI_LibBAL.UI.Presentations.Map.Themes
    Private TemplatePreserved As StyleTemplate


    Private Thumbnail_Extension As String

    'This variable is just to remember that in Page Set up Print Page Set up dialog we had chnaged some sttings
    'in previous open of Page Set up Print Page Set up dailog box and you have closed the page set up dialog box 
    ' with save button and if you are going to open it next time
    'then apply the saved page set up print settings first time
    Private ApplySavedPrintSettings As Boolean

    ''' <summary>
    ''' RaiseEvent on either event does nothing when no handler is attached. Subscribers must match
    ''' the signature of MapPresentationSaveDelegate or RefreshEditedPresentationDelegate
    ''' respectively.
    ''' </summary>
    Public Event Presentation_Saved As MapPresentationSaveDelegate
    Public Event RefreshEditedPresentation As RefreshEditedPresentationDelegate

    Private _WizardMode As GaltaRio.Lib.DI_LibBAL.UI.Presentations.Presentation.WizardMode
    Private _ReportName As String
    Private _PresentationPath As String
    Private _PopupMode As Boolean
    ''' <summary>
    ''' _MainfrmMap is typed as frmMap, so one map form can hold a reference to another frmMap
    ''' instance, or to itself.
    ''' </summary>
    Private _MainfrmMap As frmMap
    ''' <summary>
    ''' The connection, query and user-preference objects are held only as references and are
    ''' Nothing until assigned. Any member that uses them therefore depends on that assignment
    ''' having happened first.
    ''' </summary>
    Private _DbConnection As DIConnection
    Private _DbQuery As DIQueries
    Private _DbUserPreference As GaltaRio.Lib.DI_LibBAL.UI.UserPreference.UserPreference

#End Region

End Class
