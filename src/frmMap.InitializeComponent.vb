' The map window's designer code: no file of the first commit holds it, so the controls declared in
' frmMap.vb, frmMap.Designer.vb, frmMap.ChartControls.Designer.vb and frmMap.PanelToolbars.Designer.vb are created and laid
' out here, with the properties the form's code relies on.
Partial Public Class frmMap
    Inherits GaltaRio.UC.DI_UCRTLControl.RTLForm

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmMap))
        Dim TreeNode1 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Administrative boundaries")
        Dim TreeNode2 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Feature layers")
        Dim TreeNode3 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Custom feature layers")
        Dim TreeNode4 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Buffers")
        Me.DI5_NavBar = New GaltaRio.UC.DI_UCNavigationBarControl.DI5_NavigationBar
        Me.pnlBottomNavigation = New GaltaRio.UC.DI_UCRTLControl.RTLPanel
        Me.pnlBottomClose = New GaltaRio.UC.DI_UCRTLControl.RTLPanel
        Me.btnClose = New System.Windows.Forms.Button
        Me.pnlBottomPopup = New GaltaRio.UC.DI_UCRTLControl.RTLPanel
        Me.btnPopupOK = New System.Windows.Forms.Button
        Me.btnPopupApply = New System.Windows.Forms.Button
        Me.btnPopupCancel = New System.Windows.Forms.Button
        Me.pnlLegend = New GaltaRio.UC.DI_UCRTLControl.RTLPanel
        Me.pnlLegendLeft = New System.Windows.Forms.Panel
        Me.xptbsWizard = New SteepValley.Windows.Forms.ThemedControls.XPTaskBoxSpecial
        Me.RtlSplitter1 = New GaltaRio.UC.DI_UCRTLControl.RTLSplitter
        Me.xptbsIndicators = New SteepValley.Windows.Forms.ThemedControls.XPTaskBoxSpecial
        Me.RtlSplitter3 = New GaltaRio.UC.DI_UCRTLControl.RTLSplitter
        Me.pnlStep3ThemeLegend = New GaltaRio.UC.DI_UCRTLControl.RTLPanel
        Me.xptbsThemeLegend = New SteepValley.Windows.Forms.ThemedControls.XPTaskBoxSpecial
        Me.tbThemes = New System.Windows.Forms.ToolBar
        Me.tbAddTheme = New System.Windows.Forms.ToolBarButton
        Me.tbEditTheme = New System.Windows.Forms.ToolBarButton
        Me.tbDeleteTheme = New System.Windows.Forms.ToolBarButton
        Me.Splitter2 = New GaltaRio.UC.DI_UCRTLControl.RTLSplitter
        Me.pnlLayers = New System.Windows.Forms.Panel
        Me.xptbsLayers = New SteepValley.Windows.Forms.ThemedControls.XPTaskBoxSpecial
        Me.tvLayers = New GaltaRio.UC.DI_UCRTLControl.RTLTreeView
        Me.ilLayer = New System.Windows.Forms.ImageList(Me.components)
        Me.tbLayers1 = New System.Windows.Forms.ToolBar
        Me.tbbLayerUp = New System.Windows.Forms.ToolBarButton
        Me.tbbLayerDown = New System.Windows.Forms.ToolBarButton
        Me.tbbLayerTop = New System.Windows.Forms.ToolBarButton
        Me.tbbLayerBotom = New System.Windows.Forms.ToolBarButton
        Me.tbbLayerZoom = New System.Windows.Forms.ToolBarButton
        Me.tbbFeatureCFL = New System.Windows.Forms.ToolBarButton
        Me.ToolBarButton5 = New System.Windows.Forms.ToolBarButton
        Me.tbLayers2 = New System.Windows.Forms.ToolBar
        Me.tbbAddLayer = New System.Windows.Forms.ToolBarButton
        Me.tbbAddBaseLayer = New System.Windows.Forms.ToolBarButton
        Me.tbbAddBuffer = New System.Windows.Forms.ToolBarButton
        Me.tbbSeperator2 = New System.Windows.Forms.ToolBarButton
        Me.tbbAddCFL = New System.Windows.Forms.ToolBarButton
        Me.RtlSplitter4 = New GaltaRio.UC.DI_UCRTLControl.RTLSplitter
        Me.pnlInsets = New GaltaRio.UC.DI_UCRTLControl.RTLPanel
        Me.xptbsInsets = New SteepValley.Windows.Forms.ThemedControls.XPTaskBoxSpecial
        Me.tbInsets = New System.Windows.Forms.ToolBar
        Me.tbtnAddInset = New System.Windows.Forms.ToolBarButton
        Me.tbtnEditInset = New System.Windows.Forms.ToolBarButton
        Me.tbtnDelInset = New System.Windows.Forms.ToolBarButton
        Me.Splitter4 = New GaltaRio.UC.DI_UCRTLControl.RTLSplitter
        Me.xptbsFormat = New SteepValley.Windows.Forms.ThemedControls.XPTaskBoxSpecial
        Me.btnFormatNew = New GaltaRio.UC.DI_UCXPControl.DI5_HoverGradientButton
        Me.btnFormatEdit = New GaltaRio.UC.DI_UCXPControl.DI5_HoverGradientButton
        Me.btnFormatSaveAs = New GaltaRio.UC.DI_UCXPControl.DI5_HoverGradientButton
        Me.btnFormatImport = New GaltaRio.UC.DI_UCXPControl.DI5_HoverGradientButton
        Me.RtlSplitter5 = New GaltaRio.UC.DI_UCRTLControl.RTLSplitter
        Me.xptbsPrint = New SteepValley.Windows.Forms.ThemedControls.XPTaskBoxSpecial
        Me.pnlStep3SaveAs = New GaltaRio.UC.DI_UCRTLControl.RTLPanel
        Me.lnlSave = New System.Windows.Forms.LinkLabel
        Me.lnlSaveAs = New System.Windows.Forms.LinkLabel
        Me.lnlPrint = New System.Windows.Forms.LinkLabel
        Me.lnlMoveToSidebar = New System.Windows.Forms.LinkLabel
        Me.lnlCopyToClipBoard = New System.Windows.Forms.LinkLabel
        Me.DiPresentationPageSetupControl1 = New GaltaRio.UC.DI_UCPresentationPageSetupControl.DIPresentationPageSetupControl
        Me.RtlSplitter6 = New GaltaRio.UC.DI_UCRTLControl.RTLSplitter
        Me.Splitter1 = New GaltaRio.UC.DI_UCRTLControl.RTLSplitter
        Me.pnlLegendRight = New System.Windows.Forms.Panel
        Me.picShowLeftPanel = New System.Windows.Forms.PictureBox
        Me.pnlMap = New GaltaRio.UC.DI_UCRTLControl.RTLPanel
        Me.pnlToolBar = New GaltaRio.UC.DI_UCRTLControl.RTLPanel
        Me.DI5_ToolBar1 = New GaltaRio.UC.DI_UCToolbarControl.ToolBarControl
        Me.pnlToolBarBottom = New GaltaRio.UC.DI_UCRTLControl.RTLPanel
        Me.pnlTimeArea = New GaltaRio.UC.DI_UCRTLControl.RTLPanel
        Me.tcTimePeriod = New GaltaRio.UC.DI_UCRTLControl.RTLTabControl
        Me.TabPage11 = New System.Windows.Forms.TabPage
        Me.TabPage12 = New System.Windows.Forms.TabPage
        Me.tcAreaLevel = New GaltaRio.UC.DI_UCRTLControl.RTLTabControl
        Me.TabPage1 = New System.Windows.Forms.TabPage
        Me.TabPage2 = New System.Windows.Forms.TabPage
        Me.pnlStep3 = New GaltaRio.UC.DI_UCRTLControl.RTLPanel
        Me.picMap = New System.Windows.Forms.PictureBox
        Me.lblDrag = New System.Windows.Forms.Label
        Me.lblCoords = New System.Windows.Forms.Label
        Me.MapOverviewControl1 = New GaltaRio.UC.DI_UCMapOverviewControl.MapOverviewControl
        Me.pnlStep1 = New GaltaRio.UC.DI_UCRTLControl.RTLPanel
        Me.pnlStep1Theme = New GaltaRio.UC.DI_UCRTLControl.RTLPanel
        Me.lblTheme = New System.Windows.Forms.Label
        Me.cboTheme = New System.Windows.Forms.ComboBox
        Me.lblThemeType = New System.Windows.Forms.Label
        Me.btnThemeNew = New System.Windows.Forms.Button
        Me.btnThemeEdit = New System.Windows.Forms.Button
        Me.btnThemeDelete = New System.Windows.Forms.Button
        Me.lblLegendTitle = New System.Windows.Forms.Label
        Me.txtLegendTitle = New System.Windows.Forms.TextBox
        Me.btnLoadLegend = New System.Windows.Forms.Button
        Me.btnSaveLegend = New System.Windows.Forms.Button
        Me.btnResetLegend = New System.Windows.Forms.Button
        Me.pnlStep1ColorSetting = New GaltaRio.UC.DI_UCRTLControl.RTLPanel
        Me.dgvColorLegend = New System.Windows.Forms.DataGridView
        Me.cboFillStyle = New System.Windows.Forms.ComboBox
        Me.cboMarkerStyle = New System.Windows.Forms.ComboBox
        Me.pnlStep1Break = New GaltaRio.UC.DI_UCRTLControl.RTLPanel
        Me.cboBreakMethod = New System.Windows.Forms.ComboBox
        Me.lblBreakCount = New System.Windows.Forms.Label
        Me.nudBreakCount = New System.Windows.Forms.NumericUpDown
        Me.lblMin = New System.Windows.Forms.Label
        Me.txtMin = New System.Windows.Forms.TextBox
        Me.lblMax = New System.Windows.Forms.Label
        Me.txtMax = New System.Windows.Forms.TextBox
        Me.lblPrecision = New System.Windows.Forms.Label
        Me.nudDecimalPrecision = New System.Windows.Forms.NumericUpDown
        Me.btnBreakApply = New System.Windows.Forms.Button
        Me.btnSmooth = New System.Windows.Forms.Button
        Me.lblBorder = New System.Windows.Forms.Label
        Me.lblBorderColor = New System.Windows.Forms.Label
        Me.cboBorderStyle = New System.Windows.Forms.ComboBox
        Me.nudBorderSize = New System.Windows.Forms.NumericUpDown
        Me.pnlStep1DotDensity = New GaltaRio.UC.DI_UCRTLControl.RTLPanel
        Me.lblDotSymbol = New System.Windows.Forms.Label
        Me.cboDotStyle = New System.Windows.Forms.ComboBox
        Me.lblDotColor = New System.Windows.Forms.Label
        Me.nudDotSize = New System.Windows.Forms.NumericUpDown
        Me.pnlStep1DotOpacity = New GaltaRio.UC.DI_UCRTLControl.RTLPanel
        Me.lblDotOpacity = New System.Windows.Forms.Label
        Me.nudDotDensityOpacity = New System.Windows.Forms.NumericUpDown
        Me.lblDotValue = New System.Windows.Forms.Label
        Me.txtDotValue = New System.Windows.Forms.TextBox
        Me.lblCustomFont = New System.Windows.Forms.Label
        Me.cboCustomFont = New System.Windows.Forms.ComboBox
        Me.lblCustomCharacter = New System.Windows.Forms.Label
        Me.cboCustomCharacter = New System.Windows.Forms.ComboBox
        Me.dgDotCustomSymbol = New System.Windows.Forms.DataGridView
        Me.pnlStep1ChartSetting = New GaltaRio.UC.DI_UCRTLControl.RTLPanel
        Me.lblChartSize = New System.Windows.Forms.Label
        Me.tbChartSize = New System.Windows.Forms.TrackBar
        Me.tbChartWidth = New System.Windows.Forms.TrackBar
        Me.chkChartData = New System.Windows.Forms.CheckBox
        Me.lblChartData = New System.Windows.Forms.Label
        Me.btnChartDataLabelEdit = New System.Windows.Forms.Button
        Me.btnChartAxisLabelEdit = New System.Windows.Forms.Button
        Me.chkLeaderLine = New System.Windows.Forms.CheckBox
        Me.lblLeaderColor = New System.Windows.Forms.Label
        Me.cboLeaderStyle = New System.Windows.Forms.ComboBox
        Me.nudLeaderSize = New System.Windows.Forms.NumericUpDown
        Me.btnChartReset = New System.Windows.Forms.Button
        Me.PnlStep1ChartGroupBy = New GaltaRio.UC.DI_UCRTLControl.RTLPanel
        Me.lblStep1ChartGroupBy = New System.Windows.Forms.Label
        Me.cmbStep1ChartGroupBy = New System.Windows.Forms.ComboBox
        Me.lblStep1ChartSubgroups = New System.Windows.Forms.Label
        Me.cmbStep1ChartSubgroups = New System.Windows.Forms.ComboBox
        Me.lvChart = New GaltaRio.UC.DI_UCRTLControl.RTLListView
        Me.pnlStep1Opacity = New GaltaRio.UC.DI_UCRTLControl.RTLPanel
        Me.lblPolyFillOpacity = New System.Windows.Forms.Label
        Me.nudChartOpacity = New System.Windows.Forms.NumericUpDown
        Me.pnlStep1ChartTimeSeries = New GaltaRio.UC.DI_UCRTLControl.RTLPanel
        Me.rdbStep1ChartMRD = New System.Windows.Forms.RadioButton
        Me.rdbStep1ChartTimeSeries = New System.Windows.Forms.RadioButton
        Me.rtlListStep1TimeSeries = New GaltaRio.UC.DI_UCRTLControl.RTLListView
        Me.TimePeriod = New System.Windows.Forms.ColumnHeader
        Me.pnlStep1BarChartSize = New GaltaRio.UC.DI_UCRTLControl.RTLPanel
        Me.lblStep1ChartColumnGap = New System.Windows.Forms.Label
        Me.cmbStep1ChartColumnGap = New System.Windows.Forms.NumericUpDown
        Me.pnlStep1ChartSize = New GaltaRio.UC.DI_UCRTLControl.RTLPanel
        Me.lblPieSize = New System.Windows.Forms.Label
        Me.rdBtnPieAutoSize = New System.Windows.Forms.RadioButton
        Me.lblStep1PieAutoSize = New System.Windows.Forms.Label
        Me.nudPieAutoSizeFactor = New System.Windows.Forms.NumericUpDown
        Me.rdBtnPieCustomSize = New System.Windows.Forms.RadioButton
        Me.lblChartCustomSize = New System.Windows.Forms.Label
        Me.cmbStep1PieSize = New System.Windows.Forms.NumericUpDown
        Me.pnlStep1ChartAxis = New GaltaRio.UC.DI_UCRTLControl.RTLPanel
        Me.chkStep1ChartShowAxis = New System.Windows.Forms.CheckBox
        Me.lblStep1ChartShowAxis = New System.Windows.Forms.Label
        Me.lblChartAxisColor = New System.Windows.Forms.Label
        Me.lblStep1ChartDecimals = New System.Windows.Forms.Label
        Me.cmbChartRoundDecimals = New System.Windows.Forms.NumericUpDown
        Me.lblChartLineThickness = New System.Windows.Forms.Label
        Me.cmbChartLineThickness = New System.Windows.Forms.NumericUpDown
        Me.chkStep1ChartAreas = New System.Windows.Forms.CheckBox
        Me.lstExcludeChartAreas = New GaltaRio.UC.DI_UCRTLControl.RTLListView
        Me.ColumnHeaderChartAreas = New System.Windows.Forms.ColumnHeader
        Me.picBoxStep1Chart = New System.Windows.Forms.PictureBox
        Me.pnlStep2 = New GaltaRio.UC.DI_UCRTLControl.RTLPanel
        Me.GroupBox1 = New GaltaRio.UC.DI_UCRTLControl.RTLPanel
        Me.lblFontSetting = New System.Windows.Forms.Label
        Me.cmbFontTemplate = New System.Windows.Forms.ComboBox
        Me.btnFontNew = New System.Windows.Forms.Button
        Me.btnFontSave = New System.Windows.Forms.Button
        Me.btnFontDelete = New System.Windows.Forms.Button
        Me.lblFontItem = New System.Windows.Forms.Label
        Me.lvFontItem = New GaltaRio.UC.DI_UCRTLControl.RTLListView
        Me.Splitter6 = New GaltaRio.UC.DI_UCRTLControl.RTLSplitter
        Me.tbFormatControl = New GaltaRio.UC.DI_UCRTLControl.RTLTabControl
        Me.tbFormat = New GaltaRio.UC.DI_UCRTLControl.RTLTabPage
        Me.pnlStep2Format = New GaltaRio.UC.DI_UCRTLControl.RTLPanel
        Me.pnlStep2Title = New GaltaRio.UC.DI_UCRTLControl.RTLPanel
        Me.lblTitle = New System.Windows.Forms.Label
        Me.txtTitle = New System.Windows.Forms.TextBox
        Me.pnlStep2SubTitle = New GaltaRio.UC.DI_UCRTLControl.RTLPanel
        Me.lblSubTitle = New System.Windows.Forms.Label
        Me.txtSubtitle = New System.Windows.Forms.TextBox
        Me.pnlStep2Disclaimer = New GaltaRio.UC.DI_UCRTLControl.RTLPanel
        Me.lblDisclaimer = New System.Windows.Forms.Label
        Me.txtDisclaimer = New System.Windows.Forms.TextBox
        Me.pnlStep2LegendOptions = New GaltaRio.UC.DI_UCRTLControl.RTLPanel
        Me.chkShowLegendCaption = New System.Windows.Forms.CheckBox
        Me.chkShowLegendRange = New System.Windows.Forms.CheckBox
        Me.chkShowMissingLegend = New System.Windows.Forms.CheckBox
        Me.pnlStep2FormatInner = New GaltaRio.UC.DI_UCRTLControl.RTLPanel
        Me.ToolBarFormatControl1 = New GaltaRio.UC.DI_UCToolbarFormatControl.ToolBarFormatControl
        Me.lblFontColor = New System.Windows.Forms.Label
        Me.lblFontForeColor = New System.Windows.Forms.Label
        Me.chkFootnote = New System.Windows.Forms.CheckBox
        Me.chkScale = New System.Windows.Forms.CheckBox
        Me.lblFontName = New System.Windows.Forms.Label
        Me.cboFontName = New System.Windows.Forms.ComboBox
        Me.lblFontStyle = New System.Windows.Forms.Label
        Me.cboFontStyle = New System.Windows.Forms.ComboBox
        Me.lblFontSize = New System.Windows.Forms.Label
        Me.nudFontSize = New System.Windows.Forms.NumericUpDown
        Me.pnlStep4 = New GaltaRio.UC.DI_UCRTLControl.RTLPanel
        Me.gbExcel = New System.Windows.Forms.GroupBox
        Me.workbookInterface = New SpreadsheetGear.Windows.Forms.WorkbookView
        Me.pnlStep5 = New GaltaRio.UC.DI_UCRTLControl.RTLPanel
        Me.lblGallery = New System.Windows.Forms.Label
        Me.txtGallery = New System.Windows.Forms.TextBox
        Me.btnGallery = New System.Windows.Forms.Button
        Me.lblPresentation = New System.Windows.Forms.Label
        Me.txtPresentation = New System.Windows.Forms.TextBox
        Me.lstGallery = New System.Windows.Forms.ListBox
        Me.cmLayer = New System.Windows.Forms.ContextMenu
        Me.mnuMoveLayer = New System.Windows.Forms.MenuItem
        Me.mnuTop = New System.Windows.Forms.MenuItem
        Me.mnuUp = New System.Windows.Forms.MenuItem
        Me.mnuDown = New System.Windows.Forms.MenuItem
        Me.mnuBottom = New System.Windows.Forms.MenuItem
        Me.MenuItem3 = New System.Windows.Forms.MenuItem
        Me.mnuZoomToLayer = New System.Windows.Forms.MenuItem
        Me.MenuItem6 = New System.Windows.Forms.MenuItem
        Me.mnuLabelSettings = New System.Windows.Forms.MenuItem
        Me.mnuLayerSettings = New System.Windows.Forms.MenuItem
        Me.mnuCFLEdit = New System.Windows.Forms.MenuItem
        Me.MenuItem8 = New System.Windows.Forms.MenuItem
        Me.mnuDelete = New System.Windows.Forms.MenuItem
        Me.MenuItem11 = New System.Windows.Forms.MenuItem
        Me.ToolBarButton1 = New System.Windows.Forms.ToolBarButton
        Me.ToolBarButton2 = New System.Windows.Forms.ToolBarButton
        Me.ToolBarButton3 = New System.Windows.Forms.ToolBarButton
        Me.ToolBarButton4 = New System.Windows.Forms.ToolBarButton
        Me.ToolBarButton8 = New System.Windows.Forms.ToolBarButton
        Me.ToolBarButton9 = New System.Windows.Forms.ToolBarButton
        Me.oToolTip = New System.Windows.Forms.ToolTip(Me.components)
        Me.ClrDlg = New System.Windows.Forms.ColorDialog
        Me.OpenDlg = New System.Windows.Forms.OpenFileDialog
        Me.SaveDlg = New System.Windows.Forms.SaveFileDialog
        Me.FolderDlg = New System.Windows.Forms.FolderBrowserDialog
        Me.pnlBottomClose.SuspendLayout()
        Me.pnlBottomPopup.SuspendLayout()
        Me.pnlLegend.SuspendLayout()
        Me.pnlMap.SuspendLayout()
        Me.pnlStep1.SuspendLayout()
        Me.pnlStep2.SuspendLayout()
        Me.pnlStep3.SuspendLayout()
        CType(Me.picMap, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dgvColorLegend, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dgDotCustomSymbol, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.tbChartSize, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.tbChartWidth, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'DI5_NavBar
        '
        Me.DI5_NavBar.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.DI5_NavBar.Location = New System.Drawing.Point(0, 660)
        Me.DI5_NavBar.Name = "DI5_NavBar"
        Me.DI5_NavBar.Size = New System.Drawing.Size(1000, 40)
        Me.DI5_NavBar.TabIndex = 20
        '
        'pnlBottomNavigation
        '
        Me.pnlBottomNavigation.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pnlBottomNavigation.Name = "pnlBottomNavigation"
        Me.pnlBottomNavigation.Size = New System.Drawing.Size(1000, 0)
        Me.pnlBottomNavigation.TabIndex = 19
        '
        'btnClose
        '
        Me.btnClose.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnClose.Location = New System.Drawing.Point(910, 6)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(80, 24)
        Me.btnClose.TabIndex = 0
        Me.btnClose.Text = "Close"
        '
        'pnlBottomClose
        '
        Me.pnlBottomClose.Controls.Add(Me.btnClose)
        Me.pnlBottomClose.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pnlBottomClose.Name = "pnlBottomClose"
        Me.pnlBottomClose.Size = New System.Drawing.Size(1000, 36)
        Me.pnlBottomClose.TabIndex = 18
        '
        'btnPopupOK
        '
        Me.btnPopupOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnPopupOK.Location = New System.Drawing.Point(740, 6)
        Me.btnPopupOK.Name = "btnPopupOK"
        Me.btnPopupOK.Size = New System.Drawing.Size(80, 24)
        Me.btnPopupOK.TabIndex = 0
        Me.btnPopupOK.Text = "OK"
        '
        'btnPopupApply
        '
        Me.btnPopupApply.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnPopupApply.Location = New System.Drawing.Point(825, 6)
        Me.btnPopupApply.Name = "btnPopupApply"
        Me.btnPopupApply.Size = New System.Drawing.Size(80, 24)
        Me.btnPopupApply.TabIndex = 1
        Me.btnPopupApply.Text = "Apply"
        '
        'btnPopupCancel
        '
        Me.btnPopupCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnPopupCancel.Location = New System.Drawing.Point(910, 6)
        Me.btnPopupCancel.Name = "btnPopupCancel"
        Me.btnPopupCancel.Size = New System.Drawing.Size(80, 24)
        Me.btnPopupCancel.TabIndex = 2
        Me.btnPopupCancel.Text = "Cancel"
        '
        'pnlBottomPopup
        '
        Me.pnlBottomPopup.Controls.Add(Me.btnPopupCancel)
        Me.pnlBottomPopup.Controls.Add(Me.btnPopupApply)
        Me.pnlBottomPopup.Controls.Add(Me.btnPopupOK)
        Me.pnlBottomPopup.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pnlBottomPopup.Name = "pnlBottomPopup"
        Me.pnlBottomPopup.Size = New System.Drawing.Size(1000, 36)
        Me.pnlBottomPopup.TabIndex = 17
        Me.pnlBottomPopup.Visible = False
        '
        'xptbsWizard
        '
        Me.xptbsWizard.Dock = System.Windows.Forms.DockStyle.Top
        Me.xptbsWizard.Name = "xptbsWizard"
        Me.xptbsWizard.Size = New System.Drawing.Size(240, 40)
        Me.xptbsWizard.TabIndex = 0
        '
        'RtlSplitter1
        '
        Me.RtlSplitter1.Dock = System.Windows.Forms.DockStyle.Top
        Me.RtlSplitter1.Name = "RtlSplitter1"
        Me.RtlSplitter1.Size = New System.Drawing.Size(240, 3)
        Me.RtlSplitter1.TabStop = False
        '
        'xptbsIndicators
        '
        Me.xptbsIndicators.Dock = System.Windows.Forms.DockStyle.Top
        Me.xptbsIndicators.Name = "xptbsIndicators"
        Me.xptbsIndicators.Size = New System.Drawing.Size(240, 40)
        Me.xptbsIndicators.TabIndex = 1
        '
        'RtlSplitter3
        '
        Me.RtlSplitter3.Dock = System.Windows.Forms.DockStyle.Top
        Me.RtlSplitter3.Name = "RtlSplitter3"
        Me.RtlSplitter3.Size = New System.Drawing.Size(240, 3)
        Me.RtlSplitter3.TabStop = False
        '
        'xptbsThemeLegend
        '
        Me.xptbsThemeLegend.Dock = System.Windows.Forms.DockStyle.Fill
        Me.xptbsThemeLegend.Name = "xptbsThemeLegend"
        Me.xptbsThemeLegend.Size = New System.Drawing.Size(240, 194)
        Me.xptbsThemeLegend.TabIndex = 0
        '
        'tbAddTheme
        '
        Me.tbAddTheme.Name = "tbAddTheme"
        Me.tbAddTheme.Text = "Add"
        '
        'tbEditTheme
        '
        Me.tbEditTheme.Name = "tbEditTheme"
        Me.tbEditTheme.Text = "Edit"
        '
        'tbDeleteTheme
        '
        Me.tbDeleteTheme.Name = "tbDeleteTheme"
        Me.tbDeleteTheme.Text = "Delete"
        '
        'tbThemes
        '
        Me.tbThemes.Appearance = System.Windows.Forms.ToolBarAppearance.Flat
        Me.tbThemes.Buttons.AddRange(New System.Windows.Forms.ToolBarButton() {Me.tbAddTheme, Me.tbEditTheme, Me.tbDeleteTheme})
        Me.tbThemes.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.tbThemes.Divider = False
        Me.tbThemes.DropDownArrows = True
        Me.tbThemes.Name = "tbThemes"
        Me.tbThemes.ShowToolTips = True
        Me.tbThemes.Size = New System.Drawing.Size(240, 26)
        Me.tbThemes.TabIndex = 1
        Me.tbThemes.TextAlign = System.Windows.Forms.ToolBarTextAlign.Right
        '
        'pnlStep3ThemeLegend
        '
        Me.pnlStep3ThemeLegend.Controls.Add(Me.xptbsThemeLegend)
        Me.pnlStep3ThemeLegend.Controls.Add(Me.tbThemes)
        Me.pnlStep3ThemeLegend.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlStep3ThemeLegend.Name = "pnlStep3ThemeLegend"
        Me.pnlStep3ThemeLegend.Size = New System.Drawing.Size(240, 220)
        Me.pnlStep3ThemeLegend.TabIndex = 2
        '
        'Splitter2
        '
        Me.Splitter2.Dock = System.Windows.Forms.DockStyle.Top
        Me.Splitter2.Name = "Splitter2"
        Me.Splitter2.Size = New System.Drawing.Size(240, 3)
        Me.Splitter2.TabStop = False
        '
        'ilLayer
        '
        Me.ilLayer.ImageStream = CType(resources.GetObject("ilLayer.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ilLayer.TransparentColor = System.Drawing.Color.Transparent
        Me.ilLayer.Images.SetKeyName(0, "Blank.png")
        Me.ilLayer.Images.SetKeyName(1, "Point.gif")
        Me.ilLayer.Images.SetKeyName(2, "Point_custom.gif")
        Me.ilLayer.Images.SetKeyName(3, "Line.gif")
        Me.ilLayer.Images.SetKeyName(4, "Line_custom.gif")
        Me.ilLayer.Images.SetKeyName(5, "Polygon.gif")
        Me.ilLayer.Images.SetKeyName(6, "Polygon_custom.gif")
        Me.ilLayer.Images.SetKeyName(7, "custom_feature.gif")
        '
        'tvLayers
        '
        Me.tvLayers.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tvLayers.CheckBoxes = True
        Me.tvLayers.ImageIndex = 0
        Me.tvLayers.ImageList = Me.ilLayer
        Me.tvLayers.Location = New System.Drawing.Point(0, 40)
        Me.tvLayers.Name = "tvLayers"
        TreeNode1.Name = "ndAdministrativeBoundaries"
        TreeNode1.Checked = True
        TreeNode2.Name = "ndFeatureLayers"
        TreeNode2.Checked = True
        TreeNode3.Name = "ndCustomFeatureLayers"
        TreeNode3.Checked = True
        TreeNode4.Name = "ndBuffers"
        TreeNode4.Checked = True
        Me.tvLayers.Nodes.AddRange(New System.Windows.Forms.TreeNode() {TreeNode1, TreeNode2, TreeNode3, TreeNode4})
        Me.tvLayers.SelectedImageIndex = 0
        Me.tvLayers.ShowNodeToolTips = True
        Me.tvLayers.Size = New System.Drawing.Size(240, 100)
        Me.tvLayers.TabIndex = 0
        '
        'xptbsLayers
        '
        Me.xptbsLayers.Controls.Add(Me.tvLayers)
        Me.xptbsLayers.Dock = System.Windows.Forms.DockStyle.Fill
        Me.xptbsLayers.Name = "xptbsLayers"
        Me.xptbsLayers.Size = New System.Drawing.Size(240, 158)
        Me.xptbsLayers.TabIndex = 0
        '
        'tbbLayerUp
        '
        Me.tbbLayerUp.ImageIndex = 0
        Me.tbbLayerUp.Name = "tbbLayerUp"
        Me.tbbLayerUp.Text = "Up"
        '
        'tbbLayerDown
        '
        Me.tbbLayerDown.ImageIndex = 1
        Me.tbbLayerDown.Name = "tbbLayerDown"
        Me.tbbLayerDown.Text = "Down"
        '
        'tbbLayerTop
        '
        Me.tbbLayerTop.ImageIndex = 2
        Me.tbbLayerTop.Name = "tbbLayerTop"
        Me.tbbLayerTop.Text = "Top"
        '
        'tbbLayerBotom
        '
        Me.tbbLayerBotom.ImageIndex = 3
        Me.tbbLayerBotom.Name = "tbbLayerBotom"
        Me.tbbLayerBotom.Text = "Bottom"
        '
        'tbbLayerZoom
        '
        Me.tbbLayerZoom.ImageIndex = 4
        Me.tbbLayerZoom.Name = "tbbLayerZoom"
        Me.tbbLayerZoom.Text = "Zoom"
        '
        'ToolBarButton5
        '
        Me.ToolBarButton5.Name = "ToolBarButton5"
        Me.ToolBarButton5.Style = System.Windows.Forms.ToolBarButtonStyle.Separator
        '
        'tbbFeatureCFL
        '
        Me.tbbFeatureCFL.ImageIndex = 5
        Me.tbbFeatureCFL.Name = "tbbFeatureCFL"
        Me.tbbFeatureCFL.Text = "CFL"
        '
        'tbLayers1
        '
        Me.tbLayers1.Appearance = System.Windows.Forms.ToolBarAppearance.Flat
        Me.tbLayers1.Buttons.AddRange(New System.Windows.Forms.ToolBarButton() {Me.tbbLayerUp, Me.tbbLayerDown, Me.tbbLayerTop, Me.tbbLayerBotom, Me.tbbLayerZoom, Me.ToolBarButton5, Me.tbbFeatureCFL})
        Me.tbLayers1.Divider = False
        Me.tbLayers1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.tbLayers1.DropDownArrows = True
        Me.tbLayers1.Name = "tbLayers1"
        Me.tbLayers1.ShowToolTips = True
        Me.tbLayers1.Size = New System.Drawing.Size(240, 26)
        Me.tbLayers1.TabIndex = 1
        Me.tbLayers1.TextAlign = System.Windows.Forms.ToolBarTextAlign.Right
        '
        'tbbAddLayer
        '
        Me.tbbAddLayer.Name = "tbbAddLayer"
        Me.tbbAddLayer.Text = "Add"
        '
        'tbbAddBaseLayer
        '
        Me.tbbAddBaseLayer.Name = "tbbAddBaseLayer"
        Me.tbbAddBaseLayer.Text = "Base"
        '
        'tbbAddBuffer
        '
        Me.tbbAddBuffer.Name = "tbbAddBuffer"
        Me.tbbAddBuffer.Text = "Buffer"
        '
        'tbbSeperator2
        '
        Me.tbbSeperator2.Name = "tbbSeperator2"
        Me.tbbSeperator2.Style = System.Windows.Forms.ToolBarButtonStyle.Separator
        '
        'tbbAddCFL
        '
        Me.tbbAddCFL.Name = "tbbAddCFL"
        Me.tbbAddCFL.Text = "CFL"
        '
        'tbLayers2
        '
        Me.tbLayers2.Appearance = System.Windows.Forms.ToolBarAppearance.Flat
        Me.tbLayers2.Buttons.AddRange(New System.Windows.Forms.ToolBarButton() {Me.tbbAddLayer, Me.tbbAddBaseLayer, Me.tbbAddBuffer, Me.tbbSeperator2, Me.tbbAddCFL})
        Me.tbLayers2.Divider = False
        Me.tbLayers2.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.tbLayers2.DropDownArrows = True
        Me.tbLayers2.Name = "tbLayers2"
        Me.tbLayers2.ShowToolTips = True
        Me.tbLayers2.Size = New System.Drawing.Size(240, 26)
        Me.tbLayers2.TabIndex = 2
        Me.tbLayers2.TextAlign = System.Windows.Forms.ToolBarTextAlign.Right
        '
        'pnlLayers
        '
        Me.pnlLayers.Controls.Add(Me.xptbsLayers)
        Me.pnlLayers.Controls.Add(Me.tbLayers1)
        Me.pnlLayers.Controls.Add(Me.tbLayers2)
        Me.pnlLayers.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlLayers.Name = "pnlLayers"
        Me.pnlLayers.Size = New System.Drawing.Size(240, 210)
        Me.pnlLayers.TabIndex = 3
        '
        'RtlSplitter4
        '
        Me.RtlSplitter4.Dock = System.Windows.Forms.DockStyle.Top
        Me.RtlSplitter4.Name = "RtlSplitter4"
        Me.RtlSplitter4.Size = New System.Drawing.Size(240, 3)
        Me.RtlSplitter4.TabStop = False
        '
        'xptbsInsets
        '
        Me.xptbsInsets.Dock = System.Windows.Forms.DockStyle.Fill
        Me.xptbsInsets.Name = "xptbsInsets"
        Me.xptbsInsets.Size = New System.Drawing.Size(240, 124)
        Me.xptbsInsets.TabIndex = 0
        '
        'tbtnAddInset
        '
        Me.tbtnAddInset.Name = "tbtnAddInset"
        Me.tbtnAddInset.Text = "Add"
        '
        'tbtnEditInset
        '
        Me.tbtnEditInset.Name = "tbtnEditInset"
        Me.tbtnEditInset.Text = "Rename"
        '
        'tbtnDelInset
        '
        Me.tbtnDelInset.Name = "tbtnDelInset"
        Me.tbtnDelInset.Text = "Delete"
        '
        'tbInsets
        '
        Me.tbInsets.Appearance = System.Windows.Forms.ToolBarAppearance.Flat
        Me.tbInsets.Buttons.AddRange(New System.Windows.Forms.ToolBarButton() {Me.tbtnAddInset, Me.tbtnEditInset, Me.tbtnDelInset})
        Me.tbInsets.Divider = False
        Me.tbInsets.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.tbInsets.DropDownArrows = True
        Me.tbInsets.Name = "tbInsets"
        Me.tbInsets.ShowToolTips = True
        Me.tbInsets.Size = New System.Drawing.Size(240, 26)
        Me.tbInsets.TabIndex = 1
        Me.tbInsets.TextAlign = System.Windows.Forms.ToolBarTextAlign.Right
        '
        'pnlInsets
        '
        Me.pnlInsets.Controls.Add(Me.xptbsInsets)
        Me.pnlInsets.Controls.Add(Me.tbInsets)
        Me.pnlInsets.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlInsets.Name = "pnlInsets"
        Me.pnlInsets.Size = New System.Drawing.Size(240, 150)
        Me.pnlInsets.TabIndex = 4
        '
        'Splitter4
        '
        Me.Splitter4.Dock = System.Windows.Forms.DockStyle.Top
        Me.Splitter4.Name = "Splitter4"
        Me.Splitter4.Size = New System.Drawing.Size(240, 3)
        Me.Splitter4.TabStop = False
        '
        'btnFormatNew
        '
        Me.btnFormatNew.Location = New System.Drawing.Point(10, 42)
        Me.btnFormatNew.Name = "btnFormatNew"
        Me.btnFormatNew.Size = New System.Drawing.Size(100, 24)
        Me.btnFormatNew.TabIndex = 0
        Me.btnFormatNew.Text = "New"
        '
        'btnFormatEdit
        '
        Me.btnFormatEdit.Location = New System.Drawing.Point(115, 42)
        Me.btnFormatEdit.Name = "btnFormatEdit"
        Me.btnFormatEdit.Size = New System.Drawing.Size(100, 24)
        Me.btnFormatEdit.TabIndex = 1
        Me.btnFormatEdit.Text = "Edit"
        '
        'btnFormatSaveAs
        '
        Me.btnFormatSaveAs.Location = New System.Drawing.Point(10, 70)
        Me.btnFormatSaveAs.Name = "btnFormatSaveAs"
        Me.btnFormatSaveAs.Size = New System.Drawing.Size(100, 24)
        Me.btnFormatSaveAs.TabIndex = 2
        Me.btnFormatSaveAs.Text = "Save as"
        '
        'btnFormatImport
        '
        Me.btnFormatImport.Location = New System.Drawing.Point(115, 70)
        Me.btnFormatImport.Name = "btnFormatImport"
        Me.btnFormatImport.Size = New System.Drawing.Size(100, 24)
        Me.btnFormatImport.TabIndex = 3
        Me.btnFormatImport.Text = "Import"
        '
        'xptbsFormat
        '
        Me.xptbsFormat.Controls.Add(Me.btnFormatNew)
        Me.xptbsFormat.Controls.Add(Me.btnFormatEdit)
        Me.xptbsFormat.Controls.Add(Me.btnFormatSaveAs)
        Me.xptbsFormat.Controls.Add(Me.btnFormatImport)
        Me.xptbsFormat.Dock = System.Windows.Forms.DockStyle.Top
        Me.xptbsFormat.Name = "xptbsFormat"
        Me.xptbsFormat.Size = New System.Drawing.Size(240, 102)
        Me.xptbsFormat.TabIndex = 5
        '
        'RtlSplitter5
        '
        Me.RtlSplitter5.Dock = System.Windows.Forms.DockStyle.Top
        Me.RtlSplitter5.Name = "RtlSplitter5"
        Me.RtlSplitter5.Size = New System.Drawing.Size(240, 3)
        Me.RtlSplitter5.TabStop = False
        '
        'lnlSave
        '
        Me.lnlSave.AutoSize = True
        Me.lnlSave.Location = New System.Drawing.Point(10, 0)
        Me.lnlSave.Name = "lnlSave"
        Me.lnlSave.TabIndex = 0
        Me.lnlSave.TabStop = True
        Me.lnlSave.Text = "Save"
        '
        'lnlSaveAs
        '
        Me.lnlSaveAs.AutoSize = True
        Me.lnlSaveAs.Location = New System.Drawing.Point(10, 20)
        Me.lnlSaveAs.Name = "lnlSaveAs"
        Me.lnlSaveAs.TabIndex = 1
        Me.lnlSaveAs.TabStop = True
        Me.lnlSaveAs.Text = "Save as"
        '
        'lnlPrint
        '
        Me.lnlPrint.AutoSize = True
        Me.lnlPrint.Location = New System.Drawing.Point(10, 40)
        Me.lnlPrint.Name = "lnlPrint"
        Me.lnlPrint.TabIndex = 2
        Me.lnlPrint.TabStop = True
        Me.lnlPrint.Text = "Print"
        '
        'lnlMoveToSidebar
        '
        Me.lnlMoveToSidebar.AutoSize = True
        Me.lnlMoveToSidebar.Location = New System.Drawing.Point(10, 60)
        Me.lnlMoveToSidebar.Name = "lnlMoveToSidebar"
        Me.lnlMoveToSidebar.TabIndex = 3
        Me.lnlMoveToSidebar.TabStop = True
        Me.lnlMoveToSidebar.Text = "Save to sidebar"
        '
        'lnlCopyToClipBoard
        '
        Me.lnlCopyToClipBoard.AutoSize = True
        Me.lnlCopyToClipBoard.Location = New System.Drawing.Point(10, 80)
        Me.lnlCopyToClipBoard.Name = "lnlCopyToClipBoard"
        Me.lnlCopyToClipBoard.TabIndex = 4
        Me.lnlCopyToClipBoard.TabStop = True
        Me.lnlCopyToClipBoard.Text = "Copy to clipboard"
        '
        'pnlStep3SaveAs
        '
        Me.pnlStep3SaveAs.Controls.Add(Me.lnlSave)
        Me.pnlStep3SaveAs.Controls.Add(Me.lnlSaveAs)
        Me.pnlStep3SaveAs.Controls.Add(Me.lnlPrint)
        Me.pnlStep3SaveAs.Controls.Add(Me.lnlMoveToSidebar)
        Me.pnlStep3SaveAs.Controls.Add(Me.lnlCopyToClipBoard)
        Me.pnlStep3SaveAs.Location = New System.Drawing.Point(2, 40)
        Me.pnlStep3SaveAs.Name = "pnlStep3SaveAs"
        Me.pnlStep3SaveAs.Size = New System.Drawing.Size(236, 100)
        Me.pnlStep3SaveAs.TabIndex = 0
        '
        'DiPresentationPageSetupControl1
        '
        Me.DiPresentationPageSetupControl1.Location = New System.Drawing.Point(2, 142)
        Me.DiPresentationPageSetupControl1.Name = "DiPresentationPageSetupControl1"
        Me.DiPresentationPageSetupControl1.Size = New System.Drawing.Size(236, 190)
        Me.DiPresentationPageSetupControl1.TabIndex = 1
        '
        'xptbsPrint
        '
        Me.xptbsPrint.Controls.Add(Me.pnlStep3SaveAs)
        Me.xptbsPrint.Controls.Add(Me.DiPresentationPageSetupControl1)
        Me.xptbsPrint.Dock = System.Windows.Forms.DockStyle.Top
        Me.xptbsPrint.Name = "xptbsPrint"
        Me.xptbsPrint.Size = New System.Drawing.Size(240, 336)
        Me.xptbsPrint.TabIndex = 6
        '
        'RtlSplitter6
        '
        Me.RtlSplitter6.Dock = System.Windows.Forms.DockStyle.Top
        Me.RtlSplitter6.Name = "RtlSplitter6"
        Me.RtlSplitter6.Size = New System.Drawing.Size(240, 3)
        Me.RtlSplitter6.TabStop = False
        '
        'pnlLegend
        '
        Me.pnlLegend.AutoScroll = True
        Me.pnlLegend.Controls.Add(Me.RtlSplitter6)
        Me.pnlLegend.Controls.Add(Me.xptbsPrint)
        Me.pnlLegend.Controls.Add(Me.RtlSplitter5)
        Me.pnlLegend.Controls.Add(Me.xptbsFormat)
        Me.pnlLegend.Controls.Add(Me.Splitter4)
        Me.pnlLegend.Controls.Add(Me.pnlInsets)
        Me.pnlLegend.Controls.Add(Me.RtlSplitter4)
        Me.pnlLegend.Controls.Add(Me.pnlLayers)
        Me.pnlLegend.Controls.Add(Me.Splitter2)
        Me.pnlLegend.Controls.Add(Me.pnlStep3ThemeLegend)
        Me.pnlLegend.Controls.Add(Me.RtlSplitter3)
        Me.pnlLegend.Controls.Add(Me.xptbsIndicators)
        Me.pnlLegend.Controls.Add(Me.RtlSplitter1)
        Me.pnlLegend.Controls.Add(Me.xptbsWizard)
        Me.pnlLegend.Dock = System.Windows.Forms.DockStyle.Left
        Me.pnlLegend.Name = "pnlLegend"
        Me.pnlLegend.Size = New System.Drawing.Size(260, 624)
        Me.pnlLegend.TabIndex = 1
        '
        '
        'Splitter1
        '
        Me.Splitter1.Dock = System.Windows.Forms.DockStyle.Left
        Me.Splitter1.Name = "Splitter1"
        Me.Splitter1.Size = New System.Drawing.Size(4, 624)
        Me.Splitter1.TabStop = False
        '
        'picShowLeftPanel
        '
        Me.picShowLeftPanel.BackColor = System.Drawing.Color.LightSteelBlue
        Me.picShowLeftPanel.Location = New System.Drawing.Point(0, 300)
        Me.picShowLeftPanel.Name = "picShowLeftPanel"
        Me.picShowLeftPanel.Size = New System.Drawing.Size(8, 40)
        Me.picShowLeftPanel.TabStop = False
        '
        'pnlLegendRight
        '
        Me.pnlLegendRight.Controls.Add(Me.picShowLeftPanel)
        Me.pnlLegendRight.Dock = System.Windows.Forms.DockStyle.Left
        Me.pnlLegendRight.Name = "pnlLegendRight"
        Me.pnlLegendRight.Size = New System.Drawing.Size(8, 624)
        Me.pnlLegendRight.TabIndex = 2
        '
        'DI5_ToolBar1
        '
        Me.DI5_ToolBar1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DI5_ToolBar1.Name = "DI5_ToolBar1"
        Me.DI5_ToolBar1.Size = New System.Drawing.Size(728, 29)
        Me.DI5_ToolBar1.TabIndex = 0
        '
        'pnlToolBarBottom
        '
        Me.pnlToolBarBottom.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pnlToolBarBottom.Name = "pnlToolBarBottom"
        Me.pnlToolBarBottom.Size = New System.Drawing.Size(728, 3)
        Me.pnlToolBarBottom.TabIndex = 1
        '
        'pnlToolBar
        '
        Me.pnlToolBar.Controls.Add(Me.DI5_ToolBar1)
        Me.pnlToolBar.Controls.Add(Me.pnlToolBarBottom)
        Me.pnlToolBar.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlToolBar.Name = "pnlToolBar"
        Me.pnlToolBar.Size = New System.Drawing.Size(728, 32)
        Me.pnlToolBar.TabIndex = 0
        '
        'TabPage11 (the time-period and area-level tabs are built from the map's data by Set_TimePeriod_AreaLevel)
        '
        Me.TabPage11.Name = "TabPage11"
        Me.TabPage11.Text = "Most recent"
        '
        'TabPage12
        '
        Me.TabPage12.Name = "TabPage12"
        Me.TabPage12.Text = "Map animator"
        '
        'tcTimePeriod
        '
        Me.tcTimePeriod.Dock = System.Windows.Forms.DockStyle.Top
        Me.tcTimePeriod.Name = "tcTimePeriod"
        Me.tcTimePeriod.Size = New System.Drawing.Size(728, 24)
        Me.tcTimePeriod.TabIndex = 0
        Me.tcTimePeriod.Visible = False
        '
        'TabPage1
        '
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Text = "All"
        '
        'TabPage2
        '
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Text = "Map animator"
        '
        'tcAreaLevel
        '
        Me.tcAreaLevel.Dock = System.Windows.Forms.DockStyle.Top
        Me.tcAreaLevel.Name = "tcAreaLevel"
        Me.tcAreaLevel.Size = New System.Drawing.Size(728, 24)
        Me.tcAreaLevel.TabIndex = 1
        Me.tcAreaLevel.Visible = False
        '
        'pnlTimeArea
        '
        Me.pnlTimeArea.Controls.Add(Me.tcAreaLevel)
        Me.pnlTimeArea.Controls.Add(Me.tcTimePeriod)
        Me.pnlTimeArea.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlTimeArea.Name = "pnlTimeArea"
        Me.pnlTimeArea.Size = New System.Drawing.Size(728, 0)
        Me.pnlTimeArea.TabIndex = 1
        '
        'picMap
        '
        Me.picMap.BackColor = System.Drawing.Color.White
        Me.picMap.Dock = System.Windows.Forms.DockStyle.Fill
        Me.picMap.Name = "picMap"
        Me.picMap.Size = New System.Drawing.Size(728, 574)
        Me.picMap.TabIndex = 0
        Me.picMap.TabStop = False
        '
        'lblDrag
        '
        Me.lblDrag.BackColor = System.Drawing.Color.Transparent
        Me.lblDrag.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblDrag.Name = "lblDrag"
        Me.lblDrag.Size = New System.Drawing.Size(0, 0)
        Me.lblDrag.Visible = False
        '
        'lblCoords
        '
        Me.lblCoords.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.lblCoords.Name = "lblCoords"
        Me.lblCoords.Size = New System.Drawing.Size(728, 18)
        Me.lblCoords.TabIndex = 1
        Me.lblCoords.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'MapOverviewControl1
        '
        Me.MapOverviewControl1.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.MapOverviewControl1.BackColor = System.Drawing.Color.White
        Me.MapOverviewControl1.Location = New System.Drawing.Point(538, 6)
        Me.MapOverviewControl1.Name = "MapOverviewControl1"
        Me.MapOverviewControl1.Size = New System.Drawing.Size(180, 130)
        Me.MapOverviewControl1.TabIndex = 2
        Me.MapOverviewControl1.Visible = False
        '
        'pnlStep3
        '
        Me.pnlStep3.Controls.Add(Me.MapOverviewControl1)
        Me.pnlStep3.Controls.Add(Me.picMap)
        Me.pnlStep3.Controls.Add(Me.lblCoords)
        Me.pnlStep3.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlStep3.Name = "pnlStep3"
        Me.pnlStep3.Size = New System.Drawing.Size(728, 592)
        Me.pnlStep3.TabIndex = 4
        '
        'lblTheme
        '
        Me.lblTheme.AutoSize = True
        Me.lblTheme.Location = New System.Drawing.Point(5, 9)
        Me.lblTheme.Name = "lblTheme"
        Me.lblTheme.Text = "Theme"
        '
        'cboTheme
        '
        Me.cboTheme.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboTheme.Location = New System.Drawing.Point(90, 5)
        Me.cboTheme.Name = "cboTheme"
        Me.cboTheme.Size = New System.Drawing.Size(260, 21)
        Me.cboTheme.TabIndex = 0
        '
        'lblThemeType
        '
        Me.lblThemeType.Location = New System.Drawing.Point(355, 3)
        Me.lblThemeType.Name = "lblThemeType"
        Me.lblThemeType.Size = New System.Drawing.Size(26, 26)
        '
        'btnThemeNew
        '
        Me.btnThemeNew.Location = New System.Drawing.Point(385, 4)
        Me.btnThemeNew.Name = "btnThemeNew"
        Me.btnThemeNew.Size = New System.Drawing.Size(60, 24)
        Me.btnThemeNew.TabIndex = 1
        Me.btnThemeNew.Text = "New"
        '
        'btnThemeEdit
        '
        Me.btnThemeEdit.Location = New System.Drawing.Point(450, 4)
        Me.btnThemeEdit.Name = "btnThemeEdit"
        Me.btnThemeEdit.Size = New System.Drawing.Size(60, 24)
        Me.btnThemeEdit.TabIndex = 2
        Me.btnThemeEdit.Text = "Edit"
        '
        'btnThemeDelete
        '
        Me.btnThemeDelete.Location = New System.Drawing.Point(515, 4)
        Me.btnThemeDelete.Name = "btnThemeDelete"
        Me.btnThemeDelete.Size = New System.Drawing.Size(60, 24)
        Me.btnThemeDelete.TabIndex = 3
        Me.btnThemeDelete.Text = "Delete"
        '
        'lblLegendTitle
        '
        Me.lblLegendTitle.AutoSize = True
        Me.lblLegendTitle.Location = New System.Drawing.Point(5, 39)
        Me.lblLegendTitle.Name = "lblLegendTitle"
        Me.lblLegendTitle.Text = "Legend title"
        '
        'txtLegendTitle
        '
        Me.txtLegendTitle.Location = New System.Drawing.Point(90, 35)
        Me.txtLegendTitle.Name = "txtLegendTitle"
        Me.txtLegendTitle.Size = New System.Drawing.Size(260, 20)
        Me.txtLegendTitle.TabIndex = 4
        '
        'btnLoadLegend
        '
        Me.btnLoadLegend.Location = New System.Drawing.Point(385, 33)
        Me.btnLoadLegend.Name = "btnLoadLegend"
        Me.btnLoadLegend.Size = New System.Drawing.Size(60, 24)
        Me.btnLoadLegend.TabIndex = 5
        Me.btnLoadLegend.Text = "Load"
        '
        'btnSaveLegend
        '
        Me.btnSaveLegend.Location = New System.Drawing.Point(450, 33)
        Me.btnSaveLegend.Name = "btnSaveLegend"
        Me.btnSaveLegend.Size = New System.Drawing.Size(60, 24)
        Me.btnSaveLegend.TabIndex = 6
        Me.btnSaveLegend.Text = "Save"
        '
        'btnResetLegend
        '
        Me.btnResetLegend.Location = New System.Drawing.Point(515, 33)
        Me.btnResetLegend.Name = "btnResetLegend"
        Me.btnResetLegend.Size = New System.Drawing.Size(60, 24)
        Me.btnResetLegend.TabIndex = 7
        Me.btnResetLegend.Text = "Reset"
        '
        'pnlStep1Theme
        '
        Me.pnlStep1Theme.Controls.Add(Me.lblTheme)
        Me.pnlStep1Theme.Controls.Add(Me.cboTheme)
        Me.pnlStep1Theme.Controls.Add(Me.lblThemeType)
        Me.pnlStep1Theme.Controls.Add(Me.btnThemeNew)
        Me.pnlStep1Theme.Controls.Add(Me.btnThemeEdit)
        Me.pnlStep1Theme.Controls.Add(Me.btnThemeDelete)
        Me.pnlStep1Theme.Controls.Add(Me.lblLegendTitle)
        Me.pnlStep1Theme.Controls.Add(Me.txtLegendTitle)
        Me.pnlStep1Theme.Controls.Add(Me.btnLoadLegend)
        Me.pnlStep1Theme.Controls.Add(Me.btnSaveLegend)
        Me.pnlStep1Theme.Controls.Add(Me.btnResetLegend)
        Me.pnlStep1Theme.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlStep1Theme.Name = "pnlStep1Theme"
        Me.pnlStep1Theme.Size = New System.Drawing.Size(728, 62)
        Me.pnlStep1Theme.TabIndex = 0
        '
        'cboBreakMethod
        '
        Me.cboBreakMethod.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboBreakMethod.Location = New System.Drawing.Point(5, 5)
        Me.cboBreakMethod.Name = "cboBreakMethod"
        Me.cboBreakMethod.Size = New System.Drawing.Size(130, 21)
        Me.cboBreakMethod.TabIndex = 0
        '
        'lblBreakCount
        '
        Me.lblBreakCount.AutoSize = True
        Me.lblBreakCount.Location = New System.Drawing.Point(145, 9)
        Me.lblBreakCount.Name = "lblBreakCount"
        Me.lblBreakCount.Text = "Breaks"
        '
        'nudBreakCount
        '
        Me.nudBreakCount.Location = New System.Drawing.Point(250, 5)
        Me.nudBreakCount.Maximum = New Decimal(New Integer() {20, 0, 0, 0})
        Me.nudBreakCount.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.nudBreakCount.Name = "nudBreakCount"
        Me.nudBreakCount.Size = New System.Drawing.Size(45, 20)
        Me.nudBreakCount.TabIndex = 1
        Me.nudBreakCount.Value = New Decimal(New Integer() {4, 0, 0, 0})
        '
        'lblMin
        '
        Me.lblMin.AutoSize = True
        Me.lblMin.Location = New System.Drawing.Point(305, 9)
        Me.lblMin.Name = "lblMin"
        Me.lblMin.Text = "Min"
        '
        'txtMin
        '
        Me.txtMin.Location = New System.Drawing.Point(370, 5)
        Me.txtMin.Name = "txtMin"
        Me.txtMin.Size = New System.Drawing.Size(70, 20)
        Me.txtMin.TabIndex = 2
        '
        'lblMax
        '
        Me.lblMax.AutoSize = True
        Me.lblMax.Location = New System.Drawing.Point(450, 9)
        Me.lblMax.Name = "lblMax"
        Me.lblMax.Text = "Max"
        '
        'txtMax
        '
        Me.txtMax.Location = New System.Drawing.Point(515, 5)
        Me.txtMax.Name = "txtMax"
        Me.txtMax.Size = New System.Drawing.Size(70, 20)
        Me.txtMax.TabIndex = 3
        '
        'lblPrecision
        '
        Me.lblPrecision.AutoSize = True
        Me.lblPrecision.Location = New System.Drawing.Point(5, 39)
        Me.lblPrecision.Name = "lblPrecision"
        Me.lblPrecision.Text = "Decimals"
        '
        'nudDecimalPrecision
        '
        Me.nudDecimalPrecision.Location = New System.Drawing.Point(100, 35)
        Me.nudDecimalPrecision.Maximum = New Decimal(New Integer() {5, 0, 0, 0})
        Me.nudDecimalPrecision.Name = "nudDecimalPrecision"
        Me.nudDecimalPrecision.Size = New System.Drawing.Size(45, 20)
        Me.nudDecimalPrecision.TabIndex = 4
        '
        'btnBreakApply
        '
        Me.btnBreakApply.Location = New System.Drawing.Point(155, 33)
        Me.btnBreakApply.Name = "btnBreakApply"
        Me.btnBreakApply.Size = New System.Drawing.Size(60, 24)
        Me.btnBreakApply.TabIndex = 5
        Me.btnBreakApply.Text = "Apply"
        '
        'lblBorder
        '
        Me.lblBorder.AutoSize = True
        Me.lblBorder.Location = New System.Drawing.Point(305, 39)
        Me.lblBorder.Name = "lblBorder"
        Me.lblBorder.Text = "Border"
        '
        'lblBorderColor
        '
        Me.lblBorderColor.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblBorderColor.Cursor = System.Windows.Forms.Cursors.Hand
        Me.lblBorderColor.Location = New System.Drawing.Point(355, 35)
        Me.lblBorderColor.Name = "lblBorderColor"
        Me.lblBorderColor.Size = New System.Drawing.Size(20, 20)
        '
        'cboBorderStyle
        '
        Me.cboBorderStyle.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.cboBorderStyle.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboBorderStyle.Location = New System.Drawing.Point(380, 35)
        Me.cboBorderStyle.Name = "cboBorderStyle"
        Me.cboBorderStyle.Size = New System.Drawing.Size(80, 21)
        Me.cboBorderStyle.TabIndex = 6
        '
        'nudBorderSize
        '
        Me.nudBorderSize.DecimalPlaces = 1
        Me.nudBorderSize.Location = New System.Drawing.Point(465, 35)
        Me.nudBorderSize.Maximum = New Decimal(New Integer() {10, 0, 0, 0})
        Me.nudBorderSize.Name = "nudBorderSize"
        Me.nudBorderSize.Size = New System.Drawing.Size(50, 20)
        Me.nudBorderSize.TabIndex = 7
        '
        'btnSmooth
        '
        Me.btnSmooth.Location = New System.Drawing.Point(220, 33)
        Me.btnSmooth.Name = "btnSmooth"
        Me.btnSmooth.Size = New System.Drawing.Size(70, 24)
        Me.btnSmooth.TabIndex = 8
        Me.btnSmooth.Text = "Smooth"
        '
        'pnlStep1Break
        '
        Me.pnlStep1Break.Controls.Add(Me.cboBreakMethod)
        Me.pnlStep1Break.Controls.Add(Me.lblBreakCount)
        Me.pnlStep1Break.Controls.Add(Me.nudBreakCount)
        Me.pnlStep1Break.Controls.Add(Me.lblMin)
        Me.pnlStep1Break.Controls.Add(Me.txtMin)
        Me.pnlStep1Break.Controls.Add(Me.lblMax)
        Me.pnlStep1Break.Controls.Add(Me.txtMax)
        Me.pnlStep1Break.Controls.Add(Me.lblPrecision)
        Me.pnlStep1Break.Controls.Add(Me.nudDecimalPrecision)
        Me.pnlStep1Break.Controls.Add(Me.btnBreakApply)
        Me.pnlStep1Break.Controls.Add(Me.lblBorder)
        Me.pnlStep1Break.Controls.Add(Me.lblBorderColor)
        Me.pnlStep1Break.Controls.Add(Me.cboBorderStyle)
        Me.pnlStep1Break.Controls.Add(Me.nudBorderSize)
        Me.pnlStep1Break.Controls.Add(Me.btnSmooth)
        Me.pnlStep1Break.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlStep1Break.Name = "pnlStep1Break"
        Me.pnlStep1Break.Size = New System.Drawing.Size(728, 62)
        Me.pnlStep1Break.TabIndex = 0
        '
        'dgvColorLegend
        '
        Me.dgvColorLegend.BackgroundColor = System.Drawing.Color.White
        Me.dgvColorLegend.Dock = System.Windows.Forms.DockStyle.Fill
        Me.dgvColorLegend.Name = "dgvColorLegend"
        Me.dgvColorLegend.Size = New System.Drawing.Size(728, 400)
        Me.dgvColorLegend.TabIndex = 1
        '
        'cboFillStyle
        '
        Me.cboFillStyle.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.cboFillStyle.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboFillStyle.Name = "cboFillStyle"
        Me.cboFillStyle.Size = New System.Drawing.Size(80, 21)
        Me.cboFillStyle.Visible = False
        '
        'cboMarkerStyle
        '
        Me.cboMarkerStyle.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.cboMarkerStyle.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboMarkerStyle.Name = "cboMarkerStyle"
        Me.cboMarkerStyle.Size = New System.Drawing.Size(80, 21)
        Me.cboMarkerStyle.Visible = False
        '
        'pnlStep1ColorSetting
        '
        Me.pnlStep1ColorSetting.Controls.Add(Me.dgvColorLegend)
        Me.pnlStep1ColorSetting.Controls.Add(Me.pnlStep1Break)
        Me.pnlStep1ColorSetting.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlStep1ColorSetting.Name = "pnlStep1ColorSetting"
        Me.pnlStep1ColorSetting.Size = New System.Drawing.Size(728, 462)
        Me.pnlStep1ColorSetting.TabIndex = 1
        '
        'lblDotSymbol
        '
        Me.lblDotSymbol.AutoSize = True
        Me.lblDotSymbol.Location = New System.Drawing.Point(5, 9)
        Me.lblDotSymbol.Name = "lblDotSymbol"
        Me.lblDotSymbol.Text = "Style"
        '
        'cboDotStyle
        '
        Me.cboDotStyle.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.cboDotStyle.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboDotStyle.Items.AddRange(New Object() {"0", "1", "2", "3", "4"})
        Me.cboDotStyle.Location = New System.Drawing.Point(90, 5)
        Me.cboDotStyle.Name = "cboDotStyle"
        Me.cboDotStyle.Size = New System.Drawing.Size(80, 21)
        Me.cboDotStyle.TabIndex = 0
        '
        'lblDotColor
        '
        Me.lblDotColor.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblDotColor.Cursor = System.Windows.Forms.Cursors.Hand
        Me.lblDotColor.Location = New System.Drawing.Point(180, 5)
        Me.lblDotColor.Name = "lblDotColor"
        Me.lblDotColor.Size = New System.Drawing.Size(20, 20)
        '
        'nudDotSize
        '
        Me.nudDotSize.Location = New System.Drawing.Point(210, 5)
        Me.nudDotSize.Name = "nudDotSize"
        Me.nudDotSize.Size = New System.Drawing.Size(50, 20)
        Me.nudDotSize.TabIndex = 1
        '
        'lblDotOpacity
        '
        Me.lblDotOpacity.AutoSize = True
        Me.lblDotOpacity.Location = New System.Drawing.Point(0, 6)
        Me.lblDotOpacity.Name = "lblDotOpacity"
        Me.lblDotOpacity.Text = "Opacity"
        '
        'nudDotDensityOpacity
        '
        Me.nudDotDensityOpacity.Location = New System.Drawing.Point(70, 3)
        Me.nudDotDensityOpacity.Name = "nudDotDensityOpacity"
        Me.nudDotDensityOpacity.Size = New System.Drawing.Size(50, 20)
        Me.nudDotDensityOpacity.TabIndex = 0
        Me.nudDotDensityOpacity.Value = New Decimal(New Integer() {100, 0, 0, 0})
        '
        'pnlStep1DotOpacity
        '
        Me.pnlStep1DotOpacity.Controls.Add(Me.lblDotOpacity)
        Me.pnlStep1DotOpacity.Controls.Add(Me.nudDotDensityOpacity)
        Me.pnlStep1DotOpacity.Location = New System.Drawing.Point(270, 2)
        Me.pnlStep1DotOpacity.Name = "pnlStep1DotOpacity"
        Me.pnlStep1DotOpacity.Size = New System.Drawing.Size(130, 28)
        Me.pnlStep1DotOpacity.TabIndex = 2
        '
        'lblDotValue
        '
        Me.lblDotValue.AutoSize = True
        Me.lblDotValue.Location = New System.Drawing.Point(5, 39)
        Me.lblDotValue.Name = "lblDotValue"
        Me.lblDotValue.Text = "Value"
        '
        'txtDotValue
        '
        Me.txtDotValue.Location = New System.Drawing.Point(90, 35)
        Me.txtDotValue.Name = "txtDotValue"
        Me.txtDotValue.Size = New System.Drawing.Size(110, 20)
        Me.txtDotValue.TabIndex = 3
        '
        'lblCustomFont
        '
        Me.lblCustomFont.AutoSize = True
        Me.lblCustomFont.Location = New System.Drawing.Point(5, 69)
        Me.lblCustomFont.Name = "lblCustomFont"
        Me.lblCustomFont.Text = "Font"
        '
        'cboCustomFont
        '
        Me.cboCustomFont.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboCustomFont.Enabled = False
        Me.cboCustomFont.Location = New System.Drawing.Point(90, 65)
        Me.cboCustomFont.Name = "cboCustomFont"
        Me.cboCustomFont.Size = New System.Drawing.Size(200, 21)
        Me.cboCustomFont.TabIndex = 4
        '
        'lblCustomCharacter
        '
        Me.lblCustomCharacter.AutoSize = True
        Me.lblCustomCharacter.Location = New System.Drawing.Point(300, 69)
        Me.lblCustomCharacter.Name = "lblCustomCharacter"
        Me.lblCustomCharacter.Text = "Character"
        '
        'cboCustomCharacter
        '
        Me.cboCustomCharacter.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboCustomCharacter.Items.AddRange(New Object() {"!", """", "#", "$", "%", "&", "'", "(", ")", "*", "+", ",", "-", ".", "/", "0", "1", "2", "3", "4", "5", "6", "7", "8", "9", ":", ";", "<", "=", ">", "?", "@", "A", "B", "C", "D", "E", "F", "G", "H", "I", "J", "K", "L", "M", "N", "O", "P", "Q", "R", "S", "T", "U", "V", "W", "X", "Y", "Z", "[", "\", "]", "^", "_", "`", "a", "b", "c", "d", "e", "f", "g", "h", "i", "j", "k", "l", "m", "n", "o", "p", "q", "r", "s", "t", "u", "v", "w", "x", "y", "z", "{", "|", "}", "~"})
        Me.cboCustomCharacter.Location = New System.Drawing.Point(390, 65)
        Me.cboCustomCharacter.Name = "cboCustomCharacter"
        Me.cboCustomCharacter.Size = New System.Drawing.Size(60, 21)
        Me.cboCustomCharacter.TabIndex = 5
        '
        'dgDotCustomSymbol
        '
        Me.dgDotCustomSymbol.AllowUserToAddRows = False
        Me.dgDotCustomSymbol.AllowUserToDeleteRows = False
        Me.dgDotCustomSymbol.AllowUserToResizeColumns = False
        Me.dgDotCustomSymbol.AllowUserToResizeRows = False
        Me.dgDotCustomSymbol.BackgroundColor = System.Drawing.Color.White
        Me.dgDotCustomSymbol.ColumnHeadersVisible = False
        Me.dgDotCustomSymbol.Enabled = False
        Me.dgDotCustomSymbol.Location = New System.Drawing.Point(5, 95)
        Me.dgDotCustomSymbol.MultiSelect = False
        Me.dgDotCustomSymbol.Name = "dgDotCustomSymbol"
        Me.dgDotCustomSymbol.ReadOnly = True
        Me.dgDotCustomSymbol.RowHeadersVisible = False
        Me.dgDotCustomSymbol.RowTemplate.Height = 18
        Me.dgDotCustomSymbol.Size = New System.Drawing.Size(400, 260)
        Me.dgDotCustomSymbol.TabIndex = 6
        '
        'pnlStep1DotDensity
        '
        Me.pnlStep1DotDensity.AutoScroll = True
        Me.pnlStep1DotDensity.Controls.Add(Me.lblDotSymbol)
        Me.pnlStep1DotDensity.Controls.Add(Me.cboDotStyle)
        Me.pnlStep1DotDensity.Controls.Add(Me.lblDotColor)
        Me.pnlStep1DotDensity.Controls.Add(Me.nudDotSize)
        Me.pnlStep1DotDensity.Controls.Add(Me.pnlStep1DotOpacity)
        Me.pnlStep1DotDensity.Controls.Add(Me.lblDotValue)
        Me.pnlStep1DotDensity.Controls.Add(Me.txtDotValue)
        Me.pnlStep1DotDensity.Controls.Add(Me.lblCustomFont)
        Me.pnlStep1DotDensity.Controls.Add(Me.cboCustomFont)
        Me.pnlStep1DotDensity.Controls.Add(Me.lblCustomCharacter)
        Me.pnlStep1DotDensity.Controls.Add(Me.cboCustomCharacter)
        Me.pnlStep1DotDensity.Controls.Add(Me.dgDotCustomSymbol)
        Me.pnlStep1DotDensity.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlStep1DotDensity.Name = "pnlStep1DotDensity"
        Me.pnlStep1DotDensity.Size = New System.Drawing.Size(728, 462)
        Me.pnlStep1DotDensity.TabIndex = 2
        Me.pnlStep1DotDensity.Visible = False
        '
        'lblChartSize
        '
        Me.lblChartSize.AutoSize = True
        Me.lblChartSize.Location = New System.Drawing.Point(5, 9)
        Me.lblChartSize.Name = "lblChartSize"
        Me.lblChartSize.Text = "Size"
        '
        'tbChartSize
        '
        Me.tbChartSize.AutoSize = False
        Me.tbChartSize.Location = New System.Drawing.Point(80, 3)
        Me.tbChartSize.Maximum = 50
        Me.tbChartSize.Minimum = 1
        Me.tbChartSize.Name = "tbChartSize"
        Me.tbChartSize.Size = New System.Drawing.Size(150, 28)
        Me.tbChartSize.TabIndex = 0
        Me.tbChartSize.TickStyle = System.Windows.Forms.TickStyle.None
        Me.tbChartSize.Value = 13
        '
        'tbChartWidth
        '
        Me.tbChartWidth.AutoSize = False
        Me.tbChartWidth.Location = New System.Drawing.Point(235, 3)
        Me.tbChartWidth.Maximum = 30
        Me.tbChartWidth.Minimum = 1
        Me.tbChartWidth.Name = "tbChartWidth"
        Me.tbChartWidth.Size = New System.Drawing.Size(150, 28)
        Me.tbChartWidth.TabIndex = 1
        Me.tbChartWidth.TickStyle = System.Windows.Forms.TickStyle.None
        Me.tbChartWidth.Value = 8
        '
        'chkChartData
        '
        Me.chkChartData.Location = New System.Drawing.Point(395, 6)
        Me.chkChartData.Name = "chkChartData"
        Me.chkChartData.Size = New System.Drawing.Size(16, 18)
        Me.chkChartData.TabIndex = 2
        '
        'lblChartData
        '
        Me.lblChartData.AutoSize = True
        Me.lblChartData.Location = New System.Drawing.Point(413, 8)
        Me.lblChartData.Name = "lblChartData"
        Me.lblChartData.Text = "Show data"
        '
        'btnChartDataLabelEdit
        '
        Me.btnChartDataLabelEdit.Location = New System.Drawing.Point(500, 3)
        Me.btnChartDataLabelEdit.Name = "btnChartDataLabelEdit"
        Me.btnChartDataLabelEdit.Size = New System.Drawing.Size(80, 24)
        Me.btnChartDataLabelEdit.TabIndex = 3
        Me.btnChartDataLabelEdit.Text = "Data font"
        '
        'btnChartAxisLabelEdit
        '
        Me.btnChartAxisLabelEdit.Location = New System.Drawing.Point(585, 3)
        Me.btnChartAxisLabelEdit.Name = "btnChartAxisLabelEdit"
        Me.btnChartAxisLabelEdit.Size = New System.Drawing.Size(80, 24)
        Me.btnChartAxisLabelEdit.TabIndex = 4
        Me.btnChartAxisLabelEdit.Text = "Axis font"
        '
        'chkLeaderLine
        '
        Me.chkLeaderLine.Location = New System.Drawing.Point(5, 38)
        Me.chkLeaderLine.Name = "chkLeaderLine"
        Me.chkLeaderLine.Size = New System.Drawing.Size(110, 20)
        Me.chkLeaderLine.TabIndex = 5
        Me.chkLeaderLine.Text = "Leader line"
        '
        'lblLeaderColor
        '
        Me.lblLeaderColor.BackColor = System.Drawing.Color.Black
        Me.lblLeaderColor.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblLeaderColor.Cursor = System.Windows.Forms.Cursors.Hand
        Me.lblLeaderColor.Location = New System.Drawing.Point(125, 38)
        Me.lblLeaderColor.Name = "lblLeaderColor"
        Me.lblLeaderColor.Size = New System.Drawing.Size(20, 20)
        '
        'cboLeaderStyle
        '
        Me.cboLeaderStyle.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.cboLeaderStyle.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboLeaderStyle.Items.AddRange(New Object() {"0", "1", "2", "3", "4"})
        Me.cboLeaderStyle.Location = New System.Drawing.Point(147, 37)
        Me.cboLeaderStyle.Name = "cboLeaderStyle"
        Me.cboLeaderStyle.Size = New System.Drawing.Size(80, 21)
        Me.cboLeaderStyle.TabIndex = 6
        '
        'nudLeaderSize
        '
        Me.nudLeaderSize.Location = New System.Drawing.Point(229, 37)
        Me.nudLeaderSize.Maximum = New Decimal(New Integer() {10, 0, 0, 0})
        Me.nudLeaderSize.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.nudLeaderSize.Name = "nudLeaderSize"
        Me.nudLeaderSize.Size = New System.Drawing.Size(45, 20)
        Me.nudLeaderSize.TabIndex = 7
        Me.nudLeaderSize.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'btnChartReset
        '
        Me.btnChartReset.Location = New System.Drawing.Point(500, 35)
        Me.btnChartReset.Name = "btnChartReset"
        Me.btnChartReset.Size = New System.Drawing.Size(80, 24)
        Me.btnChartReset.TabIndex = 8
        Me.btnChartReset.Text = "Reset"
        '
        'lblStep1ChartGroupBy
        '
        Me.lblStep1ChartGroupBy.AutoSize = True
        Me.lblStep1ChartGroupBy.Location = New System.Drawing.Point(0, 7)
        Me.lblStep1ChartGroupBy.Name = "lblStep1ChartGroupBy"
        Me.lblStep1ChartGroupBy.Text = "Series by"
        '
        'cmbStep1ChartGroupBy
        '
        Me.cmbStep1ChartGroupBy.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbStep1ChartGroupBy.Location = New System.Drawing.Point(80, 3)
        Me.cmbStep1ChartGroupBy.Name = "cmbStep1ChartGroupBy"
        Me.cmbStep1ChartGroupBy.Size = New System.Drawing.Size(130, 21)
        Me.cmbStep1ChartGroupBy.TabIndex = 0
        '
        'lblStep1ChartSubgroups
        '
        Me.lblStep1ChartSubgroups.AutoSize = True
        Me.lblStep1ChartSubgroups.Location = New System.Drawing.Point(220, 7)
        Me.lblStep1ChartSubgroups.Name = "lblStep1ChartSubgroups"
        Me.lblStep1ChartSubgroups.Text = "Subgroup"
        Me.lblStep1ChartSubgroups.Visible = False
        '
        'cmbStep1ChartSubgroups
        '
        Me.cmbStep1ChartSubgroups.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbStep1ChartSubgroups.Location = New System.Drawing.Point(290, 3)
        Me.cmbStep1ChartSubgroups.Name = "cmbStep1ChartSubgroups"
        Me.cmbStep1ChartSubgroups.Size = New System.Drawing.Size(130, 21)
        Me.cmbStep1ChartSubgroups.TabIndex = 1
        Me.cmbStep1ChartSubgroups.Visible = False
        '
        'PnlStep1ChartGroupBy
        '
        Me.PnlStep1ChartGroupBy.Controls.Add(Me.lblStep1ChartGroupBy)
        Me.PnlStep1ChartGroupBy.Controls.Add(Me.cmbStep1ChartGroupBy)
        Me.PnlStep1ChartGroupBy.Controls.Add(Me.lblStep1ChartSubgroups)
        Me.PnlStep1ChartGroupBy.Controls.Add(Me.cmbStep1ChartSubgroups)
        Me.PnlStep1ChartGroupBy.Location = New System.Drawing.Point(5, 66)
        Me.PnlStep1ChartGroupBy.Name = "PnlStep1ChartGroupBy"
        Me.PnlStep1ChartGroupBy.Size = New System.Drawing.Size(425, 30)
        Me.PnlStep1ChartGroupBy.TabIndex = 9
        '
        'lvChart
        '
        Me.lvChart.CheckBoxes = True
        Me.lvChart.FullRowSelect = True
        Me.lvChart.Location = New System.Drawing.Point(5, 96)
        Me.lvChart.Name = "lvChart"
        Me.lvChart.Size = New System.Drawing.Size(425, 130)
        Me.lvChart.TabIndex = 10
        Me.lvChart.UseCompatibleStateImageBehavior = False
        Me.lvChart.View = System.Windows.Forms.View.Details
        '
        'lblPolyFillOpacity
        '
        Me.lblPolyFillOpacity.AutoSize = True
        Me.lblPolyFillOpacity.Location = New System.Drawing.Point(0, 6)
        Me.lblPolyFillOpacity.Name = "lblPolyFillOpacity"
        Me.lblPolyFillOpacity.Text = "Opacity"
        '
        'nudChartOpacity
        '
        Me.nudChartOpacity.Location = New System.Drawing.Point(70, 3)
        Me.nudChartOpacity.Name = "nudChartOpacity"
        Me.nudChartOpacity.Size = New System.Drawing.Size(50, 20)
        Me.nudChartOpacity.TabIndex = 0
        Me.nudChartOpacity.Value = New Decimal(New Integer() {100, 0, 0, 0})
        '
        'pnlStep1Opacity
        '
        Me.pnlStep1Opacity.Controls.Add(Me.lblPolyFillOpacity)
        Me.pnlStep1Opacity.Controls.Add(Me.nudChartOpacity)
        Me.pnlStep1Opacity.Location = New System.Drawing.Point(5, 230)
        Me.pnlStep1Opacity.Name = "pnlStep1Opacity"
        Me.pnlStep1Opacity.Size = New System.Drawing.Size(130, 28)
        Me.pnlStep1Opacity.TabIndex = 11
        '
        'rdbStep1ChartMRD
        '
        Me.rdbStep1ChartMRD.Location = New System.Drawing.Point(0, 0)
        Me.rdbStep1ChartMRD.Name = "rdbStep1ChartMRD"
        Me.rdbStep1ChartMRD.Size = New System.Drawing.Size(200, 20)
        Me.rdbStep1ChartMRD.TabIndex = 0
        Me.rdbStep1ChartMRD.Text = "Most recent"
        '
        'rdbStep1ChartTimeSeries
        '
        Me.rdbStep1ChartTimeSeries.Location = New System.Drawing.Point(0, 22)
        Me.rdbStep1ChartTimeSeries.Name = "rdbStep1ChartTimeSeries"
        Me.rdbStep1ChartTimeSeries.Size = New System.Drawing.Size(200, 20)
        Me.rdbStep1ChartTimeSeries.TabIndex = 1
        Me.rdbStep1ChartTimeSeries.Text = "Time series"
        '
        'TimePeriod
        '
        Me.TimePeriod.Text = "Time period"
        Me.TimePeriod.Width = 180
        '
        'rtlListStep1TimeSeries
        '
        Me.rtlListStep1TimeSeries.CheckBoxes = True
        Me.rtlListStep1TimeSeries.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.TimePeriod})
        Me.rtlListStep1TimeSeries.Location = New System.Drawing.Point(0, 45)
        Me.rtlListStep1TimeSeries.Name = "rtlListStep1TimeSeries"
        Me.rtlListStep1TimeSeries.Size = New System.Drawing.Size(210, 140)
        Me.rtlListStep1TimeSeries.TabIndex = 2
        Me.rtlListStep1TimeSeries.UseCompatibleStateImageBehavior = False
        Me.rtlListStep1TimeSeries.View = System.Windows.Forms.View.Details
        '
        'pnlStep1ChartTimeSeries
        '
        Me.pnlStep1ChartTimeSeries.Controls.Add(Me.rdbStep1ChartMRD)
        Me.pnlStep1ChartTimeSeries.Controls.Add(Me.rdbStep1ChartTimeSeries)
        Me.pnlStep1ChartTimeSeries.Controls.Add(Me.rtlListStep1TimeSeries)
        Me.pnlStep1ChartTimeSeries.Location = New System.Drawing.Point(440, 66)
        Me.pnlStep1ChartTimeSeries.Name = "pnlStep1ChartTimeSeries"
        Me.pnlStep1ChartTimeSeries.Size = New System.Drawing.Size(215, 190)
        Me.pnlStep1ChartTimeSeries.TabIndex = 12
        '
        'lblStep1ChartColumnGap
        '
        Me.lblStep1ChartColumnGap.AutoSize = True
        Me.lblStep1ChartColumnGap.Location = New System.Drawing.Point(0, 7)
        Me.lblStep1ChartColumnGap.Name = "lblStep1ChartColumnGap"
        Me.lblStep1ChartColumnGap.Text = "Series gap"
        '
        'cmbStep1ChartColumnGap
        '
        Me.cmbStep1ChartColumnGap.Location = New System.Drawing.Point(100, 3)
        Me.cmbStep1ChartColumnGap.Maximum = New Decimal(New Integer() {20, 0, 0, 0})
        Me.cmbStep1ChartColumnGap.Name = "cmbStep1ChartColumnGap"
        Me.cmbStep1ChartColumnGap.Size = New System.Drawing.Size(50, 20)
        Me.cmbStep1ChartColumnGap.TabIndex = 0
        '
        'pnlStep1BarChartSize
        '
        Me.pnlStep1BarChartSize.Controls.Add(Me.lblStep1ChartColumnGap)
        Me.pnlStep1BarChartSize.Controls.Add(Me.cmbStep1ChartColumnGap)
        Me.pnlStep1BarChartSize.Location = New System.Drawing.Point(5, 262)
        Me.pnlStep1BarChartSize.Name = "pnlStep1BarChartSize"
        Me.pnlStep1BarChartSize.Size = New System.Drawing.Size(160, 56)
        Me.pnlStep1BarChartSize.TabIndex = 13
        '
        'lblPieSize
        '
        Me.lblPieSize.AutoSize = True
        Me.lblPieSize.Location = New System.Drawing.Point(0, 0)
        Me.lblPieSize.Name = "lblPieSize"
        Me.lblPieSize.Text = "Size"
        '
        'rdBtnPieAutoSize
        '
        Me.rdBtnPieAutoSize.Location = New System.Drawing.Point(0, 20)
        Me.rdBtnPieAutoSize.Name = "rdBtnPieAutoSize"
        Me.rdBtnPieAutoSize.Size = New System.Drawing.Size(16, 20)
        Me.rdBtnPieAutoSize.TabIndex = 0
        '
        'lblStep1PieAutoSize
        '
        Me.lblStep1PieAutoSize.AutoSize = True
        Me.lblStep1PieAutoSize.Location = New System.Drawing.Point(18, 23)
        Me.lblStep1PieAutoSize.Name = "lblStep1PieAutoSize"
        Me.lblStep1PieAutoSize.Text = "Auto size"
        '
        'nudPieAutoSizeFactor
        '
        Me.nudPieAutoSizeFactor.DecimalPlaces = 1
        Me.nudPieAutoSizeFactor.Increment = New Decimal(New Integer() {1, 0, 0, 65536})
        Me.nudPieAutoSizeFactor.Location = New System.Drawing.Point(90, 20)
        Me.nudPieAutoSizeFactor.Maximum = New Decimal(New Integer() {10, 0, 0, 0})
        Me.nudPieAutoSizeFactor.Minimum = New Decimal(New Integer() {1, 0, 0, 65536})
        Me.nudPieAutoSizeFactor.Name = "nudPieAutoSizeFactor"
        Me.nudPieAutoSizeFactor.Size = New System.Drawing.Size(50, 20)
        Me.nudPieAutoSizeFactor.TabIndex = 1
        Me.nudPieAutoSizeFactor.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'rdBtnPieCustomSize
        '
        Me.rdBtnPieCustomSize.Location = New System.Drawing.Point(150, 20)
        Me.rdBtnPieCustomSize.Name = "rdBtnPieCustomSize"
        Me.rdBtnPieCustomSize.Size = New System.Drawing.Size(16, 20)
        Me.rdBtnPieCustomSize.TabIndex = 2
        '
        'lblChartCustomSize
        '
        Me.lblChartCustomSize.AutoSize = True
        Me.lblChartCustomSize.Location = New System.Drawing.Point(168, 23)
        Me.lblChartCustomSize.Name = "lblChartCustomSize"
        Me.lblChartCustomSize.Text = "Custom size"
        '
        'cmbStep1PieSize
        '
        Me.cmbStep1PieSize.Location = New System.Drawing.Point(255, 20)
        Me.cmbStep1PieSize.Maximum = New Decimal(New Integer() {200, 0, 0, 0})
        Me.cmbStep1PieSize.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.cmbStep1PieSize.Name = "cmbStep1PieSize"
        Me.cmbStep1PieSize.Size = New System.Drawing.Size(50, 20)
        Me.cmbStep1PieSize.TabIndex = 3
        Me.cmbStep1PieSize.Value = New Decimal(New Integer() {20, 0, 0, 0})
        '
        'pnlStep1ChartSize
        '
        Me.pnlStep1ChartSize.Controls.Add(Me.lblPieSize)
        Me.pnlStep1ChartSize.Controls.Add(Me.rdBtnPieAutoSize)
        Me.pnlStep1ChartSize.Controls.Add(Me.lblStep1PieAutoSize)
        Me.pnlStep1ChartSize.Controls.Add(Me.nudPieAutoSizeFactor)
        Me.pnlStep1ChartSize.Controls.Add(Me.rdBtnPieCustomSize)
        Me.pnlStep1ChartSize.Controls.Add(Me.lblChartCustomSize)
        Me.pnlStep1ChartSize.Controls.Add(Me.cmbStep1PieSize)
        Me.pnlStep1ChartSize.Location = New System.Drawing.Point(170, 262)
        Me.pnlStep1ChartSize.Name = "pnlStep1ChartSize"
        Me.pnlStep1ChartSize.Size = New System.Drawing.Size(310, 56)
        Me.pnlStep1ChartSize.TabIndex = 14
        '
        'chkStep1ChartShowAxis
        '
        Me.chkStep1ChartShowAxis.Location = New System.Drawing.Point(0, 3)
        Me.chkStep1ChartShowAxis.Name = "chkStep1ChartShowAxis"
        Me.chkStep1ChartShowAxis.Size = New System.Drawing.Size(16, 20)
        Me.chkStep1ChartShowAxis.TabIndex = 0
        '
        'lblStep1ChartShowAxis
        '
        Me.lblStep1ChartShowAxis.AutoSize = True
        Me.lblStep1ChartShowAxis.Location = New System.Drawing.Point(18, 6)
        Me.lblStep1ChartShowAxis.Name = "lblStep1ChartShowAxis"
        Me.lblStep1ChartShowAxis.Text = "Show axis"
        '
        'lblChartAxisColor
        '
        Me.lblChartAxisColor.BackColor = System.Drawing.Color.Black
        Me.lblChartAxisColor.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblChartAxisColor.Cursor = System.Windows.Forms.Cursors.Hand
        Me.lblChartAxisColor.Location = New System.Drawing.Point(110, 3)
        Me.lblChartAxisColor.Name = "lblChartAxisColor"
        Me.lblChartAxisColor.Size = New System.Drawing.Size(20, 20)
        '
        'lblStep1ChartDecimals
        '
        Me.lblStep1ChartDecimals.AutoSize = True
        Me.lblStep1ChartDecimals.Location = New System.Drawing.Point(0, 32)
        Me.lblStep1ChartDecimals.Name = "lblStep1ChartDecimals"
        Me.lblStep1ChartDecimals.Text = "Decimals"
        '
        'cmbChartRoundDecimals
        '
        Me.cmbChartRoundDecimals.Location = New System.Drawing.Point(70, 29)
        Me.cmbChartRoundDecimals.Maximum = New Decimal(New Integer() {5, 0, 0, 0})
        Me.cmbChartRoundDecimals.Name = "cmbChartRoundDecimals"
        Me.cmbChartRoundDecimals.Size = New System.Drawing.Size(45, 20)
        Me.cmbChartRoundDecimals.TabIndex = 1
        '
        'lblChartLineThickness
        '
        Me.lblChartLineThickness.AutoSize = True
        Me.lblChartLineThickness.Location = New System.Drawing.Point(125, 32)
        Me.lblChartLineThickness.Name = "lblChartLineThickness"
        Me.lblChartLineThickness.Text = "Line thickness"
        '
        'cmbChartLineThickness
        '
        Me.cmbChartLineThickness.Location = New System.Drawing.Point(215, 29)
        Me.cmbChartLineThickness.Maximum = New Decimal(New Integer() {10, 0, 0, 0})
        Me.cmbChartLineThickness.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.cmbChartLineThickness.Name = "cmbChartLineThickness"
        Me.cmbChartLineThickness.Size = New System.Drawing.Size(45, 20)
        Me.cmbChartLineThickness.TabIndex = 2
        Me.cmbChartLineThickness.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'pnlStep1ChartAxis
        '
        Me.pnlStep1ChartAxis.Controls.Add(Me.chkStep1ChartShowAxis)
        Me.pnlStep1ChartAxis.Controls.Add(Me.lblStep1ChartShowAxis)
        Me.pnlStep1ChartAxis.Controls.Add(Me.lblChartAxisColor)
        Me.pnlStep1ChartAxis.Controls.Add(Me.lblStep1ChartDecimals)
        Me.pnlStep1ChartAxis.Controls.Add(Me.cmbChartRoundDecimals)
        Me.pnlStep1ChartAxis.Controls.Add(Me.lblChartLineThickness)
        Me.pnlStep1ChartAxis.Controls.Add(Me.cmbChartLineThickness)
        Me.pnlStep1ChartAxis.Location = New System.Drawing.Point(485, 262)
        Me.pnlStep1ChartAxis.Name = "pnlStep1ChartAxis"
        Me.pnlStep1ChartAxis.Size = New System.Drawing.Size(270, 56)
        Me.pnlStep1ChartAxis.TabIndex = 15
        '
        'chkStep1ChartAreas
        '
        Me.chkStep1ChartAreas.Checked = True
        Me.chkStep1ChartAreas.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkStep1ChartAreas.Location = New System.Drawing.Point(665, 66)
        Me.chkStep1ChartAreas.Name = "chkStep1ChartAreas"
        Me.chkStep1ChartAreas.Size = New System.Drawing.Size(200, 20)
        Me.chkStep1ChartAreas.TabIndex = 16
        Me.chkStep1ChartAreas.Text = "Areas"
        '
        'ColumnHeaderChartAreas
        '
        Me.ColumnHeaderChartAreas.Text = "Area name"
        Me.ColumnHeaderChartAreas.Width = 180
        '
        'lstExcludeChartAreas
        '
        Me.lstExcludeChartAreas.CheckBoxes = True
        Me.lstExcludeChartAreas.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeaderChartAreas})
        Me.lstExcludeChartAreas.Location = New System.Drawing.Point(665, 90)
        Me.lstExcludeChartAreas.Name = "lstExcludeChartAreas"
        Me.lstExcludeChartAreas.Size = New System.Drawing.Size(205, 166)
        Me.lstExcludeChartAreas.TabIndex = 17
        Me.lstExcludeChartAreas.UseCompatibleStateImageBehavior = False
        Me.lstExcludeChartAreas.View = System.Windows.Forms.View.Details
        '
        'picBoxStep1Chart
        '
        Me.picBoxStep1Chart.Location = New System.Drawing.Point(880, 3)
        Me.picBoxStep1Chart.Name = "picBoxStep1Chart"
        Me.picBoxStep1Chart.Size = New System.Drawing.Size(60, 60)
        Me.picBoxStep1Chart.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.picBoxStep1Chart.TabStop = False
        '
        'pnlStep1ChartSetting
        '
        Me.pnlStep1ChartSetting.AutoScroll = True
        Me.pnlStep1ChartSetting.Controls.Add(Me.lblChartSize)
        Me.pnlStep1ChartSetting.Controls.Add(Me.tbChartSize)
        Me.pnlStep1ChartSetting.Controls.Add(Me.tbChartWidth)
        Me.pnlStep1ChartSetting.Controls.Add(Me.chkChartData)
        Me.pnlStep1ChartSetting.Controls.Add(Me.lblChartData)
        Me.pnlStep1ChartSetting.Controls.Add(Me.btnChartDataLabelEdit)
        Me.pnlStep1ChartSetting.Controls.Add(Me.btnChartAxisLabelEdit)
        Me.pnlStep1ChartSetting.Controls.Add(Me.chkLeaderLine)
        Me.pnlStep1ChartSetting.Controls.Add(Me.lblLeaderColor)
        Me.pnlStep1ChartSetting.Controls.Add(Me.cboLeaderStyle)
        Me.pnlStep1ChartSetting.Controls.Add(Me.nudLeaderSize)
        Me.pnlStep1ChartSetting.Controls.Add(Me.btnChartReset)
        Me.pnlStep1ChartSetting.Controls.Add(Me.PnlStep1ChartGroupBy)
        Me.pnlStep1ChartSetting.Controls.Add(Me.lvChart)
        Me.pnlStep1ChartSetting.Controls.Add(Me.pnlStep1Opacity)
        Me.pnlStep1ChartSetting.Controls.Add(Me.pnlStep1ChartTimeSeries)
        Me.pnlStep1ChartSetting.Controls.Add(Me.pnlStep1BarChartSize)
        Me.pnlStep1ChartSetting.Controls.Add(Me.pnlStep1ChartSize)
        Me.pnlStep1ChartSetting.Controls.Add(Me.pnlStep1ChartAxis)
        Me.pnlStep1ChartSetting.Controls.Add(Me.chkStep1ChartAreas)
        Me.pnlStep1ChartSetting.Controls.Add(Me.lstExcludeChartAreas)
        Me.pnlStep1ChartSetting.Controls.Add(Me.picBoxStep1Chart)
        Me.pnlStep1ChartSetting.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlStep1ChartSetting.Name = "pnlStep1ChartSetting"
        Me.pnlStep1ChartSetting.Size = New System.Drawing.Size(728, 462)
        Me.pnlStep1ChartSetting.TabIndex = 3
        Me.pnlStep1ChartSetting.Visible = False
        '
        'pnlStep1
        '
        Me.pnlStep1.Controls.Add(Me.pnlStep1ColorSetting)
        Me.pnlStep1.Controls.Add(Me.pnlStep1DotDensity)
        Me.pnlStep1.Controls.Add(Me.pnlStep1ChartSetting)
        Me.pnlStep1.Controls.Add(Me.pnlStep1Theme)
        Me.pnlStep1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlStep1.Name = "pnlStep1"
        Me.pnlStep1.Size = New System.Drawing.Size(728, 592)
        Me.pnlStep1.TabIndex = 2
        Me.pnlStep1.Visible = False
        '
        'lblFontSetting
        '
        Me.lblFontSetting.AutoSize = True
        Me.lblFontSetting.Location = New System.Drawing.Point(5, 9)
        Me.lblFontSetting.Name = "lblFontSetting"
        Me.lblFontSetting.Text = "Template"
        '
        'cmbFontTemplate
        '
        Me.cmbFontTemplate.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbFontTemplate.Location = New System.Drawing.Point(80, 5)
        Me.cmbFontTemplate.Name = "cmbFontTemplate"
        Me.cmbFontTemplate.Size = New System.Drawing.Size(200, 21)
        Me.cmbFontTemplate.TabIndex = 0
        '
        'btnFontNew
        '
        Me.btnFontNew.Location = New System.Drawing.Point(290, 4)
        Me.btnFontNew.Name = "btnFontNew"
        Me.btnFontNew.Size = New System.Drawing.Size(60, 24)
        Me.btnFontNew.TabIndex = 1
        Me.btnFontNew.Text = "New"
        '
        'btnFontSave
        '
        Me.btnFontSave.Location = New System.Drawing.Point(355, 4)
        Me.btnFontSave.Name = "btnFontSave"
        Me.btnFontSave.Size = New System.Drawing.Size(60, 24)
        Me.btnFontSave.TabIndex = 2
        Me.btnFontSave.Text = "Save"
        '
        'btnFontDelete
        '
        Me.btnFontDelete.Location = New System.Drawing.Point(420, 4)
        Me.btnFontDelete.Name = "btnFontDelete"
        Me.btnFontDelete.Size = New System.Drawing.Size(60, 24)
        Me.btnFontDelete.TabIndex = 3
        Me.btnFontDelete.Text = "Delete"
        '
        'lblFontItem
        '
        Me.lblFontItem.AutoSize = True
        Me.lblFontItem.Location = New System.Drawing.Point(500, 9)
        Me.lblFontItem.Name = "lblFontItem"
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.lblFontSetting)
        Me.GroupBox1.Controls.Add(Me.cmbFontTemplate)
        Me.GroupBox1.Controls.Add(Me.btnFontNew)
        Me.GroupBox1.Controls.Add(Me.btnFontSave)
        Me.GroupBox1.Controls.Add(Me.btnFontDelete)
        Me.GroupBox1.Controls.Add(Me.lblFontItem)
        Me.GroupBox1.Dock = System.Windows.Forms.DockStyle.Top
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(728, 34)
        Me.GroupBox1.TabIndex = 0
        '
        'lvFontItem
        '
        Me.lvFontItem.Dock = System.Windows.Forms.DockStyle.Left
        Me.lvFontItem.FullRowSelect = True
        Me.lvFontItem.HideSelection = False
        Me.lvFontItem.MultiSelect = False
        Me.lvFontItem.Name = "lvFontItem"
        Me.lvFontItem.Size = New System.Drawing.Size(180, 558)
        Me.lvFontItem.TabIndex = 1
        Me.lvFontItem.UseCompatibleStateImageBehavior = False
        Me.lvFontItem.View = System.Windows.Forms.View.Details
        '
        'Splitter6
        '
        Me.Splitter6.Location = New System.Drawing.Point(180, 34)
        Me.Splitter6.Dock = System.Windows.Forms.DockStyle.Left
        Me.Splitter6.Name = "Splitter6"
        Me.Splitter6.Size = New System.Drawing.Size(4, 558)
        Me.Splitter6.TabStop = False
        '
        'lblTitle
        '
        Me.lblTitle.AutoSize = True
        Me.lblTitle.Location = New System.Drawing.Point(0, 3)
        Me.lblTitle.Name = "lblTitle"
        Me.lblTitle.Text = "Title"
        '
        'txtTitle
        '
        Me.txtTitle.Location = New System.Drawing.Point(0, 22)
        Me.txtTitle.Name = "txtTitle"
        Me.txtTitle.Size = New System.Drawing.Size(480, 20)
        Me.txtTitle.TabIndex = 0
        '
        'pnlStep2Title
        '
        Me.pnlStep2Title.Controls.Add(Me.lblTitle)
        Me.pnlStep2Title.Controls.Add(Me.txtTitle)
        Me.pnlStep2Title.Location = New System.Drawing.Point(10, 10)
        Me.pnlStep2Title.Name = "pnlStep2Title"
        Me.pnlStep2Title.Size = New System.Drawing.Size(490, 70)
        Me.pnlStep2Title.TabIndex = 0
        '
        'lblSubTitle
        '
        Me.lblSubTitle.AutoSize = True
        Me.lblSubTitle.Location = New System.Drawing.Point(0, 3)
        Me.lblSubTitle.Name = "lblSubTitle"
        Me.lblSubTitle.Text = "Subtitle"
        '
        'txtSubtitle
        '
        Me.txtSubtitle.Location = New System.Drawing.Point(0, 22)
        Me.txtSubtitle.Name = "txtSubtitle"
        Me.txtSubtitle.Size = New System.Drawing.Size(480, 20)
        Me.txtSubtitle.TabIndex = 0
        '
        'pnlStep2SubTitle
        '
        Me.pnlStep2SubTitle.Controls.Add(Me.lblSubTitle)
        Me.pnlStep2SubTitle.Controls.Add(Me.txtSubtitle)
        Me.pnlStep2SubTitle.Location = New System.Drawing.Point(10, 10)
        Me.pnlStep2SubTitle.Name = "pnlStep2SubTitle"
        Me.pnlStep2SubTitle.Size = New System.Drawing.Size(490, 70)
        Me.pnlStep2SubTitle.TabIndex = 1
        Me.pnlStep2SubTitle.Visible = False
        '
        'lblDisclaimer
        '
        Me.lblDisclaimer.AutoSize = True
        Me.lblDisclaimer.Location = New System.Drawing.Point(0, 3)
        Me.lblDisclaimer.Name = "lblDisclaimer"
        Me.lblDisclaimer.Text = "Disclaimer"
        '
        'txtDisclaimer
        '
        Me.txtDisclaimer.Location = New System.Drawing.Point(0, 22)
        Me.txtDisclaimer.Multiline = True
        Me.txtDisclaimer.Name = "txtDisclaimer"
        Me.txtDisclaimer.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtDisclaimer.Size = New System.Drawing.Size(480, 44)
        Me.txtDisclaimer.TabIndex = 0
        '
        'pnlStep2Disclaimer
        '
        Me.pnlStep2Disclaimer.Controls.Add(Me.lblDisclaimer)
        Me.pnlStep2Disclaimer.Controls.Add(Me.txtDisclaimer)
        Me.pnlStep2Disclaimer.Location = New System.Drawing.Point(10, 10)
        Me.pnlStep2Disclaimer.Name = "pnlStep2Disclaimer"
        Me.pnlStep2Disclaimer.Size = New System.Drawing.Size(490, 70)
        Me.pnlStep2Disclaimer.TabIndex = 2
        Me.pnlStep2Disclaimer.Visible = False
        '
        'chkShowLegendCaption
        '
        Me.chkShowLegendCaption.Location = New System.Drawing.Point(0, 0)
        Me.chkShowLegendCaption.Name = "chkShowLegendCaption"
        Me.chkShowLegendCaption.Size = New System.Drawing.Size(240, 20)
        Me.chkShowLegendCaption.TabIndex = 0
        Me.chkShowLegendCaption.Text = "Caption"
        '
        'chkShowLegendRange
        '
        Me.chkShowLegendRange.Location = New System.Drawing.Point(0, 22)
        Me.chkShowLegendRange.Name = "chkShowLegendRange"
        Me.chkShowLegendRange.Size = New System.Drawing.Size(240, 20)
        Me.chkShowLegendRange.TabIndex = 1
        Me.chkShowLegendRange.Text = "Range"
        '
        'chkShowMissingLegend
        '
        Me.chkShowMissingLegend.Location = New System.Drawing.Point(0, 44)
        Me.chkShowMissingLegend.Name = "chkShowMissingLegend"
        Me.chkShowMissingLegend.Size = New System.Drawing.Size(240, 20)
        Me.chkShowMissingLegend.TabIndex = 2
        '
        'pnlStep2LegendOptions
        '
        Me.pnlStep2LegendOptions.Controls.Add(Me.chkShowLegendCaption)
        Me.pnlStep2LegendOptions.Controls.Add(Me.chkShowLegendRange)
        Me.pnlStep2LegendOptions.Controls.Add(Me.chkShowMissingLegend)
        Me.pnlStep2LegendOptions.Location = New System.Drawing.Point(10, 10)
        Me.pnlStep2LegendOptions.Name = "pnlStep2LegendOptions"
        Me.pnlStep2LegendOptions.Size = New System.Drawing.Size(490, 70)
        Me.pnlStep2LegendOptions.TabIndex = 3
        Me.pnlStep2LegendOptions.Visible = False
        '
        'ToolBarFormatControl1
        '
        Me.ToolBarFormatControl1.Location = New System.Drawing.Point(0, 0)
        Me.ToolBarFormatControl1.Name = "ToolBarFormatControl1"
        Me.ToolBarFormatControl1.Size = New System.Drawing.Size(480, 70)
        Me.ToolBarFormatControl1.TabIndex = 0
        '
        'lblFontColor
        '
        Me.lblFontColor.AutoSize = True
        Me.lblFontColor.Location = New System.Drawing.Point(0, 78)
        Me.lblFontColor.Name = "lblFontColor"
        Me.lblFontColor.Text = "Colour"
        '
        'lblFontForeColor
        '
        Me.lblFontForeColor.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblFontForeColor.Location = New System.Drawing.Point(80, 75)
        Me.lblFontForeColor.Name = "lblFontForeColor"
        Me.lblFontForeColor.Size = New System.Drawing.Size(20, 20)
        '
        'chkFootnote
        '
        Me.chkFootnote.Location = New System.Drawing.Point(0, 104)
        Me.chkFootnote.Name = "chkFootnote"
        Me.chkFootnote.Size = New System.Drawing.Size(140, 20)
        Me.chkFootnote.TabIndex = 1
        Me.chkFootnote.Text = "Footnotes"
        '
        'chkScale
        '
        Me.chkScale.Location = New System.Drawing.Point(150, 104)
        Me.chkScale.Name = "chkScale"
        Me.chkScale.Size = New System.Drawing.Size(140, 20)
        Me.chkScale.TabIndex = 2
        Me.chkScale.Text = "Scale"
        '
        'pnlStep2FormatInner
        '
        Me.pnlStep2FormatInner.Controls.Add(Me.ToolBarFormatControl1)
        Me.pnlStep2FormatInner.Controls.Add(Me.lblFontColor)
        Me.pnlStep2FormatInner.Controls.Add(Me.lblFontForeColor)
        Me.pnlStep2FormatInner.Controls.Add(Me.chkFootnote)
        Me.pnlStep2FormatInner.Controls.Add(Me.chkScale)
        Me.pnlStep2FormatInner.Location = New System.Drawing.Point(10, 90)
        Me.pnlStep2FormatInner.Name = "pnlStep2FormatInner"
        Me.pnlStep2FormatInner.Size = New System.Drawing.Size(490, 130)
        Me.pnlStep2FormatInner.TabIndex = 4
        '
        'lblFontName, cboFontName, lblFontStyle, cboFontStyle, lblFontSize, nudFontSize
        '
        Me.lblFontName.Name = "lblFontName"
        Me.lblFontName.Visible = False
        Me.cboFontName.Name = "cboFontName"
        Me.cboFontName.Visible = False
        Me.lblFontStyle.Name = "lblFontStyle"
        Me.lblFontStyle.Visible = False
        Me.cboFontStyle.Name = "cboFontStyle"
        Me.cboFontStyle.Visible = False
        Me.lblFontSize.Name = "lblFontSize"
        Me.lblFontSize.Visible = False
        Me.nudFontSize.Name = "nudFontSize"
        Me.nudFontSize.Visible = False
        '
        'pnlStep2Format
        '
        Me.pnlStep2Format.AutoScroll = True
        Me.pnlStep2Format.Controls.Add(Me.pnlStep2Title)
        Me.pnlStep2Format.Controls.Add(Me.pnlStep2SubTitle)
        Me.pnlStep2Format.Controls.Add(Me.pnlStep2Disclaimer)
        Me.pnlStep2Format.Controls.Add(Me.pnlStep2LegendOptions)
        Me.pnlStep2Format.Controls.Add(Me.pnlStep2FormatInner)
        Me.pnlStep2Format.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlStep2Format.Name = "pnlStep2Format"
        Me.pnlStep2Format.TabIndex = 0
        '
        'tbFormat
        '
        Me.tbFormat.Controls.Add(Me.pnlStep2Format)
        Me.tbFormat.Name = "tbFormat"
        Me.tbFormat.Text = "Format"
        '
        'tbFormatControl
        '
        Me.tbFormatControl.Controls.Add(Me.tbFormat)
        Me.tbFormatControl.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tbFormatControl.Name = "tbFormatControl"
        Me.tbFormatControl.SelectedIndex = 0
        Me.tbFormatControl.TabIndex = 2
        '
        'pnlStep2
        '
        Me.pnlStep2.Controls.Add(Me.tbFormatControl)
        Me.pnlStep2.Controls.Add(Me.Splitter6)
        Me.pnlStep2.Controls.Add(Me.lvFontItem)
        Me.pnlStep2.Controls.Add(Me.GroupBox1)
        Me.pnlStep2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlStep2.Name = "pnlStep2"
        Me.pnlStep2.Size = New System.Drawing.Size(728, 592)
        Me.pnlStep2.TabIndex = 3
        Me.pnlStep2.Visible = False
        '
        'workbookInterface
        '
        Me.workbookInterface.Dock = System.Windows.Forms.DockStyle.Fill
        Me.workbookInterface.Name = "workbookInterface"
        Me.workbookInterface.TabIndex = 0
        '
        'gbExcel
        '
        Me.gbExcel.Controls.Add(Me.workbookInterface)
        Me.gbExcel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.gbExcel.Name = "gbExcel"
        Me.gbExcel.TabIndex = 0
        Me.gbExcel.TabStop = False
        '
        'pnlStep4
        '
        Me.pnlStep4.Controls.Add(Me.gbExcel)
        Me.pnlStep4.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlStep4.Name = "pnlStep4"
        Me.pnlStep4.Size = New System.Drawing.Size(728, 592)
        Me.pnlStep4.TabIndex = 5
        Me.pnlStep4.Visible = False
        '
        'lblGallery
        '
        Me.lblGallery.AutoSize = True
        Me.lblGallery.Location = New System.Drawing.Point(10, 15)
        Me.lblGallery.Name = "lblGallery"
        Me.lblGallery.Text = "Gallery location"
        '
        'txtGallery
        '
        Me.txtGallery.Location = New System.Drawing.Point(10, 35)
        Me.txtGallery.Name = "txtGallery"
        Me.txtGallery.Size = New System.Drawing.Size(400, 20)
        Me.txtGallery.TabIndex = 0
        '
        'btnGallery
        '
        Me.btnGallery.Location = New System.Drawing.Point(415, 33)
        Me.btnGallery.Name = "btnGallery"
        Me.btnGallery.Size = New System.Drawing.Size(30, 24)
        Me.btnGallery.TabIndex = 1
        Me.btnGallery.Text = "..."
        '
        'lblPresentation
        '
        Me.lblPresentation.AutoSize = True
        Me.lblPresentation.Location = New System.Drawing.Point(10, 65)
        Me.lblPresentation.Name = "lblPresentation"
        Me.lblPresentation.Text = "Presentation name"
        '
        'txtPresentation
        '
        Me.txtPresentation.Location = New System.Drawing.Point(10, 85)
        Me.txtPresentation.Name = "txtPresentation"
        Me.txtPresentation.Size = New System.Drawing.Size(400, 20)
        Me.txtPresentation.TabIndex = 2
        '
        'lstGallery
        '
        Me.lstGallery.Location = New System.Drawing.Point(10, 115)
        Me.lstGallery.Name = "lstGallery"
        Me.lstGallery.Size = New System.Drawing.Size(435, 250)
        Me.lstGallery.TabIndex = 3
        '
        'pnlStep5
        '
        Me.pnlStep5.Controls.Add(Me.lblGallery)
        Me.pnlStep5.Controls.Add(Me.txtGallery)
        Me.pnlStep5.Controls.Add(Me.btnGallery)
        Me.pnlStep5.Controls.Add(Me.lblPresentation)
        Me.pnlStep5.Controls.Add(Me.txtPresentation)
        Me.pnlStep5.Controls.Add(Me.lstGallery)
        Me.pnlStep5.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlStep5.Name = "pnlStep5"
        Me.pnlStep5.Size = New System.Drawing.Size(728, 592)
        Me.pnlStep5.TabIndex = 6
        Me.pnlStep5.Visible = False
        '
        'pnlLegendLeft (holds the step panels, so bringing one to the front leaves the toolbar in place)
        '
        Me.pnlLegendLeft.Controls.Add(Me.pnlStep5)
        Me.pnlLegendLeft.Controls.Add(Me.pnlStep4)
        Me.pnlLegendLeft.Controls.Add(Me.pnlStep3)
        Me.pnlLegendLeft.Controls.Add(Me.pnlStep2)
        Me.pnlLegendLeft.Controls.Add(Me.pnlStep1)
        Me.pnlLegendLeft.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlLegendLeft.Name = "pnlLegendLeft"
        Me.pnlLegendLeft.Size = New System.Drawing.Size(728, 592)
        Me.pnlLegendLeft.TabIndex = 2
        '
        'pnlMap
        '
        Me.pnlMap.Controls.Add(Me.pnlLegendLeft)
        Me.pnlMap.Controls.Add(Me.pnlTimeArea)
        Me.pnlMap.Controls.Add(Me.pnlToolBar)
        Me.pnlMap.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlMap.Name = "pnlMap"
        Me.pnlMap.Size = New System.Drawing.Size(728, 624)
        Me.pnlMap.TabIndex = 3
        '
        'cmLayer
        '
        Me.cmLayer.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuMoveLayer, Me.MenuItem3, Me.mnuZoomToLayer, Me.MenuItem6, Me.mnuLabelSettings, Me.mnuLayerSettings, Me.mnuCFLEdit, Me.MenuItem8, Me.mnuDelete})
        '
        'mnuMoveLayer
        '
        Me.mnuMoveLayer.Index = 0
        Me.mnuMoveLayer.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuTop, Me.mnuUp, Me.mnuDown, Me.mnuBottom})
        Me.mnuMoveLayer.Text = "Move"
        '
        'mnuTop
        '
        Me.mnuTop.Index = 0
        Me.mnuTop.Text = "Move to top"
        '
        'mnuUp
        '
        Me.mnuUp.Index = 1
        Me.mnuUp.Text = "Move up"
        '
        'mnuDown
        '
        Me.mnuDown.Index = 2
        Me.mnuDown.Text = "Move down"
        '
        'mnuBottom
        '
        Me.mnuBottom.Index = 3
        Me.mnuBottom.Text = "Move to bottom"
        '
        'MenuItem3
        '
        Me.MenuItem3.Index = 1
        Me.MenuItem3.Text = "-"
        '
        'mnuZoomToLayer
        '
        Me.mnuZoomToLayer.Index = 2
        Me.mnuZoomToLayer.Text = "Zoom to layer"
        '
        'MenuItem6
        '
        Me.MenuItem6.Index = 3
        Me.MenuItem6.Text = "-"
        '
        'mnuLabelSettings
        '
        Me.mnuLabelSettings.Index = 4
        Me.mnuLabelSettings.Text = "Edit label"
        '
        'mnuLayerSettings
        '
        Me.mnuLayerSettings.Index = 5
        Me.mnuLayerSettings.Text = "Layer settings"
        '
        'mnuCFLEdit
        '
        Me.mnuCFLEdit.Index = 6
        Me.mnuCFLEdit.Text = "Edit"
        '
        'MenuItem8
        '
        Me.MenuItem8.Index = 7
        Me.MenuItem8.Text = "-"
        '
        'mnuDelete
        '
        Me.mnuDelete.Index = 8
        Me.mnuDelete.Text = "Delete"
        '
        'MenuItem11, ToolBarButton1 .. ToolBarButton9 (separators)
        '
        Me.MenuItem11.Text = "-"
        Me.ToolBarButton1.Style = System.Windows.Forms.ToolBarButtonStyle.Separator
        Me.ToolBarButton2.Style = System.Windows.Forms.ToolBarButtonStyle.Separator
        Me.ToolBarButton3.Style = System.Windows.Forms.ToolBarButtonStyle.Separator
        Me.ToolBarButton4.Style = System.Windows.Forms.ToolBarButtonStyle.Separator
        Me.ToolBarButton8.Style = System.Windows.Forms.ToolBarButtonStyle.Separator
        Me.ToolBarButton9.Style = System.Windows.Forms.ToolBarButtonStyle.Separator
        '
        'SaveDlg
        '
        Me.SaveDlg.OverwritePrompt = False
        '
        'frmMap
        '
        Me.ClientSize = New System.Drawing.Size(1000, 700)
        Me.Controls.Add(Me.pnlMap)
        Me.Controls.Add(Me.pnlLegendRight)
        Me.Controls.Add(Me.Splitter1)
        Me.Controls.Add(Me.pnlLegend)
        Me.Controls.Add(Me.pnlBottomPopup)
        Me.Controls.Add(Me.pnlBottomClose)
        Me.Controls.Add(Me.pnlBottomNavigation)
        Me.Controls.Add(Me.DI5_NavBar)
        Me.KeyPreview = True
        Me.Name = "frmMap"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Map"
        Me.pnlBottomClose.ResumeLayout(False)
        Me.pnlBottomPopup.ResumeLayout(False)
        Me.pnlLegend.ResumeLayout(False)
        Me.pnlMap.ResumeLayout(False)
        Me.pnlStep1.ResumeLayout(False)
        Me.pnlStep2.ResumeLayout(False)
        Me.pnlStep3.ResumeLayout(False)
        CType(Me.picMap, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dgvColorLegend, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dgDotCustomSymbol, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.tbChartSize, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.tbChartWidth, System.ComponentModel.ISupportInitialize).EndInit()
        Me.xptbsWizard.IsExpanded = False
        Me.xptbsIndicators.IsExpanded = False
        Me.xptbsLayers.IsExpanded = False
        Me.ResumeLayout(False)

    End Sub

End Class
