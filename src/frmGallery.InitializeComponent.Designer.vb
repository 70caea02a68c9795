Partial Public Class frmGallery
    Inherits UC.DI_UCRTLControl.RTLForm

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmGallery))
        Me.pnlProgressBar = New System.Windows.Forms.Panel
        Me.lblProgress = New System.Windows.Forms.Label
        Me.ProgressBar1 = New System.Windows.Forms.ProgressBar
        Me.pnlSearch = New GaltaRio.UC.DI_UCRTLControl.RTLPanel
        Me.pnlClassification = New GaltaRio.UC.DI_UCRTLControl.RTLPanel
        Me.pnlTop = New GaltaRio.UC.DI_UCRTLControl.RTLPanel
        Me.picLogo = New System.Windows.Forms.PictureBox
        Me.pnlSearchResult = New GaltaRio.UC.DI_UCRTLControl.RTLPanel
        Me.searchControl = New GaltaRio.UC.DI_UCSearchControl.SearchControl
        Me.pnlGalleryText = New GaltaRio.UC.DI_UCRTLControl.RTLPanel
        Me.lblGalleryTextConstant = New System.Windows.Forms.Label
        Me.lblGalleryText = New System.Windows.Forms.Label
        Me.picMore = New System.Windows.Forms.PictureBox
        Me.cboGallery = New System.Windows.Forms.ComboBox
        Me.pnlMenuOptions = New GaltaRio.UC.DI_UCRTLControl.RTLPanel
        Me.DI5_ToolBar1 = New GaltaRio.UC.DI_UCToolbarControl.ToolBarControl
        Me.PicMenuSeperator = New System.Windows.Forms.PictureBox
        Me.LblViewsDesc = New System.Windows.Forms.Label
        Me.lblSepReplicate = New System.Windows.Forms.Label
        Me.lblSepEdit = New System.Windows.Forms.Label
        Me.lblSepDelete = New System.Windows.Forms.Label
        Me.lblSepViews = New System.Windows.Forms.Label
        Me.lblSepCopytoPowerpoint = New System.Windows.Forms.Label
        Me.lblPublish = New System.Windows.Forms.Label
        Me.lblCopyToPowerPoint = New System.Windows.Forms.Label
        Me.lblReplicate = New System.Windows.Forms.Label
        Me.lblEdit = New System.Windows.Forms.Label
        Me.lblDelete = New System.Windows.Forms.Label
        Me.lblViews = New System.Windows.Forms.Label
        Me.pnlToolBarBottom = New GaltaRio.UC.DI_UCRTLControl.RTLPanel
        Me.pnlSearchAll = New GaltaRio.UC.DI_UCRTLControl.RTLPanel
        Me.lblClearAll = New System.Windows.Forms.Label
        Me.lblSelectAll = New System.Windows.Forms.Label
        Me.lblSearchResult = New System.Windows.Forms.Label
        Me.rtlPanelClassicView = New GaltaRio.UC.DI_UCRTLControl.RTLPanel
        Me.spltExcel = New GaltaRio.UC.DI_UCRTLControl.RTLSplitter
        Me.pnlPPT = New GaltaRio.UC.DI_UCRTLControl.RTLPanel
        Me.spltPPT = New GaltaRio.UC.DI_UCRTLControl.RTLSplitter
        Me.pnlPPTApp = New System.Windows.Forms.Panel
        Me.Panel4 = New System.Windows.Forms.Panel
        Me.Panel3 = New System.Windows.Forms.Panel
        Me.RtlPanel1 = New GaltaRio.UC.DI_UCRTLControl.RTLPanel
        Me.lblPanPPTHeader = New GaltaRio.UC.DI_UCLabelPanelControl.DI5_LabelPanel
        Me.pnlExcel = New GaltaRio.UC.DI_UCRTLControl.RTLPanel
        Me.pnlExlApp = New System.Windows.Forms.Panel
        Me.moSpreadSheet = New SpreadsheetGear.Windows.Forms.WorkbookView
        Me.Panel2 = New System.Windows.Forms.Panel
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.pnlExlHEader = New GaltaRio.UC.DI_UCRTLControl.RTLPanel
        Me.lblPanExlHeader = New GaltaRio.UC.DI_UCLabelPanelControl.DI5_LabelPanel
        Me.pnlFolders = New GaltaRio.UC.DI_UCRTLControl.RTLPanel
        Me.trvFolders = New System.Windows.Forms.TreeView
        Me.pnlTreeGrad2 = New System.Windows.Forms.Panel
        Me.pnlTreeGrad1 = New System.Windows.Forms.Panel
        Me.pnlTreeTop = New GaltaRio.UC.DI_UCRTLControl.RTLPanel
        Me.lblPanTreeHeader = New GaltaRio.UC.DI_UCLabelPanelControl.DI5_LabelPanel
        Me.rtlPnlDetails = New GaltaRio.UC.DI_UCRTLControl.RTLPanel
        Me.lsvDetails = New GaltaRio.UC.DI_UCRTLControl.RTLListView
        Me.lsvColName = New System.Windows.Forms.ColumnHeader
        Me.lsvColDateModified = New System.Windows.Forms.ColumnHeader
        Me.lsvColOpen = New System.Windows.Forms.ColumnHeader
        Me.lsvColEdit = New System.Windows.Forms.ColumnHeader
        Me.lstColSaveAs = New System.Windows.Forms.ColumnHeader
        Me.RtlPnlTileBase = New GaltaRio.UC.DI_UCRTLControl.RTLPanel
        Me.rtlPnlTiles = New GaltaRio.UC.DI_UCRTLControl.RTLPanel
        Me.pnlAdvanced = New GaltaRio.UC.DI_UCRTLControl.RTLPanel
        Me.pnlAdvSearchText = New GaltaRio.UC.DI_UCRTLControl.RTLPanel
        Me.btnAdvCancel = New System.Windows.Forms.Button
        Me.txtWithAllWords = New System.Windows.Forms.TextBox
        Me.txtExactPhrase = New System.Windows.Forms.TextBox
        Me.btnAdvSearch = New System.Windows.Forms.Button
        Me.lblWithExactPhrase = New System.Windows.Forms.Label
        Me.lblWithAllWords = New System.Windows.Forms.Label
        Me.lblAdvCaption = New System.Windows.Forms.Label
        Me.picAdvLogo = New System.Windows.Forms.PictureBox
        Me.SplitterRtlTileView = New GaltaRio.UC.DI_UCRTLControl.RTLSplitter
        Me.rtlpnlTileExplorerParent = New GaltaRio.UC.DI_UCRTLControl.RTLPanel
        Me.rtlpnlTileExplorerParent1 = New GaltaRio.UC.DI_UCRTLControl.RTLPanel
        Me.rtlpnlTileExplorer = New GaltaRio.UC.DI_UCRTLControl.RTLPanel
        Me.rtlPnlFolderExpTop = New GaltaRio.UC.DI_UCRTLControl.RTLPanel
        Me.lblFldrGallerytext = New System.Windows.Forms.Label
        Me.picFolderExplToggle = New System.Windows.Forms.PictureBox
        Me.picFolderExpClose = New System.Windows.Forms.PictureBox
        Me.ctxEditDeleteFolderImage = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.tsmItemEditIcon = New System.Windows.Forms.ToolStripMenuItem
        Me.tsmDeleteIcon = New System.Windows.Forms.ToolStripMenuItem
        Me.ctxSetIcon = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.tsmItemSetIcon = New System.Windows.Forms.ToolStripMenuItem
        Me.pnlProgressBar.SuspendLayout()
        Me.pnlSearch.SuspendLayout()
        Me.pnlClassification.SuspendLayout()
        Me.pnlTop.SuspendLayout()
        CType(Me.picLogo, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlSearchResult.SuspendLayout()
        Me.pnlGalleryText.SuspendLayout()
        CType(Me.picMore, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlMenuOptions.SuspendLayout()
        CType(Me.PicMenuSeperator, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlSearchAll.SuspendLayout()
        Me.rtlPanelClassicView.SuspendLayout()
        Me.pnlPPT.SuspendLayout()
        Me.RtlPanel1.SuspendLayout()
        Me.pnlExcel.SuspendLayout()
        Me.pnlExlApp.SuspendLayout()
        Me.pnlExlHEader.SuspendLayout()
        Me.pnlFolders.SuspendLayout()
        Me.pnlTreeTop.SuspendLayout()
        Me.rtlPnlDetails.SuspendLayout()
        Me.RtlPnlTileBase.SuspendLayout()
        Me.rtlPnlTiles.SuspendLayout()
        Me.pnlAdvanced.SuspendLayout()
        Me.pnlAdvSearchText.SuspendLayout()
        CType(Me.picAdvLogo, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.rtlpnlTileExplorerParent.SuspendLayout()
        Me.rtlpnlTileExplorerParent1.SuspendLayout()
        Me.rtlPnlFolderExpTop.SuspendLayout()
        CType(Me.picFolderExplToggle, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picFolderExpClose, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ctxEditDeleteFolderImage.SuspendLayout()
        Me.ctxSetIcon.SuspendLayout()
        Me.SuspendLayout()
        '
        'pnlProgressBar
        '
        Me.pnlProgressBar.BackColor = System.Drawing.Color.LightGray
        Me.pnlProgressBar.Controls.Add(Me.lblProgress)
        Me.pnlProgressBar.Controls.Add(Me.ProgressBar1)
        Me.pnlProgressBar.Location = New System.Drawing.Point(142, 171)
        Me.pnlProgressBar.Name = "pnlProgressBar"
        Me.pnlProgressBar.Size = New System.Drawing.Size(517, 100)
        Me.pnlProgressBar.TabIndex = 5
        '
        'lblProgress
        '
        Me.lblProgress.AutoSize = True
        Me.lblProgress.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblProgress.Location = New System.Drawing.Point(190, 32)
        Me.lblProgress.Name = "lblProgress"
        Me.lblProgress.Size = New System.Drawing.Size(73, 13)
        Me.lblProgress.TabIndex = 1
        Me.lblProgress.Text = "Please Wait..."
        Me.lblProgress.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'ProgressBar1
        '
        Me.ProgressBar1.Location = New System.Drawing.Point(19, 57)
        Me.ProgressBar1.Name = "ProgressBar1"
        Me.ProgressBar1.Size = New System.Drawing.Size(474, 27)
        Me.ProgressBar1.TabIndex = 0
        '
        'pnlSearch
        '
        Me.pnlSearch.BackColor = System.Drawing.Color.Transparent
        Me.pnlSearch.Controls.Add(Me.pnlClassification)
        Me.pnlSearch.Controls.Add(Me.pnlSearchResult)
        Me.pnlSearch.Controls.Add(Me.pnlMenuOptions)
        Me.pnlSearch.Controls.Add(Me.pnlToolBarBottom)
        Me.pnlSearch.Controls.Add(Me.pnlSearchAll)
        Me.pnlSearch.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlSearch.Location = New System.Drawing.Point(0, 0)
        Me.pnlSearch.Name = "pnlSearch"
        Me.pnlSearch.Size = New System.Drawing.Size(773, 188)
        Me.pnlSearch.TabIndex = 44
        '
        'pnlClassification
        '
        Me.pnlClassification.BackColor = System.Drawing.Color.WhiteSmoke
        Me.pnlClassification.BackgroundImage = CType(resources.GetObject("pnlClassification.BackgroundImage"), System.Drawing.Image)
        Me.pnlClassification.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.pnlClassification.Controls.Add(Me.pnlTop)
        Me.pnlClassification.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlClassification.Location = New System.Drawing.Point(0, 0)
        Me.pnlClassification.Margin = New System.Windows.Forms.Padding(0)
        Me.pnlClassification.Name = "pnlClassification"
        Me.pnlClassification.Size = New System.Drawing.Size(773, 74)
        Me.pnlClassification.TabIndex = 34
        '
        'pnlTop
        '
        Me.pnlTop.BackColor = System.Drawing.Color.Transparent
        Me.pnlTop.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.pnlTop.Controls.Add(Me.picLogo)
        Me.pnlTop.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlTop.Location = New System.Drawing.Point(0, 0)
        Me.pnlTop.Margin = New System.Windows.Forms.Padding(0)
        Me.pnlTop.Name = "pnlTop"
        Me.pnlTop.Size = New System.Drawing.Size(773, 71)
        Me.pnlTop.TabIndex = 14
        '
        'picLogo
        '
        Me.picLogo.BackColor = System.Drawing.Color.Transparent
        Me.picLogo.Image = CType(resources.GetObject("picLogo.Image"), System.Drawing.Image)
        Me.picLogo.Location = New System.Drawing.Point(3, 0)
        Me.picLogo.Margin = New System.Windows.Forms.Padding(0)
        Me.picLogo.Name = "picLogo"
        Me.picLogo.Size = New System.Drawing.Size(238, 71)
        Me.picLogo.TabIndex = 13
        Me.picLogo.TabStop = False
        '
        'pnlSearchResult
        '
        Me.pnlSearchResult.BackColor = System.Drawing.Color.Transparent
        Me.pnlSearchResult.BackgroundImage = CType(resources.GetObject("pnlSearchResult.BackgroundImage"), System.Drawing.Image)
        Me.pnlSearchResult.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.pnlSearchResult.Controls.Add(Me.searchControl)
        Me.pnlSearchResult.Controls.Add(Me.pnlGalleryText)
        Me.pnlSearchResult.Controls.Add(Me.cboGallery)
        Me.pnlSearchResult.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pnlSearchResult.Location = New System.Drawing.Point(0, 74)
        Me.pnlSearchResult.Name = "pnlSearchResult"
        Me.pnlSearchResult.Padding = New System.Windows.Forms.Padding(0, 3, 0, 0)
        Me.pnlSearchResult.Size = New System.Drawing.Size(773, 34)
        Me.pnlSearchResult.TabIndex = 35
        '
        'searchControl
        '
        Me.searchControl.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.searchControl.AutoCompleteFilePath = ""
        Me.searchControl.IsForGallery = False
        Me.searchControl.Location = New System.Drawing.Point(470, 6)
        Me.searchControl.Name = "searchControl"
        Me.searchControl.SearchText = ""
        Me.searchControl.SearchTitle = "Search"
        Me.searchControl.ShowAdvanceOption = False
        Me.searchControl.Size = New System.Drawing.Size(300, 22)
        Me.searchControl.TabIndex = 12
        '
        'pnlGalleryText
        '
        Me.pnlGalleryText.AutoSize = True
        Me.pnlGalleryText.Controls.Add(Me.lblGalleryTextConstant)
        Me.pnlGalleryText.Controls.Add(Me.lblGalleryText)
        Me.pnlGalleryText.Controls.Add(Me.picMore)
        Me.pnlGalleryText.Location = New System.Drawing.Point(2, 6)
        Me.pnlGalleryText.Name = "pnlGalleryText"
        Me.pnlGalleryText.Size = New System.Drawing.Size(64, 22)
        Me.pnlGalleryText.TabIndex = 64
        '
        'lblGalleryTextConstant
        '
        Me.lblGalleryTextConstant.AutoSize = True
        Me.lblGalleryTextConstant.BackColor = System.Drawing.Color.Transparent
        Me.lblGalleryTextConstant.Cursor = System.Windows.Forms.Cursors.Hand
        Me.lblGalleryTextConstant.Dock = System.Windows.Forms.DockStyle.Left
        Me.lblGalleryTextConstant.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblGalleryTextConstant.Location = New System.Drawing.Point(0, 0)
        Me.lblGalleryTextConstant.Name = "lblGalleryTextConstant"
        Me.lblGalleryTextConstant.Size = New System.Drawing.Size(46, 13)
        Me.lblGalleryTextConstant.TabIndex = 65
        Me.lblGalleryTextConstant.Text = "Gallery"
        Me.lblGalleryTextConstant.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblGalleryText
        '
        Me.lblGalleryText.BackColor = System.Drawing.Color.Transparent
        Me.lblGalleryText.Cursor = System.Windows.Forms.Cursors.Hand
        Me.lblGalleryText.Dock = System.Windows.Forms.DockStyle.Right
        Me.lblGalleryText.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblGalleryText.Location = New System.Drawing.Point(48, 0)
        Me.lblGalleryText.Name = "lblGalleryText"
        Me.lblGalleryText.Size = New System.Drawing.Size(0, 22)
        Me.lblGalleryText.TabIndex = 64
        Me.lblGalleryText.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'picMore
        '
        Me.picMore.BackColor = System.Drawing.Color.Transparent
        Me.picMore.Cursor = System.Windows.Forms.Cursors.Hand
        Me.picMore.Dock = System.Windows.Forms.DockStyle.Right
        Me.picMore.Image = CType(resources.GetObject("picMore.Image"), System.Drawing.Image)
        Me.picMore.Location = New System.Drawing.Point(48, 0)
        Me.picMore.Name = "picMore"
        Me.picMore.Padding = New System.Windows.Forms.Padding(2)
        Me.picMore.Size = New System.Drawing.Size(16, 22)
        Me.picMore.SizeMode = System.Windows.Forms.PictureBoxSizeMode.CenterImage
        Me.picMore.TabIndex = 17
        Me.picMore.TabStop = False
        '
        'cboGallery
        '
        Me.cboGallery.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cboGallery.BackColor = System.Drawing.Color.White
        Me.cboGallery.FormattingEnabled = True
        Me.cboGallery.Location = New System.Drawing.Point(2, 10)
        Me.cboGallery.Name = "cboGallery"
        Me.cboGallery.Size = New System.Drawing.Size(146, 21)
        Me.cboGallery.TabIndex = 62
        '
        'pnlMenuOptions
        '
        Me.pnlMenuOptions.Controls.Add(Me.DI5_ToolBar1)
        Me.pnlMenuOptions.Controls.Add(Me.PicMenuSeperator)
        Me.pnlMenuOptions.Controls.Add(Me.LblViewsDesc)
        Me.pnlMenuOptions.Controls.Add(Me.lblSepReplicate)
        Me.pnlMenuOptions.Controls.Add(Me.lblSepEdit)
        Me.pnlMenuOptions.Controls.Add(Me.lblSepDelete)
        Me.pnlMenuOptions.Controls.Add(Me.lblSepViews)
        Me.pnlMenuOptions.Controls.Add(Me.lblSepCopytoPowerpoint)
        Me.pnlMenuOptions.Controls.Add(Me.lblPublish)
        Me.pnlMenuOptions.Controls.Add(Me.lblCopyToPowerPoint)
        Me.pnlMenuOptions.Controls.Add(Me.lblReplicate)
        Me.pnlMenuOptions.Controls.Add(Me.lblEdit)
        Me.pnlMenuOptions.Controls.Add(Me.lblDelete)
        Me.pnlMenuOptions.Controls.Add(Me.lblViews)
        Me.pnlMenuOptions.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pnlMenuOptions.Location = New System.Drawing.Point(0, 108)
        Me.pnlMenuOptions.Name = "pnlMenuOptions"
        Me.pnlMenuOptions.Size = New System.Drawing.Size(773, 45)
        Me.pnlMenuOptions.TabIndex = 9
        '
        'DI5_ToolBar1
        '
        Me.DI5_ToolBar1.BackColor = System.Drawing.Color.FromArgb(CType(CType(238, Byte), Integer), CType(CType(238, Byte), Integer), CType(CType(238, Byte), Integer))
        Me.DI5_ToolBar1.ButtonSpacing = 12
        Me.DI5_ToolBar1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DI5_ToolBar1.Location = New System.Drawing.Point(0, 0)
        Me.DI5_ToolBar1.Name = "DI5_ToolBar1"
        Me.DI5_ToolBar1.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.DI5_ToolBar1.Size = New System.Drawing.Size(773, 45)
        Me.DI5_ToolBar1.TabIndex = 56
        Me.DI5_ToolBar1.Type = GaltaRio.UC.DI_UCToolbarControl.ToolBarType.Normal
        '
        'PicMenuSeperator
        '
        Me.PicMenuSeperator.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PicMenuSeperator.Image = CType(resources.GetObject("PicMenuSeperator.Image"), System.Drawing.Image)
        Me.PicMenuSeperator.Location = New System.Drawing.Point(0, 42)
        Me.PicMenuSeperator.Name = "PicMenuSeperator"
        Me.PicMenuSeperator.Size = New System.Drawing.Size(773, 3)
        Me.PicMenuSeperator.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.PicMenuSeperator.TabIndex = 55
        Me.PicMenuSeperator.TabStop = False
        '
        'LblViewsDesc
        '
        Me.LblViewsDesc.AutoSize = True
        Me.LblViewsDesc.BackColor = System.Drawing.Color.Transparent
        Me.LblViewsDesc.Cursor = System.Windows.Forms.Cursors.Hand
        Me.LblViewsDesc.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LblViewsDesc.ForeColor = System.Drawing.Color.Black
        Me.LblViewsDesc.Image = CType(resources.GetObject("LblViewsDesc.Image"), System.Drawing.Image)
        Me.LblViewsDesc.Location = New System.Drawing.Point(43, 6)
        Me.LblViewsDesc.Name = "LblViewsDesc"
        Me.LblViewsDesc.Size = New System.Drawing.Size(11, 13)
        Me.LblViewsDesc.TabIndex = 52
        Me.LblViewsDesc.Text = " "
        Me.LblViewsDesc.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'lblSepReplicate
        '
        Me.lblSepReplicate.AutoSize = True
        Me.lblSepReplicate.BackColor = System.Drawing.Color.Transparent
        Me.lblSepReplicate.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSepReplicate.Location = New System.Drawing.Point(216, 4)
        Me.lblSepReplicate.Name = "lblSepReplicate"
        Me.lblSepReplicate.Size = New System.Drawing.Size(10, 13)
        Me.lblSepReplicate.TabIndex = 51
        Me.lblSepReplicate.Text = "|"
        Me.lblSepReplicate.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'lblSepEdit
        '
        Me.lblSepEdit.AutoSize = True
        Me.lblSepEdit.BackColor = System.Drawing.Color.Transparent
        Me.lblSepEdit.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSepEdit.Location = New System.Drawing.Point(148, 4)
        Me.lblSepEdit.Name = "lblSepEdit"
        Me.lblSepEdit.Size = New System.Drawing.Size(10, 13)
        Me.lblSepEdit.TabIndex = 50
        Me.lblSepEdit.Text = "|"
        Me.lblSepEdit.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'lblSepDelete
        '
        Me.lblSepDelete.AutoSize = True
        Me.lblSepDelete.BackColor = System.Drawing.Color.Transparent
        Me.lblSepDelete.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSepDelete.Location = New System.Drawing.Point(110, 4)
        Me.lblSepDelete.Name = "lblSepDelete"
        Me.lblSepDelete.Size = New System.Drawing.Size(10, 13)
        Me.lblSepDelete.TabIndex = 49
        Me.lblSepDelete.Text = "|"
        Me.lblSepDelete.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'lblSepViews
        '
        Me.lblSepViews.AutoSize = True
        Me.lblSepViews.BackColor = System.Drawing.Color.Transparent
        Me.lblSepViews.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSepViews.Location = New System.Drawing.Point(56, 4)
        Me.lblSepViews.Name = "lblSepViews"
        Me.lblSepViews.Size = New System.Drawing.Size(10, 13)
        Me.lblSepViews.TabIndex = 48
        Me.lblSepViews.Text = "|"
        Me.lblSepViews.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'lblSepCopytoPowerpoint
        '
        Me.lblSepCopytoPowerpoint.AutoSize = True
        Me.lblSepCopytoPowerpoint.BackColor = System.Drawing.Color.Transparent
        Me.lblSepCopytoPowerpoint.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSepCopytoPowerpoint.ForeColor = System.Drawing.Color.Black
        Me.lblSepCopytoPowerpoint.Location = New System.Drawing.Point(350, 4)
        Me.lblSepCopytoPowerpoint.Name = "lblSepCopytoPowerpoint"
        Me.lblSepCopytoPowerpoint.Size = New System.Drawing.Size(10, 13)
        Me.lblSepCopytoPowerpoint.TabIndex = 47
        Me.lblSepCopytoPowerpoint.Text = "|"
        Me.lblSepCopytoPowerpoint.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'lblPublish
        '
        Me.lblPublish.AutoSize = True
        Me.lblPublish.BackColor = System.Drawing.Color.Transparent
        Me.lblPublish.Cursor = System.Windows.Forms.Cursors.Hand
        Me.lblPublish.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblPublish.ForeColor = System.Drawing.Color.Black
        Me.lblPublish.Location = New System.Drawing.Point(360, 4)
        Me.lblPublish.Name = "lblPublish"
        Me.lblPublish.Size = New System.Drawing.Size(48, 13)
        Me.lblPublish.TabIndex = 45
        Me.lblPublish.Tag = "5"
        Me.lblPublish.Text = "Publish"
        Me.lblPublish.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'lblCopyToPowerPoint
        '
        Me.lblCopyToPowerPoint.AutoSize = True
        Me.lblCopyToPowerPoint.BackColor = System.Drawing.Color.Transparent
        Me.lblCopyToPowerPoint.Cursor = System.Windows.Forms.Cursors.Hand
        Me.lblCopyToPowerPoint.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCopyToPowerPoint.ForeColor = System.Drawing.Color.Black
        Me.lblCopyToPowerPoint.Location = New System.Drawing.Point(226, 4)
        Me.lblCopyToPowerPoint.Name = "lblCopyToPowerPoint"
        Me.lblCopyToPowerPoint.Size = New System.Drawing.Size(122, 13)
        Me.lblCopyToPowerPoint.TabIndex = 44
        Me.lblCopyToPowerPoint.Tag = "4"
        Me.lblCopyToPowerPoint.Text = "Copy to Power Point"
        Me.lblCopyToPowerPoint.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'lblReplicate
        '
        Me.lblReplicate.AutoSize = True
        Me.lblReplicate.BackColor = System.Drawing.Color.Transparent
        Me.lblReplicate.Cursor = System.Windows.Forms.Cursors.Hand
        Me.lblReplicate.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblReplicate.ForeColor = System.Drawing.Color.Black
        Me.lblReplicate.Location = New System.Drawing.Point(157, 4)
        Me.lblReplicate.Name = "lblReplicate"
        Me.lblReplicate.Size = New System.Drawing.Size(61, 13)
        Me.lblReplicate.TabIndex = 43
        Me.lblReplicate.Tag = "3"
        Me.lblReplicate.Text = "Replicate"
        Me.lblReplicate.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'lblEdit
        '
        Me.lblEdit.AutoSize = True
        Me.lblEdit.BackColor = System.Drawing.Color.Transparent
        Me.lblEdit.Cursor = System.Windows.Forms.Cursors.Hand
        Me.lblEdit.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblEdit.ForeColor = System.Drawing.Color.Black
        Me.lblEdit.Location = New System.Drawing.Point(119, 4)
        Me.lblEdit.Name = "lblEdit"
        Me.lblEdit.Size = New System.Drawing.Size(29, 13)
        Me.lblEdit.TabIndex = 42
        Me.lblEdit.Tag = "2"
        Me.lblEdit.Text = "Edit"
        Me.lblEdit.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'lblDelete
        '
        Me.lblDelete.AutoSize = True
        Me.lblDelete.BackColor = System.Drawing.Color.Transparent
        Me.lblDelete.Cursor = System.Windows.Forms.Cursors.Hand
        Me.lblDelete.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblDelete.ForeColor = System.Drawing.Color.Black
        Me.lblDelete.Location = New System.Drawing.Point(65, 4)
        Me.lblDelete.Name = "lblDelete"
        Me.lblDelete.Size = New System.Drawing.Size(44, 13)
        Me.lblDelete.TabIndex = 41
        Me.lblDelete.Tag = "1"
        Me.lblDelete.Text = "Delete"
        Me.lblDelete.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'lblViews
        '
        Me.lblViews.AutoSize = True
        Me.lblViews.BackColor = System.Drawing.Color.Transparent
        Me.lblViews.Cursor = System.Windows.Forms.Cursors.Hand
        Me.lblViews.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblViews.ForeColor = System.Drawing.Color.Black
        Me.lblViews.ImageAlign = System.Drawing.ContentAlignment.BottomRight
        Me.lblViews.Location = New System.Drawing.Point(6, 4)
        Me.lblViews.Name = "lblViews"
        Me.lblViews.Size = New System.Drawing.Size(40, 13)
        Me.lblViews.TabIndex = 40
        Me.lblViews.Tag = "0"
        Me.lblViews.Text = "Views"
        Me.lblViews.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'pnlToolBarBottom
        '
        Me.pnlToolBarBottom.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pnlToolBarBottom.Location = New System.Drawing.Point(0, 153)
        Me.pnlToolBarBottom.Name = "pnlToolBarBottom"
        Me.pnlToolBarBottom.Size = New System.Drawing.Size(773, 1)
        Me.pnlToolBarBottom.TabIndex = 33
        '
        'pnlSearchAll
        '
        Me.pnlSearchAll.BackColor = System.Drawing.Color.Transparent
        Me.pnlSearchAll.BackgroundImage = CType(resources.GetObject("pnlSearchAll.BackgroundImage"), System.Drawing.Image)
        Me.pnlSearchAll.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.pnlSearchAll.Controls.Add(Me.lblClearAll)
        Me.pnlSearchAll.Controls.Add(Me.lblSelectAll)
        Me.pnlSearchAll.Controls.Add(Me.lblSearchResult)
        Me.pnlSearchAll.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pnlSearchAll.Location = New System.Drawing.Point(0, 154)
        Me.pnlSearchAll.Name = "pnlSearchAll"
        Me.pnlSearchAll.Padding = New System.Windows.Forms.Padding(0, 3, 0, 0)
        Me.pnlSearchAll.Size = New System.Drawing.Size(773, 34)
        Me.pnlSearchAll.TabIndex = 36
        '
        'lblClearAll
        '
        Me.lblClearAll.AutoSize = True
        Me.lblClearAll.BackColor = System.Drawing.Color.Transparent
        Me.lblClearAll.Cursor = System.Windows.Forms.Cursors.Hand
        Me.lblClearAll.Location = New System.Drawing.Point(80, 10)
        Me.lblClearAll.Name = "lblClearAll"
        Me.lblClearAll.Size = New System.Drawing.Size(45, 13)
        Me.lblClearAll.TabIndex = 65
        Me.lblClearAll.Text = "Clear All"
        '
        'lblSelectAll
        '
        Me.lblSelectAll.AutoSize = True
        Me.lblSelectAll.BackColor = System.Drawing.Color.Transparent
        Me.lblSelectAll.Cursor = System.Windows.Forms.Cursors.Hand
        Me.lblSelectAll.Location = New System.Drawing.Point(6, 10)
        Me.lblSelectAll.Name = "lblSelectAll"
        Me.lblSelectAll.Size = New System.Drawing.Size(51, 13)
        Me.lblSelectAll.TabIndex = 64
        Me.lblSelectAll.Text = "Select All"
        '
        'lblSearchResult
        '
        Me.lblSearchResult.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblSearchResult.AutoSize = True
        Me.lblSearchResult.BackColor = System.Drawing.Color.Transparent
        Me.lblSearchResult.Location = New System.Drawing.Point(728, 10)
        Me.lblSearchResult.Name = "lblSearchResult"
        Me.lblSearchResult.Size = New System.Drawing.Size(16, 13)
        Me.lblSearchResult.TabIndex = 63
        Me.lblSearchResult.Text = "   "
        '
        'rtlPanelClassicView
        '
        Me.rtlPanelClassicView.AutoScroll = True
        Me.rtlPanelClassicView.Controls.Add(Me.spltExcel)
        Me.rtlPanelClassicView.Controls.Add(Me.pnlPPT)
        Me.rtlPanelClassicView.Controls.Add(Me.pnlExcel)
        Me.rtlPanelClassicView.Controls.Add(Me.pnlFolders)
        Me.rtlPanelClassicView.Dock = System.Windows.Forms.DockStyle.Fill
        Me.rtlPanelClassicView.Location = New System.Drawing.Point(0, 0)
        Me.rtlPanelClassicView.Name = "rtlPanelClassicView"
        Me.rtlPanelClassicView.Size = New System.Drawing.Size(773, 566)
        Me.rtlPanelClassicView.TabIndex = 7
        '
        'spltExcel
        '
        Me.spltExcel.Location = New System.Drawing.Point(208, 0)
        Me.spltExcel.Name = "spltExcel"
        Me.spltExcel.Size = New System.Drawing.Size(4, 566)
        Me.spltExcel.TabIndex = 41
        Me.spltExcel.TabStop = False
        '
        'pnlPPT
        '
        Me.pnlPPT.Controls.Add(Me.spltPPT)
        Me.pnlPPT.Controls.Add(Me.pnlPPTApp)
        Me.pnlPPT.Controls.Add(Me.Panel4)
        Me.pnlPPT.Controls.Add(Me.Panel3)
        Me.pnlPPT.Controls.Add(Me.RtlPanel1)
        Me.pnlPPT.Location = New System.Drawing.Point(424, 140)
        Me.pnlPPT.Name = "pnlPPT"
        Me.pnlPPT.Size = New System.Drawing.Size(348, 424)
        Me.pnlPPT.TabIndex = 49
        '
        'spltPPT
        '
        Me.spltPPT.Location = New System.Drawing.Point(0, 29)
        Me.spltPPT.Name = "spltPPT"
        Me.spltPPT.Size = New System.Drawing.Size(4, 395)
        Me.spltPPT.TabIndex = 44
        Me.spltPPT.TabStop = False
        '
        'pnlPPTApp
        '
        Me.pnlPPTApp.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlPPTApp.Location = New System.Drawing.Point(0, 29)
        Me.pnlPPTApp.Name = "pnlPPTApp"
        Me.pnlPPTApp.Size = New System.Drawing.Size(348, 395)
        Me.pnlPPTApp.TabIndex = 6
        '
        'Panel4
        '
        Me.Panel4.BackColor = System.Drawing.Color.DarkGray
        Me.Panel4.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel4.Location = New System.Drawing.Point(0, 28)
        Me.Panel4.Name = "Panel4"
        Me.Panel4.Size = New System.Drawing.Size(348, 1)
        Me.Panel4.TabIndex = 5
        '
        'Panel3
        '
        Me.Panel3.BackColor = System.Drawing.Color.Gainsboro
        Me.Panel3.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel3.Location = New System.Drawing.Point(0, 27)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Size = New System.Drawing.Size(348, 1)
        Me.Panel3.TabIndex = 4
        '
        'RtlPanel1
        '
        Me.RtlPanel1.BackColor = System.Drawing.Color.WhiteSmoke
        Me.RtlPanel1.Controls.Add(Me.lblPanPPTHeader)
        Me.RtlPanel1.Dock = System.Windows.Forms.DockStyle.Top
        Me.RtlPanel1.Location = New System.Drawing.Point(0, 0)
        Me.RtlPanel1.Name = "RtlPanel1"
        Me.RtlPanel1.Padding = New System.Windows.Forms.Padding(0, 2, 0, 0)
        Me.RtlPanel1.Size = New System.Drawing.Size(348, 27)
        Me.RtlPanel1.TabIndex = 3
        '
        'lblPanPPTHeader
        '
        Me.lblPanPPTHeader.Location = New System.Drawing.Point(6, 4)
        Me.lblPanPPTHeader.Name = "lblPanPPTHeader"
        Me.lblPanPPTHeader.Size = New System.Drawing.Size(129, 19)
        Me.lblPanPPTHeader.TabIndex = 27
        '
        'pnlExcel
        '
        Me.pnlExcel.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.pnlExcel.Controls.Add(Me.pnlExlApp)
        Me.pnlExcel.Controls.Add(Me.Panel2)
        Me.pnlExcel.Controls.Add(Me.Panel1)
        Me.pnlExcel.Controls.Add(Me.pnlExlHEader)
        Me.pnlExcel.Location = New System.Drawing.Point(209, 1)
        Me.pnlExcel.Name = "pnlExcel"
        Me.pnlExcel.Size = New System.Drawing.Size(209, 563)
        Me.pnlExcel.TabIndex = 48
        '
        'pnlExlApp
        '
        Me.pnlExlApp.Controls.Add(Me.moSpreadSheet)
        Me.pnlExlApp.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlExlApp.Location = New System.Drawing.Point(0, 29)
        Me.pnlExlApp.Name = "pnlExlApp"
        Me.pnlExlApp.Size = New System.Drawing.Size(209, 534)
        Me.pnlExlApp.TabIndex = 6
        '
        'moSpreadSheet
        '
        Me.moSpreadSheet.Dock = System.Windows.Forms.DockStyle.Fill
        Me.moSpreadSheet.Location = New System.Drawing.Point(0, 0)
        Me.moSpreadSheet.Name = "moSpreadSheet"
        Me.moSpreadSheet.Size = New System.Drawing.Size(209, 534)
        Me.moSpreadSheet.TabIndex = 0
        Me.moSpreadSheet.WorkbookSetState = resources.GetString("moSpreadSheet.WorkbookSetState")
        '
        'Panel2
        '
        Me.Panel2.BackColor = System.Drawing.Color.DarkGray
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel2.Location = New System.Drawing.Point(0, 28)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(209, 1)
        Me.Panel2.TabIndex = 5
        '
        'Panel1
        '
        Me.Panel1.BackColor = System.Drawing.Color.Gainsboro
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel1.Location = New System.Drawing.Point(0, 27)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(209, 1)
        Me.Panel1.TabIndex = 4
        '
        'pnlExlHEader
        '
        Me.pnlExlHEader.BackColor = System.Drawing.Color.WhiteSmoke
        Me.pnlExlHEader.Controls.Add(Me.lblPanExlHeader)
        Me.pnlExlHEader.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlExlHEader.Location = New System.Drawing.Point(0, 0)
        Me.pnlExlHEader.Name = "pnlExlHEader"
        Me.pnlExlHEader.Padding = New System.Windows.Forms.Padding(0, 2, 0, 0)
        Me.pnlExlHEader.Size = New System.Drawing.Size(209, 27)
        Me.pnlExlHEader.TabIndex = 3
        '
        'lblPanExlHeader
        '
        Me.lblPanExlHeader.Location = New System.Drawing.Point(6, 4)
        Me.lblPanExlHeader.Name = "lblPanExlHeader"
        Me.lblPanExlHeader.Size = New System.Drawing.Size(129, 19)
        Me.lblPanExlHeader.TabIndex = 27
        '
        'pnlFolders
        '
        Me.pnlFolders.Controls.Add(Me.trvFolders)
        Me.pnlFolders.Controls.Add(Me.pnlTreeGrad2)
        Me.pnlFolders.Controls.Add(Me.pnlTreeGrad1)
        Me.pnlFolders.Controls.Add(Me.pnlTreeTop)
        Me.pnlFolders.Dock = System.Windows.Forms.DockStyle.Left
        Me.pnlFolders.Location = New System.Drawing.Point(0, 0)
        Me.pnlFolders.Name = "pnlFolders"
        Me.pnlFolders.Size = New System.Drawing.Size(208, 566)
        Me.pnlFolders.TabIndex = 46
        '
        'trvFolders
        '
        Me.trvFolders.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.trvFolders.CheckBoxes = True
        Me.trvFolders.Dock = System.Windows.Forms.DockStyle.Fill
        Me.trvFolders.Location = New System.Drawing.Point(0, 29)
        Me.trvFolders.Name = "trvFolders"
        Me.trvFolders.Size = New System.Drawing.Size(208, 537)
        Me.trvFolders.TabIndex = 4
        '
        'pnlTreeGrad2
        '
        Me.pnlTreeGrad2.BackColor = System.Drawing.Color.DarkGray
        Me.pnlTreeGrad2.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlTreeGrad2.Location = New System.Drawing.Point(0, 28)
        Me.pnlTreeGrad2.Name = "pnlTreeGrad2"
        Me.pnlTreeGrad2.Size = New System.Drawing.Size(208, 1)
        Me.pnlTreeGrad2.TabIndex = 3
        '
        'pnlTreeGrad1
        '
        Me.pnlTreeGrad1.BackColor = System.Drawing.Color.Gainsboro
        Me.pnlTreeGrad1.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlTreeGrad1.Location = New System.Drawing.Point(0, 27)
        Me.pnlTreeGrad1.Name = "pnlTreeGrad1"
        Me.pnlTreeGrad1.Size = New System.Drawing.Size(208, 1)
        Me.pnlTreeGrad1.TabIndex = 2
        '
        'pnlTreeTop
        '
        Me.pnlTreeTop.BackColor = System.Drawing.Color.WhiteSmoke
        Me.pnlTreeTop.Controls.Add(Me.lblPanTreeHeader)
        Me.pnlTreeTop.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlTreeTop.Location = New System.Drawing.Point(0, 0)
        Me.pnlTreeTop.Name = "pnlTreeTop"
        Me.pnlTreeTop.Padding = New System.Windows.Forms.Padding(0, 2, 0, 0)
        Me.pnlTreeTop.Size = New System.Drawing.Size(208, 27)
        Me.pnlTreeTop.TabIndex = 1
        '
        'lblPanTreeHeader
        '
        Me.lblPanTreeHeader.Location = New System.Drawing.Point(6, 4)
        Me.lblPanTreeHeader.Name = "lblPanTreeHeader"
        Me.lblPanTreeHeader.Size = New System.Drawing.Size(129, 19)
        Me.lblPanTreeHeader.TabIndex = 27
        '
        'rtlPnlDetails
        '
        Me.rtlPnlDetails.AutoScroll = True
        Me.rtlPnlDetails.BackColor = System.Drawing.Color.White
        Me.rtlPnlDetails.Controls.Add(Me.lsvDetails)
        Me.rtlPnlDetails.Location = New System.Drawing.Point(0, 110)
        Me.rtlPnlDetails.Name = "rtlPnlDetails"
        Me.rtlPnlDetails.Size = New System.Drawing.Size(773, 566)
        Me.rtlPnlDetails.TabIndex = 47
        '
        'lsvDetails
        '
        Me.lsvDetails.CheckBoxes = True
        Me.lsvDetails.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.lsvColName, Me.lsvColDateModified, Me.lsvColOpen, Me.lsvColEdit, Me.lstColSaveAs})
        Me.lsvDetails.Location = New System.Drawing.Point(0, 0)
        Me.lsvDetails.Name = "lsvDetails"
        Me.lsvDetails.Size = New System.Drawing.Size(766, 406)
        Me.lsvDetails.TabIndex = 0
        Me.lsvDetails.UseCompatibleStateImageBehavior = False
        Me.lsvDetails.View = System.Windows.Forms.View.Details
        '
        'lsvColName
        '
        Me.lsvColName.Text = "Name"
        Me.lsvColName.Width = 450
        '
        'lsvColDateModified
        '
        Me.lsvColDateModified.Text = "Date modified"
        '
        'lsvColOpen
        '
        Me.lsvColOpen.Text = ""
        '
        'lsvColEdit
        '
        Me.lsvColEdit.Text = ""
        '
        'lstColSaveAs
        '
        Me.lstColSaveAs.Text = ""
        '
        'RtlPnlTileBase
        '
        Me.RtlPnlTileBase.Controls.Add(Me.rtlPnlTiles)
        Me.RtlPnlTileBase.Controls.Add(Me.SplitterRtlTileView)
        Me.RtlPnlTileBase.Controls.Add(Me.rtlpnlTileExplorerParent)
        Me.RtlPnlTileBase.Dock = System.Windows.Forms.DockStyle.Fill
        Me.RtlPnlTileBase.Location = New System.Drawing.Point(0, 188)
        Me.RtlPnlTileBase.Name = "RtlPnlTileBase"
        Me.RtlPnlTileBase.Size = New System.Drawing.Size(773, 378)
        Me.RtlPnlTileBase.TabIndex = 6
        '
        'rtlPnlTiles
        '
        Me.rtlPnlTiles.AutoScroll = True
        Me.rtlPnlTiles.BackColor = System.Drawing.Color.White
        Me.rtlPnlTiles.Controls.Add(Me.pnlAdvanced)
        Me.rtlPnlTiles.Dock = System.Windows.Forms.DockStyle.Fill
        Me.rtlPnlTiles.Location = New System.Drawing.Point(192, 0)
        Me.rtlPnlTiles.Name = "rtlPnlTiles"
        Me.rtlPnlTiles.Size = New System.Drawing.Size(581, 378)
        Me.rtlPnlTiles.TabIndex = 47
        '
        'pnlAdvanced
        '
        Me.pnlAdvanced.BackColor = System.Drawing.Color.White
        Me.pnlAdvanced.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlAdvanced.Controls.Add(Me.pnlAdvSearchText)
        Me.pnlAdvanced.Controls.Add(Me.lblAdvCaption)
        Me.pnlAdvanced.Controls.Add(Me.picAdvLogo)
        Me.pnlAdvanced.Location = New System.Drawing.Point(106, 13)
        Me.pnlAdvanced.Margin = New System.Windows.Forms.Padding(0)
        Me.pnlAdvanced.Name = "pnlAdvanced"
        Me.pnlAdvanced.Size = New System.Drawing.Size(450, 250)
        Me.pnlAdvanced.TabIndex = 15
        '
        'pnlAdvSearchText
        '
        Me.pnlAdvSearchText.BackColor = System.Drawing.Color.FromArgb(CType(CType(153, Byte), Integer), CType(CType(204, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.pnlAdvSearchText.Controls.Add(Me.btnAdvCancel)
        Me.pnlAdvSearchText.Controls.Add(Me.txtWithAllWords)
        Me.pnlAdvSearchText.Controls.Add(Me.txtExactPhrase)
        Me.pnlAdvSearchText.Controls.Add(Me.btnAdvSearch)
        Me.pnlAdvSearchText.Controls.Add(Me.lblWithExactPhrase)
        Me.pnlAdvSearchText.Controls.Add(Me.lblWithAllWords)
        Me.pnlAdvSearchText.Location = New System.Drawing.Point(0, 96)
        Me.pnlAdvSearchText.Name = "pnlAdvSearchText"
        Me.pnlAdvSearchText.Size = New System.Drawing.Size(448, 152)
        Me.pnlAdvSearchText.TabIndex = 22
        '
        'btnAdvCancel
        '
        Me.btnAdvCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnAdvCancel.BackColor = System.Drawing.SystemColors.Control
        Me.btnAdvCancel.Location = New System.Drawing.Point(346, 120)
        Me.btnAdvCancel.Name = "btnAdvCancel"
        Me.btnAdvCancel.Size = New System.Drawing.Size(73, 21)
        Me.btnAdvCancel.TabIndex = 25
        Me.btnAdvCancel.Text = "Cancel"
        Me.btnAdvCancel.UseVisualStyleBackColor = True
        '
        'txtWithAllWords
        '
        Me.txtWithAllWords.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtWithAllWords.Location = New System.Drawing.Point(29, 32)
        Me.txtWithAllWords.Name = "txtWithAllWords"
        Me.txtWithAllWords.Size = New System.Drawing.Size(390, 20)
        Me.txtWithAllWords.TabIndex = 22
        '
        'txtExactPhrase
        '
        Me.txtExactPhrase.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtExactPhrase.Location = New System.Drawing.Point(29, 84)
        Me.txtExactPhrase.Name = "txtExactPhrase"
        Me.txtExactPhrase.Size = New System.Drawing.Size(390, 20)
        Me.txtExactPhrase.TabIndex = 23
        '
        'btnAdvSearch
        '
        Me.btnAdvSearch.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnAdvSearch.BackColor = System.Drawing.SystemColors.Control
        Me.btnAdvSearch.Location = New System.Drawing.Point(256, 120)
        Me.btnAdvSearch.Name = "btnAdvSearch"
        Me.btnAdvSearch.Size = New System.Drawing.Size(73, 21)
        Me.btnAdvSearch.TabIndex = 24
        Me.btnAdvSearch.Text = "Search"
        Me.btnAdvSearch.UseVisualStyleBackColor = True
        '
        'lblWithExactPhrase
        '
        Me.lblWithExactPhrase.AutoSize = True
        Me.lblWithExactPhrase.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblWithExactPhrase.Location = New System.Drawing.Point(31, 63)
        Me.lblWithExactPhrase.Name = "lblWithExactPhrase"
        Me.lblWithExactPhrase.Size = New System.Drawing.Size(109, 13)
        Me.lblWithExactPhrase.TabIndex = 27
        Me.lblWithExactPhrase.Text = "with the Exact phrase"
        '
        'lblWithAllWords
        '
        Me.lblWithAllWords.AutoSize = True
        Me.lblWithAllWords.Location = New System.Drawing.Point(26, 11)
        Me.lblWithAllWords.Name = "lblWithAllWords"
        Me.lblWithAllWords.Size = New System.Drawing.Size(98, 13)
        Me.lblWithAllWords.TabIndex = 26
        Me.lblWithAllWords.Text = "with all of the word "
        '
        'lblAdvCaption
        '
        Me.lblAdvCaption.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblAdvCaption.BackColor = System.Drawing.Color.FromArgb(CType(CType(229, Byte), Integer), CType(CType(236, Byte), Integer), CType(CType(249, Byte), Integer))
        Me.lblAdvCaption.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblAdvCaption.Location = New System.Drawing.Point(2, 75)
        Me.lblAdvCaption.Name = "lblAdvCaption"
        Me.lblAdvCaption.Size = New System.Drawing.Size(445, 20)
        Me.lblAdvCaption.TabIndex = 14
        Me.lblAdvCaption.Text = "Advanced"
        '
        'picAdvLogo
        '
        Me.picAdvLogo.BackColor = System.Drawing.Color.Transparent
        Me.picAdvLogo.Image = CType(resources.GetObject("picAdvLogo.Image"), System.Drawing.Image)
        Me.picAdvLogo.Location = New System.Drawing.Point(3, 0)
        Me.picAdvLogo.Name = "picAdvLogo"
        Me.picAdvLogo.Size = New System.Drawing.Size(238, 71)
        Me.picAdvLogo.TabIndex = 13
        Me.picAdvLogo.TabStop = False
        '
        'SplitterRtlTileView
        '
        Me.SplitterRtlTileView.BackColor = System.Drawing.Color.WhiteSmoke
        Me.SplitterRtlTileView.Cursor = System.Windows.Forms.Cursors.Arrow
        Me.SplitterRtlTileView.Location = New System.Drawing.Point(187, 0)
        Me.SplitterRtlTileView.Name = "SplitterRtlTileView"
        Me.SplitterRtlTileView.Size = New System.Drawing.Size(5, 378)
        Me.SplitterRtlTileView.TabIndex = 49
        Me.SplitterRtlTileView.TabStop = False
        '
        'rtlpnlTileExplorerParent
        '
        Me.rtlpnlTileExplorerParent.BackColor = System.Drawing.Color.White
        Me.rtlpnlTileExplorerParent.Controls.Add(Me.rtlpnlTileExplorerParent1)
        Me.rtlpnlTileExplorerParent.Controls.Add(Me.rtlPnlFolderExpTop)
        Me.rtlpnlTileExplorerParent.Dock = System.Windows.Forms.DockStyle.Left
        Me.rtlpnlTileExplorerParent.Location = New System.Drawing.Point(0, 0)
        Me.rtlpnlTileExplorerParent.Name = "rtlpnlTileExplorerParent"
        Me.rtlpnlTileExplorerParent.Size = New System.Drawing.Size(187, 378)
        Me.rtlpnlTileExplorerParent.TabIndex = 48
        '
        'rtlpnlTileExplorerParent1
        '
        Me.rtlpnlTileExplorerParent1.AutoScroll = True
        Me.rtlpnlTileExplorerParent1.BackColor = System.Drawing.Color.White
        Me.rtlpnlTileExplorerParent1.Controls.Add(Me.rtlpnlTileExplorer)
        Me.rtlpnlTileExplorerParent1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.rtlpnlTileExplorerParent1.Location = New System.Drawing.Point(0, 20)
        Me.rtlpnlTileExplorerParent1.Name = "rtlpnlTileExplorerParent1"
        Me.rtlpnlTileExplorerParent1.Size = New System.Drawing.Size(187, 358)
        Me.rtlpnlTileExplorerParent1.TabIndex = 49
        '
        'rtlpnlTileExplorer
        '
        Me.rtlpnlTileExplorer.AutoScroll = True
        Me.rtlpnlTileExplorer.BackColor = System.Drawing.Color.White
        Me.rtlpnlTileExplorer.Dock = System.Windows.Forms.DockStyle.Left
        Me.rtlpnlTileExplorer.Location = New System.Drawing.Point(0, 0)
        Me.rtlpnlTileExplorer.Name = "rtlpnlTileExplorer"
        Me.rtlpnlTileExplorer.Size = New System.Drawing.Size(186, 358)
        Me.rtlpnlTileExplorer.TabIndex = 0
        '
        'rtlPnlFolderExpTop
        '
        Me.rtlPnlFolderExpTop.BackColor = System.Drawing.Color.FromArgb(CType(CType(189, Byte), Integer), CType(CType(205, Byte), Integer), CType(CType(220, Byte), Integer))
        Me.rtlPnlFolderExpTop.Controls.Add(Me.lblFldrGallerytext)
        Me.rtlPnlFolderExpTop.Controls.Add(Me.picFolderExplToggle)
        Me.rtlPnlFolderExpTop.Controls.Add(Me.picFolderExpClose)
        Me.rtlPnlFolderExpTop.Dock = System.Windows.Forms.DockStyle.Top
        Me.rtlPnlFolderExpTop.Location = New System.Drawing.Point(0, 0)
        Me.rtlPnlFolderExpTop.Name = "rtlPnlFolderExpTop"
        Me.rtlPnlFolderExpTop.Size = New System.Drawing.Size(187, 20)
        Me.rtlPnlFolderExpTop.TabIndex = 0
        '
        'lblFldrGallerytext
        '
        Me.lblFldrGallerytext.BackColor = System.Drawing.Color.Transparent
        Me.lblFldrGallerytext.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblFldrGallerytext.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblFldrGallerytext.Location = New System.Drawing.Point(7, 3)
        Me.lblFldrGallerytext.Name = "lblFldrGallerytext"
        Me.lblFldrGallerytext.Size = New System.Drawing.Size(46, 13)
        Me.lblFldrGallerytext.TabIndex = 66
        Me.lblFldrGallerytext.Text = "Gallery"
        Me.lblFldrGallerytext.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'picFolderExplToggle
        '
        Me.picFolderExplToggle.BackColor = System.Drawing.Color.Transparent
        Me.picFolderExplToggle.Cursor = System.Windows.Forms.Cursors.Hand
        Me.picFolderExplToggle.Dock = System.Windows.Forms.DockStyle.Right
        Me.picFolderExplToggle.Location = New System.Drawing.Point(147, 0)
        Me.picFolderExplToggle.Name = "picFolderExplToggle"
        Me.picFolderExplToggle.Size = New System.Drawing.Size(20, 20)
        Me.picFolderExplToggle.TabIndex = 25
        Me.picFolderExplToggle.TabStop = False
        '
        'picFolderExpClose
        '
        Me.picFolderExpClose.BackColor = System.Drawing.Color.FromArgb(CType(CType(189, Byte), Integer), CType(CType(205, Byte), Integer), CType(CType(220, Byte), Integer))
        Me.picFolderExpClose.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.picFolderExpClose.Cursor = System.Windows.Forms.Cursors.Hand
        Me.picFolderExpClose.Dock = System.Windows.Forms.DockStyle.Right
        Me.picFolderExpClose.Image = CType(resources.GetObject("picFolderExpClose.Image"), System.Drawing.Image)
        Me.picFolderExpClose.InitialImage = Nothing
        Me.picFolderExpClose.Location = New System.Drawing.Point(167, 0)
        Me.picFolderExpClose.Name = "picFolderExpClose"
        Me.picFolderExpClose.Size = New System.Drawing.Size(20, 20)
        Me.picFolderExpClose.TabIndex = 24
        Me.picFolderExpClose.TabStop = False
        Me.picFolderExpClose.WaitOnLoad = True
        '
        'ctxEditDeleteFolderImage
        '
        Me.ctxEditDeleteFolderImage.BackColor = System.Drawing.Color.Transparent
        Me.ctxEditDeleteFolderImage.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tsmItemEditIcon, Me.tsmDeleteIcon})
        Me.ctxEditDeleteFolderImage.Name = "ctxEditDeleteFolderImage"
        Me.ctxEditDeleteFolderImage.ShowImageMargin = False
        Me.ctxEditDeleteFolderImage.Size = New System.Drawing.Size(105, 48)
        '
        'tsmItemEditIcon
        '
        Me.tsmItemEditIcon.BackColor = System.Drawing.Color.White
        Me.tsmItemEditIcon.Name = "tsmItemEditIcon"
        Me.tsmItemEditIcon.Size = New System.Drawing.Size(104, 22)
        Me.tsmItemEditIcon.Text = "Edit Icon"
        '
        'tsmDeleteIcon
        '
        Me.tsmDeleteIcon.BackColor = System.Drawing.Color.White
        Me.tsmDeleteIcon.Name = "tsmDeleteIcon"
        Me.tsmDeleteIcon.Size = New System.Drawing.Size(104, 22)
        Me.tsmDeleteIcon.Text = "Delete Icon"
        '
        'ctxSetIcon
        '
        Me.ctxSetIcon.BackColor = System.Drawing.Color.White
        Me.ctxSetIcon.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tsmItemSetIcon})
        Me.ctxSetIcon.Name = "ctxEditDeleteFolderImage"
        Me.ctxSetIcon.ShowImageMargin = False
        Me.ctxSetIcon.Size = New System.Drawing.Size(90, 26)
        '
        'tsmItemSetIcon
        '
        Me.tsmItemSetIcon.Name = "tsmItemSetIcon"
        Me.tsmItemSetIcon.Size = New System.Drawing.Size(89, 22)
        Me.tsmItemSetIcon.Text = "Set Icon"
        '
        'frmGallery
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(773, 566)
        Me.Controls.Add(Me.RtlPnlTileBase)
        Me.Controls.Add(Me.pnlSearch)
        Me.Controls.Add(Me.rtlPanelClassicView)
        Me.Controls.Add(Me.pnlProgressBar)
        Me.Controls.Add(Me.rtlPnlDetails)
        Me.MinimizeBox = False
        Me.Name = "frmGallery"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Gallery"
        Me.pnlProgressBar.ResumeLayout(False)
        Me.pnlProgressBar.PerformLayout()
        Me.pnlSearch.ResumeLayout(False)
        Me.pnlClassification.ResumeLayout(False)
        Me.pnlTop.ResumeLayout(False)
        CType(Me.picLogo, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlSearchResult.ResumeLayout(False)
        Me.pnlSearchResult.PerformLayout()
        Me.pnlGalleryText.ResumeLayout(False)
        Me.pnlGalleryText.PerformLayout()
        CType(Me.picMore, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlMenuOptions.ResumeLayout(False)
        Me.pnlMenuOptions.PerformLayout()
        CType(Me.PicMenuSeperator, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlSearchAll.ResumeLayout(False)
        Me.pnlSearchAll.PerformLayout()
        Me.rtlPanelClassicView.ResumeLayout(False)
        Me.pnlPPT.ResumeLayout(False)
        Me.RtlPanel1.ResumeLayout(False)
        Me.pnlExcel.ResumeLayout(False)
        Me.pnlExlApp.ResumeLayout(False)
        Me.pnlExlHEader.ResumeLayout(False)
        Me.pnlFolders.ResumeLayout(False)
        Me.pnlTreeTop.ResumeLayout(False)
        Me.rtlPnlDetails.ResumeLayout(False)
        Me.RtlPnlTileBase.ResumeLayout(False)
        Me.rtlPnlTiles.ResumeLayout(False)
        Me.pnlAdvanced.ResumeLayout(False)
        Me.pnlAdvSearchText.ResumeLayout(False)
        Me.pnlAdvSearchText.PerformLayout()
        CType(Me.picAdvLogo, System.ComponentModel.ISupportInitialize).EndInit()
        Me.rtlpnlTileExplorerParent.ResumeLayout(False)
        Me.rtlpnlTileExplorerParent1.ResumeLayout(False)
        Me.rtlPnlFolderExpTop.ResumeLayout(False)
        CType(Me.picFolderExplToggle, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picFolderExpClose, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ctxEditDeleteFolderImage.ResumeLayout(False)
        Me.ctxSetIcon.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
