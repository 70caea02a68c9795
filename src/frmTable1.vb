' Declares the controls and private state of frmTable1, a Windows Forms form derived from RTLForm,
' with no methods of its own. The controls are list views, move and sort buttons, five aggregate
' check boxes, numeric settings and a row of format toolbars, mostly held as WithEvents fields so
' handler methods can bind to them with Handles clauses. Beside them sit Boolean flags for
' numbered processing steps, two late-bound Object references, string and integer constants, and
' cached TablePresentation and StyleTemplate objects. ParentRef lets one instance point to another
' of the same type.
#Region "Imports"
Imports GaltaRio.Lib.DI_LibBAL
Imports GaltaRio.Lib.DI_LibDAL
Imports GaltaRio.Lib.DI_LibDAL.Connection
Imports GaltaRio.Lib.DI_LibDAL.Queries
Imports GaltaRio.Lib.DI_LibBAL.UI
Imports GaltaRio.Lib.DI_LibBAL.UI.UserControls
Imports GaltaRio.Lib.DI_LibBAL.UI.DataViewPage
Imports GaltaRio.Lib.DI_LibBAL.Utility

Imports GaltaRio.Lib.DI_LibBAL.UI.Presentations.Table
Imports GaltaRio.Lib.DI_LibBAL.UI.Presentations.Presentation
Imports GaltaRio.Lib.DI_LibBAL.UI.Presentations.Common

Imports System.Xml.XPath
Imports System.Xml
Imports System.IO
Imports Microsoft.VisualBasic.ControlChars
Imports SpreadsheetGear
Imports GenScript = GaltaRio.Lib.DI_LibBAL.UI.Presentations.Table.GenerateScript
Imports System.Runtime.InteropServices

Imports GaltaRioConstants = GaltaRio.Lib.DI_LibBAL.Utility.GaltaRioConstants
Imports ComboItem = GaltaRio.UC.DI_UCDropDownCtrl.ComboItem
Imports DIInfragistics = GaltaRio.Lib.DI_LibBAL.Utility.GaltaRioInfragistics 'class which contains infragistics setting.
Imports DIQueryManager = GaltaRio.Lib.DI_LibBAL.Utility.DIQueryManager 'class for masking queries
Imports UtilityFunc = GaltaRio.Lib.DI_LibBAL.Utility.General 'Class for handling general utility functions
#End Region

