Partial Public Class frmData
    Inherits GaltaRio.UC.DI_UCRTLControl.RTLForm

    Friend WithEvents pnlClassification As GaltaRio.UC.DI_UCRTLControl.RTLPanel
    Friend WithEvents lblsepView As System.Windows.Forms.Label
    Friend WithEvents pnlDataview As GaltaRio.UC.DI_UCRTLControl.RTLPanel
    Friend WithEvents pnlDataViewAdvance As System.Windows.Forms.Panel
    Friend WithEvents pnlExcel As GaltaRio.UC.DI_UCRTLControl.RTLPanel
    Friend WithEvents moSpreadsheet As SpreadsheetGear.Windows.Forms.WorkbookView
    Friend WithEvents pnlAdvViewToolbar As System.Windows.Forms.Panel
    Friend WithEvents btnAdvViewRowCol As GaltaRio.UC.DI_UCXPControl.DI5_HoverGradientButton
    Friend WithEvents btnClockwiseAdvPivoting As GaltaRio.UC.DI_UCXPControl.DI5_HoverGradientButton
    Friend WithEvents btnAntiClockwiseAdvPivoting As GaltaRio.UC.DI_UCXPControl.DI5_HoverGradientButton
    Friend WithEvents TablePreviewControl As GaltaRio.UC.DI_UCTablePreviewControl.TablePreviewControl
    Friend WithEvents pnlPaging As GaltaRio.UC.DI_UCRTLControl.RTLPanel
    Friend WithEvents pnlAvlPagingSeperator As System.Windows.Forms.Panel
    Friend WithEvents pnlPage As GaltaRio.UC.DI_UCRTLControl.RTLPanel
    Friend WithEvents pnlPages As GaltaRio.UC.DI_UCRTLControl.RTLPanel
    Friend WithEvents lblPagecount As System.Windows.Forms.Label
    Friend WithEvents pnlPageStatus As GaltaRio.UC.DI_UCRTLControl.RTLPanel
    Friend WithEvents imgNext As GaltaRio.UC.DI_UCXPControl.DI5_HoverGradientButton
    Friend WithEvents imgLast As GaltaRio.UC.DI_UCXPControl.DI5_HoverGradientButton
    Friend WithEvents imgPrevious As GaltaRio.UC.DI_UCXPControl.DI5_HoverGradientButton
    Friend WithEvents imgFirst As GaltaRio.UC.DI_UCXPControl.DI5_HoverGradientButton
    Friend WithEvents cmbPages As System.Windows.Forms.ComboBox
    Friend WithEvents pnlMain As GaltaRio.UC.DI_UCRTLControl.RTLPanel
    Friend WithEvents lblPageStatus As System.Windows.Forms.Label
    Friend WithEvents lblRecordCount As System.Windows.Forms.Label
    Friend WithEvents pnlDIWizardNavigation As GaltaRio.UC.DI_UCRTLControl.RTLPanel
    Friend WithEvents mnuDatagrid As System.Windows.Forms.ContextMenu
    Friend WithEvents mnuExpandSubgroup As System.Windows.Forms.MenuItem
    Friend WithEvents mnuAutoFilter As System.Windows.Forms.MenuItem
    Friend WithEvents mnuInfo As System.Windows.Forms.MenuItem
    Friend WithEvents mnuPrint As System.Windows.Forms.MenuItem
    Friend WithEvents pnlTop As GaltaRio.UC.DI_UCRTLControl.RTLPanel
    Private WithEvents UltraGridPrintDocument1 As Infragistics.Win.UltraWinGrid.UltraGridPrintDocument
    Private WithEvents UltraPrintPreviewDialog1 As Infragistics.Win.Printing.UltraPrintPreviewDialog

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim Appearance1 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance2 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance3 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance4 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance5 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance6 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance7 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance8 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance9 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance10 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance11 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance12 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmData))
        Me.pnlClassification = New GaltaRio.UC.DI_UCRTLControl.RTLPanel()
        Me.picShowGroupyHeader = New System.Windows.Forms.PictureBox()
        Me.lblsepView = New System.Windows.Forms.Label()
        Me.pnlDataview = New GaltaRio.UC.DI_UCRTLControl.RTLPanel()
        Me.SplitContainerData = New System.Windows.Forms.SplitContainer()
        Me.SplitContainerDataAndPreview = New System.Windows.Forms.SplitContainer()
        Me.pnlDataViewAdvance = New System.Windows.Forms.Panel()
        Me.pnlExcel = New GaltaRio.UC.DI_UCRTLControl.RTLPanel()
        Me.moSpreadsheet = New SpreadsheetGear.Windows.Forms.WorkbookView()
        Me.pnlAdvViewToolbar = New System.Windows.Forms.Panel()
        Me.btnAdvViewRowCol = New GaltaRio.UC.DI_UCXPControl.DI5_HoverGradientButton()
        Me.btnClockwiseAdvPivoting = New GaltaRio.UC.DI_UCXPControl.DI5_HoverGradientButton()
        Me.btnAntiClockwiseAdvPivoting = New GaltaRio.UC.DI_UCXPControl.DI5_HoverGradientButton()
        Me.dgdata = New Infragistics.Win.UltraWinGrid.UltraGrid()
        Me.pnlPreview = New System.Windows.Forms.Panel()
        Me.pnlPreviewControls = New System.Windows.Forms.Panel()
        Me.SplitContainer2 = New System.Windows.Forms.SplitContainer()
        Me.TablePreviewControl = New GaltaRio.UC.DI_UCTablePreviewControl.TablePreviewControl()
        Me.SplitContainer3 = New System.Windows.Forms.SplitContainer()
        Me.MapPreviewControl = New GaltaRio.UC.DI_UCMapPreviewControl.MapPreviewControl()
        Me.pnlPreviewSlider = New System.Windows.Forms.Panel()
        Me.pnlPreviewSliderShader = New System.Windows.Forms.Panel()
        Me.CommentsControl1 = New GaltaRio.UC.DI_UCCommentsControl.CommentsControl()
        Me.pnlPaging = New GaltaRio.UC.DI_UCRTLControl.RTLPanel()
        Me.pnlAvlPagingSeperator = New System.Windows.Forms.Panel()
        Me.pnlPage = New GaltaRio.UC.DI_UCRTLControl.RTLPanel()
        Me.pnlPages = New GaltaRio.UC.DI_UCRTLControl.RTLPanel()
        Me.lblPagecount = New System.Windows.Forms.Label()
        Me.pnlPageStatus = New GaltaRio.UC.DI_UCRTLControl.RTLPanel()
        Me.imgNext = New GaltaRio.UC.DI_UCXPControl.DI5_HoverGradientButton()
        Me.imgLast = New GaltaRio.UC.DI_UCXPControl.DI5_HoverGradientButton()
        Me.imgPrevious = New GaltaRio.UC.DI_UCXPControl.DI5_HoverGradientButton()
        Me.imgFirst = New GaltaRio.UC.DI_UCXPControl.DI5_HoverGradientButton()
        Me.cmbPages = New System.Windows.Forms.ComboBox()
        Me.pnlMain = New GaltaRio.UC.DI_UCRTLControl.RTLPanel()
        Me.lblPageStatus = New System.Windows.Forms.Label()
        Me.lblRecordCount = New System.Windows.Forms.Label()
        Me.pnlDIWizardNavigation = New GaltaRio.UC.DI_UCRTLControl.RTLPanel()
        Me.mnuDatagrid = New System.Windows.Forms.ContextMenu()
        Me.mnuExpandSubgroup = New System.Windows.Forms.MenuItem()
        Me.mnuAutoFilter = New System.Windows.Forms.MenuItem()
        Me.mnuInfo = New System.Windows.Forms.MenuItem()
        Me.mnuDenominator = New System.Windows.Forms.MenuItem()
        Me.mnuFormatDVGrid = New System.Windows.Forms.MenuItem()
        Me.mnuPrint = New System.Windows.Forms.MenuItem()
        Me.pnlTop = New GaltaRio.UC.DI_UCRTLControl.RTLPanel()
        Me.DI5_ToolBar1 = New GaltaRio.UC.DI_UCToolbarControl.ToolBarControl()
        Me.pnlToolBarBottom = New System.Windows.Forms.Panel()
        Me.UltraGridPrintDocument1 = New Infragistics.Win.UltraWinGrid.UltraGridPrintDocument(Me.components)
        Me.UltraPrintPreviewDialog1 = New Infragistics.Win.Printing.UltraPrintPreviewDialog(Me.components)
        Me.TableLayoutPanel2 = New System.Windows.Forms.TableLayoutPanel()
        Me.GraphPreviewControl = New GaltaRio.UC.DI_UCGraphPreviewControl.GraphPreviewControl()
        Me.pnlClassification.SuspendLayout()
        CType(Me.picShowGroupyHeader, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlDataview.SuspendLayout()
        Me.SplitContainerData.Panel1.SuspendLayout()
        Me.SplitContainerData.Panel2.SuspendLayout()
        Me.SplitContainerData.SuspendLayout()
        Me.SplitContainerDataAndPreview.Panel1.SuspendLayout()
        Me.SplitContainerDataAndPreview.Panel2.SuspendLayout()
        Me.SplitContainerDataAndPreview.SuspendLayout()
        Me.pnlDataViewAdvance.SuspendLayout()
        Me.pnlExcel.SuspendLayout()
        Me.pnlAdvViewToolbar.SuspendLayout()
        CType(Me.dgdata, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlPreview.SuspendLayout()
        Me.pnlPreviewControls.SuspendLayout()
        Me.SplitContainer2.Panel1.SuspendLayout()
        Me.SplitContainer2.Panel2.SuspendLayout()
        Me.SplitContainer2.SuspendLayout()
        Me.SplitContainer3.Panel1.SuspendLayout()
        Me.SplitContainer3.SuspendLayout()
        Me.pnlPreviewSlider.SuspendLayout()
        Me.pnlPaging.SuspendLayout()
        Me.pnlPage.SuspendLayout()
        Me.pnlPages.SuspendLayout()
        Me.pnlPageStatus.SuspendLayout()
        Me.pnlTop.SuspendLayout()
        Me.SuspendLayout()
        '
        'pnlClassification
        '
        Me.pnlClassification.BackColor = System.Drawing.Color.Gainsboro
        Me.pnlClassification.Controls.Add(Me.picShowGroupyHeader)
        Me.pnlClassification.Controls.Add(Me.lblsepView)
        Me.pnlClassification.Cursor = System.Windows.Forms.Cursors.Default
        Me.pnlClassification.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pnlClassification.Location = New System.Drawing.Point(0, 48)
        Me.pnlClassification.Name = "pnlClassification"
        Me.pnlClassification.Padding = New System.Windows.Forms.Padding(10, 3, 0, 0)
        Me.pnlClassification.Size = New System.Drawing.Size(936, 6)
        Me.pnlClassification.TabIndex = 9
        '
        'picShowGroupyHeader
        '
        Me.picShowGroupyHeader.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.picShowGroupyHeader.BackColor = System.Drawing.Color.Transparent
        Me.picShowGroupyHeader.BackgroundImage = CType(resources.GetObject("picShowGroupyHeader.BackgroundImage"), System.Drawing.Image)
        Me.picShowGroupyHeader.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.picShowGroupyHeader.Cursor = System.Windows.Forms.Cursors.Hand
        Me.picShowGroupyHeader.Location = New System.Drawing.Point(445, 0)
        Me.picShowGroupyHeader.Name = "picShowGroupyHeader"
        Me.picShowGroupyHeader.Size = New System.Drawing.Size(47, 5)
        Me.picShowGroupyHeader.TabIndex = 19
        Me.picShowGroupyHeader.TabStop = False
        '
        'lblsepView
        '
        Me.lblsepView.AutoSize = True
        Me.lblsepView.BackColor = System.Drawing.Color.Transparent
        Me.lblsepView.Dock = System.Windows.Forms.DockStyle.Left
        Me.lblsepView.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblsepView.Location = New System.Drawing.Point(10, 3)
        Me.lblsepView.Name = "lblsepView"
        Me.lblsepView.Size = New System.Drawing.Size(0, 13)
        Me.lblsepView.TabIndex = 18
        '
        'pnlDataview
        '
        Me.pnlDataview.BackColor = System.Drawing.Color.White
        Me.pnlDataview.Controls.Add(Me.SplitContainerData)
        Me.pnlDataview.Controls.Add(Me.pnlPaging)
        Me.pnlDataview.Controls.Add(Me.pnlDIWizardNavigation)
        Me.pnlDataview.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlDataview.Location = New System.Drawing.Point(0, 0)
        Me.pnlDataview.Name = "pnlDataview"
        Me.pnlDataview.Size = New System.Drawing.Size(936, 746)
        Me.pnlDataview.TabIndex = 10
        '
        'SplitContainerData
        '
        Me.SplitContainerData.BackColor = System.Drawing.Color.White
        Me.SplitContainerData.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainerData.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainerData.Margin = New System.Windows.Forms.Padding(0)
        Me.SplitContainerData.Name = "SplitContainerData"
        Me.SplitContainerData.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'SplitContainerData.Panel1
        '
        Me.SplitContainerData.Panel1.Controls.Add(Me.SplitContainerDataAndPreview)
        '
        'SplitContainerData.Panel2
        '
        Me.SplitContainerData.Panel2.Controls.Add(Me.CommentsControl1)
        Me.SplitContainerData.Panel2MinSize = 30
        Me.SplitContainerData.Size = New System.Drawing.Size(936, 714)
        Me.SplitContainerData.SplitterDistance = 674
        Me.SplitContainerData.TabIndex = 14
        '
        'SplitContainerDataAndPreview
        '
        Me.SplitContainerDataAndPreview.BackColor = System.Drawing.SystemColors.ActiveBorder
        Me.SplitContainerDataAndPreview.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainerDataAndPreview.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainerDataAndPreview.Margin = New System.Windows.Forms.Padding(0)
        Me.SplitContainerDataAndPreview.Name = "SplitContainerDataAndPreview"
        Me.SplitContainerDataAndPreview.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'SplitContainerDataAndPreview.Panel1
        '
        Me.SplitContainerDataAndPreview.Panel1.BackColor = System.Drawing.Color.White
        Me.SplitContainerDataAndPreview.Panel1.Controls.Add(Me.pnlDataViewAdvance)
        Me.SplitContainerDataAndPreview.Panel1.Controls.Add(Me.dgdata)
        '
        'SplitContainerDataAndPreview.Panel2
        '
        Me.SplitContainerDataAndPreview.Panel2.BackColor = System.Drawing.Color.White
        Me.SplitContainerDataAndPreview.Panel2.Controls.Add(Me.pnlPreview)
        Me.SplitContainerDataAndPreview.Panel2MinSize = 10
        Me.SplitContainerDataAndPreview.Size = New System.Drawing.Size(936, 674)
        Me.SplitContainerDataAndPreview.SplitterDistance = 473
        Me.SplitContainerDataAndPreview.TabIndex = 4
        '
        'pnlDataViewAdvance
        '
        Me.pnlDataViewAdvance.Controls.Add(Me.pnlExcel)
        Me.pnlDataViewAdvance.Controls.Add(Me.pnlAdvViewToolbar)
        Me.pnlDataViewAdvance.Location = New System.Drawing.Point(60, 257)
        Me.pnlDataViewAdvance.Name = "pnlDataViewAdvance"
        Me.pnlDataViewAdvance.Size = New System.Drawing.Size(682, 180)
        Me.pnlDataViewAdvance.TabIndex = 15
        '
        'pnlExcel
        '
        Me.pnlExcel.Controls.Add(Me.moSpreadsheet)
        Me.pnlExcel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlExcel.Location = New System.Drawing.Point(0, 32)
        Me.pnlExcel.Name = "pnlExcel"
        Me.pnlExcel.Size = New System.Drawing.Size(682, 148)
        Me.pnlExcel.TabIndex = 4
        '
        'moSpreadsheet
        '
        Me.moSpreadsheet.AllowEditCommands = False
        Me.moSpreadsheet.AllowRangeExplorer = False
        Me.moSpreadsheet.AllowShapeExplorer = False
        Me.moSpreadsheet.AllowWorkbookDesigner = False
        Me.moSpreadsheet.AllowWorkbookExplorer = False
        Me.moSpreadsheet.BackgroundCalculation = False
        Me.moSpreadsheet.CausesValidation = False
        Me.moSpreadsheet.Dock = System.Windows.Forms.DockStyle.Fill
        Me.moSpreadsheet.Location = New System.Drawing.Point(0, 0)
        Me.moSpreadsheet.Margin = New System.Windows.Forms.Padding(0)
        Me.moSpreadsheet.Name = "moSpreadsheet"
        Me.moSpreadsheet.Size = New System.Drawing.Size(682, 148)
        Me.moSpreadsheet.TabIndex = 0
        Me.moSpreadsheet.Visible = False
        Me.moSpreadsheet.WorkbookSetState = resources.GetString("moSpreadsheet.WorkbookSetState")
        '
        'pnlAdvViewToolbar
        '
        Me.pnlAdvViewToolbar.BackColor = System.Drawing.Color.White
        Me.pnlAdvViewToolbar.Controls.Add(Me.btnAdvViewRowCol)
        Me.pnlAdvViewToolbar.Controls.Add(Me.btnClockwiseAdvPivoting)
        Me.pnlAdvViewToolbar.Controls.Add(Me.btnAntiClockwiseAdvPivoting)
        Me.pnlAdvViewToolbar.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlAdvViewToolbar.Location = New System.Drawing.Point(0, 0)
        Me.pnlAdvViewToolbar.Name = "pnlAdvViewToolbar"
        Me.pnlAdvViewToolbar.Size = New System.Drawing.Size(682, 32)
        Me.pnlAdvViewToolbar.TabIndex = 5
        '
        'btnAdvViewRowCol
        '
        Me.btnAdvViewRowCol.BackColor1 = System.Drawing.Color.Transparent
        Me.btnAdvViewRowCol.BackColor2 = System.Drawing.Color.Transparent
        Me.btnAdvViewRowCol.Image = CType(resources.GetObject("btnAdvViewRowCol.Image"), System.Drawing.Image)
        Me.btnAdvViewRowCol.ImageAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnAdvViewRowCol.Location = New System.Drawing.Point(68, 8)
        Me.btnAdvViewRowCol.Name = "btnAdvViewRowCol"
        Me.btnAdvViewRowCol.Size = New System.Drawing.Size(16, 16)
        Me.btnAdvViewRowCol.TabIndex = 5
        '
        'btnClockwiseAdvPivoting
        '
        Me.btnClockwiseAdvPivoting.BackColor1 = System.Drawing.Color.Transparent
        Me.btnClockwiseAdvPivoting.BackColor2 = System.Drawing.Color.Transparent
        Me.btnClockwiseAdvPivoting.Image = CType(resources.GetObject("btnClockwiseAdvPivoting.Image"), System.Drawing.Image)
        Me.btnClockwiseAdvPivoting.ImageAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnClockwiseAdvPivoting.Location = New System.Drawing.Point(40, 7)
        Me.btnClockwiseAdvPivoting.Name = "btnClockwiseAdvPivoting"
        Me.btnClockwiseAdvPivoting.Size = New System.Drawing.Size(17, 17)
        Me.btnClockwiseAdvPivoting.TabIndex = 4
        '
        'btnAntiClockwiseAdvPivoting
        '
        Me.btnAntiClockwiseAdvPivoting.BackColor1 = System.Drawing.Color.Transparent
        Me.btnAntiClockwiseAdvPivoting.BackColor2 = System.Drawing.Color.Transparent
        Me.btnAntiClockwiseAdvPivoting.Image = CType(resources.GetObject("btnAntiClockwiseAdvPivoting.Image"), System.Drawing.Image)
        Me.btnAntiClockwiseAdvPivoting.ImageAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnAntiClockwiseAdvPivoting.Location = New System.Drawing.Point(13, 7)
        Me.btnAntiClockwiseAdvPivoting.Name = "btnAntiClockwiseAdvPivoting"
        Me.btnAntiClockwiseAdvPivoting.Size = New System.Drawing.Size(17, 17)
        Me.btnAntiClockwiseAdvPivoting.TabIndex = 3
        '
        'dgdata
        '
        Appearance1.BackColor = System.Drawing.SystemColors.Window
        Appearance1.BorderColor = System.Drawing.SystemColors.InactiveCaption
        Me.dgdata.DisplayLayout.Appearance = Appearance1
        Me.dgdata.DisplayLayout.BorderStyle = Infragistics.Win.UIElementBorderStyle.Solid
        Me.dgdata.DisplayLayout.CaptionVisible = Infragistics.Win.DefaultableBoolean.[False]
        Appearance2.BackColor = System.Drawing.SystemColors.ActiveBorder
        Appearance2.BackColor2 = System.Drawing.SystemColors.ControlDark
        Appearance2.BackGradientStyle = Infragistics.Win.GradientStyle.Vertical
        Appearance2.BorderColor = System.Drawing.SystemColors.Window
        Me.dgdata.DisplayLayout.GroupByBox.Appearance = Appearance2
        Appearance3.ForeColor = System.Drawing.SystemColors.GrayText
        Me.dgdata.DisplayLayout.GroupByBox.BandLabelAppearance = Appearance3
        Me.dgdata.DisplayLayout.GroupByBox.BorderStyle = Infragistics.Win.UIElementBorderStyle.Solid
        Appearance4.BackColor = System.Drawing.SystemColors.ControlLightLight
        Appearance4.BackColor2 = System.Drawing.SystemColors.Control
        Appearance4.BackGradientStyle = Infragistics.Win.GradientStyle.Horizontal
        Appearance4.ForeColor = System.Drawing.SystemColors.GrayText
        Me.dgdata.DisplayLayout.GroupByBox.PromptAppearance = Appearance4
        Me.dgdata.DisplayLayout.MaxColScrollRegions = 1
        Me.dgdata.DisplayLayout.MaxRowScrollRegions = 1
        Appearance5.BackColor = System.Drawing.SystemColors.Window
        Appearance5.ForeColor = System.Drawing.SystemColors.ControlText
        Me.dgdata.DisplayLayout.Override.ActiveCellAppearance = Appearance5
        Appearance6.BackColor = System.Drawing.SystemColors.Highlight
        Appearance6.ForeColor = System.Drawing.SystemColors.HighlightText
        Me.dgdata.DisplayLayout.Override.ActiveRowAppearance = Appearance6
        Me.dgdata.DisplayLayout.Override.BorderStyleCell = Infragistics.Win.UIElementBorderStyle.Dotted
        Me.dgdata.DisplayLayout.Override.BorderStyleRow = Infragistics.Win.UIElementBorderStyle.Dotted
        Appearance7.BackColor = System.Drawing.SystemColors.Window
        Me.dgdata.DisplayLayout.Override.CardAreaAppearance = Appearance7
        Appearance8.BorderColor = System.Drawing.Color.Silver
        Appearance8.TextTrimming = Infragistics.Win.TextTrimming.EllipsisCharacter
        Me.dgdata.DisplayLayout.Override.CellAppearance = Appearance8
        Me.dgdata.DisplayLayout.Override.CellClickAction = Infragistics.Win.UltraWinGrid.CellClickAction.EditAndSelectText
        Me.dgdata.DisplayLayout.Override.CellPadding = 0
        Appearance9.BackColor = System.Drawing.SystemColors.Control
        Appearance9.BackColor2 = System.Drawing.SystemColors.ControlDark
        Appearance9.BackGradientAlignment = Infragistics.Win.GradientAlignment.Element
        Appearance9.BackGradientStyle = Infragistics.Win.GradientStyle.Horizontal
        Appearance9.BorderColor = System.Drawing.SystemColors.Window
        Me.dgdata.DisplayLayout.Override.GroupByRowAppearance = Appearance9
        Appearance10.TextHAlign = Infragistics.Win.HAlign.Left
        Me.dgdata.DisplayLayout.Override.HeaderAppearance = Appearance10
        Me.dgdata.DisplayLayout.Override.HeaderClickAction = Infragistics.Win.UltraWinGrid.HeaderClickAction.SortMulti
        Me.dgdata.DisplayLayout.Override.HeaderStyle = Infragistics.Win.HeaderStyle.WindowsXPCommand
        Appearance11.BackColor = System.Drawing.SystemColors.Window
        Appearance11.BorderColor = System.Drawing.Color.Silver
        Me.dgdata.DisplayLayout.Override.RowAppearance = Appearance11
        Me.dgdata.DisplayLayout.Override.RowSelectors = Infragistics.Win.DefaultableBoolean.[False]
        Appearance12.BackColor = System.Drawing.SystemColors.ControlLight
        Me.dgdata.DisplayLayout.Override.TemplateAddRowAppearance = Appearance12
        Me.dgdata.DisplayLayout.ScrollBounds = Infragistics.Win.UltraWinGrid.ScrollBounds.ScrollToLastItem
        Me.dgdata.DisplayLayout.ScrollStyle = Infragistics.Win.UltraWinGrid.ScrollStyle.Immediate
        Me.dgdata.DisplayLayout.ViewStyleBand = Infragistics.Win.UltraWinGrid.ViewStyleBand.OutlookGroupBy
        Me.dgdata.Location = New System.Drawing.Point(14, 61)
        Me.dgdata.Name = "dgdata"
        Me.dgdata.Size = New System.Drawing.Size(760, 163)
        Me.dgdata.TabIndex = 14
        '
        'pnlPreview
        '
        Me.pnlPreview.BackColor = System.Drawing.Color.White
        Me.pnlPreview.Controls.Add(Me.pnlPreviewControls)
        Me.pnlPreview.Controls.Add(Me.pnlPreviewSlider)
        Me.pnlPreview.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlPreview.Location = New System.Drawing.Point(0, 0)
        Me.pnlPreview.Name = "pnlPreview"
        Me.pnlPreview.Size = New System.Drawing.Size(936, 197)
        Me.pnlPreview.TabIndex = 15
        '
        'pnlPreviewControls
        '
        Me.pnlPreviewControls.BackColor = System.Drawing.Color.White
        Me.pnlPreviewControls.Controls.Add(Me.SplitContainer2)
        Me.pnlPreviewControls.Cursor = System.Windows.Forms.Cursors.Hand
        Me.pnlPreviewControls.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlPreviewControls.Location = New System.Drawing.Point(0, 11)
        Me.pnlPreviewControls.Name = "pnlPreviewControls"
        Me.pnlPreviewControls.Size = New System.Drawing.Size(936, 186)
        Me.pnlPreviewControls.TabIndex = 2
        '
        'SplitContainer2
        '
        Me.SplitContainer2.BackColor = System.Drawing.Color.LightGray
        Me.SplitContainer2.Cursor = System.Windows.Forms.Cursors.VSplit
        Me.SplitContainer2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer2.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainer2.Name = "SplitContainer2"
        '
        'SplitContainer2.Panel1
        '
        Me.SplitContainer2.Panel1.BackColor = System.Drawing.Color.White
        Me.SplitContainer2.Panel1.Controls.Add(Me.TablePreviewControl)
        Me.SplitContainer2.Panel1.Cursor = System.Windows.Forms.Cursors.Hand
        '
        'SplitContainer2.Panel2
        '
        Me.SplitContainer2.Panel2.Controls.Add(Me.SplitContainer3)
        Me.SplitContainer2.Size = New System.Drawing.Size(936, 186)
        Me.SplitContainer2.SplitterDistance = 237
        Me.SplitContainer2.SplitterWidth = 6
        Me.SplitContainer2.TabIndex = 6
        '
        'TablePreviewControl
        '
        Me.TablePreviewControl.BackColor = System.Drawing.Color.Transparent
        Me.TablePreviewControl.DisplaySaveButton = True
        Me.TablePreviewControl.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TablePreviewControl.ExcelFileName = ""
        Me.TablePreviewControl.LastSavedPresentationLocation = ""
        Me.TablePreviewControl.Location = New System.Drawing.Point(0, 0)
        Me.TablePreviewControl.Name = "TablePreviewControl"
        Me.TablePreviewControl.Size = New System.Drawing.Size(237, 186)
        Me.TablePreviewControl.TabIndex = 0
        Me.TablePreviewControl.TablePresentation = Nothing
        '
        'SplitContainer3
        '
        Me.SplitContainer3.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer3.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainer3.Name = "SplitContainer3"
        '
        'SplitContainer3.Panel1
        '
        Me.SplitContainer3.Panel1.BackColor = System.Drawing.Color.White
        Me.SplitContainer3.Panel1.Controls.Add(Me.MapPreviewControl)
        Me.SplitContainer3.Panel1.Cursor = System.Windows.Forms.Cursors.Hand
        '
        'SplitContainer3.Panel2
        '
        Me.SplitContainer3.Panel2.BackColor = System.Drawing.Color.White
        Me.SplitContainer3.Panel2.Cursor = System.Windows.Forms.Cursors.Hand
        Me.SplitContainer3.Size = New System.Drawing.Size(693, 186)
        Me.SplitContainer3.SplitterDistance = 305
        Me.SplitContainer3.SplitterWidth = 6
        Me.SplitContainer3.TabIndex = 0
        '
        'MapPreviewControl
        '
        Me.MapPreviewControl.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.MapPreviewControl.AutoHideToolbar = True
        Me.MapPreviewControl.BackColor = System.Drawing.Color.Transparent
        Me.MapPreviewControl.Cursor = System.Windows.Forms.Cursors.Hand
        Me.MapPreviewControl.DisplaySaveButton = True
        Me.MapPreviewControl.GalleryDatabaseFilePath = ""
        Me.MapPreviewControl.Location = New System.Drawing.Point(3, 1)
        Me.MapPreviewControl.MaskFolderPath = Nothing
        Me.MapPreviewControl.Name = "MapPreviewControl"
        Me.MapPreviewControl.ShowToolbarDefaultIcon = False
        Me.MapPreviewControl.Size = New System.Drawing.Size(299, 182)
        Me.MapPreviewControl.TabIndex = 2
        '
        'pnlPreviewSlider
        '
        Me.pnlPreviewSlider.BackColor = System.Drawing.Color.White
        Me.pnlPreviewSlider.BackgroundImage = CType(resources.GetObject("pnlPreviewSlider.BackgroundImage"), System.Drawing.Image)
        Me.pnlPreviewSlider.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.pnlPreviewSlider.Controls.Add(Me.pnlPreviewSliderShader)
        Me.pnlPreviewSlider.Cursor = System.Windows.Forms.Cursors.Hand
        Me.pnlPreviewSlider.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlPreviewSlider.Location = New System.Drawing.Point(0, 0)
        Me.pnlPreviewSlider.Name = "pnlPreviewSlider"
        Me.pnlPreviewSlider.Size = New System.Drawing.Size(936, 11)
        Me.pnlPreviewSlider.TabIndex = 1
        '
        'pnlPreviewSliderShader
        '
        Me.pnlPreviewSliderShader.BackColor = System.Drawing.Color.Silver
        Me.pnlPreviewSliderShader.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.pnlPreviewSliderShader.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pnlPreviewSliderShader.Location = New System.Drawing.Point(0, 10)
        Me.pnlPreviewSliderShader.Name = "pnlPreviewSliderShader"
        Me.pnlPreviewSliderShader.Size = New System.Drawing.Size(936, 1)
        Me.pnlPreviewSliderShader.TabIndex = 0
        '
        'CommentsControl1
        '
        Me.CommentsControl1.BackColor = System.Drawing.SystemColors.ControlLightLight
        Me.CommentsControl1.di_prp_Action = -1
        Me.CommentsControl1.di_prp_ClassificationNId = "-1"
        Me.CommentsControl1.di_prp_DVNIdspath = ""
        Me.CommentsControl1.di_prp_FilterCondition = -1
        Me.CommentsControl1.di_prp_IsDataview = True
        Me.CommentsControl1.di_prp_LastProfileNId = ""
        Me.CommentsControl1.di_prp_NIds = ""
        Me.CommentsControl1.di_prp_NoteNId = "-1"
        Me.CommentsControl1.di_prp_ProfileNId = ""
        Me.CommentsControl1.di_prp_UserIsAdmin = True
        Me.CommentsControl1.di_prp_WithComments = False
        Me.CommentsControl1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.CommentsControl1.Location = New System.Drawing.Point(0, 0)
        Me.CommentsControl1.Name = "CommentsControl1"
        Me.CommentsControl1.Size = New System.Drawing.Size(936, 36)
        Me.CommentsControl1.TabIndex = 1
        '
        'pnlPaging
        '
        Me.pnlPaging.Controls.Add(Me.pnlAvlPagingSeperator)
        Me.pnlPaging.Controls.Add(Me.pnlPage)
        Me.pnlPaging.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pnlPaging.Location = New System.Drawing.Point(0, 714)
        Me.pnlPaging.Name = "pnlPaging"
        Me.pnlPaging.Size = New System.Drawing.Size(936, 32)
        Me.pnlPaging.TabIndex = 5
        '
        'pnlAvlPagingSeperator
        '
        Me.pnlAvlPagingSeperator.BackColor = System.Drawing.Color.Gainsboro
        Me.pnlAvlPagingSeperator.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlAvlPagingSeperator.Location = New System.Drawing.Point(0, 0)
        Me.pnlAvlPagingSeperator.Name = "pnlAvlPagingSeperator"
        Me.pnlAvlPagingSeperator.Size = New System.Drawing.Size(936, 4)
        Me.pnlAvlPagingSeperator.TabIndex = 0
        '
        'pnlPage
        '
        Me.pnlPage.BackColor = System.Drawing.Color.Transparent
        Me.pnlPage.Controls.Add(Me.pnlPages)
        Me.pnlPage.Controls.Add(Me.lblRecordCount)
        Me.pnlPage.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlPage.Location = New System.Drawing.Point(0, 0)
        Me.pnlPage.Name = "pnlPage"
        Me.pnlPage.Size = New System.Drawing.Size(936, 32)
        Me.pnlPage.TabIndex = 6
        '
        'pnlPages
        '
        Me.pnlPages.Controls.Add(Me.lblPagecount)
        Me.pnlPages.Controls.Add(Me.pnlPageStatus)
        Me.pnlPages.Dock = System.Windows.Forms.DockStyle.Right
        Me.pnlPages.Location = New System.Drawing.Point(720, 0)
        Me.pnlPages.Name = "pnlPages"
        Me.pnlPages.Padding = New System.Windows.Forms.Padding(5)
        Me.pnlPages.Size = New System.Drawing.Size(216, 32)
        Me.pnlPages.TabIndex = 12
        '
        'lblPagecount
        '
        Me.lblPagecount.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblPagecount.AutoSize = True
        Me.lblPagecount.Location = New System.Drawing.Point(0, 8)
        Me.lblPagecount.Name = "lblPagecount"
        Me.lblPagecount.Size = New System.Drawing.Size(49, 13)
        Me.lblPagecount.TabIndex = 7
        Me.lblPagecount.Text = "# Pg Cnt"
        Me.lblPagecount.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'pnlPageStatus
        '
        Me.pnlPageStatus.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pnlPageStatus.BackColor = System.Drawing.Color.Transparent
        Me.pnlPageStatus.Controls.Add(Me.imgNext)
        Me.pnlPageStatus.Controls.Add(Me.imgLast)
        Me.pnlPageStatus.Controls.Add(Me.imgPrevious)
        Me.pnlPageStatus.Controls.Add(Me.imgFirst)
        Me.pnlPageStatus.Controls.Add(Me.cmbPages)
        Me.pnlPageStatus.Controls.Add(Me.pnlMain)
        Me.pnlPageStatus.Controls.Add(Me.lblPageStatus)
        Me.pnlPageStatus.Location = New System.Drawing.Point(80, 2)
        Me.pnlPageStatus.Name = "pnlPageStatus"
        Me.pnlPageStatus.Padding = New System.Windows.Forms.Padding(0, 3, 0, 0)
        Me.pnlPageStatus.Size = New System.Drawing.Size(133, 24)
        Me.pnlPageStatus.TabIndex = 6
        '
        'imgNext
        '
        Me.imgNext.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.imgNext.BackColor = System.Drawing.Color.Transparent
        Me.imgNext.BackColor1 = System.Drawing.Color.Transparent
        Me.imgNext.BackColor2 = System.Drawing.Color.Transparent
        Me.imgNext.BorderHover = True
        Me.imgNext.BorderHoverColor = System.Drawing.Color.Gray
        Me.imgNext.BorderNormalColor = System.Drawing.Color.Transparent
        Me.imgNext.BorderSelectedColor = System.Drawing.Color.Gray
        Me.imgNext.ClickColor1 = System.Drawing.Color.Transparent
        Me.imgNext.ClickColor2 = System.Drawing.Color.Transparent
        Me.imgNext.Cursor = System.Windows.Forms.Cursors.Hand
        Me.imgNext.HoverColor1 = System.Drawing.Color.Transparent
        Me.imgNext.HoverColor2 = System.Drawing.Color.FromArgb(224, 224, 224)
        Me.imgNext.Image = CType(resources.GetObject("imgNext.Image"), System.Drawing.Image)
        Me.imgNext.ImageAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.imgNext.Location = New System.Drawing.Point(92, 3)
        Me.imgNext.Name = "imgNext"
        Me.imgNext.Size = New System.Drawing.Size(20, 20)
        Me.imgNext.TabIndex = 40
        '
        'imgLast
        '
        Me.imgLast.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.imgLast.BackColor = System.Drawing.Color.Transparent
        Me.imgLast.BackColor1 = System.Drawing.Color.Transparent
        Me.imgLast.BackColor2 = System.Drawing.Color.Transparent
        Me.imgLast.BorderHover = True
        Me.imgLast.BorderHoverColor = System.Drawing.Color.Gray
        Me.imgLast.BorderNormalColor = System.Drawing.Color.Transparent
        Me.imgLast.BorderSelectedColor = System.Drawing.Color.Gray
        Me.imgLast.ClickColor1 = System.Drawing.Color.Transparent
        Me.imgLast.ClickColor2 = System.Drawing.Color.Transparent
        Me.imgLast.Cursor = System.Windows.Forms.Cursors.Hand
        Me.imgLast.HoverColor1 = System.Drawing.Color.Transparent
        Me.imgLast.HoverColor2 = System.Drawing.Color.FromArgb(224, 224, 224)
        Me.imgLast.Image = CType(resources.GetObject("imgLast.Image"), System.Drawing.Image)
        Me.imgLast.ImageAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.imgLast.Location = New System.Drawing.Point(112, 3)
        Me.imgLast.Name = "imgLast"
        Me.imgLast.Size = New System.Drawing.Size(20, 20)
        Me.imgLast.TabIndex = 40
        '
        'imgPrevious
        '
        Me.imgPrevious.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.imgPrevious.BackColor = System.Drawing.Color.Transparent
        Me.imgPrevious.BackColor1 = System.Drawing.Color.Transparent
        Me.imgPrevious.BackColor2 = System.Drawing.Color.Transparent
        Me.imgPrevious.BorderHover = True
        Me.imgPrevious.BorderHoverColor = System.Drawing.Color.Gray
        Me.imgPrevious.BorderNormalColor = System.Drawing.Color.Transparent
        Me.imgPrevious.BorderSelectedColor = System.Drawing.Color.Gray
        Me.imgPrevious.ClickColor1 = System.Drawing.Color.Transparent
        Me.imgPrevious.ClickColor2 = System.Drawing.Color.Transparent
        Me.imgPrevious.Cursor = System.Windows.Forms.Cursors.Hand
        Me.imgPrevious.HoverColor1 = System.Drawing.Color.Transparent
        Me.imgPrevious.HoverColor2 = System.Drawing.Color.FromArgb(224, 224, 224)
        Me.imgPrevious.Image = CType(resources.GetObject("imgPrevious.Image"), System.Drawing.Image)
        Me.imgPrevious.ImageAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.imgPrevious.Location = New System.Drawing.Point(20, 3)
        Me.imgPrevious.Name = "imgPrevious"
        Me.imgPrevious.Size = New System.Drawing.Size(20, 20)
        Me.imgPrevious.TabIndex = 40
        '
        'imgFirst
        '
        Me.imgFirst.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.imgFirst.BackColor = System.Drawing.Color.Transparent
        Me.imgFirst.BackColor1 = System.Drawing.Color.Transparent
        Me.imgFirst.BackColor2 = System.Drawing.Color.Transparent
        Me.imgFirst.BorderHover = True
        Me.imgFirst.BorderHoverColor = System.Drawing.Color.Gray
        Me.imgFirst.BorderNormalColor = System.Drawing.Color.Transparent
        Me.imgFirst.BorderSelectedColor = System.Drawing.Color.Gray
        Me.imgFirst.ClickColor1 = System.Drawing.Color.Transparent
        Me.imgFirst.ClickColor2 = System.Drawing.Color.Transparent
        Me.imgFirst.Cursor = System.Windows.Forms.Cursors.Hand
        Me.imgFirst.HoverColor1 = System.Drawing.Color.Transparent
        Me.imgFirst.HoverColor2 = System.Drawing.Color.FromArgb(224, 224, 224)
        Me.imgFirst.Image = CType(resources.GetObject("imgFirst.Image"), System.Drawing.Image)
        Me.imgFirst.ImageAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.imgFirst.Location = New System.Drawing.Point(0, 3)
        Me.imgFirst.Name = "imgFirst"
        Me.imgFirst.Size = New System.Drawing.Size(20, 20)
        Me.imgFirst.TabIndex = 40
        '
        'cmbPages
        '
        Me.cmbPages.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbPages.DropDownWidth = 50
        Me.cmbPages.Location = New System.Drawing.Point(41, 3)
        Me.cmbPages.Name = "cmbPages"
        Me.cmbPages.Size = New System.Drawing.Size(50, 21)
        Me.cmbPages.TabIndex = 16
        '
        'pnlMain
        '
        Me.pnlMain.Location = New System.Drawing.Point(0, 0)
        Me.pnlMain.Name = "pnlMain"
        Me.pnlMain.Size = New System.Drawing.Size(40, 16)
        Me.pnlMain.TabIndex = 15
        '
        'lblPageStatus
        '
        Me.lblPageStatus.AutoSize = True
        Me.lblPageStatus.BackColor = System.Drawing.SystemColors.ActiveCaption
        Me.lblPageStatus.Dock = System.Windows.Forms.DockStyle.Right
        Me.lblPageStatus.Location = New System.Drawing.Point(133, 3)
        Me.lblPageStatus.Name = "lblPageStatus"
        Me.lblPageStatus.Size = New System.Drawing.Size(0, 13)
        Me.lblPageStatus.TabIndex = 0
        Me.lblPageStatus.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblRecordCount
        '
        Me.lblRecordCount.AutoSize = True
        Me.lblRecordCount.Location = New System.Drawing.Point(8, 7)
        Me.lblRecordCount.Name = "lblRecordCount"
        Me.lblRecordCount.Size = New System.Drawing.Size(77, 13)
        Me.lblRecordCount.TabIndex = 11
        Me.lblRecordCount.Text = "Total Records "
        Me.lblRecordCount.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'pnlDIWizardNavigation
        '
        Me.pnlDIWizardNavigation.Location = New System.Drawing.Point(0, 0)
        Me.pnlDIWizardNavigation.Name = "pnlDIWizardNavigation"
        Me.pnlDIWizardNavigation.Size = New System.Drawing.Size(200, 100)
        Me.pnlDIWizardNavigation.TabIndex = 15
        '
        'mnuDatagrid
        '
        Me.mnuDatagrid.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuAutoFilter, Me.mnuExpandSubgroup, Me.mnuDenominator, Me.mnuInfo, Me.mnuFormatDVGrid, Me.mnuPrint})
        '
        'mnuExpandSubgroup
        '
        Me.mnuExpandSubgroup.Index = 1
        Me.mnuExpandSubgroup.Text = "Expand Subgroup"
        '
        'mnuAutoFilter
        '
        Me.mnuAutoFilter.Index = 0
        Me.mnuAutoFilter.Text = "Enable Auto Filter"
        '
        'mnuInfo
        '
        Me.mnuInfo.Index = 3
        Me.mnuInfo.Text = "Show Information"
        '
        'mnuDenominator
        '
        Me.mnuDenominator.Index = 2
        Me.mnuDenominator.Text = "Denomiator"
        '
        'mnuFormatDVGrid
        '
        Me.mnuFormatDVGrid.Index = 4
        Me.mnuFormatDVGrid.Text = "Format"
        '
        'mnuPrint
        '
        Me.mnuPrint.Index = 5
        Me.mnuPrint.Text = "Print"
        '
        'pnlTop
        '
        Me.pnlTop.BackColor = System.Drawing.Color.White
        Me.pnlTop.Controls.Add(Me.pnlClassification)
        Me.pnlTop.Controls.Add(Me.DI5_ToolBar1)
        Me.pnlTop.Controls.Add(Me.pnlToolBarBottom)
        Me.pnlTop.Cursor = System.Windows.Forms.Cursors.Hand
        Me.pnlTop.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlTop.Location = New System.Drawing.Point(0, 0)
        Me.pnlTop.Name = "pnlTop"
        Me.pnlTop.Size = New System.Drawing.Size(936, 55)
        Me.pnlTop.TabIndex = 29
        '
        'DI5_ToolBar1
        '
        Me.DI5_ToolBar1.BackColor = System.Drawing.Color.FromArgb(238, 238, 238)
        Me.DI5_ToolBar1.ButtonSpacing = 12
        Me.DI5_ToolBar1.Cursor = System.Windows.Forms.Cursors.Default
        Me.DI5_ToolBar1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DI5_ToolBar1.Location = New System.Drawing.Point(0, 0)
        Me.DI5_ToolBar1.Name = "DI5_ToolBar1"
        Me.DI5_ToolBar1.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.DI5_ToolBar1.Size = New System.Drawing.Size(936, 54)
        Me.DI5_ToolBar1.TabIndex = 37
        Me.DI5_ToolBar1.Type = GaltaRio.UC.DI_UCToolbarControl.ToolBarType.DataView
        '
        'pnlToolBarBottom
        '
        Me.pnlToolBarBottom.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pnlToolBarBottom.Location = New System.Drawing.Point(0, 54)
        Me.pnlToolBarBottom.Name = "pnlToolBarBottom"
        Me.pnlToolBarBottom.Size = New System.Drawing.Size(936, 1)
        Me.pnlToolBarBottom.TabIndex = 38
        '
        'UltraPrintPreviewDialog1
        '
        Me.UltraPrintPreviewDialog1.Name = "UltraPrintPreviewDialog1"
        '
        'TableLayoutPanel2
        '
        Me.TableLayoutPanel2.ColumnCount = 3
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 35.03185!))
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 64.96815!))
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.TableLayoutPanel2.Location = New System.Drawing.Point(0, 0)
        Me.TableLayoutPanel2.Name = "TableLayoutPanel2"
        Me.TableLayoutPanel2.RowCount = 1
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.TableLayoutPanel2.Size = New System.Drawing.Size(200, 100)
        Me.TableLayoutPanel2.TabIndex = 0
        '
        'GraphPreviewControl
        '
        Me.GraphPreviewControl.BackColor = System.Drawing.Color.Transparent
        Me.GraphPreviewControl.ChartType = SpreadsheetGear.Charts.ChartType.ColumnClustered
        Me.GraphPreviewControl.DisplaySaveButton = True
        Me.GraphPreviewControl.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GraphPreviewControl.ExcelFilePath = ""
        Me.GraphPreviewControl.Graph = Nothing
        Me.GraphPreviewControl.GraphExcel = Nothing
        Me.GraphPreviewControl.LastSavedPresentationLocation = ""
        Me.GraphPreviewControl.Location = New System.Drawing.Point(0, 0)
        Me.GraphPreviewControl.Name = "GraphPreviewControl"
        Me.GraphPreviewControl.Size = New System.Drawing.Size(417, 89)
        Me.GraphPreviewControl.TabIndex = 0
        '
        'frmData
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(936, 746)
        Me.ControlBox = False
        Me.Controls.Add(Me.pnlTop)
        Me.Controls.Add(Me.pnlDataview)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmData"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.TopMost = True
        Me.pnlClassification.ResumeLayout(False)
        Me.pnlClassification.PerformLayout()
        CType(Me.picShowGroupyHeader, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlDataview.ResumeLayout(False)
        Me.SplitContainerData.Panel1.ResumeLayout(False)
        Me.SplitContainerData.Panel2.ResumeLayout(False)
        Me.SplitContainerData.ResumeLayout(False)
        Me.SplitContainerDataAndPreview.Panel1.ResumeLayout(False)
        Me.SplitContainerDataAndPreview.Panel2.ResumeLayout(False)
        Me.SplitContainerDataAndPreview.ResumeLayout(False)
        Me.pnlDataViewAdvance.ResumeLayout(False)
        Me.pnlExcel.ResumeLayout(False)
        Me.pnlAdvViewToolbar.ResumeLayout(False)
        CType(Me.dgdata, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlPreview.ResumeLayout(False)
        Me.pnlPreviewControls.ResumeLayout(False)
        Me.SplitContainer2.Panel1.ResumeLayout(False)
        Me.SplitContainer2.Panel2.ResumeLayout(False)
        Me.SplitContainer2.ResumeLayout(False)
        Me.SplitContainer3.Panel1.ResumeLayout(False)
        Me.SplitContainer3.ResumeLayout(False)
        Me.pnlPreviewSlider.ResumeLayout(False)
        Me.pnlPaging.ResumeLayout(False)
        Me.pnlPage.ResumeLayout(False)
        Me.pnlPage.PerformLayout()
        Me.pnlPages.ResumeLayout(False)
        Me.pnlPages.PerformLayout()
        Me.pnlPageStatus.ResumeLayout(False)
        Me.pnlPageStatus.PerformLayout()
        Me.pnlTop.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
End Class
