Imports GaltaRio.Lib.DI_LibBAL.Utility
Imports System.Windows.Forms
Imports System.ComponentModel
Imports System.IO
Imports GaltaRio.Lib.DI_LibBAL
Imports GaltaRio.Lib.DI_LibBAL.UI
Imports GaltaRio.Lib.DI_LibBAL.UI.Presentations
Imports GaltaRio.Lib.DI_LibBAL.UI.Presentations.Table
Imports GaltaRio.Lib.DI_LibDAL
Imports GaltaRio.Lib.DI_LibDAL.Utility
Imports GaltaRio.Lib.DI_LibSDMX
Imports GaltaRio.UC.DI_UCRTLControl
Imports GaltaRio.UC.DI_UCNavigationBarControl


Partial Public Class frmTable1
    Inherits GaltaRio.UC.DI_UCRTLControl.RTLForm

    Friend miPgNumber As Integer = 6
#Region "Events"
    ' Event declaration
    Public Event PresentationSave As GraphPresentationSaveDelegate
    ' Event declaration for Refreshing the edited Presentation
    Public Event RefreshEditedPresentation As RefreshEditedPresentationDelegate
#End Region
#Region "Private Variables"
    Private LoadNewExcel As Boolean = False
    Private LanguageFile As String = [Global].gsLanguageFilePath

    Private msFldrTemp As String = Path.Combine(gsFldrStock, "Temp")
    Private msFldrCache As String = Path.Combine(gsFldrStock, System.IO.Path.Combine("Temp", "Cache"))
    Private msMaskFolder As String = Path.Combine([Global].gsFldrFileTemplates, "Metadata\Mask")
    Private msTemplateFolder As String = Path.Combine(gsFldrStock, "Format")
    Private SelectedICType As Queries.ICType = Queries.ICType.Combo
    Private Thumbnail_Extenstion As String = ".jpg"
#End Region
#Region " Windows Form Designer generated code "

    Public Sub New()
        MyBase.New()
        InitializeComponent()
        Mirrored = gbRTL
        NvBar.diprop_RTL = gbRTL
        Try
            lstColumns.AllowDrop = True
            lstAvl.AllowDrop = True
            ListView5.AllowDrop = True
            ListView3.AllowDrop = True
            lstColVal.AllowDrop = True
            lstClassi.AllowDrop = True
            lstRowsSortSel.AllowDrop = True
            lstRowsSortAvl.AllowDrop = True
            lstRows.AllowDrop = True
        Catch ex As Exception
        End Try
    End Sub

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents pnlNavigation As GaltaRio.UC.DI_UCRTLControl.RTLPanel
    Friend WithEvents NvBar As GaltaRio.UC.DI_UCNavigationBarControl.DI5_NavigationBar
    Friend WithEvents pnlStep1 As GaltaRio.UC.DI_UCRTLControl.RTLPanel
    Friend WithEvents pnlCol As GaltaRio.UC.DI_UCRTLControl.RTLPanel
    Friend WithEvents pnlAvl As GaltaRio.UC.DI_UCRTLControl.RTLPanel
    Friend WithEvents pnlStep2 As GaltaRio.UC.DI_UCRTLControl.RTLPanel
    Friend WithEvents pnlS1AvlTop As GaltaRio.UC.DI_UCRTLControl.RTLPanel
    Friend WithEvents pnlS1ColsTop As GaltaRio.UC.DI_UCRTLControl.RTLPanel
    Friend WithEvents lblSortSep As System.Windows.Forms.Label
    Friend WithEvents spltAvlCol As GaltaRio.UC.DI_UCRTLControl.RTLSplitter
    Friend WithEvents spltTopBottom As GaltaRio.UC.DI_UCRTLControl.RTLSplitter
    Friend WithEvents spltRowPreview As GaltaRio.UC.DI_UCRTLControl.RTLSplitter
    Friend WithEvents pnlPreview As GaltaRio.UC.DI_UCRTLControl.RTLPanel
    Friend WithEvents pnlS1PreviewTop As GaltaRio.UC.DI_UCRTLControl.RTLPanel
    Friend WithEvents pnlRows As GaltaRio.UC.DI_UCRTLControl.RTLPanel
    Friend WithEvents pnlS1RowsTop As GaltaRio.UC.DI_UCRTLControl.RTLPanel
    Friend WithEvents pnlS1RowPrvw As GaltaRio.UC.DI_UCRTLControl.RTLPanel
    Friend WithEvents pnlS1AvlCol As GaltaRio.UC.DI_UCRTLControl.RTLPanel
    Friend WithEvents PictureBox3 As GaltaRio.UC.DI_UCXPControl.DI5_HoverGradientButton
    Friend WithEvents PictureBox4 As GaltaRio.UC.DI_UCXPControl.DI5_HoverGradientButton
    Friend WithEvents ListView5 As GaltaRio.UC.DI_UCRTLControl.RTLListView
    Friend WithEvents ListView3 As GaltaRio.UC.DI_UCRTLControl.RTLListView
    Friend WithEvents chkh As System.Windows.Forms.CheckBox
    Friend WithEvents lblGalleryLocation As System.Windows.Forms.Label
    Friend WithEvents lblPresentationName As System.Windows.Forms.Label
    Friend WithEvents lstFiles As System.Windows.Forms.ListBox
    Friend WithEvents txtFileName As System.Windows.Forms.TextBox
    Friend WithEvents btnBrowse As System.Windows.Forms.Button
    Friend WithEvents txtGalleryLocation As System.Windows.Forms.TextBox
    Friend WithEvents chkAggrFunc As System.Windows.Forms.CheckBox
    Friend WithEvents lblRows As System.Windows.Forms.Label
    Friend WithEvents cmbRowsList As System.Windows.Forms.ComboBox
    Friend WithEvents pnlApplyColor As GaltaRio.UC.DI_UCRTLControl.RTLPanel
    Friend WithEvents pnlRange As GaltaRio.UC.DI_UCRTLControl.RTLPanel
    Friend WithEvents lblNumBreaks As System.Windows.Forms.Label
    Friend WithEvents txtMaximum As System.Windows.Forms.TextBox
    Friend WithEvents lblMaximum As System.Windows.Forms.Label
    Friend WithEvents txtMinimum As System.Windows.Forms.TextBox
    Friend WithEvents lblMinimum As System.Windows.Forms.Label
    Friend WithEvents btnApplyRangeSettings As System.Windows.Forms.Button
    Friend WithEvents lblDecimal As System.Windows.Forms.Label
    Friend WithEvents lblHighGood As System.Windows.Forms.Label
    Friend WithEvents cmbHighGood As System.Windows.Forms.ComboBox
    Friend WithEvents cmbBreaks As System.Windows.Forms.ComboBox
    Friend WithEvents cmbIndicator As System.Windows.Forms.ComboBox
    Friend WithEvents lblIndicator As System.Windows.Forms.Label