Partial Public Class frmTable1

    Inherits UC.DI_UCRTLControl.RTLForm

    'Event for saving the table presentation

    Friend WithEvents pnlStep3 As UC.DI_UCRTLControl.RTLPanel
    ''' <summary>
    ''' These Friend WithEvents fields can be read and reassigned by any code in the same assembly.
    ''' Assigning a new control to a WithEvents field detaches Handles-bound handlers from the old
    ''' instance and attaches them to the new one.
    ''' </summary>
    Friend WithEvents pnlColumnArrange As UC.DI_UCRTLControl.RTLPanel
    Friend WithEvents btnColUp As UC.DI_UCXPControl.DI5_HoverGradientButton
    Friend WithEvents lstColVal As UC.DI_UCRTLControl.RTLListView
    Friend WithEvents chkColArrang As System.Windows.Forms.CheckBox
    Friend WithEvents chkICArrang As System.Windows.Forms.CheckBox
    Friend WithEvents pnlIndiClassi As UC.DI_UCRTLControl.RTLPanel
    Friend WithEvents lstClassi As UC.DI_UCRTLControl.RTLListView
    Friend WithEvents cmbTemplate As System.Windows.Forms.ComboBox
    Friend WithEvents btnTemplateNew As System.Windows.Forms.Button
    Friend WithEvents lstTemplate As UC.DI_UCRTLControl.RTLListView
    Friend WithEvents btnTemplateSave As System.Windows.Forms.Button
    Friend WithEvents sptTemplateLst As UC.DI_UCRTLControl.RTLSplitter
    Friend WithEvents pnlAvlGrad1 As UC.DI_UCRTLControl.RTLPanel
    Friend WithEvents pnlAvlGrad2 As UC.DI_UCRTLControl.RTLPanel
    Friend WithEvents lblAvlHeader As UC.DI_UCLabelPanelControl.DI5_LabelPanel
    Friend WithEvents lblColsHeader As UC.DI_UCLabelPanelControl.DI5_LabelPanel
    Friend WithEvents pnlS1ColsGrad1 As UC.DI_UCRTLControl.RTLPanel
    Friend WithEvents pnlS1ColsGrad2 As UC.DI_UCRTLControl.RTLPanel
    Friend WithEvents btnColRemove As UC.DI_UCXPControl.DI5_HoverGradientButton
    Friend WithEvents btnColRemoveAll As UC.DI_UCXPControl.DI5_HoverGradientButton
    Friend WithEvents btnColSortUp As UC.DI_UCXPControl.DI5_HoverGradientButton
    Friend WithEvents btnColSortDown As UC.DI_UCXPControl.DI5_HoverGradientButton
    Friend WithEvents lblRowsHeader As UC.DI_UCLabelPanelControl.DI5_LabelPanel
    Friend WithEvents pnlS1RowsGrad1 As UC.DI_UCRTLControl.RTLPanel
    Friend WithEvents pnlS1RowsGrad2 As UC.DI_UCRTLControl.RTLPanel
    Friend WithEvents pnlS1PrviewGrad1 As UC.DI_UCRTLControl.RTLPanel
    Friend WithEvents pnlS1PreviewGrad2 As UC.DI_UCRTLControl.RTLPanel
    Friend WithEvents btnRowRemove As UC.DI_UCXPControl.DI5_HoverGradientButton
    Friend WithEvents btnRowRemoveAll As UC.DI_UCXPControl.DI5_HoverGradientButton
    Friend WithEvents btnRowSortDown As UC.DI_UCXPControl.DI5_HoverGradientButton
    Friend WithEvents btnRowSortUp As UC.DI_UCXPControl.DI5_HoverGradientButton
    Friend WithEvents lblAggreHeader As UC.DI_UCLabelPanelControl.DI5_LabelPanel
    Friend WithEvents lstAvl As UC.DI_UCRTLControl.RTLListView
    Friend WithEvents lstRows As UC.DI_UCRTLControl.RTLListView
    Friend WithEvents lstColumns As UC.DI_UCRTLControl.RTLListView
    Friend WithEvents lblRowSeperator As System.Windows.Forms.Label
    Friend WithEvents lblColSeperator As System.Windows.Forms.Label
    Friend WithEvents PnlTemplate As UC.DI_UCRTLControl.RTLPanel
    Friend WithEvents pnlTemplateSettings As UC.DI_UCRTLControl.RTLPanel
    Friend WithEvents btncoldown As UC.DI_UCXPControl.DI5_HoverGradientButton
    Friend WithEvents spltClassi As UC.DI_UCRTLControl.RTLSplitter
    Friend WithEvents pnlClassiMove As UC.DI_UCRTLControl.RTLPanel
    Friend WithEvents pnlColMove As UC.DI_UCRTLControl.RTLPanel
    Friend WithEvents pnlICLists As UC.DI_UCRTLControl.RTLPanel
    Friend WithEvents btnTemplateDelete As System.Windows.Forms.Button
    ''' <summary>
    ''' From here on the control fields are Private, so only this class can reach them, unlike the
    ''' Friend group above.
    ''' </summary>
    Private WithEvents xptbsPrint As SteepValley.Windows.Forms.ThemedControls.XPTaskBoxSpecial
    Private WithEvents btnOk As System.Windows.Forms.Button
    Private WithEvents pnlExcel As UC.DI_UCRTLControl.RTLPanel
    Private WithEvents btnClose As System.Windows.Forms.Button
    Private WithEvents pnlSmooth As UC.DI_UCRTLControl.RTLPanel
    Private WithEvents DI5_ToolBar1 As UC.DI_UCToolbarControl.ToolBarControl
    ''' <summary>
    ''' Min, Average, Count, Sum and Max are separate CheckBoxes rather than radio buttons, so any
    ''' mix of them, including none or all five, can be checked at once.
    ''' </summary>
    Private WithEvents chkMin As System.Windows.Forms.CheckBox
    Private WithEvents chkAverage As System.Windows.Forms.CheckBox
    Private WithEvents chkCount As System.Windows.Forms.CheckBox
    Private WithEvents chkSum As System.Windows.Forms.CheckBox
    Private WithEvents chkMax As System.Windows.Forms.CheckBox
    Private WithEvents btnCancel As System.Windows.Forms.Button
    Private WithEvents picFormatNew As System.Windows.Forms.PictureBox
    Private WithEvents picFormatEdit As System.Windows.Forms.PictureBox
    Private WithEvents picFormatSaveAs As System.Windows.Forms.PictureBox
    Private WithEvents picFormatImport As System.Windows.Forms.PictureBox
    Private WithEvents lblBorderLine As System.Windows.Forms.Label
    Private WithEvents picShowLeftPanel As System.Windows.Forms.PictureBox
    Private WithEvents pnlRightBorder As UC.DI_UCRTLControl.RTLPanel
    Private WithEvents pnlTopBorder As UC.DI_UCRTLControl.RTLPanel
    Private WithEvents pnlLeftSpace As UC.DI_UCRTLControl.RTLPanel
    Private WithEvents pnlLegendMain As UC.DI_UCRTLControl.RTLPanel
    Private WithEvents pnlLegendBottom As UC.DI_UCRTLControl.RTLPanel
    Private WithEvents pnlLegendTop As UC.DI_UCRTLControl.RTLPanel
    Private WithEvents trvIC As UC.DI_UCTreeControl.TreeControl
    Private WithEvents pnlBottom As UC.DI_UCRTLControl.RTLPanel
    Private WithEvents lnlSaveToSidebar As System.Windows.Forms.LinkLabel
    Private WithEvents btnStep1MoveToRows As UC.DI_UCXPControl.DI5_HoverGradientButton
    Private WithEvents btnStep1MoveToColumn As UC.DI_UCXPControl.DI5_HoverGradientButton
    Private WithEvents DiPresentationPageSetupControl1 As UC.DI_UCPresentationPageSetupControl.DIPresentationPageSetupControl
    Private WithEvents picThemeEdit As UC.DI_UCXPControl.DI5_HoverGradientButton
    Private WithEvents lnlSaveAs As System.Windows.Forms.LinkLabel
    Private WithEvents btnRowAlternateColor2 As UC.DI_UCRTLControl.RTLPanel
    Private WithEvents btnRowAlternateColor1 As UC.DI_UCRTLControl.RTLPanel
    Private WithEvents chkAlternateColor As System.Windows.Forms.CheckBox
    Private WithEvents chkFormatDataValue As System.Windows.Forms.CheckBox
    ''' <summary>
    ''' NumericUpDown.Value is a Decimal, so code needs a conversion to get an Integer width. VB's
    ''' CInt rounds halves to even, so 2.5 becomes 2 and 3.5 becomes 4.
    ''' </summary>
    Private WithEvents nudColumnWidth As System.Windows.Forms.NumericUpDown
    Private WithEvents lblColumnWidth As System.Windows.Forms.Label
    Private WithEvents lnlSaveReportLayout As System.Windows.Forms.LinkLabel
    Private WithEvents tcFormats As UC.DI_UCRTLControl.RTLTabControl
    Private WithEvents tbformat As System.Windows.Forms.TabPage
    Private WithEvents pnlTemplateList As UC.DI_UCRTLControl.RTLPanel
    Private WithEvents ucTbFormatTitle As UC.DI_UCToolbarFormatControl.ToolBarFormatControl
    Private WithEvents ucTbFormatSubTitle As UC.DI_UCToolbarFormatControl.ToolBarFormatControl
    Private WithEvents ucTbFormatRowHdr As UC.DI_UCToolbarFormatControl.ToolBarFormatControl
    Private WithEvents ucTbFormatColHdr As UC.DI_UCToolbarFormatControl.ToolBarFormatControl
    Private WithEvents ucTbFormatDataValue As UC.DI_UCToolbarFormatControl.ToolBarFormatControl
    Private WithEvents pnlAggregate As UC.DI_UCRTLControl.RTLPanel
    Private WithEvents ucTbFormatAggregate As UC.DI_UCToolbarFormatControl.ToolBarFormatControl
    Private WithEvents ucTbFormatGAgg As UC.DI_UCToolbarFormatControl.ToolBarFormatControl
    Private WithEvents ucTbFormatGrpHdr As UC.DI_UCToolbarFormatControl.ToolBarFormatControl
    Private WithEvents ucTbFormatLegend As UC.DI_UCToolbarFormatControl.ToolBarFormatControl
    Private WithEvents ucTbFormatFootnote As UC.DI_UCToolbarFormatControl.ToolBarFormatControl
    Private WithEvents ucTbFormatNotes As UC.DI_UCToolbarFormatControl.ToolBarFormatControl
    Private WithEvents ucTbFormatDenominator As UC.DI_UCToolbarFormatControl.ToolBarFormatControl
    Private WithEvents chkRowBackColor As System.Windows.Forms.CheckBox
    Private WithEvents chkShowRowHeader As System.Windows.Forms.CheckBox
    Private WithEvents chkWordWrap As System.Windows.Forms.CheckBox
    Private WithEvents chkDataValueBackColor As System.Windows.Forms.CheckBox
    Private WithEvents pnlAreaLevel As GaltaRio.UC.DI_UCRTLControl.RTLPanel
    Private WithEvents ToolBarFormatControl1 As GaltaRio.UC.DI_UCToolbarFormatControl.ToolBarFormatControl
    Private WithEvents nudRowHeight As System.Windows.Forms.NumericUpDown
    Private WithEvents lblRowHeight As System.Windows.Forms.Label
    Private WithEvents lblDecimalPoints As System.Windows.Forms.Label
    Private WithEvents nudDecimalPoints As System.Windows.Forms.NumericUpDown
    Private WithEvents chkDecimalPoint As System.Windows.Forms.CheckBox
    Private WithEvents chkLegendRange As System.Windows.Forms.CheckBox
    Private WithEvents chkLegendLabel As System.Windows.Forms.CheckBox
    Private WithEvents pnlPrint As GaltaRio.UC.DI_UCRTLControl.RTLPanel
    Private WithEvents pnlFromat As GaltaRio.UC.DI_UCRTLControl.RTLPanel
    Private WithEvents cmbClassificationLevel As System.Windows.Forms.ComboBox
    ''' <summary>
    ''' A Windows.Forms.Timer raises Tick on the UI thread, so a Tick handler can touch the controls
    ''' above without Invoke. A long-running handler blocks the form until it returns.
    ''' </summary>
    Private WithEvents Timer1 As System.Windows.Forms.Timer
    Private WithEvents pnlFormatMain As GaltaRio.UC.DI_UCRTLControl.RTLPanel

    ''' <summary>
    ''' Each step flag starts as False, so every step reads as not yet processed until code sets it.
    ''' mbProcessedRange is a separate flag outside the numbered sequence.
    ''' </summary>
    Private mbProcessedStep1 As Boolean
    Private mbProcessedStep2 As Boolean
    Private mbProcessedRange As Boolean
    Private mbProcessedStep3 As Boolean
    Private mbProcessedStep4 As Boolean
    Private mbProcessedStep5 As Boolean
    Private mbProcessedStep6 As Boolean
    Private mbProcessedStep7 As Boolean
    ''' <summary>
    ''' Defaults to False. It is a plain field, so it is not guarded against concurrent access.
    ''' </summary>
    Private mbProcessing As Boolean
    ''' <summary>
    ''' Declared As Object, so member calls on these two references are resolved by late binding at
    ''' run time, which needs Option Strict Off. A misspelled member or a wrong argument fails only
    ''' when the call runs, not at compile time.
    ''' </summary>
    Private mxlBook As Object
    Private mxlSheet As Object
    Private TempTablePresentation As TablePresentation 'Variable stores the table presentation object when the app is idle

#Region "Constants"

    'Meta data constants.
    Private Const METADATA_INDICATOR As String = "MD_IND_"
    ''' <summary>
    ''' Each of these three prefixes is METADATA ("MD") followed by an underscore tag, so a test for
    ''' a leading "MD" matches all three.
    ''' </summary>
    Private Const METADATA_AREA As String = "MD_AREA_"
    Private Const METADATA_SOURCE As String = "MD_SRC_"
    Private Const METADATA As String = "MD"
    Private Const ICs As String = "CLS"
    ''' <summary>
    ''' TableSuffix starts with " - ", so appending it to a name gives, for example, "Sales" &amp;
    ''' TableSuffix = "Sales - Table.xls". TableCache is the bare "Table.xls" with no separator.
    ''' </summary>
    Private Const TableSuffix As String = " - Table.xls"
    Private Const TableCache As String = "Table.xls"
    ''' <summary>
    ''' Shares the "Table" stem with TableCache but ends in .xml rather than .xls, so the two names
    ''' never collide in the same folder.
    ''' </summary>
    Private Const SERIALIZE_TABLE_CACHE As String = "Table.xml"
    Private Const ADD_COLOR_COLUMN As Integer = 6
    Private Const LEVEL As String = "Level"
    ''' <summary>
    ''' Each of the three NumericUpDown fields (nudColumnWidth, nudRowHeight and nudDecimalPoints)
    ''' has a name starting with this "nud" prefix.
    ''' </summary>
    Private Const NUMERICUPDOWN As String = "nud"
    ''' <summary>
    ''' Lower-case "format" appears in tbformat, while the ucTbFormat fields spell it "Format". An
    ''' ordinal, case-sensitive comparison therefore matches only the former.
    ''' </summary>
    Private Const FORMAT As String = "format"

#End Region

    ''' <summary>
    ''' Unlike the control fields above, lstSource is not WithEvents, so no Handles clause can bind
    ''' to it. Any event wiring would need AddHandler, and the field stays Nothing until assigned.
    ''' </summary>
    Private lstSource As UC.DI_UCRTLControl.RTLListView
    ''' <summary>
    ''' ThumbnailImage, PicThemeColor and lblThemeCaption are plain fields that start as Nothing.
    ''' Code must assign them before it dereferences them.
    ''' </summary>
    Private ThumbnailImage As Image
    Private PicThemeColor As PictureBox
    Private lblThemeCaption As Label
    Private TempStyleTemplate As StyleTemplate 'Variable stores temporary style template information before saving or applying it
    Private TempPopupTablePresentation As TablePresentation 'Temporary table presentation object used for style box window
    'to decide whether to again open the style box or not.
    ' Variable to store the Current Wizard Mode: Create/Edit Presentation

    ' Variable to store the title of the Report to be passed from DataView to DiPresentation Class

    ' Variable to hold the type of Report sub-set of All Areas OR Areas for IC OR Recent Area OR Text Search etc...
    Private _ReportSelectionType As SelectionReportType

    ' Variable to hold the arealevel that nee to be plotted on table/chart 

    ' Variable to hold the current Presentation Mode

    ' Variable to hold path to save presentation

    Public ParentRef As frmTable1

End Class
