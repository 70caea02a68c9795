<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmGraphWizard
    Inherits GaltaRio.UC.DI_UCRTLControl.RTLForm

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modifed using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmGraphWizard))
        Me.pnlStep4 = New GaltaRio.UC.DI_UCRTLControl.RTLPanel
        Me.lblGalleryLocation = New System.Windows.Forms.Label
        Me.lblPresentationName = New System.Windows.Forms.Label
        Me.lstFiles = New System.Windows.Forms.ListBox
        Me.txtFileName = New System.Windows.Forms.TextBox
        Me.btnBrowse = New System.Windows.Forms.Button
        Me.txtGalleryLocation = New System.Windows.Forms.TextBox
        Me.pnlNavigation = New GaltaRio.UC.DI_UCRTLControl.RTLPanel
        Me.NvBar = New GaltaRio.UC.DI_UCNavigationBarControl.DI5_NavigationBar
        Me.pnlStep1 = New GaltaRio.UC.DI_UCRTLControl.RTLPanel
        Me.pnlS1RowPrvw = New GaltaRio.UC.DI_UCRTLControl.RTLPanel
        Me.pnlPreview = New GaltaRio.UC.DI_UCRTLControl.RTLPanel
        Me.lstPreview = New GaltaRio.UC.DI_UCRTLControl.RTLListView
        Me.pnlS1PreviewGrad2 = New System.Windows.Forms.Panel
        Me.pnlS1PrviewGrad1 = New System.Windows.Forms.Panel
        Me.pnlS1PreviewTop = New GaltaRio.UC.DI_UCRTLControl.RTLPanel
        Me.spltRowPreview = New GaltaRio.UC.DI_UCRTLControl.RTLSplitter
        Me.pnlRows = New GaltaRio.UC.DI_UCRTLControl.RTLPanel
        Me.lstRows = New GaltaRio.UC.DI_UCRTLControl.RTLListView
        Me.pnlS1RowsGrad2 = New System.Windows.Forms.Panel
        Me.pnlS1RowsGrad1 = New System.Windows.Forms.Panel
        Me.pnlS1RowsTop = New GaltaRio.UC.DI_UCRTLControl.RTLPanel
        Me.lblRowsHeader = New GaltaRio.UC.DI_UCLabelPanelControl.DI5_LabelPanel
        Me.btnRowRemove = New GaltaRio.UC.DI_UCXPControl.DI5_HoverGradientButton
        Me.btnRowRemoveAll = New GaltaRio.UC.DI_UCXPControl.DI5_HoverGradientButton
        Me.lblRowsSortSep = New System.Windows.Forms.Label
        Me.btnRowSortUp = New GaltaRio.UC.DI_UCXPControl.DI5_HoverGradientButton
        Me.btnRowSortDown = New GaltaRio.UC.DI_UCXPControl.DI5_HoverGradientButton
        Me.spltBottom = New GaltaRio.UC.DI_UCRTLControl.RTLSplitter
        Me.spltTopBottom = New GaltaRio.UC.DI_UCRTLControl.RTLSplitter
        Me.pnlS1AvlCol = New GaltaRio.UC.DI_UCRTLControl.RTLPanel
        Me.pnlCol = New GaltaRio.UC.DI_UCRTLControl.RTLPanel
        Me.lstColumns = New GaltaRio.UC.DI_UCRTLControl.RTLListView
        Me.pnlS1ColsGrad2 = New System.Windows.Forms.Panel
        Me.pnlS1ColsGrad1 = New System.Windows.Forms.Panel
        Me.pnlS1ColsTop = New GaltaRio.UC.DI_UCRTLControl.RTLPanel
        Me.lblColsHeader = New GaltaRio.UC.DI_UCLabelPanelControl.DI5_LabelPanel
        Me.btnColRemove = New GaltaRio.UC.DI_UCXPControl.DI5_HoverGradientButton
        Me.btnColRemoveAll = New GaltaRio.UC.DI_UCXPControl.DI5_HoverGradientButton
        Me.lblColSortSep = New System.Windows.Forms.Label
        Me.btncolsortup = New GaltaRio.UC.DI_UCXPControl.DI5_HoverGradientButton
        Me.btnColSortDown = New GaltaRio.UC.DI_UCXPControl.DI5_HoverGradientButton
        Me.spltAvlCol = New GaltaRio.UC.DI_UCRTLControl.RTLSplitter
        Me.pnlAvl = New GaltaRio.UC.DI_UCRTLControl.RTLPanel
        Me.lstAvl = New GaltaRio.UC.DI_UCRTLControl.RTLListView
        Me.pnlAvlGrad2 = New System.Windows.Forms.Panel
        Me.pnlAvlGrad1 = New System.Windows.Forms.Panel
        Me.pnlS1AvlTop = New GaltaRio.UC.DI_UCRTLControl.RTLPanel
        Me.btnStep1MoveToRows = New GaltaRio.UC.DI_UCXPControl.DI5_HoverGradientButton
        Me.btnStep1MoveToColumn = New GaltaRio.UC.DI_UCXPControl.DI5_HoverGradientButton
        Me.lblAvlHeader = New GaltaRio.UC.DI_UCLabelPanelControl.DI5_LabelPanel
        Me.pnlSettings = New GaltaRio.UC.DI_UCRTLControl.RTLPanel
        Me.pnlStep3 = New GaltaRio.UC.DI_UCRTLControl.RTLPanel
        Me.pnlExcel = New GaltaRio.UC.DI_UCRTLControl.RTLPanel
        Me.moSpreadsheet = New SpreadsheetGear.Windows.Forms.WorkbookView
        Me.pnlTop = New GaltaRio.UC.DI_UCRTLControl.RTLPanel
        Me.pnlToolBarBottom = New GaltaRio.UC.DI_UCRTLControl.RTLPanel
        Me.DI5_ToolBar1 = New GaltaRio.UC.DI_UCToolbarControl.ToolBarControl
        Me.RtlSplitter1 = New GaltaRio.UC.DI_UCRTLControl.RTLSplitter
        Me.picShowLeftPanel = New System.Windows.Forms.PictureBox
        Me.pnlLeft = New GaltaRio.UC.DI_UCRTLControl.RTLPanel
        Me.xptbsPrint = New SteepValley.Windows.Forms.ThemedControls.XPTaskBoxSpecial
        Me.pnlPrint = New GaltaRio.UC.DI_UCRTLControl.RTLPanel
        Me.lnlCopyToClipBoard = New System.Windows.Forms.LinkLabel
        Me.lnlSaveAs = New System.Windows.Forms.LinkLabel
        Me.lnlSlidebarSave = New System.Windows.Forms.LinkLabel
        Me.lnlSave = New System.Windows.Forms.LinkLabel
        Me.lnlPrint = New System.Windows.Forms.LinkLabel
        Me.DiPresentationPageSetupControl1 = New GaltaRio.UC.DI_UCPresentationPageSetupControl.DIPresentationPageSetupControl
        Me.xptbsFormat = New SteepValley.Windows.Forms.ThemedControls.XPTaskBoxSpecial
        Me.pnlLeftFormat = New GaltaRio.UC.DI_UCRTLControl.RTLPanel
        Me.picFormatImport = New System.Windows.Forms.PictureBox
        Me.picFormatSaveAs = New System.Windows.Forms.PictureBox
        Me.picFormatEdit = New System.Windows.Forms.PictureBox
        Me.picFormatNew = New System.Windows.Forms.PictureBox
        Me.xptbsSort = New SteepValley.Windows.Forms.ThemedControls.XPTaskBoxSpecial
        Me.pnlLeftSort = New GaltaRio.UC.DI_UCRTLControl.RTLPanel
        Me.lblDataValue = New System.Windows.Forms.Label
        Me.chkDataValue = New System.Windows.Forms.CheckBox
        Me.picOrderType = New System.Windows.Forms.PictureBox
        Me.xptbsXYAxis = New SteepValley.Windows.Forms.ThemedControls.XPTaskBoxSpecial
        Me.xptbsWizard = New SteepValley.Windows.Forms.ThemedControls.XPTaskBoxSpecial
        Me.pnlTopBorder = New GaltaRio.UC.DI_UCRTLControl.RTLPanel
        Me.pnlLeftSpace = New GaltaRio.UC.DI_UCRTLControl.RTLPanel
        Me.pnlRightBorder = New GaltaRio.UC.DI_UCRTLControl.RTLPanel
        Me.pnlHide = New GaltaRio.UC.DI_UCRTLControl.RTLPanel
        Me.btnCancel = New System.Windows.Forms.Button
        Me.btnApply = New System.Windows.Forms.Button
        Me.btnOk = New System.Windows.Forms.Button
        Me.btnClose = New System.Windows.Forms.Button
        Me.dlgOpen = New System.Windows.Forms.OpenFileDialog
        Me.dlgSaveAs = New System.Windows.Forms.SaveFileDialog
        Me.pnlFormat = New GaltaRio.UC.DI_UCRTLControl.RTLPanel
        Me.tbcFormat = New GaltaRio.UC.DI_UCRTLControl.RTLTabControl
        Me.tbpFormat = New GaltaRio.UC.DI_UCRTLControl.RTLTabPage
        Me.pnlTemplate = New GaltaRio.UC.DI_UCRTLControl.RTLPanel
        Me.pnlTitle = New GaltaRio.UC.DI_UCRTLControl.RTLPanel
        Me.chkShowBgColor = New System.Windows.Forms.CheckBox
        Me.lblTitleShowBorderColor = New System.Windows.Forms.Label
        Me.pnlTitleBorderColor = New GaltaRio.UC.DI_UCRTLControl.RTLPanel
        Me.ucTbFormatTitle = New GaltaRio.UC.DI_UCToolbarFormatControl.ToolBarFormatControl
        Me.chkTitleShowBorderColor = New System.Windows.Forms.CheckBox
        Me.txtTitleSubTitle = New System.Windows.Forms.TextBox
        Me.lblTitleSubtitle = New System.Windows.Forms.Label
        Me.txtTitleCaption = New System.Windows.Forms.TextBox
        Me.lblTitleCaption = New System.Windows.Forms.Label
        Me.pnlGrid = New GaltaRio.UC.DI_UCRTLControl.RTLPanel
        Me.chkGridVisible = New System.Windows.Forms.CheckBox
        Me.pnlGridColor = New GaltaRio.UC.DI_UCRTLControl.RTLPanel
        Me.lblGridColor = New System.Windows.Forms.Label
        Me.cmbGridStyle = New System.Windows.Forms.ComboBox
        Me.lblGridStyle = New System.Windows.Forms.Label
        Me.nudGridWidth = New System.Windows.Forms.NumericUpDown
        Me.lblGridWidth = New System.Windows.Forms.Label
        Me.pnlXAxis = New GaltaRio.UC.DI_UCRTLControl.RTLPanel
        Me.ucTbFormatXAxis = New GaltaRio.UC.DI_UCToolbarFormatControl.ToolBarFormatControl
        Me.nudXAxisOrientationAngle = New System.Windows.Forms.NumericUpDown
        Me.chkXAxisVisible = New System.Windows.Forms.CheckBox
        Me.cmbXAxisOrientation = New System.Windows.Forms.ComboBox
        Me.lblXAxisOrientation = New System.Windows.Forms.Label
        Me.lblXAxisOrientationAngle = New System.Windows.Forms.Label
        Me.pnlYAxis = New GaltaRio.UC.DI_UCRTLControl.RTLPanel
        Me.ucTbFormatYAxis = New GaltaRio.UC.DI_UCToolbarFormatControl.ToolBarFormatControl
        Me.nudYAxisOrientationAngle = New System.Windows.Forms.NumericUpDown
        Me.chkYAxisVisible = New System.Windows.Forms.CheckBox
        Me.cmbYAxisOrientation = New System.Windows.Forms.ComboBox
        Me.lblYAxisOrientation = New System.Windows.Forms.Label
        Me.lblYAxisOrientationAngle = New System.Windows.Forms.Label
        Me.pnlLegends = New GaltaRio.UC.DI_UCRTLControl.RTLPanel
        Me.lblShowLegendBorderColor = New System.Windows.Forms.Label
        Me.chkShowLegendBorderColor = New System.Windows.Forms.CheckBox
        Me.ucTbFormatLegend = New GaltaRio.UC.DI_UCToolbarFormatControl.ToolBarFormatControl
        Me.chkLegendShowBgColor = New System.Windows.Forms.CheckBox
        Me.chkLegendVisible = New System.Windows.Forms.CheckBox
        Me.cmbLegendLocation = New System.Windows.Forms.ComboBox
        Me.lblLegendLocation = New System.Windows.Forms.Label
        Me.pnlLegendBorderColor = New GaltaRio.UC.DI_UCRTLControl.RTLPanel
        Me.pnlChart = New GaltaRio.UC.DI_UCRTLControl.RTLPanel
        Me.lblPlotArea = New System.Windows.Forms.Label
        Me.lblChartArea = New System.Windows.Forms.Label
        Me.lblPlotBorderColor = New System.Windows.Forms.Label
        Me.pnlPlotBorderColor = New GaltaRio.UC.DI_UCRTLControl.RTLPanel
        Me.lblShowChartBorderColor = New System.Windows.Forms.Label
        Me.chkPlotShowBorder = New System.Windows.Forms.CheckBox
        Me.pnlChartBorderColor = New GaltaRio.UC.DI_UCRTLControl.RTLPanel
        Me.lblPlotBgColor = New System.Windows.Forms.Label
        Me.chkShowChartBorderColor = New System.Windows.Forms.CheckBox
        Me.pnlPloBgColor = New GaltaRio.UC.DI_UCRTLControl.RTLPanel
        Me.lblShowChartBgColor = New System.Windows.Forms.Label
        Me.chkShowPlotBgColor = New System.Windows.Forms.CheckBox
        Me.pnlChartBgColor = New GaltaRio.UC.DI_UCRTLControl.RTLPanel
        Me.chkShowChartBgColor = New System.Windows.Forms.CheckBox
        Me.lvwTemplate = New GaltaRio.UC.DI_UCRTLControl.RTLListView
        Me.ColumnHeader1 = New System.Windows.Forms.ColumnHeader
        Me.btnTemplateDelete = New System.Windows.Forms.Button
        Me.cmbTemplate = New System.Windows.Forms.ComboBox
        Me.btnTemplateNew = New System.Windows.Forms.Button
        Me.btnTemplateSave = New System.Windows.Forms.Button
        Me.pnlFormatMenu = New GaltaRio.UC.DI_UCRTLControl.RTLPanel
        Me.dlgColor = New System.Windows.Forms.ColorDialog
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.pnlBottom = New GaltaRio.UC.DI_UCRTLControl.RTLPanel
        Me.pnlStep4.SuspendLayout()
        Me.pnlNavigation.SuspendLayout()
        Me.pnlStep1.SuspendLayout()
        Me.pnlS1RowPrvw.SuspendLayout()
        Me.pnlPreview.SuspendLayout()
        Me.pnlRows.SuspendLayout()
        Me.pnlS1RowsTop.SuspendLayout()
        Me.pnlS1AvlCol.SuspendLayout()
        Me.pnlCol.SuspendLayout()
        Me.pnlS1ColsTop.SuspendLayout()
        Me.pnlAvl.SuspendLayout()
        Me.pnlS1AvlTop.SuspendLayout()
        Me.pnlStep3.SuspendLayout()
        Me.pnlExcel.SuspendLayout()
        Me.pnlTop.SuspendLayout()
        Me.RtlSplitter1.SuspendLayout()
        CType(Me.picShowLeftPanel, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlLeft.SuspendLayout()
        Me.xptbsPrint.SuspendLayout()
        Me.pnlPrint.SuspendLayout()
        Me.xptbsFormat.SuspendLayout()
        Me.pnlLeftFormat.SuspendLayout()
        CType(Me.picFormatImport, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picFormatSaveAs, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picFormatEdit, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picFormatNew, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.xptbsSort.SuspendLayout()
        Me.pnlLeftSort.SuspendLayout()
        CType(Me.picOrderType, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlFormat.SuspendLayout()
        Me.tbcFormat.SuspendLayout()
        Me.tbpFormat.SuspendLayout()
        Me.pnlTemplate.SuspendLayout()
        Me.pnlTitle.SuspendLayout()
        Me.pnlGrid.SuspendLayout()
        CType(Me.nudGridWidth, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlXAxis.SuspendLayout()
        CType(Me.nudXAxisOrientationAngle, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlYAxis.SuspendLayout()
        CType(Me.nudYAxisOrientationAngle, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlLegends.SuspendLayout()
        Me.pnlChart.SuspendLayout()
        Me.pnlBottom.SuspendLayout()
        Me.SuspendLayout()
        '
        'pnlStep4
        '
        Me.pnlStep4.Controls.Add(Me.lblGalleryLocation)
        Me.pnlStep4.Controls.Add(Me.lblPresentationName)
        Me.pnlStep4.Controls.Add(Me.lstFiles)
        Me.pnlStep4.Controls.Add(Me.txtFileName)
        Me.pnlStep4.Controls.Add(Me.btnBrowse)
        Me.pnlStep4.Controls.Add(Me.txtGalleryLocation)
        Me.pnlStep4.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlStep4.Location = New System.Drawing.Point(0, 0)
        Me.pnlStep4.Name = "pnlStep4"
        Me.pnlStep4.Size = New System.Drawing.Size(811, 490)
        Me.pnlStep4.TabIndex = 11
        '
        'lblGalleryLocation
        '
        Me.lblGalleryLocation.AutoSize = True
        Me.lblGalleryLocation.Location = New System.Drawing.Point(16, 8)
        Me.lblGalleryLocation.Name = "lblGalleryLocation"
        Me.lblGalleryLocation.Size = New System.Drawing.Size(83, 13)
        Me.lblGalleryLocation.TabIndex = 6
        Me.lblGalleryLocation.Text = "Gallery Location"
        '
        'lblPresentationName
        '
        Me.lblPresentationName.AutoSize = True
        Me.lblPresentationName.Location = New System.Drawing.Point(16, 57)
        Me.lblPresentationName.Name = "lblPresentationName"
        Me.lblPresentationName.Size = New System.Drawing.Size(97, 13)
        Me.lblPresentationName.TabIndex = 5
        Me.lblPresentationName.Text = "Presentation Name"
        '
        'lstFiles
        '
        Me.lstFiles.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lstFiles.Location = New System.Drawing.Point(16, 104)
        Me.lstFiles.Name = "lstFiles"
        Me.lstFiles.Size = New System.Drawing.Size(778, 368)
        Me.lstFiles.TabIndex = 4
        '
        'txtFileName
        '
        Me.txtFileName.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtFileName.Location = New System.Drawing.Point(16, 77)
        Me.txtFileName.Name = "txtFileName"
        Me.txtFileName.Size = New System.Drawing.Size(778, 20)
        Me.txtFileName.TabIndex = 3
        '
        'btnBrowse
        '
        Me.btnBrowse.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnBrowse.BackColor = System.Drawing.SystemColors.Control
        Me.btnBrowse.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnBrowse.Location = New System.Drawing.Point(770, 29)
        Me.btnBrowse.Name = "btnBrowse"
        Me.btnBrowse.Size = New System.Drawing.Size(25, 21)
        Me.btnBrowse.TabIndex = 2
        Me.btnBrowse.Text = "..."
        Me.btnBrowse.UseVisualStyleBackColor = False
        '
        'txtGalleryLocation
        '
        Me.txtGalleryLocation.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtGalleryLocation.Location = New System.Drawing.Point(16, 28)
        Me.txtGalleryLocation.Name = "txtGalleryLocation"
        Me.txtGalleryLocation.Size = New System.Drawing.Size(746, 20)
        Me.txtGalleryLocation.TabIndex = 1
        '
        'pnlNavigation
        '
        Me.pnlNavigation.Controls.Add(Me.NvBar)
        Me.pnlNavigation.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pnlNavigation.Location = New System.Drawing.Point(0, 535)
        Me.pnlNavigation.Name = "pnlNavigation"
        Me.pnlNavigation.Size = New System.Drawing.Size(811, 45)
        Me.pnlNavigation.TabIndex = 7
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
        Me.NvBar.Size = New System.Drawing.Size(811, 45)
        Me.NvBar.TabIndex = 0
        '
        'pnlStep1
        '
        Me.pnlStep1.Controls.Add(Me.pnlS1RowPrvw)
        Me.pnlStep1.Controls.Add(Me.spltTopBottom)
        Me.pnlStep1.Controls.Add(Me.pnlS1AvlCol)
        Me.pnlStep1.Controls.Add(Me.pnlSettings)
        Me.pnlStep1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlStep1.Location = New System.Drawing.Point(0, 0)
        Me.pnlStep1.Name = "pnlStep1"
        Me.pnlStep1.Size = New System.Drawing.Size(811, 490)
        Me.pnlStep1.TabIndex = 8
        '
        'pnlS1RowPrvw
        '
        Me.pnlS1RowPrvw.Controls.Add(Me.pnlPreview)
        Me.pnlS1RowPrvw.Controls.Add(Me.spltRowPreview)
        Me.pnlS1RowPrvw.Controls.Add(Me.pnlRows)
        Me.pnlS1RowPrvw.Controls.Add(Me.spltBottom)
        Me.pnlS1RowPrvw.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlS1RowPrvw.Location = New System.Drawing.Point(0, 228)
        Me.pnlS1RowPrvw.Name = "pnlS1RowPrvw"
        Me.pnlS1RowPrvw.Size = New System.Drawing.Size(811, 262)
        Me.pnlS1RowPrvw.TabIndex = 7
        '
        'pnlPreview
        '
        Me.pnlPreview.Controls.Add(Me.lstPreview)
        Me.pnlPreview.Controls.Add(Me.pnlS1PreviewGrad2)
        Me.pnlPreview.Controls.Add(Me.pnlS1PrviewGrad1)
        Me.pnlPreview.Controls.Add(Me.pnlS1PreviewTop)
        Me.pnlPreview.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlPreview.Location = New System.Drawing.Point(356, 0)
        Me.pnlPreview.Name = "pnlPreview"
        Me.pnlPreview.Size = New System.Drawing.Size(455, 258)
        Me.pnlPreview.TabIndex = 10
        '
        'lstPreview
        '
        Me.lstPreview.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.lstPreview.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lstPreview.Location = New System.Drawing.Point(0, 29)
        Me.lstPreview.Name = "lstPreview"
        Me.lstPreview.Size = New System.Drawing.Size(455, 229)
        Me.lstPreview.TabIndex = 12
        Me.lstPreview.UseCompatibleStateImageBehavior = False
        Me.lstPreview.View = System.Windows.Forms.View.List
        '
        'pnlS1PreviewGrad2
        '
        Me.pnlS1PreviewGrad2.BackColor = System.Drawing.Color.DarkGray
        Me.pnlS1PreviewGrad2.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlS1PreviewGrad2.Location = New System.Drawing.Point(0, 28)
        Me.pnlS1PreviewGrad2.Name = "pnlS1PreviewGrad2"
        Me.pnlS1PreviewGrad2.Size = New System.Drawing.Size(455, 1)
        Me.pnlS1PreviewGrad2.TabIndex = 11
        '
        'pnlS1PrviewGrad1
        '
        Me.pnlS1PrviewGrad1.BackColor = System.Drawing.Color.Gainsboro
        Me.pnlS1PrviewGrad1.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlS1PrviewGrad1.Location = New System.Drawing.Point(0, 27)
        Me.pnlS1PrviewGrad1.Name = "pnlS1PrviewGrad1"
        Me.pnlS1PrviewGrad1.Size = New System.Drawing.Size(455, 1)
        Me.pnlS1PrviewGrad1.TabIndex = 9
        '
        'pnlS1PreviewTop
        '
        Me.pnlS1PreviewTop.BackColor = System.Drawing.Color.WhiteSmoke
        Me.pnlS1PreviewTop.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlS1PreviewTop.Location = New System.Drawing.Point(0, 0)
        Me.pnlS1PreviewTop.Name = "pnlS1PreviewTop"
        Me.pnlS1PreviewTop.Padding = New System.Windows.Forms.Padding(0, 5, 5, 0)
        Me.pnlS1PreviewTop.Size = New System.Drawing.Size(455, 27)
        Me.pnlS1PreviewTop.TabIndex = 2
        '
        'spltRowPreview
        '
        Me.spltRowPreview.BackColor = System.Drawing.Color.FromArgb(CType(CType(236, Byte), Integer), CType(CType(233, Byte), Integer), CType(CType(216, Byte), Integer))
        Me.spltRowPreview.Enabled = False
        Me.spltRowPreview.Location = New System.Drawing.Point(352, 0)
        Me.spltRowPreview.Name = "spltRowPreview"
        Me.spltRowPreview.Size = New System.Drawing.Size(4, 258)
        Me.spltRowPreview.TabIndex = 9
        Me.spltRowPreview.TabStop = False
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
        Me.pnlRows.Size = New System.Drawing.Size(352, 258)
        Me.pnlRows.TabIndex = 8
        '
        'lstRows
        '
        Me.lstRows.AllowDrop = True
        Me.lstRows.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.lstRows.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lstRows.FullRowSelect = True
        Me.lstRows.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.None
        Me.lstRows.Location = New System.Drawing.Point(0, 29)
        Me.lstRows.Name = "lstRows"
        Me.lstRows.Size = New System.Drawing.Size(352, 229)
        Me.lstRows.TabIndex = 11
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
        Me.pnlS1RowsGrad2.TabIndex = 10
        '
        'pnlS1RowsGrad1
        '
        Me.pnlS1RowsGrad1.BackColor = System.Drawing.Color.Gainsboro
        Me.pnlS1RowsGrad1.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlS1RowsGrad1.Location = New System.Drawing.Point(0, 27)
        Me.pnlS1RowsGrad1.Name = "pnlS1RowsGrad1"
        Me.pnlS1RowsGrad1.Size = New System.Drawing.Size(352, 1)
        Me.pnlS1RowsGrad1.TabIndex = 9
        '
        'pnlS1RowsTop
        '
        Me.pnlS1RowsTop.BackColor = System.Drawing.Color.WhiteSmoke
        Me.pnlS1RowsTop.Controls.Add(Me.lblRowsHeader)
        Me.pnlS1RowsTop.Controls.Add(Me.btnRowRemove)
        Me.pnlS1RowsTop.Controls.Add(Me.btnRowRemoveAll)
        Me.pnlS1RowsTop.Controls.Add(Me.lblRowsSortSep)
        Me.pnlS1RowsTop.Controls.Add(Me.btnRowSortUp)
        Me.pnlS1RowsTop.Controls.Add(Me.btnRowSortDown)
        Me.pnlS1RowsTop.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlS1RowsTop.Location = New System.Drawing.Point(0, 0)
        Me.pnlS1RowsTop.Name = "pnlS1RowsTop"
        Me.pnlS1RowsTop.Padding = New System.Windows.Forms.Padding(0, 5, 5, 0)
        Me.pnlS1RowsTop.Size = New System.Drawing.Size(352, 27)
        Me.pnlS1RowsTop.TabIndex = 2
        '
        'lblRowsHeader
        '
        Me.lblRowsHeader.Location = New System.Drawing.Point(6, 4)
        Me.lblRowsHeader.Name = "lblRowsHeader"
        Me.lblRowsHeader.Size = New System.Drawing.Size(129, 19)
        Me.lblRowsHeader.TabIndex = 51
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
        Me.btnRowRemove.Location = New System.Drawing.Point(250, 4)
        Me.btnRowRemove.Name = "btnRowRemove"
        Me.btnRowRemove.Size = New System.Drawing.Size(20, 20)
        Me.btnRowRemove.TabIndex = 40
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
        Me.btnRowRemoveAll.Location = New System.Drawing.Point(270, 4)
        Me.btnRowRemoveAll.Name = "btnRowRemoveAll"
        Me.btnRowRemoveAll.Size = New System.Drawing.Size(20, 20)
        Me.btnRowRemoveAll.TabIndex = 40
        '
        'lblRowsSortSep
        '
        Me.lblRowsSortSep.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblRowsSortSep.AutoSize = True
        Me.lblRowsSortSep.Location = New System.Drawing.Point(290, 5)
        Me.lblRowsSortSep.Name = "lblRowsSortSep"
        Me.lblRowsSortSep.Size = New System.Drawing.Size(9, 13)
        Me.lblRowsSortSep.TabIndex = 48
        Me.lblRowsSortSep.Text = "|"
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
        Me.btnRowSortUp.Location = New System.Drawing.Point(300, 4)
        Me.btnRowSortUp.Name = "btnRowSortUp"
        Me.btnRowSortUp.Size = New System.Drawing.Size(20, 20)
        Me.btnRowSortUp.TabIndex = 40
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
        Me.btnRowSortDown.Location = New System.Drawing.Point(320, 4)
        Me.btnRowSortDown.Name = "btnRowSortDown"
        Me.btnRowSortDown.Size = New System.Drawing.Size(20, 20)
        Me.btnRowSortDown.TabIndex = 40
        '
        'spltBottom
        '
        Me.spltBottom.BackColor = System.Drawing.Color.FromArgb(CType(CType(236, Byte), Integer), CType(CType(233, Byte), Integer), CType(CType(216, Byte), Integer))
        Me.spltBottom.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.spltBottom.Enabled = False
        Me.spltBottom.Location = New System.Drawing.Point(0, 258)
        Me.spltBottom.Name = "spltBottom"
        Me.spltBottom.Size = New System.Drawing.Size(811, 4)
        Me.spltBottom.TabIndex = 7
        Me.spltBottom.TabStop = False
        '
        'spltTopBottom
        '
        Me.spltTopBottom.BackColor = System.Drawing.Color.FromArgb(CType(CType(236, Byte), Integer), CType(CType(233, Byte), Integer), CType(CType(216, Byte), Integer))
        Me.spltTopBottom.Dock = System.Windows.Forms.DockStyle.Top
        Me.spltTopBottom.Enabled = False
        Me.spltTopBottom.Location = New System.Drawing.Point(0, 224)
        Me.spltTopBottom.Name = "spltTopBottom"
        Me.spltTopBottom.Size = New System.Drawing.Size(811, 4)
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
        Me.pnlS1AvlCol.Size = New System.Drawing.Size(811, 224)
        Me.pnlS1AvlCol.TabIndex = 5
        '
        'pnlCol
        '
        Me.pnlCol.Controls.Add(Me.lstColumns)
        Me.pnlCol.Controls.Add(Me.pnlS1ColsGrad2)
        Me.pnlCol.Controls.Add(Me.pnlS1ColsGrad1)
        Me.pnlCol.Controls.Add(Me.pnlS1ColsTop)
        Me.pnlCol.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlCol.Location = New System.Drawing.Point(356, 0)
        Me.pnlCol.Name = "pnlCol"
        Me.pnlCol.Size = New System.Drawing.Size(455, 224)
        Me.pnlCol.TabIndex = 3
        '
        'lstColumns
        '
        Me.lstColumns.AllowDrop = True
        Me.lstColumns.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.lstColumns.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lstColumns.FullRowSelect = True
        Me.lstColumns.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.None
        Me.lstColumns.Location = New System.Drawing.Point(0, 29)
        Me.lstColumns.Name = "lstColumns"
        Me.lstColumns.Size = New System.Drawing.Size(455, 195)
        Me.lstColumns.TabIndex = 10
        Me.lstColumns.UseCompatibleStateImageBehavior = False
        Me.lstColumns.View = System.Windows.Forms.View.Details
        '
        'pnlS1ColsGrad2
        '
        Me.pnlS1ColsGrad2.BackColor = System.Drawing.Color.DarkGray
        Me.pnlS1ColsGrad2.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlS1ColsGrad2.Location = New System.Drawing.Point(0, 28)
        Me.pnlS1ColsGrad2.Name = "pnlS1ColsGrad2"
        Me.pnlS1ColsGrad2.Size = New System.Drawing.Size(455, 1)
        Me.pnlS1ColsGrad2.TabIndex = 9
        '
        'pnlS1ColsGrad1
        '
        Me.pnlS1ColsGrad1.BackColor = System.Drawing.Color.Gainsboro
        Me.pnlS1ColsGrad1.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlS1ColsGrad1.Location = New System.Drawing.Point(0, 27)
        Me.pnlS1ColsGrad1.Name = "pnlS1ColsGrad1"
        Me.pnlS1ColsGrad1.Size = New System.Drawing.Size(455, 1)
        Me.pnlS1ColsGrad1.TabIndex = 8
        '
        'pnlS1ColsTop
        '
        Me.pnlS1ColsTop.BackColor = System.Drawing.Color.WhiteSmoke
        Me.pnlS1ColsTop.Controls.Add(Me.lblColsHeader)
        Me.pnlS1ColsTop.Controls.Add(Me.btnColRemove)
        Me.pnlS1ColsTop.Controls.Add(Me.btnColRemoveAll)
        Me.pnlS1ColsTop.Controls.Add(Me.lblColSortSep)
        Me.pnlS1ColsTop.Controls.Add(Me.btncolsortup)
        Me.pnlS1ColsTop.Controls.Add(Me.btnColSortDown)
        Me.pnlS1ColsTop.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlS1ColsTop.Location = New System.Drawing.Point(0, 0)
        Me.pnlS1ColsTop.Name = "pnlS1ColsTop"
        Me.pnlS1ColsTop.Padding = New System.Windows.Forms.Padding(0, 5, 5, 0)
        Me.pnlS1ColsTop.Size = New System.Drawing.Size(455, 27)
        Me.pnlS1ColsTop.TabIndex = 2
        '
        'lblColsHeader
        '
        Me.lblColsHeader.Location = New System.Drawing.Point(6, 4)
        Me.lblColsHeader.Name = "lblColsHeader"
        Me.lblColsHeader.Size = New System.Drawing.Size(129, 19)
        Me.lblColsHeader.TabIndex = 51
        '
        'btnColRemove
        '
        Me.btnColRemove.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnColRemove.BackColor = System.Drawing.Color.Transparent
        Me.btnColRemove.BackColor1 = System.Drawing.Color.Transparent
        Me.btnColRemove.BackColor2 = System.Drawing.Color.Transparent
        Me.btnColRemove.BorderHover = True
        Me.btnColRemove.BorderHoverColor = System.Drawing.Color.Gray
        Me.btnColRemove.BorderNormalColor = System.Drawing.Color.Transparent
        Me.btnColRemove.BorderSelectedColor = System.Drawing.Color.Gray
        Me.btnColRemove.ClickColor1 = System.Drawing.Color.Transparent
        Me.btnColRemove.ClickColor2 = System.Drawing.Color.Transparent
        Me.btnColRemove.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnColRemove.HoverColor1 = System.Drawing.Color.Transparent
        Me.btnColRemove.HoverColor2 = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.btnColRemove.ImageAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnColRemove.Location = New System.Drawing.Point(357, 4)
        Me.btnColRemove.Name = "btnColRemove"
        Me.btnColRemove.Size = New System.Drawing.Size(20, 20)
        Me.btnColRemove.TabIndex = 40
        '
        'btnColRemoveAll
        '
        Me.btnColRemoveAll.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnColRemoveAll.BackColor = System.Drawing.Color.Transparent
        Me.btnColRemoveAll.BackColor1 = System.Drawing.Color.Transparent
        Me.btnColRemoveAll.BackColor2 = System.Drawing.Color.Transparent
        Me.btnColRemoveAll.BorderHover = True
        Me.btnColRemoveAll.BorderHoverColor = System.Drawing.Color.Gray
        Me.btnColRemoveAll.BorderNormalColor = System.Drawing.Color.Transparent
        Me.btnColRemoveAll.BorderSelectedColor = System.Drawing.Color.Gray
        Me.btnColRemoveAll.ClickColor1 = System.Drawing.Color.Transparent
        Me.btnColRemoveAll.ClickColor2 = System.Drawing.Color.Transparent
        Me.btnColRemoveAll.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnColRemoveAll.HoverColor1 = System.Drawing.Color.Transparent
        Me.btnColRemoveAll.HoverColor2 = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.btnColRemoveAll.ImageAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnColRemoveAll.Location = New System.Drawing.Point(377, 4)
        Me.btnColRemoveAll.Name = "btnColRemoveAll"
        Me.btnColRemoveAll.Size = New System.Drawing.Size(20, 20)
        Me.btnColRemoveAll.TabIndex = 40
        '
        'lblColSortSep
        '
        Me.lblColSortSep.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblColSortSep.AutoSize = True
        Me.lblColSortSep.Location = New System.Drawing.Point(397, 5)
        Me.lblColSortSep.Name = "lblColSortSep"
        Me.lblColSortSep.Size = New System.Drawing.Size(9, 13)
        Me.lblColSortSep.TabIndex = 48
        Me.lblColSortSep.Text = "|"
        '
        'btncolsortup
        '
        Me.btncolsortup.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btncolsortup.BackColor = System.Drawing.Color.Transparent
        Me.btncolsortup.BackColor1 = System.Drawing.Color.Transparent
        Me.btncolsortup.BackColor2 = System.Drawing.Color.Transparent
        Me.btncolsortup.BorderHover = True
        Me.btncolsortup.BorderHoverColor = System.Drawing.Color.Gray
        Me.btncolsortup.BorderNormalColor = System.Drawing.Color.Transparent
        Me.btncolsortup.BorderSelectedColor = System.Drawing.Color.Gray
        Me.btncolsortup.ClickColor1 = System.Drawing.Color.Transparent
        Me.btncolsortup.ClickColor2 = System.Drawing.Color.Transparent
        Me.btncolsortup.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btncolsortup.HoverColor1 = System.Drawing.Color.Transparent
        Me.btncolsortup.HoverColor2 = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.btncolsortup.ImageAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btncolsortup.Location = New System.Drawing.Point(407, 4)
        Me.btncolsortup.Name = "btncolsortup"
        Me.btncolsortup.Size = New System.Drawing.Size(20, 20)
        Me.btncolsortup.TabIndex = 40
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
        Me.btnColSortDown.Location = New System.Drawing.Point(427, 4)
        Me.btnColSortDown.Name = "btnColSortDown"
        Me.btnColSortDown.Size = New System.Drawing.Size(20, 20)
        Me.btnColSortDown.TabIndex = 40
        '
        'spltAvlCol
        '
        Me.spltAvlCol.BackColor = System.Drawing.Color.FromArgb(CType(CType(236, Byte), Integer), CType(CType(233, Byte), Integer), CType(CType(216, Byte), Integer))
        Me.spltAvlCol.Enabled = False
        Me.spltAvlCol.Location = New System.Drawing.Point(352, 0)
        Me.spltAvlCol.Name = "spltAvlCol"
        Me.spltAvlCol.Size = New System.Drawing.Size(4, 224)
        Me.spltAvlCol.TabIndex = 2
        Me.spltAvlCol.TabStop = False
        '
        'pnlAvl
        '
        Me.pnlAvl.Controls.Add(Me.lstAvl)
        Me.pnlAvl.Controls.Add(Me.pnlAvlGrad2)
        Me.pnlAvl.Controls.Add(Me.pnlAvlGrad1)
        Me.pnlAvl.Controls.Add(Me.pnlS1AvlTop)
        Me.pnlAvl.Dock = System.Windows.Forms.DockStyle.Left
        Me.pnlAvl.Location = New System.Drawing.Point(0, 0)
        Me.pnlAvl.Name = "pnlAvl"
        Me.pnlAvl.Size = New System.Drawing.Size(352, 224)
        Me.pnlAvl.TabIndex = 0
        '
        'lstAvl
        '
        Me.lstAvl.AllowDrop = True
        Me.lstAvl.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.lstAvl.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lstAvl.FullRowSelect = True
        Me.lstAvl.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.None
        Me.lstAvl.Location = New System.Drawing.Point(0, 29)
        Me.lstAvl.Name = "lstAvl"
        Me.lstAvl.Size = New System.Drawing.Size(352, 195)
        Me.lstAvl.TabIndex = 10
        Me.lstAvl.UseCompatibleStateImageBehavior = False
        Me.lstAvl.View = System.Windows.Forms.View.Details
        '
        'pnlAvlGrad2
        '
        Me.pnlAvlGrad2.BackColor = System.Drawing.Color.DarkGray
        Me.pnlAvlGrad2.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlAvlGrad2.Location = New System.Drawing.Point(0, 28)
        Me.pnlAvlGrad2.Name = "pnlAvlGrad2"
        Me.pnlAvlGrad2.Size = New System.Drawing.Size(352, 1)
        Me.pnlAvlGrad2.TabIndex = 9
        '
        'pnlAvlGrad1
        '
        Me.pnlAvlGrad1.BackColor = System.Drawing.Color.Gainsboro
        Me.pnlAvlGrad1.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlAvlGrad1.Location = New System.Drawing.Point(0, 27)
        Me.pnlAvlGrad1.Name = "pnlAvlGrad1"
        Me.pnlAvlGrad1.Size = New System.Drawing.Size(352, 1)
        Me.pnlAvlGrad1.TabIndex = 8
        '
        'pnlS1AvlTop
        '
        Me.pnlS1AvlTop.BackColor = System.Drawing.Color.WhiteSmoke
        Me.pnlS1AvlTop.Controls.Add(Me.btnStep1MoveToRows)
        Me.pnlS1AvlTop.Controls.Add(Me.btnStep1MoveToColumn)
        Me.pnlS1AvlTop.Controls.Add(Me.lblAvlHeader)
        Me.pnlS1AvlTop.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlS1AvlTop.Location = New System.Drawing.Point(0, 0)
        Me.pnlS1AvlTop.Name = "pnlS1AvlTop"
        Me.pnlS1AvlTop.Padding = New System.Windows.Forms.Padding(0, 5, 5, 0)
        Me.pnlS1AvlTop.Size = New System.Drawing.Size(352, 27)
        Me.pnlS1AvlTop.TabIndex = 1
        '
        'btnStep1MoveToRows
        '
        Me.btnStep1MoveToRows.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnStep1MoveToRows.BackColor = System.Drawing.Color.Transparent
        Me.btnStep1MoveToRows.BackColor1 = System.Drawing.Color.Transparent
        Me.btnStep1MoveToRows.BackColor2 = System.Drawing.Color.Transparent
        Me.btnStep1MoveToRows.BorderHover = True
        Me.btnStep1MoveToRows.BorderHoverColor = System.Drawing.Color.Gray
        Me.btnStep1MoveToRows.BorderNormalColor = System.Drawing.Color.Transparent
        Me.btnStep1MoveToRows.BorderSelectedColor = System.Drawing.Color.Gray
        Me.btnStep1MoveToRows.ClickColor1 = System.Drawing.Color.Transparent
        Me.btnStep1MoveToRows.ClickColor2 = System.Drawing.Color.Transparent
        Me.btnStep1MoveToRows.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnStep1MoveToRows.HoverColor1 = System.Drawing.Color.Transparent
        Me.btnStep1MoveToRows.HoverColor2 = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.btnStep1MoveToRows.Image = CType(resources.GetObject("btnStep1MoveToRows.Image"), System.Drawing.Image)
        Me.btnStep1MoveToRows.ImageAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnStep1MoveToRows.Location = New System.Drawing.Point(301, 4)
        Me.btnStep1MoveToRows.Name = "btnStep1MoveToRows"
        Me.btnStep1MoveToRows.Size = New System.Drawing.Size(20, 20)
        Me.btnStep1MoveToRows.TabIndex = 42
        '
        'btnStep1MoveToColumn
        '
        Me.btnStep1MoveToColumn.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnStep1MoveToColumn.BackColor = System.Drawing.Color.Transparent
        Me.btnStep1MoveToColumn.BackColor1 = System.Drawing.Color.Transparent
        Me.btnStep1MoveToColumn.BackColor2 = System.Drawing.Color.Transparent
        Me.btnStep1MoveToColumn.BorderHover = True
        Me.btnStep1MoveToColumn.BorderHoverColor = System.Drawing.Color.Gray
        Me.btnStep1MoveToColumn.BorderNormalColor = System.Drawing.Color.Transparent
        Me.btnStep1MoveToColumn.BorderSelectedColor = System.Drawing.Color.Gray
        Me.btnStep1MoveToColumn.ClickColor1 = System.Drawing.Color.Transparent
        Me.btnStep1MoveToColumn.ClickColor2 = System.Drawing.Color.Transparent
        Me.btnStep1MoveToColumn.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnStep1MoveToColumn.HoverColor1 = System.Drawing.Color.Transparent
        Me.btnStep1MoveToColumn.HoverColor2 = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.btnStep1MoveToColumn.Image = CType(resources.GetObject("btnStep1MoveToColumn.Image"), System.Drawing.Image)
        Me.btnStep1MoveToColumn.ImageAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnStep1MoveToColumn.Location = New System.Drawing.Point(321, 4)
        Me.btnStep1MoveToColumn.Name = "btnStep1MoveToColumn"
        Me.btnStep1MoveToColumn.Size = New System.Drawing.Size(20, 20)
        Me.btnStep1MoveToColumn.TabIndex = 41
        '
        'lblAvlHeader
        '
        Me.lblAvlHeader.Location = New System.Drawing.Point(6, 4)
        Me.lblAvlHeader.Name = "lblAvlHeader"
        Me.lblAvlHeader.Size = New System.Drawing.Size(129, 19)
        Me.lblAvlHeader.TabIndex = 28
        '
        'pnlSettings
        '
        Me.pnlSettings.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pnlSettings.Location = New System.Drawing.Point(0, 490)
        Me.pnlSettings.Name = "pnlSettings"
        Me.pnlSettings.Padding = New System.Windows.Forms.Padding(0, 0, 10, 0)
        Me.pnlSettings.Size = New System.Drawing.Size(811, 0)
        Me.pnlSettings.TabIndex = 1
        '
        'pnlStep3
        '
        Me.pnlStep3.Controls.Add(Me.pnlExcel)
        Me.pnlStep3.Controls.Add(Me.pnlTop)
        Me.pnlStep3.Controls.Add(Me.RtlSplitter1)
        Me.pnlStep3.Controls.Add(Me.pnlLeft)
        Me.pnlStep3.Controls.Add(Me.pnlHide)
        Me.pnlStep3.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlStep3.Location = New System.Drawing.Point(0, 0)
        Me.pnlStep3.Name = "pnlStep3"
        Me.pnlStep3.Size = New System.Drawing.Size(811, 490)
        Me.pnlStep3.TabIndex = 12
        '
        'pnlExcel
        '
        Me.pnlExcel.BackColor = System.Drawing.SystemColors.Control
        Me.pnlExcel.Controls.Add(Me.moSpreadsheet)
        Me.pnlExcel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlExcel.Location = New System.Drawing.Point(181, 32)
        Me.pnlExcel.Name = "pnlExcel"
        Me.pnlExcel.Size = New System.Drawing.Size(630, 458)
        Me.pnlExcel.TabIndex = 17
        '
        'moSpreadsheet
        '
        Me.moSpreadsheet.Dock = System.Windows.Forms.DockStyle.Fill
        Me.moSpreadsheet.Location = New System.Drawing.Point(0, 0)
        Me.moSpreadsheet.Name = "moSpreadsheet"
        Me.moSpreadsheet.Size = New System.Drawing.Size(630, 458)
        Me.moSpreadsheet.TabIndex = 0
        Me.moSpreadsheet.Visible = False
        Me.moSpreadsheet.WorkbookSetState = resources.GetString("moSpreadsheet.WorkbookSetState")
        '
        'pnlTop
        '
        Me.pnlTop.Controls.Add(Me.pnlToolBarBottom)
        Me.pnlTop.Controls.Add(Me.DI5_ToolBar1)
        Me.pnlTop.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlTop.Location = New System.Drawing.Point(181, 0)
        Me.pnlTop.Name = "pnlTop"
        Me.pnlTop.Size = New System.Drawing.Size(630, 32)
        Me.pnlTop.TabIndex = 18
        '
        'pnlToolBarBottom
        '
        Me.pnlToolBarBottom.BackColor = System.Drawing.SystemColors.ButtonShadow
        Me.pnlToolBarBottom.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pnlToolBarBottom.Location = New System.Drawing.Point(0, 31)
        Me.pnlToolBarBottom.Name = "pnlToolBarBottom"
        Me.pnlToolBarBottom.Size = New System.Drawing.Size(630, 1)
        Me.pnlToolBarBottom.TabIndex = 38
        '
        'DI5_ToolBar1
        '
        Me.DI5_ToolBar1.BackColor = System.Drawing.Color.FromArgb(CType(CType(238, Byte), Integer), CType(CType(238, Byte), Integer), CType(CType(238, Byte), Integer))
        Me.DI5_ToolBar1.ButtonSpacing = 12
        Me.DI5_ToolBar1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DI5_ToolBar1.Location = New System.Drawing.Point(0, 0)
        Me.DI5_ToolBar1.Name = "DI5_ToolBar1"
        Me.DI5_ToolBar1.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.DI5_ToolBar1.Size = New System.Drawing.Size(630, 32)
        Me.DI5_ToolBar1.TabIndex = 1
        Me.DI5_ToolBar1.Type = GaltaRio.UC.DI_UCToolbarControl.ToolBarType.Graph_SlideShow
        '
        'RtlSplitter1
        '
        Me.RtlSplitter1.Controls.Add(Me.picShowLeftPanel)
        Me.RtlSplitter1.Location = New System.Drawing.Point(175, 0)
        Me.RtlSplitter1.Name = "RtlSplitter1"
        Me.RtlSplitter1.Size = New System.Drawing.Size(6, 490)
        Me.RtlSplitter1.TabIndex = 16
        Me.RtlSplitter1.TabStop = False
        '
        'picShowLeftPanel
        '
        Me.picShowLeftPanel.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.picShowLeftPanel.Cursor = System.Windows.Forms.Cursors.PanWest
        Me.picShowLeftPanel.Image = CType(resources.GetObject("picShowLeftPanel.Image"), System.Drawing.Image)
        Me.picShowLeftPanel.Location = New System.Drawing.Point(0, 300)
        Me.picShowLeftPanel.Name = "picShowLeftPanel"
        Me.picShowLeftPanel.Size = New System.Drawing.Size(6, 50)
        Me.picShowLeftPanel.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.picShowLeftPanel.TabIndex = 14
        Me.picShowLeftPanel.TabStop = False
        '
        'pnlLeft
        '
        Me.pnlLeft.AutoScroll = True
        Me.pnlLeft.BackColor = System.Drawing.Color.Silver
        Me.pnlLeft.BackgroundImage = CType(resources.GetObject("pnlLeft.BackgroundImage"), System.Drawing.Image)
        Me.pnlLeft.Controls.Add(Me.xptbsPrint)
        Me.pnlLeft.Controls.Add(Me.DiPresentationPageSetupControl1)
        Me.pnlLeft.Controls.Add(Me.xptbsFormat)
        Me.pnlLeft.Controls.Add(Me.xptbsSort)
        Me.pnlLeft.Controls.Add(Me.xptbsXYAxis)
        Me.pnlLeft.Controls.Add(Me.xptbsWizard)
        Me.pnlLeft.Controls.Add(Me.pnlTopBorder)
        Me.pnlLeft.Controls.Add(Me.pnlLeftSpace)
        Me.pnlLeft.Controls.Add(Me.pnlRightBorder)
        Me.pnlLeft.Dock = System.Windows.Forms.DockStyle.Left
        Me.pnlLeft.Location = New System.Drawing.Point(0, 0)
        Me.pnlLeft.Name = "pnlLeft"
        Me.pnlLeft.Size = New System.Drawing.Size(175, 490)
        Me.pnlLeft.TabIndex = 14
        '
        'xptbsPrint
        '
        Me.xptbsPrint.AutoScroll = True
        Me.xptbsPrint.BackColor = System.Drawing.Color.Transparent
        Me.xptbsPrint.BackgroundImage = CType(resources.GetObject("xptbsPrint.BackgroundImage"), System.Drawing.Image)
        Me.xptbsPrint.Controls.Add(Me.pnlPrint)
        Me.xptbsPrint.Dock = System.Windows.Forms.DockStyle.Top
        Me.xptbsPrint.HeaderText = "Save | Print"
        Me.xptbsPrint.Icon = CType(resources.GetObject("xptbsPrint.Icon"), System.Drawing.Icon)
        Me.xptbsPrint.Location = New System.Drawing.Point(5, 296)
        Me.xptbsPrint.Name = "xptbsPrint"
        Me.xptbsPrint.Padding = New System.Windows.Forms.Padding(4, 44, 4, 4)
        Me.xptbsPrint.Size = New System.Drawing.Size(165, 150)
        Me.xptbsPrint.TabIndex = 7
        Me.xptbsPrint.ThemeFormat.BodyColor = System.Drawing.Color.FromArgb(CType(CType(247, Byte), Integer), CType(CType(247, Byte), Integer), CType(CType(247, Byte), Integer))
        Me.xptbsPrint.ThemeFormat.BodyFont = New System.Drawing.Font("Tahoma", 8.0!)
        Me.xptbsPrint.ThemeFormat.BodyTextColor = System.Drawing.Color.FromArgb(CType(CType(33, Byte), Integer), CType(CType(93, Byte), Integer), CType(CType(198, Byte), Integer))
        Me.xptbsPrint.ThemeFormat.BorderColor = System.Drawing.Color.White
        Me.xptbsPrint.ThemeFormat.ChevronDown = CType(resources.GetObject("resource.ChevronDown"), System.Drawing.Bitmap)
        Me.xptbsPrint.ThemeFormat.ChevronDownHighlight = CType(resources.GetObject("resource.ChevronDownHighlight"), System.Drawing.Bitmap)
        Me.xptbsPrint.ThemeFormat.ChevronUp = CType(resources.GetObject("resource.ChevronUp"), System.Drawing.Bitmap)
        Me.xptbsPrint.ThemeFormat.ChevronUpHighlight = CType(resources.GetObject("resource.ChevronUpHighlight"), System.Drawing.Bitmap)
        Me.xptbsPrint.ThemeFormat.HeaderFont = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Bold)
        Me.xptbsPrint.ThemeFormat.HeaderTextColor = System.Drawing.Color.Black
        Me.xptbsPrint.ThemeFormat.HeaderTextHighlightColor = System.Drawing.Color.Gray
        Me.xptbsPrint.ThemeFormat.LeftHeaderColor = System.Drawing.Color.White
        Me.xptbsPrint.ThemeFormat.RightHeaderColor = System.Drawing.Color.FromArgb(CType(CType(208, Byte), Integer), CType(CType(208, Byte), Integer), CType(CType(208, Byte), Integer))
        '
        'pnlPrint
        '
        Me.pnlPrint.Controls.Add(Me.lnlCopyToClipBoard)
        Me.pnlPrint.Controls.Add(Me.lnlSaveAs)
        Me.pnlPrint.Controls.Add(Me.lnlSlidebarSave)
        Me.pnlPrint.Controls.Add(Me.lnlSave)
        Me.pnlPrint.Controls.Add(Me.lnlPrint)
        Me.pnlPrint.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlPrint.Location = New System.Drawing.Point(4, 44)
        Me.pnlPrint.Name = "pnlPrint"
        Me.pnlPrint.Size = New System.Drawing.Size(157, 102)
        Me.pnlPrint.TabIndex = 8
        '
        'lnlCopyToClipBoard
        '
        Me.lnlCopyToClipBoard.AutoSize = True
        Me.lnlCopyToClipBoard.LinkBehavior = System.Windows.Forms.LinkBehavior.NeverUnderline
        Me.lnlCopyToClipBoard.LinkColor = System.Drawing.Color.Black
        Me.lnlCopyToClipBoard.Location = New System.Drawing.Point(9, 80)
        Me.lnlCopyToClipBoard.Name = "lnlCopyToClipBoard"
        Me.lnlCopyToClipBoard.Size = New System.Drawing.Size(90, 13)
        Me.lnlCopyToClipBoard.TabIndex = 8
        Me.lnlCopyToClipBoard.TabStop = True
        Me.lnlCopyToClipBoard.Text = "Copy to Clipboard"
        '
        'lnlSaveAs
        '
        Me.lnlSaveAs.AutoSize = True
        Me.lnlSaveAs.LinkBehavior = System.Windows.Forms.LinkBehavior.NeverUnderline
        Me.lnlSaveAs.LinkColor = System.Drawing.Color.Black
        Me.lnlSaveAs.Location = New System.Drawing.Point(9, 27)
        Me.lnlSaveAs.Name = "lnlSaveAs"
        Me.lnlSaveAs.Size = New System.Drawing.Size(47, 13)
        Me.lnlSaveAs.TabIndex = 7
        Me.lnlSaveAs.TabStop = True
        Me.lnlSaveAs.Text = "Save As"
        '
        'lnlSlidebarSave
        '
        Me.lnlSlidebarSave.AutoSize = True
        Me.lnlSlidebarSave.LinkBehavior = System.Windows.Forms.LinkBehavior.NeverUnderline
        Me.lnlSlidebarSave.LinkColor = System.Drawing.Color.Black
        Me.lnlSlidebarSave.Location = New System.Drawing.Point(9, 62)
        Me.lnlSlidebarSave.Name = "lnlSlidebarSave"
        Me.lnlSlidebarSave.Size = New System.Drawing.Size(92, 13)
        Me.lnlSlidebarSave.TabIndex = 6
        Me.lnlSlidebarSave.TabStop = True
        Me.lnlSlidebarSave.Text = "Save into SideBar"
        '
        'lnlSave
        '
        Me.lnlSave.AutoSize = True
        Me.lnlSave.LinkBehavior = System.Windows.Forms.LinkBehavior.NeverUnderline
        Me.lnlSave.LinkColor = System.Drawing.Color.Black
        Me.lnlSave.Location = New System.Drawing.Point(9, 9)
        Me.lnlSave.Name = "lnlSave"
        Me.lnlSave.Size = New System.Drawing.Size(32, 13)
        Me.lnlSave.TabIndex = 5
        Me.lnlSave.TabStop = True
        Me.lnlSave.Text = "Save"
        '
        'lnlPrint
        '
        Me.lnlPrint.AutoSize = True
        Me.lnlPrint.LinkBehavior = System.Windows.Forms.LinkBehavior.NeverUnderline
        Me.lnlPrint.LinkColor = System.Drawing.Color.Black
        Me.lnlPrint.Location = New System.Drawing.Point(9, 45)
        Me.lnlPrint.Name = "lnlPrint"
        Me.lnlPrint.Size = New System.Drawing.Size(28, 13)
        Me.lnlPrint.TabIndex = 4
        Me.lnlPrint.TabStop = True
        Me.lnlPrint.Text = "Print"
        '
        'DiPresentationPageSetupControl1
        '
        Me.DiPresentationPageSetupControl1.CustomSize = New System.Drawing.Size(100, 100)
        Me.DiPresentationPageSetupControl1.Dock = System.Windows.Forms.DockStyle.Top
        Me.DiPresentationPageSetupControl1.FitToPage = False
        Me.DiPresentationPageSetupControl1.Location = New System.Drawing.Point(5, 254)
        Me.DiPresentationPageSetupControl1.Name = "DiPresentationPageSetupControl1"
        Me.DiPresentationPageSetupControl1.PageOrientation = GaltaRio.UC.DI_UCPresentationPageSetupControl.Orientation.Landscape
        Me.DiPresentationPageSetupControl1.PageSize = GaltaRio.UC.DI_UCPresentationPageSetupControl.DIPageSize.A4
        Me.DiPresentationPageSetupControl1.Size = New System.Drawing.Size(165, 42)
        Me.DiPresentationPageSetupControl1.TabIndex = 0
        '
        'xptbsFormat
        '
        Me.xptbsFormat.BackColor = System.Drawing.Color.Transparent
        Me.xptbsFormat.BackgroundImage = CType(resources.GetObject("xptbsFormat.BackgroundImage"), System.Drawing.Image)
        Me.xptbsFormat.Controls.Add(Me.pnlLeftFormat)
        Me.xptbsFormat.Dock = System.Windows.Forms.DockStyle.Top
        Me.xptbsFormat.HeaderText = "Format"
        Me.xptbsFormat.Icon = CType(resources.GetObject("xptbsFormat.Icon"), System.Drawing.Icon)
        Me.xptbsFormat.Location = New System.Drawing.Point(5, 182)
        Me.xptbsFormat.Name = "xptbsFormat"
        Me.xptbsFormat.Padding = New System.Windows.Forms.Padding(4, 44, 4, 4)
        Me.xptbsFormat.Size = New System.Drawing.Size(165, 72)
        Me.xptbsFormat.TabIndex = 5
        Me.xptbsFormat.ThemeFormat.BodyColor = System.Drawing.Color.FromArgb(CType(CType(247, Byte), Integer), CType(CType(247, Byte), Integer), CType(CType(247, Byte), Integer))
        Me.xptbsFormat.ThemeFormat.BodyFont = New System.Drawing.Font("Tahoma", 8.0!)
        Me.xptbsFormat.ThemeFormat.BodyTextColor = System.Drawing.Color.FromArgb(CType(CType(33, Byte), Integer), CType(CType(93, Byte), Integer), CType(CType(198, Byte), Integer))
        Me.xptbsFormat.ThemeFormat.BorderColor = System.Drawing.Color.White
        Me.xptbsFormat.ThemeFormat.ChevronDown = CType(resources.GetObject("resource.ChevronDown1"), System.Drawing.Bitmap)
        Me.xptbsFormat.ThemeFormat.ChevronDownHighlight = CType(resources.GetObject("resource.ChevronDownHighlight1"), System.Drawing.Bitmap)
        Me.xptbsFormat.ThemeFormat.ChevronUp = CType(resources.GetObject("resource.ChevronUp1"), System.Drawing.Bitmap)
        Me.xptbsFormat.ThemeFormat.ChevronUpHighlight = CType(resources.GetObject("resource.ChevronUpHighlight1"), System.Drawing.Bitmap)
        Me.xptbsFormat.ThemeFormat.HeaderFont = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Bold)
        Me.xptbsFormat.ThemeFormat.HeaderTextColor = System.Drawing.Color.Black
        Me.xptbsFormat.ThemeFormat.HeaderTextHighlightColor = System.Drawing.Color.Gray
        Me.xptbsFormat.ThemeFormat.LeftHeaderColor = System.Drawing.Color.White
        Me.xptbsFormat.ThemeFormat.RightHeaderColor = System.Drawing.Color.FromArgb(CType(CType(208, Byte), Integer), CType(CType(208, Byte), Integer), CType(CType(208, Byte), Integer))
        '
        'pnlLeftFormat
        '
        Me.pnlLeftFormat.Controls.Add(Me.picFormatImport)
        Me.pnlLeftFormat.Controls.Add(Me.picFormatSaveAs)
        Me.pnlLeftFormat.Controls.Add(Me.picFormatEdit)
        Me.pnlLeftFormat.Controls.Add(Me.picFormatNew)
        Me.pnlLeftFormat.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlLeftFormat.Location = New System.Drawing.Point(4, 44)
        Me.pnlLeftFormat.Name = "pnlLeftFormat"
        Me.pnlLeftFormat.Size = New System.Drawing.Size(157, 24)
        Me.pnlLeftFormat.TabIndex = 12
        '
        'picFormatImport
        '
        Me.picFormatImport.Cursor = System.Windows.Forms.Cursors.Hand
        Me.picFormatImport.Image = CType(resources.GetObject("picFormatImport.Image"), System.Drawing.Image)
        Me.picFormatImport.Location = New System.Drawing.Point(83, 4)
        Me.picFormatImport.Name = "picFormatImport"
        Me.picFormatImport.Size = New System.Drawing.Size(19, 16)
        Me.picFormatImport.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.picFormatImport.TabIndex = 11
        Me.picFormatImport.TabStop = False
        '
        'picFormatSaveAs
        '
        Me.picFormatSaveAs.Cursor = System.Windows.Forms.Cursors.Hand
        Me.picFormatSaveAs.Image = CType(resources.GetObject("picFormatSaveAs.Image"), System.Drawing.Image)
        Me.picFormatSaveAs.Location = New System.Drawing.Point(58, 4)
        Me.picFormatSaveAs.Name = "picFormatSaveAs"
        Me.picFormatSaveAs.Size = New System.Drawing.Size(16, 16)
        Me.picFormatSaveAs.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.picFormatSaveAs.TabIndex = 10
        Me.picFormatSaveAs.TabStop = False
        '
        'picFormatEdit
        '
        Me.picFormatEdit.Cursor = System.Windows.Forms.Cursors.Hand
        Me.picFormatEdit.Image = CType(resources.GetObject("picFormatEdit.Image"), System.Drawing.Image)
        Me.picFormatEdit.Location = New System.Drawing.Point(35, 4)
        Me.picFormatEdit.Name = "picFormatEdit"
        Me.picFormatEdit.Size = New System.Drawing.Size(19, 16)
        Me.picFormatEdit.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.picFormatEdit.TabIndex = 9
        Me.picFormatEdit.TabStop = False
        '
        'picFormatNew
        '
        Me.picFormatNew.Cursor = System.Windows.Forms.Cursors.Hand
        Me.picFormatNew.Image = CType(resources.GetObject("picFormatNew.Image"), System.Drawing.Image)
        Me.picFormatNew.Location = New System.Drawing.Point(12, 4)
        Me.picFormatNew.Name = "picFormatNew"
        Me.picFormatNew.Size = New System.Drawing.Size(16, 16)
        Me.picFormatNew.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.picFormatNew.TabIndex = 8
        Me.picFormatNew.TabStop = False
        '
        'xptbsSort
        '
        Me.xptbsSort.AutoScroll = True
        Me.xptbsSort.BackColor = System.Drawing.Color.Transparent
        Me.xptbsSort.BackgroundImage = CType(resources.GetObject("xptbsSort.BackgroundImage"), System.Drawing.Image)
        Me.xptbsSort.Controls.Add(Me.pnlLeftSort)
        Me.xptbsSort.Dock = System.Windows.Forms.DockStyle.Top
        Me.xptbsSort.HeaderText = "Sort"
        Me.xptbsSort.Icon = CType(resources.GetObject("xptbsSort.Icon"), System.Drawing.Icon)
        Me.xptbsSort.Location = New System.Drawing.Point(5, 92)
        Me.xptbsSort.Name = "xptbsSort"
        Me.xptbsSort.Padding = New System.Windows.Forms.Padding(4, 44, 4, 4)
        Me.xptbsSort.Size = New System.Drawing.Size(165, 90)
        Me.xptbsSort.TabIndex = 4
        Me.xptbsSort.ThemeFormat.BodyColor = System.Drawing.Color.FromArgb(CType(CType(247, Byte), Integer), CType(CType(247, Byte), Integer), CType(CType(247, Byte), Integer))
        Me.xptbsSort.ThemeFormat.BodyFont = New System.Drawing.Font("Tahoma", 8.0!)
        Me.xptbsSort.ThemeFormat.BodyTextColor = System.Drawing.Color.FromArgb(CType(CType(33, Byte), Integer), CType(CType(93, Byte), Integer), CType(CType(198, Byte), Integer))
        Me.xptbsSort.ThemeFormat.BorderColor = System.Drawing.Color.White
        Me.xptbsSort.ThemeFormat.ChevronDown = CType(resources.GetObject("resource.ChevronDown2"), System.Drawing.Bitmap)
        Me.xptbsSort.ThemeFormat.ChevronDownHighlight = CType(resources.GetObject("resource.ChevronDownHighlight2"), System.Drawing.Bitmap)
        Me.xptbsSort.ThemeFormat.ChevronUp = CType(resources.GetObject("resource.ChevronUp2"), System.Drawing.Bitmap)
        Me.xptbsSort.ThemeFormat.ChevronUpHighlight = CType(resources.GetObject("resource.ChevronUpHighlight2"), System.Drawing.Bitmap)
        Me.xptbsSort.ThemeFormat.HeaderFont = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Bold)
        Me.xptbsSort.ThemeFormat.HeaderTextColor = System.Drawing.Color.Black
        Me.xptbsSort.ThemeFormat.HeaderTextHighlightColor = System.Drawing.Color.Gray
        Me.xptbsSort.ThemeFormat.LeftHeaderColor = System.Drawing.Color.White
        Me.xptbsSort.ThemeFormat.RightHeaderColor = System.Drawing.Color.FromArgb(CType(CType(208, Byte), Integer), CType(CType(208, Byte), Integer), CType(CType(208, Byte), Integer))
        '
        'pnlLeftSort
        '
        Me.pnlLeftSort.Controls.Add(Me.lblDataValue)
        Me.pnlLeftSort.Controls.Add(Me.chkDataValue)
        Me.pnlLeftSort.Controls.Add(Me.picOrderType)
        Me.pnlLeftSort.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlLeftSort.Location = New System.Drawing.Point(4, 44)
        Me.pnlLeftSort.Name = "pnlLeftSort"
        Me.pnlLeftSort.Size = New System.Drawing.Size(157, 42)
        Me.pnlLeftSort.TabIndex = 3
        '
        'lblDataValue
        '
        Me.lblDataValue.AutoSize = True
        Me.lblDataValue.Location = New System.Drawing.Point(61, 14)
        Me.lblDataValue.Name = "lblDataValue"
        Me.lblDataValue.Size = New System.Drawing.Size(57, 13)
        Me.lblDataValue.TabIndex = 2
        Me.lblDataValue.Text = "DataValue"
        '
        'chkDataValue
        '
        Me.chkDataValue.AutoSize = True
        Me.chkDataValue.Location = New System.Drawing.Point(11, 13)
        Me.chkDataValue.Name = "chkDataValue"
        Me.chkDataValue.Size = New System.Drawing.Size(15, 14)
        Me.chkDataValue.TabIndex = 0
        Me.chkDataValue.UseVisualStyleBackColor = True
        '
        'picOrderType
        '
        Me.picOrderType.Location = New System.Drawing.Point(35, 12)
        Me.picOrderType.Name = "picOrderType"
        Me.picOrderType.Size = New System.Drawing.Size(18, 16)
        Me.picOrderType.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.picOrderType.TabIndex = 1
        Me.picOrderType.TabStop = False
        '
        'xptbsXYAxis
        '
        Me.xptbsXYAxis.BackColor = System.Drawing.Color.Transparent
        Me.xptbsXYAxis.BackgroundImage = CType(resources.GetObject("xptbsXYAxis.BackgroundImage"), System.Drawing.Image)
        Me.xptbsXYAxis.Dock = System.Windows.Forms.DockStyle.Top
        Me.xptbsXYAxis.HeaderText = "X / Y Axis"
        Me.xptbsXYAxis.Icon = CType(resources.GetObject("xptbsXYAxis.Icon"), System.Drawing.Icon)
        Me.xptbsXYAxis.Location = New System.Drawing.Point(5, 52)
        Me.xptbsXYAxis.Name = "xptbsXYAxis"
        Me.xptbsXYAxis.Padding = New System.Windows.Forms.Padding(4, 44, 4, 4)
        Me.xptbsXYAxis.Size = New System.Drawing.Size(165, 40)
        Me.xptbsXYAxis.TabIndex = 4
        Me.xptbsXYAxis.ThemeFormat.BodyColor = System.Drawing.Color.FromArgb(CType(CType(247, Byte), Integer), CType(CType(247, Byte), Integer), CType(CType(247, Byte), Integer))
        Me.xptbsXYAxis.ThemeFormat.BodyFont = New System.Drawing.Font("Tahoma", 8.0!)
        Me.xptbsXYAxis.ThemeFormat.BodyTextColor = System.Drawing.Color.FromArgb(CType(CType(33, Byte), Integer), CType(CType(93, Byte), Integer), CType(CType(198, Byte), Integer))
        Me.xptbsXYAxis.ThemeFormat.BorderColor = System.Drawing.Color.White
        Me.xptbsXYAxis.ThemeFormat.ChevronDown = CType(resources.GetObject("resource.ChevronDown3"), System.Drawing.Bitmap)
        Me.xptbsXYAxis.ThemeFormat.ChevronDownHighlight = CType(resources.GetObject("resource.ChevronDownHighlight3"), System.Drawing.Bitmap)
        Me.xptbsXYAxis.ThemeFormat.ChevronUp = CType(resources.GetObject("resource.ChevronUp3"), System.Drawing.Bitmap)
        Me.xptbsXYAxis.ThemeFormat.ChevronUpHighlight = CType(resources.GetObject("resource.ChevronUpHighlight3"), System.Drawing.Bitmap)
        Me.xptbsXYAxis.ThemeFormat.HeaderFont = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Bold)
        Me.xptbsXYAxis.ThemeFormat.HeaderTextColor = System.Drawing.Color.Black
        Me.xptbsXYAxis.ThemeFormat.HeaderTextHighlightColor = System.Drawing.Color.Gray
        Me.xptbsXYAxis.ThemeFormat.LeftHeaderColor = System.Drawing.Color.White
        Me.xptbsXYAxis.ThemeFormat.RightHeaderColor = System.Drawing.Color.FromArgb(CType(CType(208, Byte), Integer), CType(CType(208, Byte), Integer), CType(CType(208, Byte), Integer))
        '
        'xptbsWizard
        '
        Me.xptbsWizard.BackColor = System.Drawing.Color.Transparent
        Me.xptbsWizard.BackgroundImage = CType(resources.GetObject("xptbsWizard.BackgroundImage"), System.Drawing.Image)
        Me.xptbsWizard.Dock = System.Windows.Forms.DockStyle.Top
        Me.xptbsWizard.HeaderText = "Wizard"
        Me.xptbsWizard.Icon = CType(resources.GetObject("xptbsWizard.Icon"), System.Drawing.Icon)
        Me.xptbsWizard.Location = New System.Drawing.Point(5, 13)
        Me.xptbsWizard.Name = "xptbsWizard"
        Me.xptbsWizard.Padding = New System.Windows.Forms.Padding(4, 44, 4, 4)
        Me.xptbsWizard.Size = New System.Drawing.Size(165, 39)
        Me.xptbsWizard.TabIndex = 2
        Me.xptbsWizard.ThemeFormat.BodyColor = System.Drawing.Color.FromArgb(CType(CType(247, Byte), Integer), CType(CType(247, Byte), Integer), CType(CType(247, Byte), Integer))
        Me.xptbsWizard.ThemeFormat.BodyFont = New System.Drawing.Font("Tahoma", 8.0!)
        Me.xptbsWizard.ThemeFormat.BodyTextColor = System.Drawing.Color.FromArgb(CType(CType(33, Byte), Integer), CType(CType(93, Byte), Integer), CType(CType(198, Byte), Integer))
        Me.xptbsWizard.ThemeFormat.BorderColor = System.Drawing.Color.White
        Me.xptbsWizard.ThemeFormat.ChevronDown = CType(resources.GetObject("resource.ChevronDown4"), System.Drawing.Bitmap)
        Me.xptbsWizard.ThemeFormat.ChevronDownHighlight = CType(resources.GetObject("resource.ChevronDownHighlight4"), System.Drawing.Bitmap)
        Me.xptbsWizard.ThemeFormat.ChevronUp = CType(resources.GetObject("resource.ChevronUp4"), System.Drawing.Bitmap)
        Me.xptbsWizard.ThemeFormat.ChevronUpHighlight = CType(resources.GetObject("resource.ChevronUpHighlight4"), System.Drawing.Bitmap)
        Me.xptbsWizard.ThemeFormat.HeaderFont = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Bold)
        Me.xptbsWizard.ThemeFormat.HeaderTextColor = System.Drawing.Color.Black
        Me.xptbsWizard.ThemeFormat.HeaderTextHighlightColor = System.Drawing.Color.Gray
        Me.xptbsWizard.ThemeFormat.LeftHeaderColor = System.Drawing.Color.White
        Me.xptbsWizard.ThemeFormat.RightHeaderColor = System.Drawing.Color.FromArgb(CType(CType(208, Byte), Integer), CType(CType(208, Byte), Integer), CType(CType(208, Byte), Integer))
        '
        'pnlTopBorder
        '
        Me.pnlTopBorder.BackgroundImage = CType(resources.GetObject("pnlTopBorder.BackgroundImage"), System.Drawing.Image)
        Me.pnlTopBorder.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlTopBorder.Location = New System.Drawing.Point(5, 0)
        Me.pnlTopBorder.Name = "pnlTopBorder"
        Me.pnlTopBorder.Size = New System.Drawing.Size(165, 13)
        Me.pnlTopBorder.TabIndex = 9
        '
        'pnlLeftSpace
        '
        Me.pnlLeftSpace.BackgroundImage = CType(resources.GetObject("pnlLeftSpace.BackgroundImage"), System.Drawing.Image)
        Me.pnlLeftSpace.Dock = System.Windows.Forms.DockStyle.Left
        Me.pnlLeftSpace.Location = New System.Drawing.Point(0, 0)
        Me.pnlLeftSpace.Name = "pnlLeftSpace"
        Me.pnlLeftSpace.Size = New System.Drawing.Size(5, 490)
        Me.pnlLeftSpace.TabIndex = 0
        '
        'pnlRightBorder
        '
        Me.pnlRightBorder.BackgroundImage = CType(resources.GetObject("pnlRightBorder.BackgroundImage"), System.Drawing.Image)
        Me.pnlRightBorder.Dock = System.Windows.Forms.DockStyle.Right
        Me.pnlRightBorder.Location = New System.Drawing.Point(170, 0)
        Me.pnlRightBorder.Name = "pnlRightBorder"
        Me.pnlRightBorder.Size = New System.Drawing.Size(5, 490)
        Me.pnlRightBorder.TabIndex = 8
        '
        'pnlHide
        '
        Me.pnlHide.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlHide.Location = New System.Drawing.Point(0, 0)
        Me.pnlHide.Name = "pnlHide"
        Me.pnlHide.Size = New System.Drawing.Size(811, 490)
        Me.pnlHide.TabIndex = 1
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCancel.Location = New System.Drawing.Point(643, 16)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(73, 21)
        Me.btnCancel.TabIndex = 2
        Me.btnCancel.Text = "Cancel"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'btnApply
        '
        Me.btnApply.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnApply.Location = New System.Drawing.Point(722, 16)
        Me.btnApply.Name = "btnApply"
        Me.btnApply.Size = New System.Drawing.Size(73, 21)
        Me.btnApply.TabIndex = 3
        Me.btnApply.Text = "Apply"
        Me.btnApply.UseVisualStyleBackColor = True
        '
        'btnOk
        '
        Me.btnOk.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnOk.Location = New System.Drawing.Point(564, 16)
        Me.btnOk.Name = "btnOk"
        Me.btnOk.Size = New System.Drawing.Size(73, 21)
        Me.btnOk.TabIndex = 1
        Me.btnOk.Text = "OK"
        Me.btnOk.UseVisualStyleBackColor = True
        '
        'btnClose
        '
        Me.btnClose.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnClose.Location = New System.Drawing.Point(721, 16)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(73, 21)
        Me.btnClose.TabIndex = 0
        Me.btnClose.Text = "Close"
        Me.btnClose.UseVisualStyleBackColor = True
        '
        'dlgOpen
        '
        Me.dlgOpen.FileName = "OpenFileDialog1"
        '
        'pnlFormat
        '
        Me.pnlFormat.Controls.Add(Me.tbcFormat)
        Me.pnlFormat.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlFormat.Location = New System.Drawing.Point(0, 0)
        Me.pnlFormat.Name = "pnlFormat"
        Me.pnlFormat.Size = New System.Drawing.Size(811, 490)
        Me.pnlFormat.TabIndex = 0
        '
        'tbcFormat
        '
        Me.tbcFormat.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tbcFormat.Controls.Add(Me.tbpFormat)
        Me.tbcFormat.Location = New System.Drawing.Point(10, 10)
        Me.tbcFormat.Name = "tbcFormat"
        Me.tbcFormat.SelectedIndex = 0
        Me.tbcFormat.Size = New System.Drawing.Size(791, 480)
        Me.tbcFormat.TabIndex = 4
        '
        'tbpFormat
        '
        Me.tbpFormat.Controls.Add(Me.pnlTemplate)
        Me.tbpFormat.Controls.Add(Me.btnTemplateDelete)
        Me.tbpFormat.Controls.Add(Me.cmbTemplate)
        Me.tbpFormat.Controls.Add(Me.btnTemplateNew)
        Me.tbpFormat.Controls.Add(Me.btnTemplateSave)
        Me.tbpFormat.Controls.Add(Me.pnlFormatMenu)
        Me.tbpFormat.Location = New System.Drawing.Point(4, 22)
        Me.tbpFormat.Name = "tbpFormat"
        Me.tbpFormat.Padding = New System.Windows.Forms.Padding(3)
        Me.tbpFormat.Size = New System.Drawing.Size(783, 454)
        Me.tbpFormat.TabIndex = 0
        Me.tbpFormat.Text = "Format"
        Me.tbpFormat.UseVisualStyleBackColor = True
        '
        'pnlTemplate
        '
        Me.pnlTemplate.Controls.Add(Me.pnlTitle)
        Me.pnlTemplate.Controls.Add(Me.pnlGrid)
        Me.pnlTemplate.Controls.Add(Me.pnlXAxis)
        Me.pnlTemplate.Controls.Add(Me.pnlYAxis)
        Me.pnlTemplate.Controls.Add(Me.pnlLegends)
        Me.pnlTemplate.Controls.Add(Me.pnlChart)
        Me.pnlTemplate.Controls.Add(Me.lvwTemplate)
        Me.pnlTemplate.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlTemplate.Location = New System.Drawing.Point(3, 54)
        Me.pnlTemplate.Name = "pnlTemplate"
        Me.pnlTemplate.Size = New System.Drawing.Size(777, 397)
        Me.pnlTemplate.TabIndex = 29
        '
        'pnlTitle
        '
        Me.pnlTitle.Controls.Add(Me.chkShowBgColor)
        Me.pnlTitle.Controls.Add(Me.lblTitleShowBorderColor)
        Me.pnlTitle.Controls.Add(Me.pnlTitleBorderColor)
        Me.pnlTitle.Controls.Add(Me.ucTbFormatTitle)
        Me.pnlTitle.Controls.Add(Me.chkTitleShowBorderColor)
        Me.pnlTitle.Controls.Add(Me.txtTitleSubTitle)
        Me.pnlTitle.Controls.Add(Me.lblTitleSubtitle)
        Me.pnlTitle.Controls.Add(Me.txtTitleCaption)
        Me.pnlTitle.Controls.Add(Me.lblTitleCaption)
        Me.pnlTitle.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlTitle.Location = New System.Drawing.Point(184, 0)
        Me.pnlTitle.Name = "pnlTitle"
        Me.pnlTitle.Size = New System.Drawing.Size(593, 397)
        Me.pnlTitle.TabIndex = 1
        '
        'chkShowBgColor
        '
        Me.chkShowBgColor.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.chkShowBgColor.Location = New System.Drawing.Point(10, 102)
        Me.chkShowBgColor.Name = "chkShowBgColor"
        Me.chkShowBgColor.Size = New System.Drawing.Size(551, 17)
        Me.chkShowBgColor.TabIndex = 2
        Me.chkShowBgColor.Text = "Background Color"
        Me.chkShowBgColor.UseVisualStyleBackColor = True
        '
        'lblTitleShowBorderColor
        '
        Me.lblTitleShowBorderColor.AutoSize = True
        Me.lblTitleShowBorderColor.Location = New System.Drawing.Point(63, 212)
        Me.lblTitleShowBorderColor.Name = "lblTitleShowBorderColor"
        Me.lblTitleShowBorderColor.Size = New System.Drawing.Size(72, 13)
        Me.lblTitleShowBorderColor.TabIndex = 112
        Me.lblTitleShowBorderColor.Text = "#Border Color"
        '
        'pnlTitleBorderColor
        '
        Me.pnlTitleBorderColor.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlTitleBorderColor.Cursor = System.Windows.Forms.Cursors.Hand
        Me.pnlTitleBorderColor.Location = New System.Drawing.Point(36, 212)
        Me.pnlTitleBorderColor.Name = "pnlTitleBorderColor"
        Me.pnlTitleBorderColor.Size = New System.Drawing.Size(16, 13)
        Me.pnlTitleBorderColor.TabIndex = 6
        '
        'ucTbFormatTitle
        '
        Me.ucTbFormatTitle.BackColor = System.Drawing.Color.Transparent
        Me.ucTbFormatTitle.BorderColor = System.Drawing.Color.White
        Me.ucTbFormatTitle.BorderSize = 2
        Me.ucTbFormatTitle.CellBorderStyle = GaltaRio.Lib.DI_LibBAL.UI.Presentations.Common.FontSetting.CellBorderStyle.Sunken
        Me.ucTbFormatTitle.Dock = System.Windows.Forms.DockStyle.Top
        Me.ucTbFormatTitle.FontColor = System.Drawing.Color.Black
        Me.ucTbFormatTitle.FontName = "Andalus"
        Me.ucTbFormatTitle.FontSize = 10.0!
        Me.ucTbFormatTitle.FontStyle = System.Drawing.FontStyle.Regular
        Me.ucTbFormatTitle.HighlightColor = System.Drawing.Color.White
        Me.ucTbFormatTitle.Location = New System.Drawing.Point(0, 0)
        Me.ucTbFormatTitle.Name = "ucTbFormatTitle"
        Me.ucTbFormatTitle.Size = New System.Drawing.Size(593, 80)
        Me.ucTbFormatTitle.TabIndex = 1
        Me.ucTbFormatTitle.TabStop = False
        Me.ucTbFormatTitle.TextAlignment = System.Drawing.StringAlignment.Center
        '
        'chkTitleShowBorderColor
        '
        Me.chkTitleShowBorderColor.AutoSize = True
        Me.chkTitleShowBorderColor.Location = New System.Drawing.Point(10, 212)
        Me.chkTitleShowBorderColor.Name = "chkTitleShowBorderColor"
        Me.chkTitleShowBorderColor.Size = New System.Drawing.Size(15, 14)
        Me.chkTitleShowBorderColor.TabIndex = 5
        Me.chkTitleShowBorderColor.UseVisualStyleBackColor = True
        '
        'txtTitleSubTitle
        '
        Me.txtTitleSubTitle.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtTitleSubTitle.Location = New System.Drawing.Point(10, 181)
        Me.txtTitleSubTitle.Name = "txtTitleSubTitle"
        Me.txtTitleSubTitle.Size = New System.Drawing.Size(551, 20)
        Me.txtTitleSubTitle.TabIndex = 4
        '
        'lblTitleSubtitle
        '
        Me.lblTitleSubtitle.AutoSize = True
        Me.lblTitleSubtitle.Location = New System.Drawing.Point(7, 166)
        Me.lblTitleSubtitle.Name = "lblTitleSubtitle"
        Me.lblTitleSubtitle.Size = New System.Drawing.Size(42, 13)
        Me.lblTitleSubtitle.TabIndex = 71
        Me.lblTitleSubtitle.Text = "Subtitle"
        '
        'txtTitleCaption
        '
        Me.txtTitleCaption.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtTitleCaption.Location = New System.Drawing.Point(10, 141)
        Me.txtTitleCaption.Name = "txtTitleCaption"
        Me.txtTitleCaption.Size = New System.Drawing.Size(551, 20)
        Me.txtTitleCaption.TabIndex = 3
        '
        'lblTitleCaption
        '
        Me.lblTitleCaption.AutoSize = True
        Me.lblTitleCaption.Location = New System.Drawing.Point(7, 126)
        Me.lblTitleCaption.Name = "lblTitleCaption"
        Me.lblTitleCaption.Size = New System.Drawing.Size(27, 13)
        Me.lblTitleCaption.TabIndex = 66
        Me.lblTitleCaption.Text = "Title"
        '
        'pnlGrid
        '
        Me.pnlGrid.Controls.Add(Me.chkGridVisible)
        Me.pnlGrid.Controls.Add(Me.pnlGridColor)
        Me.pnlGrid.Controls.Add(Me.lblGridColor)
        Me.pnlGrid.Controls.Add(Me.cmbGridStyle)
        Me.pnlGrid.Controls.Add(Me.lblGridStyle)
        Me.pnlGrid.Controls.Add(Me.nudGridWidth)
        Me.pnlGrid.Controls.Add(Me.lblGridWidth)
        Me.pnlGrid.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlGrid.Location = New System.Drawing.Point(184, 0)
        Me.pnlGrid.Name = "pnlGrid"
        Me.pnlGrid.Size = New System.Drawing.Size(593, 397)
        Me.pnlGrid.TabIndex = 63
        '
        'chkGridVisible
        '
        Me.chkGridVisible.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.chkGridVisible.Location = New System.Drawing.Point(18, 23)
        Me.chkGridVisible.Name = "chkGridVisible"
        Me.chkGridVisible.Size = New System.Drawing.Size(551, 17)
        Me.chkGridVisible.TabIndex = 69
        Me.chkGridVisible.Text = "Show"
        Me.chkGridVisible.UseVisualStyleBackColor = True
        '
        'pnlGridColor
        '
        Me.pnlGridColor.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlGridColor.Cursor = System.Windows.Forms.Cursors.Hand
        Me.pnlGridColor.Location = New System.Drawing.Point(18, 151)
        Me.pnlGridColor.Name = "pnlGridColor"
        Me.pnlGridColor.Size = New System.Drawing.Size(16, 13)
        Me.pnlGridColor.TabIndex = 72
        '
        'lblGridColor
        '
        Me.lblGridColor.AutoSize = True
        Me.lblGridColor.Location = New System.Drawing.Point(15, 131)
        Me.lblGridColor.Name = "lblGridColor"
        Me.lblGridColor.Size = New System.Drawing.Size(55, 13)
        Me.lblGridColor.TabIndex = 54
        Me.lblGridColor.Text = "Fore Color"
        '
        'cmbGridStyle
        '
        Me.cmbGridStyle.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbGridStyle.Location = New System.Drawing.Point(18, 62)
        Me.cmbGridStyle.Name = "cmbGridStyle"
        Me.cmbGridStyle.Size = New System.Drawing.Size(232, 21)
        Me.cmbGridStyle.TabIndex = 70
        '
        'lblGridStyle
        '
        Me.lblGridStyle.AutoSize = True
        Me.lblGridStyle.Location = New System.Drawing.Point(15, 44)
        Me.lblGridStyle.Name = "lblGridStyle"
        Me.lblGridStyle.Size = New System.Drawing.Size(52, 13)
        Me.lblGridStyle.TabIndex = 52
        Me.lblGridStyle.Text = "Grid Style"
        '
        'nudGridWidth
        '
        Me.nudGridWidth.Location = New System.Drawing.Point(18, 106)
        Me.nudGridWidth.Maximum = New Decimal(New Integer() {10, 0, 0, 0})
        Me.nudGridWidth.Name = "nudGridWidth"
        Me.nudGridWidth.Size = New System.Drawing.Size(48, 20)
        Me.nudGridWidth.TabIndex = 71
        Me.nudGridWidth.Value = New Decimal(New Integer() {7, 0, 0, 0})
        '
        'lblGridWidth
        '
        Me.lblGridWidth.AutoSize = True
        Me.lblGridWidth.Location = New System.Drawing.Point(15, 88)
        Me.lblGridWidth.Name = "lblGridWidth"
        Me.lblGridWidth.Size = New System.Drawing.Size(35, 13)
        Me.lblGridWidth.TabIndex = 51
        Me.lblGridWidth.Text = "Width"
        '
        'pnlXAxis
        '
        Me.pnlXAxis.Controls.Add(Me.ucTbFormatXAxis)
        Me.pnlXAxis.Controls.Add(Me.nudXAxisOrientationAngle)
        Me.pnlXAxis.Controls.Add(Me.chkXAxisVisible)
        Me.pnlXAxis.Controls.Add(Me.cmbXAxisOrientation)
        Me.pnlXAxis.Controls.Add(Me.lblXAxisOrientation)
        Me.pnlXAxis.Controls.Add(Me.lblXAxisOrientationAngle)
        Me.pnlXAxis.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlXAxis.Location = New System.Drawing.Point(184, 0)
        Me.pnlXAxis.Name = "pnlXAxis"
        Me.pnlXAxis.Size = New System.Drawing.Size(593, 397)
        Me.pnlXAxis.TabIndex = 62
        '
        'ucTbFormatXAxis
        '
        Me.ucTbFormatXAxis.BackColor = System.Drawing.Color.Transparent
        Me.ucTbFormatXAxis.BorderColor = System.Drawing.Color.White
        Me.ucTbFormatXAxis.BorderSize = 2
        Me.ucTbFormatXAxis.CellBorderStyle = GaltaRio.Lib.DI_LibBAL.UI.Presentations.Common.FontSetting.CellBorderStyle.Sunken
        Me.ucTbFormatXAxis.Dock = System.Windows.Forms.DockStyle.Top
        Me.ucTbFormatXAxis.FontColor = System.Drawing.Color.Black
        Me.ucTbFormatXAxis.FontName = "Andalus"
        Me.ucTbFormatXAxis.FontSize = 10.0!
        Me.ucTbFormatXAxis.FontStyle = System.Drawing.FontStyle.Regular
        Me.ucTbFormatXAxis.HighlightColor = System.Drawing.Color.White
        Me.ucTbFormatXAxis.Location = New System.Drawing.Point(0, 0)
        Me.ucTbFormatXAxis.Name = "ucTbFormatXAxis"
        Me.ucTbFormatXAxis.Size = New System.Drawing.Size(593, 80)
        Me.ucTbFormatXAxis.TabIndex = 0
        Me.ucTbFormatXAxis.TabStop = False
        Me.ucTbFormatXAxis.TextAlignment = System.Drawing.StringAlignment.Center
        '
        'nudXAxisOrientationAngle
        '
        Me.nudXAxisOrientationAngle.Location = New System.Drawing.Point(11, 193)
        Me.nudXAxisOrientationAngle.Maximum = New Decimal(New Integer() {90, 0, 0, 0})
        Me.nudXAxisOrientationAngle.Minimum = New Decimal(New Integer() {90, 0, 0, -2147483648})
        Me.nudXAxisOrientationAngle.Name = "nudXAxisOrientationAngle"
        Me.nudXAxisOrientationAngle.Size = New System.Drawing.Size(48, 20)
        Me.nudXAxisOrientationAngle.TabIndex = 3
        '
        'chkXAxisVisible
        '
        Me.chkXAxisVisible.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.chkXAxisVisible.Location = New System.Drawing.Point(10, 97)
        Me.chkXAxisVisible.Name = "chkXAxisVisible"
        Me.chkXAxisVisible.Size = New System.Drawing.Size(551, 17)
        Me.chkXAxisVisible.TabIndex = 1
        Me.chkXAxisVisible.Text = "Show"
        Me.chkXAxisVisible.UseVisualStyleBackColor = True
        '
        'cmbXAxisOrientation
        '
        Me.cmbXAxisOrientation.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbXAxisOrientation.Location = New System.Drawing.Point(11, 144)
        Me.cmbXAxisOrientation.Name = "cmbXAxisOrientation"
        Me.cmbXAxisOrientation.Size = New System.Drawing.Size(232, 21)
        Me.cmbXAxisOrientation.TabIndex = 2
        '
        'lblXAxisOrientation
        '
        Me.lblXAxisOrientation.AutoSize = True
        Me.lblXAxisOrientation.Location = New System.Drawing.Point(8, 124)
        Me.lblXAxisOrientation.Name = "lblXAxisOrientation"
        Me.lblXAxisOrientation.Size = New System.Drawing.Size(58, 13)
        Me.lblXAxisOrientation.TabIndex = 60
        Me.lblXAxisOrientation.Text = "Orientation"
        '
        'lblXAxisOrientationAngle
        '
        Me.lblXAxisOrientationAngle.AutoSize = True
        Me.lblXAxisOrientationAngle.Location = New System.Drawing.Point(8, 174)
        Me.lblXAxisOrientationAngle.Name = "lblXAxisOrientationAngle"
        Me.lblXAxisOrientationAngle.Size = New System.Drawing.Size(88, 13)
        Me.lblXAxisOrientationAngle.TabIndex = 58
        Me.lblXAxisOrientationAngle.Text = "Orientation Angle"
        '
        'pnlYAxis
        '
        Me.pnlYAxis.Controls.Add(Me.ucTbFormatYAxis)
        Me.pnlYAxis.Controls.Add(Me.nudYAxisOrientationAngle)
        Me.pnlYAxis.Controls.Add(Me.chkYAxisVisible)
        Me.pnlYAxis.Controls.Add(Me.cmbYAxisOrientation)
        Me.pnlYAxis.Controls.Add(Me.lblYAxisOrientation)
        Me.pnlYAxis.Controls.Add(Me.lblYAxisOrientationAngle)
        Me.pnlYAxis.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlYAxis.Location = New System.Drawing.Point(184, 0)
        Me.pnlYAxis.Name = "pnlYAxis"
        Me.pnlYAxis.Size = New System.Drawing.Size(593, 397)
        Me.pnlYAxis.TabIndex = 73
        '
        'ucTbFormatYAxis
        '
        Me.ucTbFormatYAxis.BackColor = System.Drawing.Color.Transparent
        Me.ucTbFormatYAxis.BorderColor = System.Drawing.Color.White
        Me.ucTbFormatYAxis.BorderSize = 2
        Me.ucTbFormatYAxis.CellBorderStyle = GaltaRio.Lib.DI_LibBAL.UI.Presentations.Common.FontSetting.CellBorderStyle.Sunken
        Me.ucTbFormatYAxis.Dock = System.Windows.Forms.DockStyle.Top
        Me.ucTbFormatYAxis.FontColor = System.Drawing.Color.Black
        Me.ucTbFormatYAxis.FontName = "Andalus"
        Me.ucTbFormatYAxis.FontSize = 10.0!
        Me.ucTbFormatYAxis.FontStyle = System.Drawing.FontStyle.Regular
        Me.ucTbFormatYAxis.HighlightColor = System.Drawing.Color.White
        Me.ucTbFormatYAxis.Location = New System.Drawing.Point(0, 0)
        Me.ucTbFormatYAxis.Name = "ucTbFormatYAxis"
        Me.ucTbFormatYAxis.Size = New System.Drawing.Size(593, 80)
        Me.ucTbFormatYAxis.TabIndex = 0
        Me.ucTbFormatYAxis.TabStop = False
        Me.ucTbFormatYAxis.TextAlignment = System.Drawing.StringAlignment.Center
        '
        'nudYAxisOrientationAngle
        '
        Me.nudYAxisOrientationAngle.Location = New System.Drawing.Point(11, 193)
        Me.nudYAxisOrientationAngle.Maximum = New Decimal(New Integer() {90, 0, 0, 0})
        Me.nudYAxisOrientationAngle.Minimum = New Decimal(New Integer() {90, 0, 0, -2147483648})
        Me.nudYAxisOrientationAngle.Name = "nudYAxisOrientationAngle"
        Me.nudYAxisOrientationAngle.Size = New System.Drawing.Size(48, 20)
        Me.nudYAxisOrientationAngle.TabIndex = 3
        '
        'chkYAxisVisible
        '
        Me.chkYAxisVisible.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.chkYAxisVisible.Location = New System.Drawing.Point(10, 97)
        Me.chkYAxisVisible.Name = "chkYAxisVisible"
        Me.chkYAxisVisible.Size = New System.Drawing.Size(551, 17)
        Me.chkYAxisVisible.TabIndex = 1
        Me.chkYAxisVisible.Text = "Show"
        Me.chkYAxisVisible.UseVisualStyleBackColor = True
        '
        'cmbYAxisOrientation
        '
        Me.cmbYAxisOrientation.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbYAxisOrientation.Location = New System.Drawing.Point(11, 144)
        Me.cmbYAxisOrientation.Name = "cmbYAxisOrientation"
        Me.cmbYAxisOrientation.Size = New System.Drawing.Size(232, 21)
        Me.cmbYAxisOrientation.TabIndex = 2
        '
        'lblYAxisOrientation
        '
        Me.lblYAxisOrientation.AutoSize = True
        Me.lblYAxisOrientation.Location = New System.Drawing.Point(8, 124)
        Me.lblYAxisOrientation.Name = "lblYAxisOrientation"
        Me.lblYAxisOrientation.Size = New System.Drawing.Size(58, 13)
        Me.lblYAxisOrientation.TabIndex = 60
        Me.lblYAxisOrientation.Text = "Orientation"
        '
        'lblYAxisOrientationAngle
        '
        Me.lblYAxisOrientationAngle.AutoSize = True
        Me.lblYAxisOrientationAngle.Location = New System.Drawing.Point(8, 174)
        Me.lblYAxisOrientationAngle.Name = "lblYAxisOrientationAngle"
        Me.lblYAxisOrientationAngle.Size = New System.Drawing.Size(88, 13)
        Me.lblYAxisOrientationAngle.TabIndex = 58
        Me.lblYAxisOrientationAngle.Text = "Orientation Angle"
        '
        'pnlLegends
        '
        Me.pnlLegends.Controls.Add(Me.lblShowLegendBorderColor)
        Me.pnlLegends.Controls.Add(Me.chkShowLegendBorderColor)
        Me.pnlLegends.Controls.Add(Me.ucTbFormatLegend)
        Me.pnlLegends.Controls.Add(Me.chkLegendShowBgColor)
        Me.pnlLegends.Controls.Add(Me.chkLegendVisible)
        Me.pnlLegends.Controls.Add(Me.cmbLegendLocation)
        Me.pnlLegends.Controls.Add(Me.lblLegendLocation)
        Me.pnlLegends.Controls.Add(Me.pnlLegendBorderColor)
        Me.pnlLegends.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlLegends.Location = New System.Drawing.Point(184, 0)
        Me.pnlLegends.Name = "pnlLegends"
        Me.pnlLegends.Size = New System.Drawing.Size(593, 397)
        Me.pnlLegends.TabIndex = 74
        '
        'lblShowLegendBorderColor
        '
        Me.lblShowLegendBorderColor.AutoSize = True
        Me.lblShowLegendBorderColor.Location = New System.Drawing.Point(66, 149)
        Me.lblShowLegendBorderColor.Name = "lblShowLegendBorderColor"
        Me.lblShowLegendBorderColor.Size = New System.Drawing.Size(72, 13)
        Me.lblShowLegendBorderColor.TabIndex = 106
        Me.lblShowLegendBorderColor.Text = "#Border Color"
        '
        'chkShowLegendBorderColor
        '
        Me.chkShowLegendBorderColor.AutoSize = True
        Me.chkShowLegendBorderColor.Location = New System.Drawing.Point(10, 150)
        Me.chkShowLegendBorderColor.Name = "chkShowLegendBorderColor"
        Me.chkShowLegendBorderColor.Size = New System.Drawing.Size(15, 14)
        Me.chkShowLegendBorderColor.TabIndex = 3
        Me.chkShowLegendBorderColor.UseVisualStyleBackColor = True
        '
        'ucTbFormatLegend
        '
        Me.ucTbFormatLegend.BackColor = System.Drawing.Color.Transparent
        Me.ucTbFormatLegend.BorderColor = System.Drawing.Color.White
        Me.ucTbFormatLegend.BorderSize = 2
        Me.ucTbFormatLegend.CellBorderStyle = GaltaRio.Lib.DI_LibBAL.UI.Presentations.Common.FontSetting.CellBorderStyle.Sunken
        Me.ucTbFormatLegend.Dock = System.Windows.Forms.DockStyle.Top
        Me.ucTbFormatLegend.FontColor = System.Drawing.Color.Black
        Me.ucTbFormatLegend.FontName = "Andalus"
        Me.ucTbFormatLegend.FontSize = 10.0!
        Me.ucTbFormatLegend.FontStyle = System.Drawing.FontStyle.Regular
        Me.ucTbFormatLegend.HighlightColor = System.Drawing.Color.White
        Me.ucTbFormatLegend.Location = New System.Drawing.Point(0, 0)
        Me.ucTbFormatLegend.Name = "ucTbFormatLegend"
        Me.ucTbFormatLegend.Size = New System.Drawing.Size(593, 80)
        Me.ucTbFormatLegend.TabIndex = 0
        Me.ucTbFormatLegend.TabStop = False
        Me.ucTbFormatLegend.TextAlignment = System.Drawing.StringAlignment.Center
        '
        'chkLegendShowBgColor
        '
        Me.chkLegendShowBgColor.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.chkLegendShowBgColor.Location = New System.Drawing.Point(10, 102)
        Me.chkLegendShowBgColor.Name = "chkLegendShowBgColor"
        Me.chkLegendShowBgColor.Size = New System.Drawing.Size(551, 17)
        Me.chkLegendShowBgColor.TabIndex = 1
        Me.chkLegendShowBgColor.Text = "#Show Bg Color"
        Me.chkLegendShowBgColor.UseVisualStyleBackColor = True
        '
        'chkLegendVisible
        '
        Me.chkLegendVisible.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.chkLegendVisible.Location = New System.Drawing.Point(10, 125)
        Me.chkLegendVisible.Name = "chkLegendVisible"
        Me.chkLegendVisible.Size = New System.Drawing.Size(551, 17)
        Me.chkLegendVisible.TabIndex = 2
        Me.chkLegendVisible.Text = "Show"
        Me.chkLegendVisible.UseVisualStyleBackColor = True
        '
        'cmbLegendLocation
        '
        Me.cmbLegendLocation.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbLegendLocation.Location = New System.Drawing.Point(10, 192)
        Me.cmbLegendLocation.Name = "cmbLegendLocation"
        Me.cmbLegendLocation.Size = New System.Drawing.Size(232, 21)
        Me.cmbLegendLocation.TabIndex = 5
        '
        'lblLegendLocation
        '
        Me.lblLegendLocation.AutoSize = True
        Me.lblLegendLocation.Location = New System.Drawing.Point(7, 173)
        Me.lblLegendLocation.Name = "lblLegendLocation"
        Me.lblLegendLocation.Size = New System.Drawing.Size(48, 13)
        Me.lblLegendLocation.TabIndex = 60
        Me.lblLegendLocation.Text = "Location"
        '
        'pnlLegendBorderColor
        '
        Me.pnlLegendBorderColor.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlLegendBorderColor.Cursor = System.Windows.Forms.Cursors.Hand
        Me.pnlLegendBorderColor.Location = New System.Drawing.Point(36, 150)
        Me.pnlLegendBorderColor.Name = "pnlLegendBorderColor"
        Me.pnlLegendBorderColor.Size = New System.Drawing.Size(16, 13)
        Me.pnlLegendBorderColor.TabIndex = 4
        '
        'pnlChart
        '
        Me.pnlChart.Controls.Add(Me.lblPlotArea)
        Me.pnlChart.Controls.Add(Me.lblChartArea)
        Me.pnlChart.Controls.Add(Me.lblPlotBorderColor)
        Me.pnlChart.Controls.Add(Me.pnlPlotBorderColor)
        Me.pnlChart.Controls.Add(Me.lblShowChartBorderColor)
        Me.pnlChart.Controls.Add(Me.chkPlotShowBorder)
        Me.pnlChart.Controls.Add(Me.pnlChartBorderColor)
        Me.pnlChart.Controls.Add(Me.lblPlotBgColor)
        Me.pnlChart.Controls.Add(Me.chkShowChartBorderColor)
        Me.pnlChart.Controls.Add(Me.pnlPloBgColor)
        Me.pnlChart.Controls.Add(Me.lblShowChartBgColor)
        Me.pnlChart.Controls.Add(Me.chkShowPlotBgColor)
        Me.pnlChart.Controls.Add(Me.pnlChartBgColor)
        Me.pnlChart.Controls.Add(Me.chkShowChartBgColor)
        Me.pnlChart.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlChart.Location = New System.Drawing.Point(184, 0)
        Me.pnlChart.Name = "pnlChart"
        Me.pnlChart.Size = New System.Drawing.Size(593, 397)
        Me.pnlChart.TabIndex = 104
        '
        'lblPlotArea
        '
        Me.lblPlotArea.AutoSize = True
        Me.lblPlotArea.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblPlotArea.Location = New System.Drawing.Point(21, 103)
        Me.lblPlotArea.Name = "lblPlotArea"
        Me.lblPlotArea.Size = New System.Drawing.Size(57, 14)
        Me.lblPlotArea.TabIndex = 111
        Me.lblPlotArea.Text = "Plot Area"
        '
        'lblChartArea
        '
        Me.lblChartArea.AutoSize = True
        Me.lblChartArea.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblChartArea.Location = New System.Drawing.Point(21, 24)
        Me.lblChartArea.Name = "lblChartArea"
        Me.lblChartArea.Size = New System.Drawing.Size(66, 14)
        Me.lblChartArea.TabIndex = 110
        Me.lblChartArea.Text = "Chart Area"
        '
        'lblPlotBorderColor
        '
        Me.lblPlotBorderColor.AutoSize = True
        Me.lblPlotBorderColor.Location = New System.Drawing.Point(77, 150)
        Me.lblPlotBorderColor.Name = "lblPlotBorderColor"
        Me.lblPlotBorderColor.Size = New System.Drawing.Size(72, 13)
        Me.lblPlotBorderColor.TabIndex = 103
        Me.lblPlotBorderColor.Text = "#Border Color"
        '
        'pnlPlotBorderColor
        '
        Me.pnlPlotBorderColor.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlPlotBorderColor.Cursor = System.Windows.Forms.Cursors.Hand
        Me.pnlPlotBorderColor.Location = New System.Drawing.Point(50, 150)
        Me.pnlPlotBorderColor.Name = "pnlPlotBorderColor"
        Me.pnlPlotBorderColor.Size = New System.Drawing.Size(16, 13)
        Me.pnlPlotBorderColor.TabIndex = 7
        '
        'lblShowChartBorderColor
        '
        Me.lblShowChartBorderColor.AutoSize = True
        Me.lblShowChartBorderColor.Location = New System.Drawing.Point(77, 72)
        Me.lblShowChartBorderColor.Name = "lblShowChartBorderColor"
        Me.lblShowChartBorderColor.Size = New System.Drawing.Size(72, 13)
        Me.lblShowChartBorderColor.TabIndex = 109
        Me.lblShowChartBorderColor.Text = "#Border Color"
        '
        'chkPlotShowBorder
        '
        Me.chkPlotShowBorder.AutoSize = True
        Me.chkPlotShowBorder.Location = New System.Drawing.Point(24, 150)
        Me.chkPlotShowBorder.Name = "chkPlotShowBorder"
        Me.chkPlotShowBorder.Size = New System.Drawing.Size(15, 14)
        Me.chkPlotShowBorder.TabIndex = 6
        Me.chkPlotShowBorder.UseVisualStyleBackColor = True
        '
        'pnlChartBorderColor
        '
        Me.pnlChartBorderColor.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlChartBorderColor.Cursor = System.Windows.Forms.Cursors.Hand
        Me.pnlChartBorderColor.Location = New System.Drawing.Point(50, 72)
        Me.pnlChartBorderColor.Name = "pnlChartBorderColor"
        Me.pnlChartBorderColor.Size = New System.Drawing.Size(16, 13)
        Me.pnlChartBorderColor.TabIndex = 3
        '
        'lblPlotBgColor
        '
        Me.lblPlotBgColor.AutoSize = True
        Me.lblPlotBgColor.Location = New System.Drawing.Point(77, 125)
        Me.lblPlotBgColor.Name = "lblPlotBgColor"
        Me.lblPlotBgColor.Size = New System.Drawing.Size(99, 13)
        Me.lblPlotBgColor.TabIndex = 100
        Me.lblPlotBgColor.Text = "#Background Color"
        '
        'chkShowChartBorderColor
        '
        Me.chkShowChartBorderColor.AutoSize = True
        Me.chkShowChartBorderColor.Location = New System.Drawing.Point(24, 72)
        Me.chkShowChartBorderColor.Name = "chkShowChartBorderColor"
        Me.chkShowChartBorderColor.Size = New System.Drawing.Size(15, 14)
        Me.chkShowChartBorderColor.TabIndex = 2
        Me.chkShowChartBorderColor.UseVisualStyleBackColor = True
        '
        'pnlPloBgColor
        '
        Me.pnlPloBgColor.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlPloBgColor.Cursor = System.Windows.Forms.Cursors.Hand
        Me.pnlPloBgColor.Location = New System.Drawing.Point(50, 125)
        Me.pnlPloBgColor.Name = "pnlPloBgColor"
        Me.pnlPloBgColor.Size = New System.Drawing.Size(16, 13)
        Me.pnlPloBgColor.TabIndex = 5
        '
        'lblShowChartBgColor
        '
        Me.lblShowChartBgColor.AutoSize = True
        Me.lblShowChartBgColor.Location = New System.Drawing.Point(77, 47)
        Me.lblShowChartBgColor.Name = "lblShowChartBgColor"
        Me.lblShowChartBgColor.Size = New System.Drawing.Size(99, 13)
        Me.lblShowChartBgColor.TabIndex = 106
        Me.lblShowChartBgColor.Text = "#Background Color"
        '
        'chkShowPlotBgColor
        '
        Me.chkShowPlotBgColor.AutoSize = True
        Me.chkShowPlotBgColor.Location = New System.Drawing.Point(24, 125)
        Me.chkShowPlotBgColor.Name = "chkShowPlotBgColor"
        Me.chkShowPlotBgColor.Size = New System.Drawing.Size(15, 14)
        Me.chkShowPlotBgColor.TabIndex = 4
        Me.chkShowPlotBgColor.UseVisualStyleBackColor = True
        '
        'pnlChartBgColor
        '
        Me.pnlChartBgColor.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlChartBgColor.Cursor = System.Windows.Forms.Cursors.Hand
        Me.pnlChartBgColor.Location = New System.Drawing.Point(50, 47)
        Me.pnlChartBgColor.Name = "pnlChartBgColor"
        Me.pnlChartBgColor.Size = New System.Drawing.Size(16, 13)
        Me.pnlChartBgColor.TabIndex = 1
        '
        'chkShowChartBgColor
        '
        Me.chkShowChartBgColor.AutoSize = True
        Me.chkShowChartBgColor.Location = New System.Drawing.Point(24, 47)
        Me.chkShowChartBgColor.Name = "chkShowChartBgColor"
        Me.chkShowChartBgColor.Size = New System.Drawing.Size(15, 14)
        Me.chkShowChartBgColor.TabIndex = 0
        Me.chkShowChartBgColor.UseVisualStyleBackColor = True
        '
        'lvwTemplate
        '
        Me.lvwTemplate.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader1})
        Me.lvwTemplate.Dock = System.Windows.Forms.DockStyle.Left
        Me.lvwTemplate.HideSelection = False
        Me.lvwTemplate.Location = New System.Drawing.Point(0, 0)
        Me.lvwTemplate.MultiSelect = False
        Me.lvwTemplate.Name = "lvwTemplate"
        Me.lvwTemplate.ShowItemToolTips = True
        Me.lvwTemplate.Size = New System.Drawing.Size(184, 397)
        Me.lvwTemplate.TabIndex = 0
        Me.lvwTemplate.UseCompatibleStateImageBehavior = False
        Me.lvwTemplate.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader1
        '
        Me.ColumnHeader1.Text = ""
        Me.ColumnHeader1.Width = 210
        '
        'btnTemplateDelete
        '
        Me.btnTemplateDelete.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnTemplateDelete.BackColor = System.Drawing.SystemColors.Control
        Me.btnTemplateDelete.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnTemplateDelete.Location = New System.Drawing.Point(549, 15)
        Me.btnTemplateDelete.Name = "btnTemplateDelete"
        Me.btnTemplateDelete.Size = New System.Drawing.Size(75, 21)
        Me.btnTemplateDelete.TabIndex = 26
        Me.btnTemplateDelete.Text = "Delete"
        Me.btnTemplateDelete.UseVisualStyleBackColor = False
        '
        'cmbTemplate
        '
        Me.cmbTemplate.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmbTemplate.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbTemplate.Location = New System.Drawing.Point(12, 15)
        Me.cmbTemplate.Name = "cmbTemplate"
        Me.cmbTemplate.Size = New System.Drawing.Size(452, 21)
        Me.cmbTemplate.TabIndex = 24
        '
        'btnTemplateNew
        '
        Me.btnTemplateNew.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnTemplateNew.BackColor = System.Drawing.SystemColors.Control
        Me.btnTemplateNew.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnTemplateNew.Location = New System.Drawing.Point(468, 15)
        Me.btnTemplateNew.Name = "btnTemplateNew"
        Me.btnTemplateNew.Size = New System.Drawing.Size(75, 21)
        Me.btnTemplateNew.TabIndex = 25
        Me.btnTemplateNew.Text = "New"
        Me.btnTemplateNew.UseVisualStyleBackColor = False
        '
        'btnTemplateSave
        '
        Me.btnTemplateSave.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnTemplateSave.BackColor = System.Drawing.SystemColors.Control
        Me.btnTemplateSave.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnTemplateSave.Location = New System.Drawing.Point(630, 15)
        Me.btnTemplateSave.Name = "btnTemplateSave"
        Me.btnTemplateSave.Size = New System.Drawing.Size(73, 21)
        Me.btnTemplateSave.TabIndex = 27
        Me.btnTemplateSave.Text = "&Save"
        Me.btnTemplateSave.UseVisualStyleBackColor = False
        '
        'pnlFormatMenu
        '
        Me.pnlFormatMenu.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlFormatMenu.Location = New System.Drawing.Point(3, 3)
        Me.pnlFormatMenu.Name = "pnlFormatMenu"
        Me.pnlFormatMenu.Size = New System.Drawing.Size(777, 51)
        Me.pnlFormatMenu.TabIndex = 30
        '
        'pnlBottom
        '
        Me.pnlBottom.Controls.Add(Me.btnCancel)
        Me.pnlBottom.Controls.Add(Me.btnApply)
        Me.pnlBottom.Controls.Add(Me.btnOk)
        Me.pnlBottom.Controls.Add(Me.btnClose)
        Me.pnlBottom.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pnlBottom.Location = New System.Drawing.Point(0, 490)
        Me.pnlBottom.Name = "pnlBottom"
        Me.pnlBottom.Size = New System.Drawing.Size(811, 45)
        Me.pnlBottom.TabIndex = 4
        '
        'frmGraphWizard
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(811, 580)
        Me.Controls.Add(Me.pnlStep3)
        Me.Controls.Add(Me.pnlStep1)
        Me.Controls.Add(Me.pnlStep4)
        Me.Controls.Add(Me.pnlFormat)
        Me.Controls.Add(Me.pnlBottom)
        Me.Controls.Add(Me.pnlNavigation)
        Me.MinimizeBox = False
        Me.Name = "frmGraphWizard"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = GRAPH
        Me.pnlStep4.ResumeLayout(False)
        Me.pnlStep4.PerformLayout()
        Me.pnlNavigation.ResumeLayout(False)
        Me.pnlStep1.ResumeLayout(False)
        Me.pnlS1RowPrvw.ResumeLayout(False)
        Me.pnlPreview.ResumeLayout(False)
        Me.pnlRows.ResumeLayout(False)
        Me.pnlS1RowsTop.ResumeLayout(False)
        Me.pnlS1RowsTop.PerformLayout()
        Me.pnlS1AvlCol.ResumeLayout(False)
        Me.pnlCol.ResumeLayout(False)
        Me.pnlS1ColsTop.ResumeLayout(False)
        Me.pnlS1ColsTop.PerformLayout()
        Me.pnlAvl.ResumeLayout(False)
        Me.pnlS1AvlTop.ResumeLayout(False)
        Me.pnlStep3.ResumeLayout(False)
        Me.pnlExcel.ResumeLayout(False)
        Me.pnlTop.ResumeLayout(False)
        Me.RtlSplitter1.ResumeLayout(False)
        Me.RtlSplitter1.PerformLayout()
        CType(Me.picShowLeftPanel, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlLeft.ResumeLayout(False)
        Me.xptbsPrint.ResumeLayout(False)
        Me.pnlPrint.ResumeLayout(False)
        Me.pnlPrint.PerformLayout()
        Me.xptbsFormat.ResumeLayout(False)
        Me.pnlLeftFormat.ResumeLayout(False)
        Me.pnlLeftFormat.PerformLayout()
        CType(Me.picFormatImport, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picFormatSaveAs, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picFormatEdit, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picFormatNew, System.ComponentModel.ISupportInitialize).EndInit()
        Me.xptbsSort.ResumeLayout(False)
        Me.pnlLeftSort.ResumeLayout(False)
        Me.pnlLeftSort.PerformLayout()
        CType(Me.picOrderType, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlFormat.ResumeLayout(False)
        Me.tbcFormat.ResumeLayout(False)
        Me.tbpFormat.ResumeLayout(False)
        Me.pnlTemplate.ResumeLayout(False)
        Me.pnlTitle.ResumeLayout(False)
        Me.pnlTitle.PerformLayout()
        Me.pnlGrid.ResumeLayout(False)
        Me.pnlGrid.PerformLayout()
        CType(Me.nudGridWidth, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlXAxis.ResumeLayout(False)
        Me.pnlXAxis.PerformLayout()
        CType(Me.nudXAxisOrientationAngle, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlYAxis.ResumeLayout(False)
        Me.pnlYAxis.PerformLayout()
        CType(Me.nudYAxisOrientationAngle, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlLegends.ResumeLayout(False)
        Me.pnlLegends.PerformLayout()
        Me.pnlChart.ResumeLayout(False)
        Me.pnlChart.PerformLayout()
        Me.pnlBottom.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
End Class
