Partial Public Class frmDataFilters
    Inherits GaltaRio.UC.DI_UCRTLControl.RTLForm

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmDataFilters))
        Me.pnlBottom = New GaltaRio.UC.DI_UCRTLControl.RTLPanel
        Me.btnCancel = New System.Windows.Forms.Button
        Me.btnReset = New System.Windows.Forms.Button
        Me.btnOk = New System.Windows.Forms.Button
        Me.chkMRD = New System.Windows.Forms.CheckBox
        Me.cmbFilter = New System.Windows.Forms.ComboBox
        Me.lblAnd = New System.Windows.Forms.Label
        Me.txtFromValue = New System.Windows.Forms.TextBox
        Me.txtToValue = New System.Windows.Forms.TextBox
        Me.lblFilters = New System.Windows.Forms.Label
        Me.pnlTimeFilter = New GaltaRio.UC.DI_UCRTLControl.RTLPanel
        Me.pnlIUSFilters = New GaltaRio.UC.DI_UCRTLControl.RTLPanel
        Me.chkIncludeArea = New System.Windows.Forms.CheckBox
        Me.dgFilters = New Infragistics.Win.UltraWinGrid.UltraGrid
        Me.btnShowInd = New GaltaRio.UC.DI_UCXPControl.DI5_HoverGradientButton
        Me.TbFilters = New GaltaRio.UC.DI_UCRTLControl.RTLTabControl
        Me.tbPgSource = New GaltaRio.UC.DI_UCRTLControl.RTLTabPage
        Me.pnlSource = New System.Windows.Forms.Panel
        Me.pnlSourceBottom = New System.Windows.Forms.Panel
        Me.DiRecommendedSourceUIControl1 = New GaltaRio.UC.DI_UCRecommendedSourceUIControl.DIRecommendedSourceUIControl
        Me.dgvSource = New System.Windows.Forms.DataGridView
        Me.pnlSourceTop = New System.Windows.Forms.Panel
        Me.lblSourceAvl = New GaltaRio.UC.DI_UCLabelPanelControl.DI5_LabelPanel
        Me.tbPgUnit = New GaltaRio.UC.DI_UCRTLControl.RTLTabPage
        Me.pnlUnitBottom = New System.Windows.Forms.Panel
        Me.dgvUnit = New System.Windows.Forms.DataGridView
        Me.pnlUnitTop = New System.Windows.Forms.Panel
        Me.btnUnitIndicator = New System.Windows.Forms.Button
        Me.lblUnitAvl = New GaltaRio.UC.DI_UCLabelPanelControl.DI5_LabelPanel
        Me.tbPgSubgroup = New GaltaRio.UC.DI_UCRTLControl.RTLTabPage
        Me.pnlSubgroupBottom = New System.Windows.Forms.Panel
        Me.dgvSubgroup = New System.Windows.Forms.DataGridView
        Me.pnlSubgroupTop = New System.Windows.Forms.Panel
        Me.btnSubgroup = New System.Windows.Forms.Button
        Me.lblSubgroupAvl = New GaltaRio.UC.DI_UCLabelPanelControl.DI5_LabelPanel
        Me.tbPgSelections = New GaltaRio.UC.DI_UCRTLControl.RTLTabPage
        Me.tbpgData = New GaltaRio.UC.DI_UCRTLControl.RTLTabPage
        Me.tbpgTime = New GaltaRio.UC.DI_UCRTLControl.RTLTabPage
        Me.pnlMain = New System.Windows.Forms.Panel
        Me.pnlFilterTab = New System.Windows.Forms.Panel
        Me.pnlMainRight = New System.Windows.Forms.Panel
        Me.pnlMainLeft = New System.Windows.Forms.Panel
        Me.pnlMainTop = New System.Windows.Forms.Panel
        Me.pnlBottom.SuspendLayout()
        Me.pnlTimeFilter.SuspendLayout()
        Me.pnlIUSFilters.SuspendLayout()
        CType(Me.dgFilters, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TbFilters.SuspendLayout()
        Me.tbPgSource.SuspendLayout()
        Me.pnlSource.SuspendLayout()
        Me.pnlSourceBottom.SuspendLayout()
        CType(Me.dgvSource, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlSourceTop.SuspendLayout()
        Me.tbPgUnit.SuspendLayout()
        Me.pnlUnitBottom.SuspendLayout()
        CType(Me.dgvUnit, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlUnitTop.SuspendLayout()
        Me.tbPgSubgroup.SuspendLayout()
        Me.pnlSubgroupBottom.SuspendLayout()
        CType(Me.dgvSubgroup, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlSubgroupTop.SuspendLayout()
        Me.tbPgSelections.SuspendLayout()
        Me.tbpgData.SuspendLayout()
        Me.tbpgTime.SuspendLayout()
        Me.pnlMain.SuspendLayout()
        Me.pnlFilterTab.SuspendLayout()
        Me.SuspendLayout()
        '
        'pnlBottom
        '
        Me.pnlBottom.BackColor = System.Drawing.SystemColors.Control
        Me.pnlBottom.Controls.Add(Me.btnCancel)
        Me.pnlBottom.Controls.Add(Me.btnReset)
        Me.pnlBottom.Controls.Add(Me.btnOk)
        Me.pnlBottom.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pnlBottom.Location = New System.Drawing.Point(0, 601)
        Me.pnlBottom.Name = "pnlBottom"
        Me.pnlBottom.Size = New System.Drawing.Size(727, 40)
        Me.pnlBottom.TabIndex = 0
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCancel.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnCancel.Location = New System.Drawing.Point(636, 8)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(73, 21)
        Me.btnCancel.TabIndex = 2
        Me.btnCancel.Text = "Cancel"
        '
        'btnReset
        '
        Me.btnReset.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnReset.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnReset.Location = New System.Drawing.Point(18, 8)
        Me.btnReset.Name = "btnReset"
        Me.btnReset.Size = New System.Drawing.Size(80, 21)
        Me.btnReset.TabIndex = 0
        Me.btnReset.Text = "Clear Filters"
        '
        'btnOk
        '
        Me.btnOk.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnOk.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnOk.Location = New System.Drawing.Point(557, 8)
        Me.btnOk.Name = "btnOk"
        Me.btnOk.Size = New System.Drawing.Size(73, 21)
        Me.btnOk.TabIndex = 1
        Me.btnOk.Text = "OK"
        '
        'chkMRD
        '
        Me.chkMRD.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.chkMRD.Location = New System.Drawing.Point(0, 2)
        Me.chkMRD.Name = "chkMRD"
        Me.chkMRD.Size = New System.Drawing.Size(219, 24)
        Me.chkMRD.TabIndex = 1
        Me.chkMRD.Text = "Most Recent Data"
        '
        'cmbFilter
        '
        Me.cmbFilter.Cursor = System.Windows.Forms.Cursors.Hand
        Me.cmbFilter.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbFilter.ItemHeight = 13
        Me.cmbFilter.Location = New System.Drawing.Point(16, 24)
        Me.cmbFilter.Name = "cmbFilter"
        Me.cmbFilter.Size = New System.Drawing.Size(121, 21)
        Me.cmbFilter.TabIndex = 22
        '
        'lblAnd
        '
        Me.lblAnd.AutoSize = True
        Me.lblAnd.BackColor = System.Drawing.Color.White
        Me.lblAnd.Cursor = System.Windows.Forms.Cursors.Hand
        Me.lblAnd.Location = New System.Drawing.Point(248, 24)
        Me.lblAnd.Name = "lblAnd"
        Me.lblAnd.Size = New System.Drawing.Size(25, 13)
        Me.lblAnd.TabIndex = 26
        Me.lblAnd.Text = "and"
        Me.lblAnd.Visible = False
        '
        'txtFromValue
        '
        Me.txtFromValue.Location = New System.Drawing.Point(144, 24)
        Me.txtFromValue.Name = "txtFromValue"
        Me.txtFromValue.Size = New System.Drawing.Size(100, 20)
        Me.txtFromValue.TabIndex = 25
        Me.txtFromValue.Visible = False
        '
        'txtToValue
        '
        Me.txtToValue.Location = New System.Drawing.Point(280, 24)
        Me.txtToValue.Name = "txtToValue"
        Me.txtToValue.Size = New System.Drawing.Size(100, 20)
        Me.txtToValue.TabIndex = 27
        Me.txtToValue.Visible = False
        '
        'lblFilters
        '
        Me.lblFilters.AutoSize = True
        Me.lblFilters.Location = New System.Drawing.Point(16, 21)
        Me.lblFilters.Name = "lblFilters"
        Me.lblFilters.Size = New System.Drawing.Size(29, 13)
        Me.lblFilters.TabIndex = 3
        Me.lblFilters.Text = "Filter"
        '
        'pnlTimeFilter
        '
        Me.pnlTimeFilter.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pnlTimeFilter.Controls.Add(Me.chkMRD)
        Me.pnlTimeFilter.Location = New System.Drawing.Point(17, 38)
        Me.pnlTimeFilter.Name = "pnlTimeFilter"
        Me.pnlTimeFilter.Size = New System.Drawing.Size(298, 32)
        Me.pnlTimeFilter.TabIndex = 5
        '
        'pnlIUSFilters
        '
        Me.pnlIUSFilters.BackColor = System.Drawing.Color.White
        Me.pnlIUSFilters.Controls.Add(Me.chkIncludeArea)
        Me.pnlIUSFilters.Controls.Add(Me.dgFilters)
        Me.pnlIUSFilters.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlIUSFilters.Location = New System.Drawing.Point(0, 0)
        Me.pnlIUSFilters.Name = "pnlIUSFilters"
        Me.pnlIUSFilters.Size = New System.Drawing.Size(683, 561)
        Me.pnlIUSFilters.TabIndex = 6
        '
        'chkIncludeArea
        '
        Me.chkIncludeArea.AutoSize = True
        Me.chkIncludeArea.Location = New System.Drawing.Point(9, 9)
        Me.chkIncludeArea.Name = "chkIncludeArea"
        Me.chkIncludeArea.Size = New System.Drawing.Size(86, 17)
        Me.chkIncludeArea.TabIndex = 20
        Me.chkIncludeArea.Text = "Include Area"
        Me.chkIncludeArea.UseVisualStyleBackColor = True
        '
        'dgFilters
        '
        Me.dgFilters.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.dgFilters.DisplayLayout.MaxColScrollRegions = 1
        Me.dgFilters.DisplayLayout.MaxRowScrollRegions = 1
        Me.dgFilters.DisplayLayout.Override.CellClickAction = Infragistics.Win.UltraWinGrid.CellClickAction.EditAndSelectText
        Me.dgFilters.DisplayLayout.Override.CellPadding = 0
        Me.dgFilters.DisplayLayout.Override.HeaderClickAction = Infragistics.Win.UltraWinGrid.HeaderClickAction.SortMulti
        Me.dgFilters.DisplayLayout.ScrollBounds = Infragistics.Win.UltraWinGrid.ScrollBounds.ScrollToLastItem
        Me.dgFilters.DisplayLayout.ScrollStyle = Infragistics.Win.UltraWinGrid.ScrollStyle.Immediate
        Me.dgFilters.DisplayLayout.ViewStyleBand = Infragistics.Win.UltraWinGrid.ViewStyleBand.OutlookGroupBy
        Me.dgFilters.Location = New System.Drawing.Point(8, 32)
        Me.dgFilters.Name = "dgFilters"
        Me.dgFilters.Size = New System.Drawing.Size(662, 517)
        Me.dgFilters.TabIndex = 19
        '
        'btnShowInd
        '
        Me.btnShowInd.BackColor = System.Drawing.Color.Transparent
        Me.btnShowInd.BackColor1 = System.Drawing.Color.Transparent
        Me.btnShowInd.BackColor2 = System.Drawing.Color.Transparent
        Me.btnShowInd.BorderHoverColor = System.Drawing.Color.Gray
        Me.btnShowInd.BorderNormalColor = System.Drawing.Color.Transparent
        Me.btnShowInd.BorderSelectedColor = System.Drawing.Color.Gray
        Me.btnShowInd.ClickColor1 = System.Drawing.Color.Transparent
        Me.btnShowInd.ClickColor2 = System.Drawing.Color.Transparent
        Me.btnShowInd.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnShowInd.HoverColor1 = System.Drawing.Color.Transparent
        Me.btnShowInd.HoverColor2 = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.btnShowInd.Image = CType(resources.GetObject("btnShowInd.Image"), System.Drawing.Image)
        Me.btnShowInd.ImageAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnShowInd.Location = New System.Drawing.Point(579, 6)
        Me.btnShowInd.Name = "btnShowInd"
        Me.btnShowInd.Size = New System.Drawing.Size(60, 20)
        Me.btnShowInd.TabIndex = 47
        '
        'TbFilters
        '
        Me.TbFilters.Controls.Add(Me.tbPgSource)
        Me.TbFilters.Controls.Add(Me.tbPgUnit)
        Me.TbFilters.Controls.Add(Me.tbPgSubgroup)
        Me.TbFilters.Controls.Add(Me.tbPgSelections)
        Me.TbFilters.Controls.Add(Me.tbpgData)
        Me.TbFilters.Controls.Add(Me.tbpgTime)
        Me.TbFilters.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TbFilters.Location = New System.Drawing.Point(0, 0)
        Me.TbFilters.Name = "TbFilters"
        Me.TbFilters.SelectedIndex = 0
        Me.TbFilters.Size = New System.Drawing.Size(691, 587)
        Me.TbFilters.TabIndex = 48
        '
        'tbPgSource
        '
        Me.tbPgSource.Controls.Add(Me.pnlSource)
        Me.tbPgSource.Location = New System.Drawing.Point(4, 22)
        Me.tbPgSource.Name = "tbPgSource"
        Me.tbPgSource.Size = New System.Drawing.Size(683, 561)
        Me.tbPgSource.TabIndex = 3
        Me.tbPgSource.Text = "# Source"
        Me.tbPgSource.UseVisualStyleBackColor = True
        '
        'pnlSource
        '
        Me.pnlSource.Controls.Add(Me.pnlSourceBottom)
        Me.pnlSource.Controls.Add(Me.pnlSourceTop)
        Me.pnlSource.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlSource.Location = New System.Drawing.Point(0, 0)
        Me.pnlSource.Name = "pnlSource"
        Me.pnlSource.Size = New System.Drawing.Size(683, 561)
        Me.pnlSource.TabIndex = 0
        '
        'pnlSourceBottom
        '
        Me.pnlSourceBottom.Controls.Add(Me.DiRecommendedSourceUIControl1)
        Me.pnlSourceBottom.Controls.Add(Me.dgvSource)
        Me.pnlSourceBottom.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlSourceBottom.Location = New System.Drawing.Point(0, 31)
        Me.pnlSourceBottom.Name = "pnlSourceBottom"
        Me.pnlSourceBottom.Size = New System.Drawing.Size(683, 530)
        Me.pnlSourceBottom.TabIndex = 1
        '
        'DiRecommendedSourceUIControl1
        '
        Me.DiRecommendedSourceUIControl1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.DiRecommendedSourceUIControl1.Location = New System.Drawing.Point(0, 283)
        Me.DiRecommendedSourceUIControl1.Name = "DiRecommendedSourceUIControl1"
        Me.DiRecommendedSourceUIControl1.RecommendedSourceType = GaltaRio.UC.DI_UCRecommendedSourceUIControl.RecommendedSourceType.Subgroup
        Me.DiRecommendedSourceUIControl1.Size = New System.Drawing.Size(683, 247)
        Me.DiRecommendedSourceUIControl1.TabIndex = 3
        '
        'dgvSource
        '
        Me.dgvSource.AllowUserToAddRows = False
        Me.dgvSource.AllowUserToDeleteRows = False
        Me.dgvSource.AllowUserToResizeRows = False
        Me.dgvSource.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvSource.Dock = System.Windows.Forms.DockStyle.Fill
        Me.dgvSource.Location = New System.Drawing.Point(0, 0)
        Me.dgvSource.Name = "dgvSource"
        Me.dgvSource.Size = New System.Drawing.Size(683, 530)
        Me.dgvSource.TabIndex = 1
        '
        'pnlSourceTop
        '
        Me.pnlSourceTop.BackColor = System.Drawing.Color.WhiteSmoke
        Me.pnlSourceTop.Controls.Add(Me.lblSourceAvl)
        Me.pnlSourceTop.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlSourceTop.Location = New System.Drawing.Point(0, 0)
        Me.pnlSourceTop.Name = "pnlSourceTop"
        Me.pnlSourceTop.Size = New System.Drawing.Size(683, 31)
        Me.pnlSourceTop.TabIndex = 1
        '
        'lblSourceAvl
        '
        Me.lblSourceAvl.Location = New System.Drawing.Point(11, 6)
        Me.lblSourceAvl.Name = "lblSourceAvl"
        Me.lblSourceAvl.Size = New System.Drawing.Size(109, 19)
        Me.lblSourceAvl.TabIndex = 41
        '
        'tbPgUnit
        '
        Me.tbPgUnit.Controls.Add(Me.pnlUnitBottom)
        Me.tbPgUnit.Controls.Add(Me.pnlUnitTop)
        Me.tbPgUnit.Location = New System.Drawing.Point(4, 22)
        Me.tbPgUnit.Name = "tbPgUnit"
        Me.tbPgUnit.Size = New System.Drawing.Size(683, 561)
        Me.tbPgUnit.TabIndex = 4
        Me.tbPgUnit.Text = "# Unit"
        Me.tbPgUnit.UseVisualStyleBackColor = True
        '
        'pnlUnitBottom
        '
        Me.pnlUnitBottom.Controls.Add(Me.dgvUnit)
        Me.pnlUnitBottom.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlUnitBottom.Location = New System.Drawing.Point(0, 31)
        Me.pnlUnitBottom.Name = "pnlUnitBottom"
        Me.pnlUnitBottom.Size = New System.Drawing.Size(683, 530)
        Me.pnlUnitBottom.TabIndex = 1
        '
        'dgvUnit
        '
        Me.dgvUnit.AllowUserToAddRows = False
        Me.dgvUnit.AllowUserToDeleteRows = False
        Me.dgvUnit.AllowUserToResizeRows = False
        Me.dgvUnit.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvUnit.Dock = System.Windows.Forms.DockStyle.Fill
        Me.dgvUnit.Location = New System.Drawing.Point(0, 0)
        Me.dgvUnit.Name = "dgvUnit"
        Me.dgvUnit.Size = New System.Drawing.Size(683, 530)
        Me.dgvUnit.TabIndex = 1
        '
        'pnlUnitTop
        '
        Me.pnlUnitTop.Controls.Add(Me.btnUnitIndicator)
        Me.pnlUnitTop.Controls.Add(Me.lblUnitAvl)
        Me.pnlUnitTop.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlUnitTop.Location = New System.Drawing.Point(0, 0)
        Me.pnlUnitTop.Name = "pnlUnitTop"
        Me.pnlUnitTop.Size = New System.Drawing.Size(683, 31)
        Me.pnlUnitTop.TabIndex = 0
        '
        'btnUnitIndicator
        '
        Me.btnUnitIndicator.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnUnitIndicator.BackColor = System.Drawing.Color.Transparent
        Me.btnUnitIndicator.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnUnitIndicator.FlatAppearance.BorderSize = 0
        Me.btnUnitIndicator.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnUnitIndicator.Location = New System.Drawing.Point(655, 6)
        Me.btnUnitIndicator.Name = "btnUnitIndicator"
        Me.btnUnitIndicator.Size = New System.Drawing.Size(21, 21)
        Me.btnUnitIndicator.TabIndex = 47
        Me.btnUnitIndicator.UseVisualStyleBackColor = False
        '
        'lblUnitAvl
        '
        Me.lblUnitAvl.Location = New System.Drawing.Point(11, 6)
        Me.lblUnitAvl.Name = "lblUnitAvl"
        Me.lblUnitAvl.Size = New System.Drawing.Size(109, 19)
        Me.lblUnitAvl.TabIndex = 42
        '
        'tbPgSubgroup
        '
        Me.tbPgSubgroup.Controls.Add(Me.pnlSubgroupBottom)
        Me.tbPgSubgroup.Controls.Add(Me.pnlSubgroupTop)
        Me.tbPgSubgroup.Location = New System.Drawing.Point(4, 22)
        Me.tbPgSubgroup.Name = "tbPgSubgroup"
        Me.tbPgSubgroup.Size = New System.Drawing.Size(683, 561)
        Me.tbPgSubgroup.TabIndex = 5
        Me.tbPgSubgroup.Text = "# Subgroup"
        Me.tbPgSubgroup.UseVisualStyleBackColor = True
        '
        'pnlSubgroupBottom
        '
        Me.pnlSubgroupBottom.Controls.Add(Me.dgvSubgroup)
        Me.pnlSubgroupBottom.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlSubgroupBottom.Location = New System.Drawing.Point(0, 31)
        Me.pnlSubgroupBottom.Name = "pnlSubgroupBottom"
        Me.pnlSubgroupBottom.Size = New System.Drawing.Size(683, 530)
        Me.pnlSubgroupBottom.TabIndex = 1
        '
        'dgvSubgroup
        '
        Me.dgvSubgroup.AllowUserToAddRows = False
        Me.dgvSubgroup.AllowUserToDeleteRows = False
        Me.dgvSubgroup.AllowUserToResizeRows = False
        Me.dgvSubgroup.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvSubgroup.Dock = System.Windows.Forms.DockStyle.Fill
        Me.dgvSubgroup.Location = New System.Drawing.Point(0, 0)
        Me.dgvSubgroup.Name = "dgvSubgroup"
        Me.dgvSubgroup.Size = New System.Drawing.Size(683, 530)
        Me.dgvSubgroup.TabIndex = 1
        '
        'pnlSubgroupTop
        '
        Me.pnlSubgroupTop.Controls.Add(Me.btnSubgroup)
        Me.pnlSubgroupTop.Controls.Add(Me.lblSubgroupAvl)
        Me.pnlSubgroupTop.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlSubgroupTop.Location = New System.Drawing.Point(0, 0)
        Me.pnlSubgroupTop.Name = "pnlSubgroupTop"
        Me.pnlSubgroupTop.Size = New System.Drawing.Size(683, 31)
        Me.pnlSubgroupTop.TabIndex = 0
        '
        'btnSubgroup
        '
        Me.btnSubgroup.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnSubgroup.BackColor = System.Drawing.Color.Transparent
        Me.btnSubgroup.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnSubgroup.FlatAppearance.BorderSize = 0
        Me.btnSubgroup.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnSubgroup.Location = New System.Drawing.Point(655, 6)
        Me.btnSubgroup.Name = "btnSubgroup"
        Me.btnSubgroup.Size = New System.Drawing.Size(21, 21)
        Me.btnSubgroup.TabIndex = 49
        Me.btnSubgroup.UseVisualStyleBackColor = False
        '
        'lblSubgroupAvl
        '
        Me.lblSubgroupAvl.Location = New System.Drawing.Point(11, 6)
        Me.lblSubgroupAvl.Name = "lblSubgroupAvl"
        Me.lblSubgroupAvl.Size = New System.Drawing.Size(109, 19)
        Me.lblSubgroupAvl.TabIndex = 48
        '
        'tbPgSelections
        '
        Me.tbPgSelections.Controls.Add(Me.btnShowInd)
        Me.tbPgSelections.Controls.Add(Me.pnlIUSFilters)
        Me.tbPgSelections.Location = New System.Drawing.Point(4, 22)
        Me.tbPgSelections.Name = "tbPgSelections"
        Me.tbPgSelections.Size = New System.Drawing.Size(683, 561)
        Me.tbPgSelections.TabIndex = 0
        Me.tbPgSelections.Text = "# IUS"
        Me.tbPgSelections.UseVisualStyleBackColor = True
        '
        'tbpgData
        '
        Me.tbpgData.BackColor = System.Drawing.Color.White
        Me.tbpgData.Controls.Add(Me.lblAnd)
        Me.tbpgData.Controls.Add(Me.cmbFilter)
        Me.tbpgData.Controls.Add(Me.txtFromValue)
        Me.tbpgData.Controls.Add(Me.txtToValue)
        Me.tbpgData.Location = New System.Drawing.Point(4, 22)
        Me.tbpgData.Name = "tbpgData"
        Me.tbpgData.Size = New System.Drawing.Size(683, 561)
        Me.tbpgData.TabIndex = 1
        Me.tbpgData.Text = "# Data"
        '
        'tbpgTime
        '
        Me.tbpgTime.Controls.Add(Me.lblFilters)
        Me.tbpgTime.Controls.Add(Me.pnlTimeFilter)
        Me.tbpgTime.Location = New System.Drawing.Point(4, 22)
        Me.tbpgTime.Name = "tbpgTime"
        Me.tbpgTime.Size = New System.Drawing.Size(683, 561)
        Me.tbpgTime.TabIndex = 2
        Me.tbpgTime.Text = "# Time"
        Me.tbpgTime.UseVisualStyleBackColor = True
        '
        'pnlMain
        '
        Me.pnlMain.Controls.Add(Me.pnlFilterTab)
        Me.pnlMain.Controls.Add(Me.pnlMainRight)
        Me.pnlMain.Controls.Add(Me.pnlMainLeft)
        Me.pnlMain.Controls.Add(Me.pnlMainTop)
        Me.pnlMain.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlMain.Location = New System.Drawing.Point(0, 0)
        Me.pnlMain.Name = "pnlMain"
        Me.pnlMain.Size = New System.Drawing.Size(727, 601)
        Me.pnlMain.TabIndex = 49
        '
        'pnlFilterTab
        '
        Me.pnlFilterTab.BackColor = System.Drawing.SystemColors.Control
        Me.pnlFilterTab.Controls.Add(Me.TbFilters)
        Me.pnlFilterTab.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlFilterTab.Location = New System.Drawing.Point(18, 14)
        Me.pnlFilterTab.Name = "pnlFilterTab"
        Me.pnlFilterTab.Size = New System.Drawing.Size(691, 587)
        Me.pnlFilterTab.TabIndex = 52
        '
        'pnlMainRight
        '
        Me.pnlMainRight.BackColor = System.Drawing.SystemColors.Control
        Me.pnlMainRight.Dock = System.Windows.Forms.DockStyle.Right
        Me.pnlMainRight.Location = New System.Drawing.Point(709, 14)
        Me.pnlMainRight.Name = "pnlMainRight"
        Me.pnlMainRight.Size = New System.Drawing.Size(18, 587)
        Me.pnlMainRight.TabIndex = 51
        '
        'pnlMainLeft
        '
        Me.pnlMainLeft.BackColor = System.Drawing.SystemColors.Control
        Me.pnlMainLeft.Dock = System.Windows.Forms.DockStyle.Left
        Me.pnlMainLeft.Location = New System.Drawing.Point(0, 14)
        Me.pnlMainLeft.Name = "pnlMainLeft"
        Me.pnlMainLeft.Size = New System.Drawing.Size(18, 587)
        Me.pnlMainLeft.TabIndex = 50
        '
        'pnlMainTop
        '
        Me.pnlMainTop.BackColor = System.Drawing.SystemColors.Control
        Me.pnlMainTop.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlMainTop.Location = New System.Drawing.Point(0, 0)
        Me.pnlMainTop.Name = "pnlMainTop"
        Me.pnlMainTop.Size = New System.Drawing.Size(727, 14)
        Me.pnlMainTop.TabIndex = 49
        '
        'frmDataFilters
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(251, Byte), Integer), CType(CType(251, Byte), Integer), CType(CType(252, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(727, 641)
        Me.Controls.Add(Me.pnlMain)
        Me.Controls.Add(Me.pnlBottom)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MinimizeBox = False
        Me.Name = "frmDataFilters"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Apply Filters"
        Me.pnlBottom.ResumeLayout(False)
        Me.pnlTimeFilter.ResumeLayout(False)
        Me.pnlIUSFilters.ResumeLayout(False)
        Me.pnlIUSFilters.PerformLayout()
        CType(Me.dgFilters, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TbFilters.ResumeLayout(False)
        Me.tbPgSource.ResumeLayout(False)
        Me.pnlSource.ResumeLayout(False)
        Me.pnlSourceBottom.ResumeLayout(False)
        CType(Me.dgvSource, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlSourceTop.ResumeLayout(False)
        Me.tbPgUnit.ResumeLayout(False)
        Me.pnlUnitBottom.ResumeLayout(False)
        CType(Me.dgvUnit, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlUnitTop.ResumeLayout(False)
        Me.tbPgSubgroup.ResumeLayout(False)
        Me.pnlSubgroupBottom.ResumeLayout(False)
        CType(Me.dgvSubgroup, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlSubgroupTop.ResumeLayout(False)
        Me.tbPgSelections.ResumeLayout(False)
        Me.tbpgData.ResumeLayout(False)
        Me.tbpgData.PerformLayout()
        Me.tbpgTime.ResumeLayout(False)
        Me.tbpgTime.PerformLayout()
        Me.pnlMain.ResumeLayout(False)
        Me.pnlFilterTab.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
