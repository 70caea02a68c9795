' Holds the settings a caller hands to the graph wizard form before it is shown, covering how the
' wizard and presentation behave, where output goes and which database objects and view it works
' against. Nearly every property simply stores its value in a private field with no checks, so
' callers must set them in whatever order and combination the rest of the form expects. Several
' are write-only, so the caller can supply them but never read them back through this class. The
' class also publishes a refresh event, frees its designer container on disposal and declares the
' controls of the formatting, printing and layout panels.
Option Explicit On 

#Region " Import "

Imports System.Drawing
Imports System
Imports System.ComponentModel
Imports SpreadsheetGear.Windows.Forms
Imports SpreadsheetGear
Imports GaltaRio.UC.DI_UCXPControl
Imports System.Windows.Forms
Imports GaltaRio.Lib.DI_LibBAL.UI
Imports GaltaRio.Lib.DI_LibBAL.UI.Presentations

#End Region

Partial Public Class frmGraphWizard
    Inherits GaltaRio.UC.DI_UCRTLControl.RTLForm

#Region "Events"

    ''' <summary>
    ''' Any handler attached here must match the RefreshEditedPresentationDelegate signature, and
    ''' nothing in this file raises the event.
    ''' </summary>
    Public Event RefreshEditedPresentation As RefreshEditedPresentationDelegate

#End Region

#Region " Declare Variables "

#End Region

#Region " Custom Property "
    ''' <summary>
    ''' Stored exactly as given, with no validation against the current state of the form.
    ''' </summary>
    Public Property WizardMode() As Presentations.Presentation.WizardMode
        Get
            Return _WizardMode
        End Get
        Set(ByVal Value As Presentations.Presentation.WizardMode)
            _WizardMode = Value
        End Set
    End Property

    ''' <summary>
    ''' Write-only, so the name can be supplied but not read back through this property.
    ''' </summary>
    Public WriteOnly Property ReportName() As String
        Set(ByVal Value As String)
            _ReportName = Value
        End Set
    End Property

    ''' <summary>
    ''' The flag is passed as text and turned into a Boolean by CBool. For example, "True" gives
    ''' True, "0" gives False and any other number gives True. Text that is neither Boolean nor
    ''' numeric raises InvalidCastException in the setter, so callers must pass convertible text.
    ''' </summary>
    Public WriteOnly Property IncludeDenominator() As String
        Set(ByVal Value As String)
            mbIncludeDenominator = CBool(Value)
        End Set
    End Property

    'Active Presentation Mode
    Public Property PresentationMode() As GraphPresentationMode
        Get
            Return _PresentationMode
        End Get
        Set(ByVal Value As GraphPresentationMode)
            _PresentationMode = Value
        End Set
    End Property

    'Active DataView
    Public WriteOnly Property DbDataview() As DataViewPage.DIDataView
        Set(ByVal Value As DataViewPage.DIDataView)
            ' Keeps the reference it is given, so later changes to that data view object are seen
            ' through this field.
            _DbDataview = Value
        End Set
    End Property

    'To Whether Apply Custom Page Size Or Not
    Public Property ApplyCustomSize() As Boolean
        Get
            Return _ApplyCustomSize
        End Get
        Set(ByVal Value As Boolean)
            _ApplyCustomSize = Value
        End Set
    End Property

    'PresentationPath
    Public Property PresentationPath() As String
        Get
            Return _PresentationPath
        End Get
        Set(ByVal Value As String)
            _PresentationPath = Value
        End Set
    End Property

    'Active DB Connection Mode
    Public WriteOnly Property DbConnection() As GaltaRio.[Lib].DI_LibDAL.Connection.DIConnection
        Set(ByVal Value As GaltaRio.[Lib].DI_LibDAL.Connection.DIConnection)
            ' Write-only; the connection reference is kept as is, and nothing here opens, closes
            ' or disposes it.
            _DbConnection = Value
        End Set
    End Property

    'Active Query Object
    Public WriteOnly Property DbQuery() As GaltaRio.[Lib].DI_LibDAL.Queries.DIQueries
        Set(ByVal Value As GaltaRio.[Lib].DI_LibDAL.Queries.DIQueries)
            ' Write-only reference to the query object that goes with the connection above.
            _DbQuery = Value
        End Set
    End Property

    'Active User Preferences Object
    Public WriteOnly Property DbUserPreference() As UserPreference.UserPreference
        Set(ByVal Value As UserPreference.UserPreference)
            ' Write-only reference to the user preferences object, stored without copying.
            _DbUserPreference = Value
        End Set
    End Property

    ''' <summary>
    ''' Read-write, so a caller can set a file name and read it back later.
    ''' </summary>
    Public Property ExcelFileName() As String
        Get
            Return _ExcelFileName
        End Get
        Set(ByVal Value As String)
            _ExcelFileName = Value
        End Set
    End Property

#End Region

#Region " Windows Form Designer generated methods "

    ''' <summary>
    ''' When disposing is True the call is an explicit Dispose, so managed components may be
    ''' released; during finalization only the base cleanup runs.
    ''' </summary>
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            ' The container stays Nothing when the designer created no components, so the check
            ' prevents a NullReferenceException.
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        ' Runs on both paths so the base form always releases its own resources.
        MyBase.Dispose(disposing)
    End Sub

#End Region

