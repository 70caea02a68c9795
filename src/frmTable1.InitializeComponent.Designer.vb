#Region " Includes "
Imports GaltaRio.UC.DI_UCXPControl
Imports GaltaRio.UC.DI_UCToolbarControl
Imports GaltaRio.UC.DI_UCTreeControl
Imports GaltaRio.UC.DI_UCLabelPanelControl
Imports GaltaRio.UC.DI_UCToolbarFormatControl
Imports SteepValley.Windows.Forms 'Reference - required for using XP Task Panel Control.

#End Region

#Region " frmTable1 Class "
Partial Public Class frmTable1
    Inherits UC.DI_UCRTLControl.RTLForm

#Region " Windows Form Designer generated code "
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.pnlNavigation = New UC.DI_UCRTLControl.RTLPanel()
        Me.NvBar = New UC.DI_UCNavigationBarControl.DI5_NavigationBar()
        Me.btnSmooth = New System.Windows.Forms.Button()
        Me.pnlStep1 = New UC.DI_UCRTLControl.RTLPanel()
        Me.pnlS1RowPrvw = New UC.DI_UCRTLControl.RTLPanel()
        Me.spltRowPreview = New UC.DI_UCRTLControl.RTLSplitter()
        Me.pnlPreview = New UC.DI_UCRTLControl.RTLPanel()
        Me.chkMax = New System.Windows.Forms.CheckBox()
        Me.chkMin = New System.Windows.Forms.CheckBox()
        Me.chkAverage = New System.Windows.Forms.CheckBox()
        Me.chkCount = New System.Windows.Forms.CheckBox()
        Me.chkSum = New System.Windows.Forms.CheckBox()
        Me.pnlS1PreviewGrad2 = New UC.DI_UCRTLControl.RTLPanel()
        Me.pnlS1PrviewGrad1 = New UC.DI_UCRTLControl.RTLPanel()
        Me.cmbRowsList = New System.Windows.Forms.ComboBox()
        Me.chkAggrFunc = New System.Windows.Forms.CheckBox()
        Me.pnlS1PreviewTop = New UC.DI_UCRTLControl.RTLPanel()
        Me.lblAggreHeader = New UC.DI_UCLabelPanelControl.DI5_LabelPanel()
        Me.lblRows = New System.Windows.Forms.Label()
        Me.pnlRows = New UC.DI_UCRTLControl.RTLPanel()
        Me.lstRows = New UC.DI_UCRTLControl.RTLListView()
        Me.pnlS1RowsGrad2 = New UC.DI_UCRTLControl.RTLPanel()
        Me.pnlS1RowsGrad1 = New UC.DI_UCRTLControl.RTLPanel()
        Me.pnlS1RowsTop = New UC.DI_UCRTLControl.RTLPanel()
        Me.btnRowSortDown = New UC.DI_UCXPControl.DI5_HoverGradientButton()
        Me.btnRowSortUp = New UC.DI_UCXPControl.DI5_HoverGradientButton()
        Me.btnRowRemoveAll = New UC.DI_UCXPControl.DI5_HoverGradientButton()
        Me.btnRowRemove = New UC.DI_UCXPControl.DI5_HoverGradientButton()
        Me.lblRowsHeader = New UC.DI_UCLabelPanelControl.DI5_LabelPanel()
        Me.lblRowSeperator = New System.Windows.Forms.Label()
        Me.spltTopBottom = New UC.DI_UCRTLControl.RTLSplitter()
        Me.pnlS1AvlCol = New UC.DI_UCRTLControl.RTLPanel()
        Me.pnlCol = New UC.DI_UCRTLControl.RTLPanel()
        Me.lstColumns = New UC.DI_UCRTLControl.RTLListView()
        Me.pnlS1ColsTop = New UC.DI_UCRTLControl.RTLPanel()
        Me.lblColSeperator = New System.Windows.Forms.Label()
        Me.btnColSortDown = New UC.DI_UCXPControl.DI5_HoverGradientButton()
        Me.btnColSortUp = New UC.DI_UCXPControl.DI5_HoverGradientButton()
        Me.btnColRemoveAll = New UC.DI_UCXPControl.DI5_HoverGradientButton()
        Me.btnColRemove = New UC.DI_UCXPControl.DI5_HoverGradientButton()
        Me.lblColsHeader = New UC.DI_UCLabelPanelControl.DI5_LabelPanel()
        Me.pnlS1ColsGrad2 = New UC.DI_UCRTLControl.RTLPanel()
        Me.pnlS1ColsGrad1 = New UC.DI_UCRTLControl.RTLPanel()
        Me.spltAvlCol = New UC.DI_UCRTLControl.RTLSplitter()
        Me.pnlAvl = New UC.DI_UCRTLControl.RTLPanel()
        Me.lstAvl = New UC.DI_UCRTLControl.RTLListView()
        Me.pnlAvlGrad2 = New UC.DI_UCRTLControl.RTLPanel()
        Me.pnlAvlGrad1 = New UC.DI_UCRTLControl.RTLPanel()
        Me.pnlS1AvlTop = New UC.DI_UCRTLControl.RTLPanel()
        Me.btnStep1MoveToRows = New UC.DI_UCXPControl.DI5_HoverGradientButton()
        Me.btnStep1MoveToColumn = New UC.DI_UCXPControl.DI5_HoverGradientButton()
        Me.lblAvlHeader = New UC.DI_UCLabelPanelControl.DI5_LabelPanel()
        Me.lblSortSep = New System.Windows.Forms.Label()
        Me.pnlStep2 = New UC.DI_UCRTLControl.RTLPanel()
        Me.pnlApplyColor = New UC.DI_UCRTLControl.RTLPanel()
        Me.dgrange = New Infragistics.Win.UltraWinGrid.UltraGrid()
        Me.pnlSmooth = New UC.DI_UCRTLControl.RTLPanel()
        Me.pnlRange = New UC.DI_UCRTLControl.RTLPanel()
        Me.nudDecimal = New System.Windows.Forms.NumericUpDown()
        Me.nudBreaks = New System.Windows.Forms.NumericUpDown()
        Me.txtMaximum = New System.Windows.Forms.TextBox()
        Me.txtMinimum = New System.Windows.Forms.TextBox()
        Me.btnApplyRangeSettings = New System.Windows.Forms.Button()
        Me.cmbHighGood = New System.Windows.Forms.ComboBox()
        Me.cmbBreaks = New System.Windows.Forms.ComboBox()
        Me.lblNumBreaks = New System.Windows.Forms.Label()
        Me.lblMinimum = New System.Windows.Forms.Label()
        Me.lblMaximum = New System.Windows.Forms.Label()
        Me.lblDecimal = New System.Windows.Forms.Label()
        Me.lblHighGood = New System.Windows.Forms.Label()
        Me.cmbIndicator = New System.Windows.Forms.ComboBox()
        Me.lblIndicator = New System.Windows.Forms.Label()
        Me.pnlTitleSubtitle = New UC.DI_UCRTLControl.RTLPanel()
        Me.chkApplyColor = New System.Windows.Forms.CheckBox()
        Me.btnsort = New UC.DI_UCXPControl.DI5_HoverGradientButton()
        Me.pnlStep6 = New UC.DI_UCRTLControl.RTLPanel()
        Me.pnlExcel = New UC.DI_UCRTLControl.RTLPanel()
        Me.moSpreadsheet = New SpreadsheetGear.Windows.Forms.WorkbookView()
        Me.pnlTop = New UC.DI_UCRTLControl.RTLPanel()
        Me.DI5_ToolBar1 = New UC.DI_UCToolbarControl.ToolBarControl()
        Me.RtlSplitter1 = New UC.DI_UCRTLControl.RTLSplitter()
        Me.picShowLeftPanel = New System.Windows.Forms.PictureBox()
        Me.pnlLeft = New UC.DI_UCRTLControl.RTLPanel()
        Me.xptbsPrint = New SteepValley.Windows.Forms.ThemedControls.XPTaskBoxSpecial()
        Me.pnlPrint = New UC.DI_UCRTLControl.RTLPanel()
        Me.lnlCopyToClipBoard = New System.Windows.Forms.LinkLabel()
        Me.lnlSaveReportLayout = New System.Windows.Forms.LinkLabel()
        Me.lnlSaveAs = New System.Windows.Forms.LinkLabel()
        Me.lnlSaveToSidebar = New System.Windows.Forms.LinkLabel()
        Me.lnlPrint = New System.Windows.Forms.LinkLabel()
        Me.lnlSave = New System.Windows.Forms.LinkLabel()
        Me.DiPresentationPageSetupControl1 = New GaltaRio.UC.DI_UCPresentationPageSetupControl.DIPresentationPageSetupControl()
        Me.xptbsFormat = New SteepValley.Windows.Forms.ThemedControls.XPTaskBoxSpecial()
        Me.pnlFromat = New UC.DI_UCRTLControl.RTLPanel()
        Me.picFormatImport = New System.Windows.Forms.PictureBox()
        Me.picFormatSaveAs = New System.Windows.Forms.PictureBox()
        Me.picFormatEdit = New System.Windows.Forms.PictureBox()
        Me.picFormatNew = New System.Windows.Forms.PictureBox()
        Me.xptbsSort = New SteepValley.Windows.Forms.ThemedControls.XPTaskBoxSpecial()
        Me.lvwSort = New UC.DI_UCRTLControl.RTLListView()
        Me.pnlSortOrder = New UC.DI_UCRTLControl.RTLPanel()
        Me.btnSortUp = New UC.DI_UCXPControl.DI5_HoverGradientButton()
        Me.btnSortDown = New UC.DI_UCXPControl.DI5_HoverGradientButton()
        Me.xptbsRowsColumns = New SteepValley.Windows.Forms.ThemedControls.XPTaskBoxSpecial()
        Me.xptbsThemeLegend = New SteepValley.Windows.Forms.ThemedControls.XPTaskBoxSpecial()
        Me.pnlLegendMain = New UC.DI_UCRTLControl.RTLPanel()
        Me.pnlThemeLegends = New UC.DI_UCRTLControl.RTLPanel()
        Me.pnlLegendBottom = New UC.DI_UCRTLControl.RTLPanel()
        Me.picThemeEdit = New UC.DI_UCXPControl.DI5_HoverGradientButton()
        Me.pnlLegendTop = New UC.DI_UCRTLControl.RTLPanel()
        Me.chkThemeApplyColor = New System.Windows.Forms.CheckBox()
        Me.xptbsWizard = New SteepValley.Windows.Forms.ThemedControls.XPTaskBoxSpecial()
        Me.pnlTopBorder = New UC.DI_UCRTLControl.RTLPanel()
        Me.pnlLeftSpace = New UC.DI_UCRTLControl.RTLPanel()
        Me.pnlRightBorder = New UC.DI_UCRTLControl.RTLPanel()
        Me.pnlStep7 = New UC.DI_UCRTLControl.RTLPanel()
        Me.lstFiles = New System.Windows.Forms.ListBox()
        Me.txtFileName = New System.Windows.Forms.TextBox()
        Me.btnBrowse = New System.Windows.Forms.Button()
        Me.txtGalleryLocation = New System.Windows.Forms.TextBox()
        Me.lblGalleryLocation = New System.Windows.Forms.Label()
        Me.lblPresentationName = New System.Windows.Forms.Label()
        Me.chkh = New System.Windows.Forms.CheckBox()
        Me.PictureBox3 = New UC.DI_UCXPControl.DI5_HoverGradientButton()
        Me.PictureBox4 = New UC.DI_UCXPControl.DI5_HoverGradientButton()
        Me.ListView5 = New UC.DI_UCRTLControl.RTLListView()
        Me.ListView3 = New UC.DI_UCRTLControl.RTLListView()
        Me.pnlStep3 = New UC.DI_UCRTLControl.RTLPanel()
        Me.pnlColumnArrange = New UC.DI_UCRTLControl.RTLPanel()
        Me.chkColArrang = New System.Windows.Forms.CheckBox()
        Me.lstColVal = New UC.DI_UCRTLControl.RTLListView()
        Me.pnlColMove = New UC.DI_UCRTLControl.RTLPanel()
        Me.btnColUp = New UC.DI_UCXPControl.DI5_HoverGradientButton()
        Me.btncoldown = New UC.DI_UCXPControl.DI5_HoverGradientButton()
        Me.pnlIndiClassi = New UC.DI_UCRTLControl.RTLPanel()
        Me.pnlICLists = New UC.DI_UCRTLControl.RTLPanel()
        Me.trvIC = New UC.DI_UCTreeControl.TreeControl()
        Me.spltClassi = New UC.DI_UCRTLControl.RTLSplitter()
        Me.lstClassi = New UC.DI_UCRTLControl.RTLListView()
        Me.pnlClassiMove = New UC.DI_UCRTLControl.RTLPanel()
        Me.cmbClassificationLevel = New System.Windows.Forms.ComboBox()
        Me.chkICArrang = New System.Windows.Forms.CheckBox()
        Me.pnlStep4 = New UC.DI_UCRTLControl.RTLPanel()
        Me.pnlRowSortSel = New UC.DI_UCRTLControl.RTLPanel()
        Me.lstRowsSortSel = New UC.DI_UCRTLControl.RTLListView()
        Me.pnlRowSortSelGrad2 = New UC.DI_UCRTLControl.RTLPanel()
        Me.pnlRowSortSelGrad1 = New UC.DI_UCRTLControl.RTLPanel()
        Me.pnlRSSelTop = New UC.DI_UCRTLControl.RTLPanel()
        Me.btnRowsSortSelMoveDown = New UC.DI_UCXPControl.DI5_HoverGradientButton()
        Me.btnRowsSortSelMoveUp = New UC.DI_UCXPControl.DI5_HoverGradientButton()
        Me.btnRowSortRemove = New UC.DI_UCXPControl.DI5_HoverGradientButton()
        Me.btnRowSortRemoveAll = New UC.DI_UCXPControl.DI5_HoverGradientButton()
        Me.lblRowSortSelHeader = New UC.DI_UCLabelPanelControl.DI5_LabelPanel()
        Me.Splitter1 = New UC.DI_UCRTLControl.RTLSplitter()
        Me.pnlRowSortAvl = New UC.DI_UCRTLControl.RTLPanel()
        Me.lstRowsSortAvl = New UC.DI_UCRTLControl.RTLListView()
        Me.pnlRowSortAvlGrad2 = New UC.DI_UCRTLControl.RTLPanel()
        Me.pnlRowSortAvlGrad1 = New UC.DI_UCRTLControl.RTLPanel()
        Me.pnlRSAvlTop = New UC.DI_UCRTLControl.RTLPanel()
        Me.btnRowSortSel = New UC.DI_UCXPControl.DI5_HoverGradientButton()
        Me.btnRowSortSelAll = New UC.DI_UCXPControl.DI5_HoverGradientButton()
        Me.lblRowSortAvlHeader = New UC.DI_UCLabelPanelControl.DI5_LabelPanel()
        Me.pnlSortGrad2 = New UC.DI_UCRTLControl.RTLPanel()
        Me.pnlSortGrad1 = New UC.DI_UCRTLControl.RTLPanel()
        Me.pnlS4Top = New UC.DI_UCRTLControl.RTLPanel()
        Me.lblSortBy = New System.Windows.Forms.Label()
        Me.pnlStep5 = New UC.DI_UCRTLControl.RTLPanel()
        Me.tcFormats = New UC.DI_UCRTLControl.RTLTabControl()
        Me.tbformat = New System.Windows.Forms.TabPage()
        Me.pnlFormatMain = New UC.DI_UCRTLControl.RTLPanel()
        Me.lblBorderLine = New System.Windows.Forms.Label()
        Me.chkBorderLines = New System.Windows.Forms.CheckBox()
        Me.PnlTemplate = New UC.DI_UCRTLControl.RTLPanel()
        Me.pnlTemplateSettings = New UC.DI_UCRTLControl.RTLPanel()
        Me.pnlTitle = New UC.DI_UCRTLControl.RTLPanel()
        Me.txtTitle = New System.Windows.Forms.TextBox()
        Me.lblTitle = New System.Windows.Forms.Label()
        Me.ucTbFormatTitle = New UC.DI_UCToolbarFormatControl.ToolBarFormatControl()
        Me.pnlSubTitle = New UC.DI_UCRTLControl.RTLPanel()
        Me.txtSubtitle = New System.Windows.Forms.TextBox()
        Me.lblSubtitle = New System.Windows.Forms.Label()
        Me.ucTbFormatSubTitle = New UC.DI_UCToolbarFormatControl.ToolBarFormatControl()
        Me.pnlRowHdr = New UC.DI_UCRTLControl.RTLPanel()
        Me.chkWordWrap = New System.Windows.Forms.CheckBox()
        Me.chkRowBackColor = New System.Windows.Forms.CheckBox()
        Me.chkShowRowHeader = New System.Windows.Forms.CheckBox()
        Me.ucTbFormatRowHdr = New UC.DI_UCToolbarFormatControl.ToolBarFormatControl()
        Me.btnRowAlternateColor2 = New UC.DI_UCRTLControl.RTLPanel()
        Me.btnRowAlternateColor1 = New UC.DI_UCRTLControl.RTLPanel()
        Me.chkAlternateColor = New System.Windows.Forms.CheckBox()
        Me.pnlColHdr = New UC.DI_UCRTLControl.RTLPanel()
        Me.ucTbFormatColHdr = New UC.DI_UCToolbarFormatControl.ToolBarFormatControl()
        Me.nudColumnWidth = New System.Windows.Forms.NumericUpDown()
        Me.lblColumnWidth = New System.Windows.Forms.Label()
        Me.pnlContent = New UC.DI_UCRTLControl.RTLPanel()
        Me.lblDecimalPoints = New System.Windows.Forms.Label()
        Me.nudDecimalPoints = New System.Windows.Forms.NumericUpDown()
        Me.chkDecimalPoint = New System.Windows.Forms.CheckBox()
        Me.chkDataValueBackColor = New System.Windows.Forms.CheckBox()
        Me.ucTbFormatDataValue = New UC.DI_UCToolbarFormatControl.ToolBarFormatControl()
        Me.chkFormatDataValue = New System.Windows.Forms.CheckBox()
        Me.pnlLegend = New UC.DI_UCRTLControl.RTLPanel()
        Me.chkLegendRange = New System.Windows.Forms.CheckBox()
        Me.chkLegendLabel = New System.Windows.Forms.CheckBox()
        Me.ucTbFormatLegend = New UC.DI_UCToolbarFormatControl.ToolBarFormatControl()
        Me.pnlAggregate = New UC.DI_UCRTLControl.RTLPanel()
        Me.chkAggregateAreabyParent = New System.Windows.Forms.CheckBox()
        Me.ucTbFormatAggregate = New UC.DI_UCToolbarFormatControl.ToolBarFormatControl()
        Me.pnlGAgg = New UC.DI_UCRTLControl.RTLPanel()
        Me.ucTbFormatGAgg = New UC.DI_UCToolbarFormatControl.ToolBarFormatControl()
        Me.pnlGrpHdr = New UC.DI_UCRTLControl.RTLPanel()
        Me.ucTbFormatGrpHdr = New UC.DI_UCToolbarFormatControl.ToolBarFormatControl()
        Me.pnlFootnotes = New UC.DI_UCRTLControl.RTLPanel()
        Me.ucTbFormatFootnote = New UC.DI_UCToolbarFormatControl.ToolBarFormatControl()
        Me.chkFootnotes = New System.Windows.Forms.CheckBox()
        Me.chkFootnotesInLine = New System.Windows.Forms.CheckBox()
        Me.pnlNotes = New UC.DI_UCRTLControl.RTLPanel()
        Me.ucTbFormatNotes = New UC.DI_UCToolbarFormatControl.ToolBarFormatControl()
        Me.chkNotes = New System.Windows.Forms.CheckBox()
        Me.chkNotesInline = New System.Windows.Forms.CheckBox()
        Me.pnlDenominator = New UC.DI_UCRTLControl.RTLPanel()
        Me.ucTbFormatDenominator = New UC.DI_UCToolbarFormatControl.ToolBarFormatControl()
        Me.chkDenominator = New System.Windows.Forms.CheckBox()
        Me.pnlAreaLevel = New UC.DI_UCRTLControl.RTLPanel()
        Me.nudRowHeight = New System.Windows.Forms.NumericUpDown()
        Me.lblRowHeight = New System.Windows.Forms.Label()
        Me.ToolBarFormatControl1 = New UC.DI_UCToolbarFormatControl.ToolBarFormatControl()
        Me.sptTemplateLst = New UC.DI_UCRTLControl.RTLSplitter()
        Me.pnlTemplateList = New UC.DI_UCRTLControl.RTLPanel()
        Me.lstTemplate = New UC.DI_UCRTLControl.RTLListView()
        Me.pnlFormatTop = New UC.DI_UCRTLControl.RTLPanel()
        Me.cmbTemplate = New System.Windows.Forms.ComboBox()
        Me.btnTemplateDelete = New System.Windows.Forms.Button()
        Me.btnTemplateSave = New System.Windows.Forms.Button()
        Me.btnTemplateNew = New System.Windows.Forms.Button()
        Me.btnOk = New System.Windows.Forms.Button()
        Me.btnApply = New System.Windows.Forms.Button()
        Me.dlgColor = New System.Windows.Forms.ColorDialog()
        Me.dlgSaveAs = New System.Windows.Forms.SaveFileDialog()
        Me.dlgOpen = New System.Windows.Forms.OpenFileDialog()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.btnClose = New System.Windows.Forms.Button()
        Me.pnlBottom = New UC.DI_UCRTLControl.RTLPanel()
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.pnlNavigation.SuspendLayout()
        Me.pnlStep1.SuspendLayout()
        Me.pnlS1RowPrvw.SuspendLayout()
        Me.pnlPreview.SuspendLayout()
        Me.pnlS1PreviewTop.SuspendLayout()
        Me.pnlRows.SuspendLayout()
        Me.pnlS1RowsTop.SuspendLayout()
        Me.pnlS1AvlCol.SuspendLayout()
        Me.pnlCol.SuspendLayout()
        Me.pnlS1ColsTop.SuspendLayout()
        Me.pnlAvl.SuspendLayout()
        Me.pnlS1AvlTop.SuspendLayout()
        Me.pnlStep2.SuspendLayout()
        Me.pnlApplyColor.SuspendLayout()
        CType(Me.dgrange, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlSmooth.SuspendLayout()
        Me.pnlRange.SuspendLayout()
        CType(Me.nudDecimal, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nudBreaks, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlTitleSubtitle.SuspendLayout()
        Me.pnlStep6.SuspendLayout()
        Me.pnlExcel.SuspendLayout()
        Me.pnlTop.SuspendLayout()
        Me.RtlSplitter1.SuspendLayout()
        CType(Me.picShowLeftPanel, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlLeft.SuspendLayout()
        Me.xptbsPrint.SuspendLayout()
        Me.pnlPrint.SuspendLayout()
        Me.xptbsFormat.SuspendLayout()
        Me.pnlFromat.SuspendLayout()
        CType(Me.picFormatImport, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picFormatSaveAs, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picFormatEdit, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picFormatNew, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.xptbsSort.SuspendLayout()
        Me.pnlSortOrder.SuspendLayout()
        Me.xptbsThemeLegend.SuspendLayout()
        Me.pnlLegendMain.SuspendLayout()
        Me.pnlLegendBottom.SuspendLayout()
        Me.pnlLegendTop.SuspendLayout()
        Me.pnlStep7.SuspendLayout()
        Me.pnlStep3.SuspendLayout()
        Me.pnlColumnArrange.SuspendLayout()
        Me.pnlColMove.SuspendLayout()
        Me.pnlIndiClassi.SuspendLayout()
        Me.pnlICLists.SuspendLayout()
        Me.pnlClassiMove.SuspendLayout()
        Me.pnlStep4.SuspendLayout()
        Me.pnlRowSortSel.SuspendLayout()
        Me.pnlRSSelTop.SuspendLayout()
        Me.pnlRowSortAvl.SuspendLayout()
        Me.pnlRSAvlTop.SuspendLayout()
        Me.pnlS4Top.SuspendLayout()
        Me.pnlStep5.SuspendLayout()
        Me.tcFormats.SuspendLayout()
        Me.tbformat.SuspendLayout()
        Me.pnlFormatMain.SuspendLayout()
        Me.PnlTemplate.SuspendLayout()
        Me.pnlTemplateSettings.SuspendLayout()
        Me.pnlTitle.SuspendLayout()
        Me.pnlSubTitle.SuspendLayout()
        Me.pnlRowHdr.SuspendLayout()
        Me.pnlColHdr.SuspendLayout()
        CType(Me.nudColumnWidth, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlContent.SuspendLayout()
        CType(Me.nudDecimalPoints, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlLegend.SuspendLayout()
        Me.pnlAggregate.SuspendLayout()
        Me.pnlGAgg.SuspendLayout()
        Me.pnlGrpHdr.SuspendLayout()
        Me.pnlFootnotes.SuspendLayout()
        Me.pnlNotes.SuspendLayout()
        Me.pnlDenominator.SuspendLayout()
        Me.pnlAreaLevel.SuspendLayout()
        CType(Me.nudRowHeight, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlTemplateList.SuspendLayout()
        Me.pnlFormatTop.SuspendLayout()
        Me.pnlBottom.SuspendLayout()
        Me.SuspendLayout()
        '
        'pnlNavigation
        '
        Me.pnlNavigation.Controls.Add(Me.NvBar)
        Me.pnlNavigation.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pnlNavigation.Location = New System.Drawing.Point(0, 713)
        Me.pnlNavigation.Name = "pnlNavigation"
        Me.pnlNavigation.Size = New System.Drawing.Size(842, 45)
        Me.pnlNavigation.TabIndex = 2
        '
        'NvBar
        '
        Me.NvBar.diprop_BackText = "Back"
        Me.NvBar.diprop_ButtonWidthMin = 64
        Me.NvBar.diprop_CancelText = "Cancel"
        Me.NvBar.diprop_FinishText = "Finish"
        Me.NvBar.diprop_GotoText = "Goto"
        Me.NvBar.diprop_NextText = "Next"
        Me.NvBar.diprop_RTL = False
        Me.NvBar.diprop_SelectedItem = Nothing
        Me.NvBar.diprop_SetForms = Nothing
        Me.NvBar.diprop_ShowtoolTip = True
        Me.NvBar.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.NvBar.Location = New System.Drawing.Point(0, 0)
        Me.NvBar.Name = "NvBar"
        Me.NvBar.Size = New System.Drawing.Size(842, 45)
        Me.NvBar.TabIndex = 0
        '
        'btnSmooth
        '
        Me.btnSmooth.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnSmooth.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnSmooth.Location = New System.Drawing.Point(742, 10)
        Me.btnSmooth.Name = "btnSmooth"
        Me.btnSmooth.Size = New System.Drawing.Size(74, 23)
        Me.btnSmooth.TabIndex = 3
        Me.btnSmooth.Text = "Smooth"
        Me.btnSmooth.Visible = False
        '
        'pnlStep1
        '
        Me.pnlStep1.Controls.Add(Me.pnlS1RowPrvw)
        Me.pnlStep1.Controls.Add(Me.spltTopBottom)
        Me.pnlStep1.Controls.Add(Me.pnlS1AvlCol)
        Me.pnlStep1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlStep1.Location = New System.Drawing.Point(0, 0)
        Me.pnlStep1.Name = "pnlStep1"
        Me.pnlStep1.Size = New System.Drawing.Size(842, 713)
        Me.pnlStep1.TabIndex = 3
        '
        'pnlS1RowPrvw
        '
        Me.pnlS1RowPrvw.Controls.Add(Me.spltRowPreview)
        Me.pnlS1RowPrvw.Controls.Add(Me.pnlPreview)
        Me.pnlS1RowPrvw.Controls.Add(Me.pnlRows)
        Me.pnlS1RowPrvw.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlS1RowPrvw.Location = New System.Drawing.Point(0, 228)
        Me.pnlS1RowPrvw.Name = "pnlS1RowPrvw"
        Me.pnlS1RowPrvw.Size = New System.Drawing.Size(842, 485)
        Me.pnlS1RowPrvw.TabIndex = 7
        '
        'spltRowPreview
        '
        Me.spltRowPreview.BackColor = System.Drawing.Color.FromArgb(CType(CType(236, Byte), Integer), CType(CType(233, Byte), Integer), CType(CType(216, Byte), Integer))
        Me.spltRowPreview.Enabled = False
        Me.spltRowPreview.Location = New System.Drawing.Point(352, 0)
        Me.spltRowPreview.Name = "spltRowPreview"
        Me.spltRowPreview.Size = New System.Drawing.Size(4, 485)
        Me.spltRowPreview.TabIndex = 4
        Me.spltRowPreview.TabStop = False
        '
        'pnlPreview
        '
        Me.pnlPreview.BackColor = System.Drawing.Color.White
        Me.pnlPreview.Controls.Add(Me.chkMax)
        Me.pnlPreview.Controls.Add(Me.chkMin)
        Me.pnlPreview.Controls.Add(Me.chkAverage)
        Me.pnlPreview.Controls.Add(Me.chkCount)
        Me.pnlPreview.Controls.Add(Me.chkSum)
        Me.pnlPreview.Controls.Add(Me.pnlS1PreviewGrad2)
        Me.pnlPreview.Controls.Add(Me.pnlS1PrviewGrad1)
        Me.pnlPreview.Controls.Add(Me.cmbRowsList)
        Me.pnlPreview.Controls.Add(Me.chkAggrFunc)
        Me.pnlPreview.Controls.Add(Me.pnlS1PreviewTop)
        Me.pnlPreview.Controls.Add(Me.lblRows)
        Me.pnlPreview.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlPreview.Location = New System.Drawing.Point(352, 0)
        Me.pnlPreview.Name = "pnlPreview"
        Me.pnlPreview.Size = New System.Drawing.Size(490, 485)
        Me.pnlPreview.TabIndex = 3
        '
        'chkMax
        '
        Me.chkMax.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.chkMax.AutoSize = True
        Me.chkMax.Location = New System.Drawing.Point(41, 134)
        Me.chkMax.Name = "chkMax"
        Me.chkMax.Size = New System.Drawing.Size(70, 17)
        Me.chkMax.TabIndex = 18
        Me.chkMax.Text = "Maximum"
        Me.chkMax.UseVisualStyleBackColor = True
        '
        'chkMin
        '
        Me.chkMin.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.chkMin.AutoSize = True
        Me.chkMin.Location = New System.Drawing.Point(41, 115)
        Me.chkMin.Name = "chkMin"
        Me.chkMin.Size = New System.Drawing.Size(67, 17)
        Me.chkMin.TabIndex = 17
        Me.chkMin.Text = "Minimum"
        Me.chkMin.UseVisualStyleBackColor = True
        '
        'chkAverage
        '
        Me.chkAverage.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.chkAverage.AutoSize = True
        Me.chkAverage.Location = New System.Drawing.Point(41, 96)
        Me.chkAverage.Name = "chkAverage"
        Me.chkAverage.Size = New System.Drawing.Size(66, 17)
        Me.chkAverage.TabIndex = 16
        Me.chkAverage.Text = "Average"
        Me.chkAverage.UseVisualStyleBackColor = True
        '
        'chkCount
        '
        Me.chkCount.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.chkCount.AutoSize = True
        Me.chkCount.Location = New System.Drawing.Point(41, 77)
        Me.chkCount.Name = "chkCount"
        Me.chkCount.Size = New System.Drawing.Size(54, 17)
        Me.chkCount.TabIndex = 15
        Me.chkCount.Text = "Count"
        Me.chkCount.UseVisualStyleBackColor = True
        '
        'chkSum
        '
        Me.chkSum.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.chkSum.AutoSize = True
        Me.chkSum.Location = New System.Drawing.Point(41, 59)
        Me.chkSum.Name = "chkSum"
        Me.chkSum.Size = New System.Drawing.Size(47, 17)
        Me.chkSum.TabIndex = 14
        Me.chkSum.Text = "Sum"
        Me.chkSum.UseVisualStyleBackColor = True
        '
        'pnlS1PreviewGrad2
        '
        Me.pnlS1PreviewGrad2.BackColor = System.Drawing.Color.DarkGray
        Me.pnlS1PreviewGrad2.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlS1PreviewGrad2.Location = New System.Drawing.Point(0, 28)
        Me.pnlS1PreviewGrad2.Name = "pnlS1PreviewGrad2"
        Me.pnlS1PreviewGrad2.Size = New System.Drawing.Size(490, 1)
        Me.pnlS1PreviewGrad2.TabIndex = 12
        '
        'pnlS1PrviewGrad1
        '
        Me.pnlS1PrviewGrad1.BackColor = System.Drawing.Color.Gainsboro
        Me.pnlS1PrviewGrad1.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlS1PrviewGrad1.Location = New System.Drawing.Point(0, 27)
        Me.pnlS1PrviewGrad1.Name = "pnlS1PrviewGrad1"
        Me.pnlS1PrviewGrad1.Size = New System.Drawing.Size(490, 1)
        Me.pnlS1PrviewGrad1.TabIndex = 10
        '
        'cmbRowsList
        '
        Me.cmbRowsList.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmbRowsList.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbRowsList.Location = New System.Drawing.Point(16, 172)
        Me.cmbRowsList.Name = "cmbRowsList"
        Me.cmbRowsList.Size = New System.Drawing.Size(315, 21)
        Me.cmbRowsList.TabIndex = 8
        '
        'chkAggrFunc
        '
        Me.chkAggrFunc.Location = New System.Drawing.Point(16, 34)
        Me.chkAggrFunc.Name = "chkAggrFunc"
        Me.chkAggrFunc.Size = New System.Drawing.Size(251, 24)
        Me.chkAggrFunc.TabIndex = 7
        Me.chkAggrFunc.Text = "Aggregate Functions"
        '
        'pnlS1PreviewTop
        '
        Me.pnlS1PreviewTop.BackColor = System.Drawing.Color.WhiteSmoke
        Me.pnlS1PreviewTop.Controls.Add(Me.lblAggreHeader)
        Me.pnlS1PreviewTop.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlS1PreviewTop.Location = New System.Drawing.Point(0, 0)
        Me.pnlS1PreviewTop.Name = "pnlS1PreviewTop"
        Me.pnlS1PreviewTop.Padding = New System.Windows.Forms.Padding(0, 5, 5, 0)
        Me.pnlS1PreviewTop.Size = New System.Drawing.Size(490, 27)
        Me.pnlS1PreviewTop.TabIndex = 2
        '
        'lblAggreHeader
        '
        Me.lblAggreHeader.Location = New System.Drawing.Point(6, 4)
        Me.lblAggreHeader.Name = "lblAggreHeader"
        Me.lblAggreHeader.Size = New System.Drawing.Size(129, 19)
        Me.lblAggreHeader.TabIndex = 53
        '
        'lblRows
        '
        Me.lblRows.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblRows.AutoSize = True
        Me.lblRows.Location = New System.Drawing.Point(13, 155)
        Me.lblRows.Name = "lblRows"
        Me.lblRows.Size = New System.Drawing.Size(62, 13)
        Me.lblRows.TabIndex = 9
        Me.lblRows.Text = "Select Field"
        '
        'pnlRows
        '
        Me.pnlRows.Controls.Add(Me.lstRows)
        Me.pnlRows.Controls.Add(Me.pnlS1RowsGrad2)
        Me.pnlRows.Controls.Add(Me.pnlS1RowsGrad1)
        Me.pnlRows.Controls.Add(Me.pnlS1RowsTop)
        Me.pnlRows.Dock = System.Windows.Forms.DockStyle.Left
        Me.pnlRows.Location = New System.Drawing.Point(0, 0)
        Me.pnlRows.Name = "pnlRows"
        Me.pnlRows.Size = New System.Drawing.Size(352, 485)
        Me.pnlRows.TabIndex = 2
        '
        'lstRows
        '
        Me.lstRows.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.lstRows.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lstRows.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.None
        Me.lstRows.Location = New System.Drawing.Point(0, 29)
        Me.lstRows.Name = "lstRows"
        Me.lstRows.Size = New System.Drawing.Size(352, 456)
        Me.lstRows.TabIndex = 12
        Me.lstRows.UseCompatibleStateImageBehavior = False
        Me.lstRows.View = System.Windows.Forms.View.Details
        '
        'pnlS1RowsGrad2
        '
        Me.pnlS1RowsGrad2.BackColor = System.Drawing.Color.DarkGray
        Me.pnlS1RowsGrad2.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlS1RowsGrad2.Location = New System.Drawing.Point(0, 28)
        Me.pnlS1RowsGrad2.Name = "pnlS1RowsGrad2"
        Me.pnlS1RowsGrad2.Size = New System.Drawing.Size(352, 1)
        Me.pnlS1RowsGrad2.TabIndex = 11
        '
        'pnlS1RowsGrad1
        '
        Me.pnlS1RowsGrad1.BackColor = System.Drawing.Color.Gainsboro
        Me.pnlS1RowsGrad1.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlS1RowsGrad1.Location = New System.Drawing.Point(0, 27)
        Me.pnlS1RowsGrad1.Name = "pnlS1RowsGrad1"
        Me.pnlS1RowsGrad1.Size = New System.Drawing.Size(352, 1)
        Me.pnlS1RowsGrad1.TabIndex = 10
        '
        'pnlS1RowsTop
        '
        Me.pnlS1RowsTop.BackColor = System.Drawing.Color.WhiteSmoke
        Me.pnlS1RowsTop.Controls.Add(Me.btnRowSortDown)
        Me.pnlS1RowsTop.Controls.Add(Me.btnRowSortUp)
        Me.pnlS1RowsTop.Controls.Add(Me.btnRowRemoveAll)
        Me.pnlS1RowsTop.Controls.Add(Me.btnRowRemove)
        Me.pnlS1RowsTop.Controls.Add(Me.lblRowsHeader)
        Me.pnlS1RowsTop.Controls.Add(Me.lblRowSeperator)
        Me.pnlS1RowsTop.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlS1RowsTop.Location = New System.Drawing.Point(0, 0)
        Me.pnlS1RowsTop.Name = "pnlS1RowsTop"
        Me.pnlS1RowsTop.Padding = New System.Windows.Forms.Padding(0, 5, 5, 0)
        Me.pnlS1RowsTop.Size = New System.Drawing.Size(352, 27)
        Me.pnlS1RowsTop.TabIndex = 2
        '
        'btnRowSortDown
        '
        Me.btnRowSortDown.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnRowSortDown.BackColor = System.Drawing.Color.Transparent
        Me.btnRowSortDown.BackColor1 = System.Drawing.Color.Transparent
        Me.btnRowSortDown.BackColor2 = System.Drawing.Color.Transparent
        Me.btnRowSortDown.BorderHover = True
        Me.btnRowSortDown.BorderHoverColor = System.Drawing.Color.Gray
        Me.btnRowSortDown.BorderNormalColor = System.Drawing.Color.Transparent
        Me.btnRowSortDown.BorderSelectedColor = System.Drawing.Color.Gray
        Me.btnRowSortDown.ClickColor1 = System.Drawing.Color.Transparent
        Me.btnRowSortDown.ClickColor2 = System.Drawing.Color.Transparent
        Me.btnRowSortDown.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnRowSortDown.HoverColor1 = System.Drawing.Color.Transparent
        Me.btnRowSortDown.HoverColor2 = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.btnRowSortDown.ImageAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnRowSortDown.Location = New System.Drawing.Point(325, 3)
        Me.btnRowSortDown.Name = "btnRowSortDown"
        Me.btnRowSortDown.Size = New System.Drawing.Size(20, 20)
        Me.btnRowSortDown.TabIndex = 60
        '
        'btnRowSortUp
        '
        Me.btnRowSortUp.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnRowSortUp.BackColor = System.Drawing.Color.Transparent
        Me.btnRowSortUp.BackColor1 = System.Drawing.Color.Transparent
        Me.btnRowSortUp.BackColor2 = System.Drawing.Color.Transparent
        Me.btnRowSortUp.BorderHover = True
        Me.btnRowSortUp.BorderHoverColor = System.Drawing.Color.Gray
        Me.btnRowSortUp.BorderNormalColor = System.Drawing.Color.Transparent
        Me.btnRowSortUp.BorderSelectedColor = System.Drawing.Color.Gray
        Me.btnRowSortUp.ClickColor1 = System.Drawing.Color.Transparent
        Me.btnRowSortUp.ClickColor2 = System.Drawing.Color.Transparent
        Me.btnRowSortUp.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnRowSortUp.HoverColor1 = System.Drawing.Color.Transparent
        Me.btnRowSortUp.HoverColor2 = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.btnRowSortUp.ImageAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnRowSortUp.Location = New System.Drawing.Point(300, 3)
        Me.btnRowSortUp.Name = "btnRowSortUp"
        Me.btnRowSortUp.Size = New System.Drawing.Size(20, 20)
        Me.btnRowSortUp.TabIndex = 59
        '
        'btnRowRemoveAll
        '
        Me.btnRowRemoveAll.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnRowRemoveAll.BackColor = System.Drawing.Color.Transparent
        Me.btnRowRemoveAll.BackColor1 = System.Drawing.Color.Transparent
        Me.btnRowRemoveAll.BackColor2 = System.Drawing.Color.Transparent
        Me.btnRowRemoveAll.BorderHover = True
        Me.btnRowRemoveAll.BorderHoverColor = System.Drawing.Color.Gray
        Me.btnRowRemoveAll.BorderNormalColor = System.Drawing.Color.Transparent
        Me.btnRowRemoveAll.BorderSelectedColor = System.Drawing.Color.Gray
        Me.btnRowRemoveAll.ClickColor1 = System.Drawing.Color.Transparent
        Me.btnRowRemoveAll.ClickColor2 = System.Drawing.Color.Transparent
        Me.btnRowRemoveAll.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnRowRemoveAll.HoverColor1 = System.Drawing.Color.Transparent
        Me.btnRowRemoveAll.HoverColor2 = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.btnRowRemoveAll.ImageAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnRowRemoveAll.Location = New System.Drawing.Point(265, 3)
        Me.btnRowRemoveAll.Name = "btnRowRemoveAll"
        Me.btnRowRemoveAll.Size = New System.Drawing.Size(20, 20)
        Me.btnRowRemoveAll.TabIndex = 58
        '
        'btnRowRemove
        '
        Me.btnRowRemove.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnRowRemove.BackColor = System.Drawing.Color.Transparent
        Me.btnRowRemove.BackColor1 = System.Drawing.Color.Transparent
        Me.btnRowRemove.BackColor2 = System.Drawing.Color.Transparent
        Me.btnRowRemove.BorderHover = True
        Me.btnRowRemove.BorderHoverColor = System.Drawing.Color.Gray
        Me.btnRowRemove.BorderNormalColor = System.Drawing.Color.Transparent
        Me.btnRowRemove.BorderSelectedColor = System.Drawing.Color.Gray
        Me.btnRowRemove.ClickColor1 = System.Drawing.Color.Transparent
        Me.btnRowRemove.ClickColor2 = System.Drawing.Color.Transparent
        Me.btnRowRemove.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnRowRemove.HoverColor1 = System.Drawing.Color.Transparent
        Me.btnRowRemove.HoverColor2 = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.btnRowRemove.ImageAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnRowRemove.Location = New System.Drawing.Point(240, 3)
        Me.btnRowRemove.Name = "btnRowRemove"
        Me.btnRowRemove.Size = New System.Drawing.Size(20, 20)
        Me.btnRowRemove.TabIndex = 57
        '
        'lblRowsHeader
        '
        Me.lblRowsHeader.Location = New System.Drawing.Point(6, 4)
        Me.lblRowsHeader.Name = "lblRowsHeader"
        Me.lblRowsHeader.Size = New System.Drawing.Size(129, 19)
        Me.lblRowsHeader.TabIndex = 52
        '
        'lblRowSeperator
        '
        Me.lblRowSeperator.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblRowSeperator.AutoSize = True
        Me.lblRowSeperator.Location = New System.Drawing.Point(290, 5)
        Me.lblRowSeperator.Name = "lblRowSeperator"
        Me.lblRowSeperator.Size = New System.Drawing.Size(9, 13)
        Me.lblRowSeperator.TabIndex = 48
        Me.lblRowSeperator.Text = "|"
        '
        'spltTopBottom
        '
        Me.spltTopBottom.BackColor = System.Drawing.Color.FromArgb(CType(CType(236, Byte), Integer), CType(CType(233, Byte), Integer), CType(CType(216, Byte), Integer))
        Me.spltTopBottom.Dock = System.Windows.Forms.DockStyle.Top
        Me.spltTopBottom.Enabled = False
        Me.spltTopBottom.Location = New System.Drawing.Point(0, 224)
        Me.spltTopBottom.Name = "spltTopBottom"
        Me.spltTopBottom.Size = New System.Drawing.Size(842, 4)
        Me.spltTopBottom.TabIndex = 6
        Me.spltTopBottom.TabStop = False
        '
        'pnlS1AvlCol
        '
        Me.pnlS1AvlCol.Controls.Add(Me.pnlCol)
        Me.pnlS1AvlCol.Controls.Add(Me.spltAvlCol)
        Me.pnlS1AvlCol.Controls.Add(Me.pnlAvl)
        Me.pnlS1AvlCol.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlS1AvlCol.Location = New System.Drawing.Point(0, 0)
        Me.pnlS1AvlCol.Name = "pnlS1AvlCol"
        Me.pnlS1AvlCol.Size = New System.Drawing.Size(842, 224)
        Me.pnlS1AvlCol.TabIndex = 5
        '
        'pnlCol
        '
        Me.pnlCol.Controls.Add(Me.lstColumns)
        Me.pnlCol.Controls.Add(Me.pnlS1ColsTop)
        Me.pnlCol.Controls.Add(Me.pnlS1ColsGrad2)
        Me.pnlCol.Controls.Add(Me.pnlS1ColsGrad1)
        Me.pnlCol.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlCol.Location = New System.Drawing.Point(356, 0)
        Me.pnlCol.Name = "pnlCol"
        Me.pnlCol.Size = New System.Drawing.Size(486, 224)
        Me.pnlCol.TabIndex = 1
        '
        'lstColumns
        '
        Me.lstColumns.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.lstColumns.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lstColumns.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.None
        Me.lstColumns.Location = New System.Drawing.Point(0, 29)
        Me.lstColumns.Name = "lstColumns"
        Me.lstColumns.Size = New System.Drawing.Size(486, 195)
        Me.lstColumns.TabIndex = 11
        Me.lstColumns.UseCompatibleStateImageBehavior = False
        Me.lstColumns.View = System.Windows.Forms.View.Details
        '
        'pnlS1ColsTop
        '
        Me.pnlS1ColsTop.BackColor = System.Drawing.Color.WhiteSmoke
        Me.pnlS1ColsTop.Controls.Add(Me.lblColSeperator)
        Me.pnlS1ColsTop.Controls.Add(Me.btnColSortDown)
        Me.pnlS1ColsTop.Controls.Add(Me.btnColSortUp)
        Me.pnlS1ColsTop.Controls.Add(Me.btnColRemoveAll)
        Me.pnlS1ColsTop.Controls.Add(Me.btnColRemove)
        Me.pnlS1ColsTop.Controls.Add(Me.lblColsHeader)
        Me.pnlS1ColsTop.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlS1ColsTop.Location = New System.Drawing.Point(0, 2)
        Me.pnlS1ColsTop.Name = "pnlS1ColsTop"
        Me.pnlS1ColsTop.Padding = New System.Windows.Forms.Padding(0, 5, 5, 0)
        Me.pnlS1ColsTop.Size = New System.Drawing.Size(486, 27)
        Me.pnlS1ColsTop.TabIndex = 2
        '
        'lblColSeperator
        '
        Me.lblColSeperator.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblColSeperator.AutoSize = True
        Me.lblColSeperator.Location = New System.Drawing.Point(409, 5)
        Me.lblColSeperator.Name = "lblColSeperator"
        Me.lblColSeperator.Size = New System.Drawing.Size(9, 13)
        Me.lblColSeperator.TabIndex = 57
        Me.lblColSeperator.Text = "|"
        '
        'btnColSortDown
        '
        Me.btnColSortDown.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnColSortDown.BackColor = System.Drawing.Color.Transparent
        Me.btnColSortDown.BackColor1 = System.Drawing.Color.Transparent
        Me.btnColSortDown.BackColor2 = System.Drawing.Color.Transparent
        Me.btnColSortDown.BorderHover = True
        Me.btnColSortDown.BorderHoverColor = System.Drawing.Color.Gray
        Me.btnColSortDown.BorderNormalColor = System.Drawing.Color.Transparent
        Me.btnColSortDown.BorderSelectedColor = System.Drawing.Color.Gray
        Me.btnColSortDown.ClickColor1 = System.Drawing.Color.Transparent
        Me.btnColSortDown.ClickColor2 = System.Drawing.Color.Transparent
        Me.btnColSortDown.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnColSortDown.HoverColor1 = System.Drawing.Color.Transparent
        Me.btnColSortDown.HoverColor2 = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.btnColSortDown.ImageAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnColSortDown.Location = New System.Drawing.Point(444, 3)
        Me.btnColSortDown.Name = "btnColSortDown"
        Me.btnColSortDown.Size = New System.Drawing.Size(20, 20)
        InitializeComponentPart2()
        InitializeComponentPart3()
        InitializeComponentPart4()
        InitializeComponentPart5()
    End Sub

#End Region

End Class
#End Region