#End Region

    'Class Variables

#Region "Declare Variables for AreaLevel, Display Indicator, Footnote, Units, Show data for option"

    Private _ReportName As String = String.Empty
    Private _ArealLevel As Integer = 0
    Private _ShowDenominator As Boolean = False   'By default no permission to show denominator.
    Private _PresentationMode As TablePresentationMode = TablePresentationMode.SingleStepMode
    Private _ApplyCustomSize As Boolean = False
    Private _PresentationPath As String = String.Empty

    'Added Following variables as a part of Property to pass information between  Designer and Engine
    Private _DbConnection As GaltaRio.Lib.DI_LibDAL.Connection.DIConnection = goDIConnection
    Private _DbQuery As GaltaRio.Lib.DI_LibDAL.Queries.DIQueries = goDIQueries
    Private _DbUserPreference As GaltaRio.Lib.DI_LibBAL.UI.UserPreference.UserPreference = goUserPreference
    Private _DbDataview As GaltaRio.Lib.DI_LibBAL.UI.DataViewPage.DIDataView = goDIDataView
    Private _LaunchReportLayout As Boolean = False


#End Region


#Region " Declare Various Form Variables "


    Public IsGenerateNewPresentation As Boolean = True
    Public IsFileSaved As Boolean = False
    Public IsFileSavedInEditMode As Boolean = False

    Public ApplySavedPrintSettings As Boolean = False
    Public LoadExcelAtfirstTimeOnly As Boolean = False
    Public ApplyLanguageSettingStep5 As Boolean = False

    'this two variable use is to set the session if click on any one of sort to set, avilable.
    Public SortItemCheckedValue As Boolean = False
    Public SortItemCheckedIndex As Integer = -1
#End Region


#Region "Table - Area Category Report Specific Properties"
    'New properties added for Area Category Variables

    Private _WizardMode As Presentation.WizardMode = Presentation.WizardMode.CreateNew
    Private _ExcelFileName As String = String.Empty
    Private _ShowAreaLevelFormat As Boolean = False

    'Selected Values for areaLevels, Display Indicator, Footnote, Show data for, units
    Private _ReportInfo As TableReportInfo = New TableReportInfo()
#End Region

#Region "Private variables of Properties"
    Private SuppressCheckedEvents As Boolean = False
    Private IsSorting As Boolean
#End Region

#Region "Flag to stop the event to occur when selection of any top control "

    Private _StopTopControlEvent As Boolean
#End Region
End Class