#Region " Windows Form Designer Declarations "

    Friend WithEvents pnlLeftFormat As GaltaRio.UC.DI_UCRTLControl.RTLPanel
    Friend WithEvents pnlLeftSort As GaltaRio.UC.DI_UCRTLControl.RTLPanel
    Friend WithEvents lnlCopyToClipBoard As System.Windows.Forms.LinkLabel

    ''' <summary>
    ''' The checkbox fields below each sit next to a label and a colour panel of the same area, such
    ''' as title, legend, plot or chart.
    ''' </summary>
    Friend WithEvents chkShowBgColor As System.Windows.Forms.CheckBox
    Friend WithEvents chkShowLegendBorderColor As System.Windows.Forms.CheckBox

    Friend WithEvents lblShowLegendBorderColor As System.Windows.Forms.Label
    Friend WithEvents lblPlotArea As System.Windows.Forms.Label
    Friend WithEvents lblChartArea As System.Windows.Forms.Label
    Friend WithEvents tbcFormat As GaltaRio.UC.DI_UCRTLControl.RTLTabControl
    Friend WithEvents tbpFormat As GaltaRio.UC.DI_UCRTLControl.RTLTabPage
    Friend WithEvents pnlFormatMenu As GaltaRio.UC.DI_UCRTLControl.RTLPanel
    Friend WithEvents pnlPrint As GaltaRio.UC.DI_UCRTLControl.RTLPanel
    ''' <summary>
    ''' Four toolbar format controls are declared, for the X axis, the title, the Y axis and the
    ''' legend.
    ''' </summary>
    Friend WithEvents ucTbFormatXAxis As GaltaRio.UC.DI_UCToolbarFormatControl.ToolBarFormatControl
    Friend WithEvents ucTbFormatTitle As GaltaRio.UC.DI_UCToolbarFormatControl.ToolBarFormatControl
    Friend WithEvents txtTitleSubTitle As System.Windows.Forms.TextBox
    Friend WithEvents lblTitleSubtitle As System.Windows.Forms.Label
    Friend WithEvents txtTitleCaption As System.Windows.Forms.TextBox
    Friend WithEvents lblTitleCaption As System.Windows.Forms.Label
    Friend WithEvents ucTbFormatYAxis As GaltaRio.UC.DI_UCToolbarFormatControl.ToolBarFormatControl
    Friend WithEvents ucTbFormatLegend As GaltaRio.UC.DI_UCToolbarFormatControl.ToolBarFormatControl
    Friend WithEvents lblPlotBgColor As System.Windows.Forms.Label
    Friend WithEvents pnlPloBgColor As GaltaRio.UC.DI_UCRTLControl.RTLPanel
    Friend WithEvents chkShowPlotBgColor As System.Windows.Forms.CheckBox
    Friend WithEvents lblPlotBorderColor As System.Windows.Forms.Label
    Friend WithEvents pnlPlotBorderColor As GaltaRio.UC.DI_UCRTLControl.RTLPanel
    Friend WithEvents chkPlotShowBorder As System.Windows.Forms.CheckBox
    Friend WithEvents pnlChart As GaltaRio.UC.DI_UCRTLControl.RTLPanel
    Friend WithEvents lblShowChartBorderColor As System.Windows.Forms.Label
    Friend WithEvents pnlChartBorderColor As GaltaRio.UC.DI_UCRTLControl.RTLPanel
    Friend WithEvents chkShowChartBorderColor As System.Windows.Forms.CheckBox
    Friend WithEvents lblShowChartBgColor As System.Windows.Forms.Label
    Friend WithEvents pnlChartBgColor As GaltaRio.UC.DI_UCRTLControl.RTLPanel
    Friend WithEvents chkShowChartBgColor As System.Windows.Forms.CheckBox
    Friend WithEvents lblTitleShowBorderColor As System.Windows.Forms.Label
    Friend WithEvents pnlTitleBorderColor As GaltaRio.UC.DI_UCRTLControl.RTLPanel
    Friend WithEvents chkTitleShowBorderColor As System.Windows.Forms.CheckBox
    Friend WithEvents pnlToolBarBottom As GaltaRio.UC.DI_UCRTLControl.RTLPanel
    Friend WithEvents pnlLeftSpace As GaltaRio.UC.DI_UCRTLControl.RTLPanel
    Friend WithEvents pnlBottom As GaltaRio.UC.DI_UCRTLControl.RTLPanel
    ''' <summary>
    ''' Step-one buttons, one for moving items to rows and one for moving them to columns.
    ''' </summary>
    Friend WithEvents btnStep1MoveToRows As GaltaRio.UC.DI_UCXPControl.DI5_HoverGradientButton
    Friend WithEvents btnStep1MoveToColumn As GaltaRio.UC.DI_UCXPControl.DI5_HoverGradientButton
    ''' <summary>
    ''' Page setup control used together with ApplyCustomSize.
    ''' </summary>
    Friend WithEvents DiPresentationPageSetupControl1 As GaltaRio.UC.DI_UCPresentationPageSetupControl.DIPresentationPageSetupControl
    Friend WithEvents lnlSaveAs As System.Windows.Forms.LinkLabel
    Friend WithEvents chkLegendShowBgColor As System.Windows.Forms.CheckBox
    Friend WithEvents lnlSlidebarSave As System.Windows.Forms.LinkLabel

    ''' <summary>
    ''' Border panels and the picture box come last in the declarations.
    ''' </summary>
    Friend WithEvents pnlRightBorder As GaltaRio.UC.DI_UCRTLControl.RTLPanel
    Friend WithEvents pnlTopBorder As GaltaRio.UC.DI_UCRTLControl.RTLPanel
    Friend WithEvents picShowLeftPanel As System.Windows.Forms.PictureBox
#End Region

End Class
