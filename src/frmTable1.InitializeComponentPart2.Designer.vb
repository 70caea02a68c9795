Partial Public Class frmTable1
    Inherits GaltaRio.UC.DI_UCRTLControl.RTLForm

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponentPart2()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmTable1))
        Dim Appearance23 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance24 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance25 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Me.btnColSortDown.TabIndex = 56
        Me.btnColSortUp.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnColSortUp.BackColor = System.Drawing.Color.Transparent
        Me.btnColSortUp.BackColor1 = System.Drawing.Color.Transparent
        Me.btnColSortUp.BackColor2 = System.Drawing.Color.Transparent
        Me.btnColSortUp.BorderHover = True
        Me.btnColSortUp.BorderHoverColor = System.Drawing.Color.Gray
        Me.btnColSortUp.BorderNormalColor = System.Drawing.Color.Transparent
        Me.btnColSortUp.BorderSelectedColor = System.Drawing.Color.Gray
        Me.btnColSortUp.ClickColor1 = System.Drawing.Color.Transparent
        Me.btnColSortUp.ClickColor2 = System.Drawing.Color.Transparent
        Me.btnColSortUp.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnColSortUp.HoverColor1 = System.Drawing.Color.Transparent
        Me.btnColSortUp.HoverColor2 = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.btnColSortUp.ImageAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnColSortUp.Location = New System.Drawing.Point(419, 3)
        Me.btnColSortUp.Name = "btnColSortUp"
        Me.btnColSortUp.Size = New System.Drawing.Size(20, 20)
        Me.btnColSortUp.TabIndex = 55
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
        Me.btnColRemoveAll.Location = New System.Drawing.Point(384, 3)
        Me.btnColRemoveAll.Name = "btnColRemoveAll"
        Me.btnColRemoveAll.Size = New System.Drawing.Size(20, 20)
        Me.btnColRemoveAll.TabIndex = 54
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
        Me.btnColRemove.Location = New System.Drawing.Point(359, 3)
        Me.btnColRemove.Name = "btnColRemove"
        Me.btnColRemove.Size = New System.Drawing.Size(20, 20)
        Me.btnColRemove.TabIndex = 53
        '
        'lblColsHeader
        '
        Me.lblColsHeader.Location = New System.Drawing.Point(6, 4)
        Me.lblColsHeader.Name = "lblColsHeader"
        Me.lblColsHeader.Size = New System.Drawing.Size(129, 19)
        Me.lblColsHeader.TabIndex = 52
        '
        'pnlS1ColsGrad2
        '
        Me.pnlS1ColsGrad2.BackColor = System.Drawing.Color.DarkGray
        Me.pnlS1ColsGrad2.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlS1ColsGrad2.Location = New System.Drawing.Point(0, 1)
        Me.pnlS1ColsGrad2.Name = "pnlS1ColsGrad2"
        Me.pnlS1ColsGrad2.Size = New System.Drawing.Size(486, 1)
        Me.pnlS1ColsGrad2.TabIndex = 10
        '
        'pnlS1ColsGrad1
        '
        Me.pnlS1ColsGrad1.BackColor = System.Drawing.Color.Gainsboro
        Me.pnlS1ColsGrad1.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlS1ColsGrad1.Location = New System.Drawing.Point(0, 0)
        Me.pnlS1ColsGrad1.Name = "pnlS1ColsGrad1"
        Me.pnlS1ColsGrad1.Size = New System.Drawing.Size(486, 1)
        Me.pnlS1ColsGrad1.TabIndex = 9
        '
        'spltAvlCol
        '
        Me.spltAvlCol.BackColor = System.Drawing.Color.FromArgb(CType(CType(236, Byte), Integer), CType(CType(233, Byte), Integer), CType(CType(216, Byte), Integer))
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
        Me.lstAvl.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.lstAvl.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lstAvl.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.None
        Me.lstAvl.Location = New System.Drawing.Point(0, 29)
        Me.lstAvl.Name = "lstAvl"
        Me.lstAvl.Size = New System.Drawing.Size(352, 195)
        Me.lstAvl.TabIndex = 11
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
        Me.pnlAvlGrad2.TabIndex = 10
        '
        'pnlAvlGrad1
        '
        Me.pnlAvlGrad1.BackColor = System.Drawing.Color.Gainsboro
        Me.pnlAvlGrad1.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlAvlGrad1.Location = New System.Drawing.Point(0, 27)
        Me.pnlAvlGrad1.Name = "pnlAvlGrad1"
        Me.pnlAvlGrad1.Size = New System.Drawing.Size(352, 1)
        Me.pnlAvlGrad1.TabIndex = 9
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
        Me.btnStep1MoveToRows.Location = New System.Drawing.Point(306, 4)
        Me.btnStep1MoveToRows.Name = "btnStep1MoveToRows"
        Me.btnStep1MoveToRows.Size = New System.Drawing.Size(20, 20)
        Me.btnStep1MoveToRows.TabIndex = 44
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
        Me.btnStep1MoveToColumn.Location = New System.Drawing.Point(326, 4)
        Me.btnStep1MoveToColumn.Name = "btnStep1MoveToColumn"
        Me.btnStep1MoveToColumn.Size = New System.Drawing.Size(20, 20)
        Me.btnStep1MoveToColumn.TabIndex = 43
        '
        'lblAvlHeader
        '
        Me.lblAvlHeader.Location = New System.Drawing.Point(6, 4)
        Me.lblAvlHeader.Name = "lblAvlHeader"
        Me.lblAvlHeader.Size = New System.Drawing.Size(129, 19)
        Me.lblAvlHeader.TabIndex = 29
        '
        'lblSortSep
        '
        Me.lblSortSep.AutoSize = True
        Me.lblSortSep.Location = New System.Drawing.Point(288, 5)
        Me.lblSortSep.Name = "lblSortSep"
        Me.lblSortSep.Size = New System.Drawing.Size(7, 16)
        Me.lblSortSep.TabIndex = 48
        Me.lblSortSep.Text = "|"
        '
        'pnlStep2
        '
        Me.pnlStep2.Controls.Add(Me.pnlApplyColor)
        Me.pnlStep2.Controls.Add(Me.pnlTitleSubtitle)
        Me.pnlStep2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlStep2.Location = New System.Drawing.Point(0, 0)
        Me.pnlStep2.Name = "pnlStep2"
        Me.pnlStep2.Size = New System.Drawing.Size(842, 713)
        Me.pnlStep2.TabIndex = 4
        '
        'pnlApplyColor
        '
        Me.pnlApplyColor.BackColor = System.Drawing.SystemColors.Control
        Me.pnlApplyColor.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.pnlApplyColor.Controls.Add(Me.dgrange)
        Me.pnlApplyColor.Controls.Add(Me.pnlSmooth)
        Me.pnlApplyColor.Controls.Add(Me.pnlRange)
        Me.pnlApplyColor.Controls.Add(Me.cmbIndicator)
        Me.pnlApplyColor.Controls.Add(Me.lblIndicator)
        Me.pnlApplyColor.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlApplyColor.Enabled = False
        Me.pnlApplyColor.Location = New System.Drawing.Point(0, 32)
        Me.pnlApplyColor.Name = "pnlApplyColor"
        Me.pnlApplyColor.Padding = New System.Windows.Forms.Padding(5, 3, 5, 0)
        Me.pnlApplyColor.Size = New System.Drawing.Size(842, 681)
        Me.pnlApplyColor.TabIndex = 24
        '
        'dgrange
        '
        Appearance23.BackColor = System.Drawing.SystemColors.AppWorkspace
        Me.dgrange.DisplayLayout.Appearance = Appearance23
        Appearance24.BorderColor = System.Drawing.Color.Gray
        Me.dgrange.DisplayLayout.Override.CellAppearance = Appearance24
        Appearance25.TextHAlign = Infragistics.Win.HAlign.Left
        Me.dgrange.DisplayLayout.Override.HeaderAppearance = Appearance25
        Me.dgrange.DisplayLayout.Override.RowAppearance = Appearance24
        Me.dgrange.DisplayLayout.Override.RowSelectors = Infragistics.Win.DefaultableBoolean.[False]
        Me.dgrange.DisplayLayout.Override.SelectTypeCell = Infragistics.Win.UltraWinGrid.SelectType.[Single]
        Me.dgrange.DisplayLayout.Override.SelectTypeCol = Infragistics.Win.UltraWinGrid.SelectType.[Single]
        Me.dgrange.DisplayLayout.Override.SelectTypeRow = Infragistics.Win.UltraWinGrid.SelectType.None
        Me.dgrange.Dock = System.Windows.Forms.DockStyle.Fill
        Me.dgrange.Location = New System.Drawing.Point(5, 117)
        Me.dgrange.Name = "dgrange"
        Me.dgrange.Size = New System.Drawing.Size(828, 516)
        Me.dgrange.TabIndex = 16
        '
        'pnlSmooth
        '
        Me.pnlSmooth.Controls.Add(Me.btnSmooth)
        Me.pnlSmooth.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pnlSmooth.Location = New System.Drawing.Point(5, 633)
        Me.pnlSmooth.Name = "pnlSmooth"
        Me.pnlSmooth.Size = New System.Drawing.Size(828, 44)
        Me.pnlSmooth.TabIndex = 17
        '
        'pnlRange
        '
        Me.pnlRange.BackColor = System.Drawing.SystemColors.Control
        Me.pnlRange.Controls.Add(Me.nudDecimal)
        Me.pnlRange.Controls.Add(Me.nudBreaks)
        Me.pnlRange.Controls.Add(Me.txtMaximum)
        Me.pnlRange.Controls.Add(Me.txtMinimum)
        Me.pnlRange.Controls.Add(Me.btnApplyRangeSettings)
        Me.pnlRange.Controls.Add(Me.cmbHighGood)
        Me.pnlRange.Controls.Add(Me.cmbBreaks)
        Me.pnlRange.Controls.Add(Me.lblNumBreaks)
        Me.pnlRange.Controls.Add(Me.lblMinimum)
        Me.pnlRange.Controls.Add(Me.lblMaximum)
        Me.pnlRange.Controls.Add(Me.lblDecimal)
        Me.pnlRange.Controls.Add(Me.lblHighGood)
        Me.pnlRange.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlRange.Location = New System.Drawing.Point(5, 37)
        Me.pnlRange.Name = "pnlRange"
        Me.pnlRange.Size = New System.Drawing.Size(828, 80)
        Me.pnlRange.TabIndex = 9
        '
        'nudDecimal
        '
        Me.nudDecimal.Location = New System.Drawing.Point(477, 19)
        Me.nudDecimal.Maximum = New Decimal(New Integer() {15, 0, 0, 0})
        Me.nudDecimal.Name = "nudDecimal"
        Me.nudDecimal.Size = New System.Drawing.Size(48, 20)
        Me.nudDecimal.TabIndex = 13
        Me.nudDecimal.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'nudBreaks
        '
        Me.nudBreaks.Location = New System.Drawing.Point(1, 19)
        Me.nudBreaks.Maximum = New Decimal(New Integer() {10, 0, 0, 0})
        Me.nudBreaks.Minimum = New Decimal(New Integer() {2, 0, 0, 0})
        Me.nudBreaks.Name = "nudBreaks"
        Me.nudBreaks.Size = New System.Drawing.Size(48, 20)
        Me.nudBreaks.TabIndex = 9
        Me.nudBreaks.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.nudBreaks.Value = New Decimal(New Integer() {4, 0, 0, 0})
        '
        'txtMaximum
        '
        Me.txtMaximum.Location = New System.Drawing.Point(357, 19)
        Me.txtMaximum.MaxLength = 15
        Me.txtMaximum.Name = "txtMaximum"
        Me.txtMaximum.Size = New System.Drawing.Size(114, 20)
        Me.txtMaximum.TabIndex = 12
        '
        'txtMinimum
        '
        Me.txtMinimum.Location = New System.Drawing.Point(237, 19)
        Me.txtMinimum.MaxLength = 15
        Me.txtMinimum.Name = "txtMinimum"
        Me.txtMinimum.Size = New System.Drawing.Size(114, 20)
        Me.txtMinimum.TabIndex = 11
        '
        'btnApplyRangeSettings
        '
        Me.btnApplyRangeSettings.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnApplyRangeSettings.BackColor = System.Drawing.SystemColors.Control
        Me.btnApplyRangeSettings.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnApplyRangeSettings.Location = New System.Drawing.Point(733, 19)
        Me.btnApplyRangeSettings.Name = "btnApplyRangeSettings"
        Me.btnApplyRangeSettings.Size = New System.Drawing.Size(73, 21)
        Me.btnApplyRangeSettings.TabIndex = 14
        Me.btnApplyRangeSettings.Text = "Apply"
        Me.btnApplyRangeSettings.UseVisualStyleBackColor = False
        '
        'cmbHighGood
        '
        Me.cmbHighGood.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbHighGood.Location = New System.Drawing.Point(1, 58)
        Me.cmbHighGood.Name = "cmbHighGood"
        Me.cmbHighGood.Size = New System.Drawing.Size(176, 21)
        Me.cmbHighGood.TabIndex = 15
        '
        'cmbBreaks
        '
        Me.cmbBreaks.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbBreaks.Location = New System.Drawing.Point(56, 19)
        Me.cmbBreaks.Name = "cmbBreaks"
        Me.cmbBreaks.Size = New System.Drawing.Size(175, 21)
        Me.cmbBreaks.TabIndex = 10
        '
        'lblNumBreaks
        '
        Me.lblNumBreaks.AutoSize = True
        Me.lblNumBreaks.Location = New System.Drawing.Point(0, 3)
        Me.lblNumBreaks.Name = "lblNumBreaks"
        Me.lblNumBreaks.Size = New System.Drawing.Size(69, 13)
        Me.lblNumBreaks.TabIndex = 17
        Me.lblNumBreaks.Text = "No of Breaks"
        '
        'lblMinimum
        '
        Me.lblMinimum.AutoSize = True
        Me.lblMinimum.Location = New System.Drawing.Point(233, 3)
        Me.lblMinimum.Name = "lblMinimum"
        Me.lblMinimum.Size = New System.Drawing.Size(48, 13)
        Me.lblMinimum.TabIndex = 13
        Me.lblMinimum.Text = "Minimum"
        '
        'lblMaximum
        '
        Me.lblMaximum.AutoSize = True
        Me.lblMaximum.Location = New System.Drawing.Point(353, 3)
        Me.lblMaximum.Name = "lblMaximum"
        Me.lblMaximum.Size = New System.Drawing.Size(51, 13)
        Me.lblMaximum.TabIndex = 15
        Me.lblMaximum.Text = "Maximum"
        '
        'lblDecimal
        '
        Me.lblDecimal.AutoSize = True
        Me.lblDecimal.Location = New System.Drawing.Point(473, 3)
        Me.lblDecimal.Name = "lblDecimal"
        Me.lblDecimal.Size = New System.Drawing.Size(80, 13)
        Me.lblDecimal.TabIndex = 10
        Me.lblDecimal.Text = "Decimal Places"
        '
        'lblHighGood
        '
        Me.lblHighGood.AutoSize = True
        Me.lblHighGood.Location = New System.Drawing.Point(0, 42)
        Me.lblHighGood.Name = "lblHighGood"
        Me.lblHighGood.Size = New System.Drawing.Size(68, 13)
        Me.lblHighGood.TabIndex = 9
        Me.lblHighGood.Text = "High is Good"
        '
        'cmbIndicator
        '
        Me.cmbIndicator.Dock = System.Windows.Forms.DockStyle.Top
        Me.cmbIndicator.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbIndicator.Location = New System.Drawing.Point(5, 16)
        Me.cmbIndicator.Name = "cmbIndicator"
        Me.cmbIndicator.Size = New System.Drawing.Size(828, 21)
        Me.cmbIndicator.TabIndex = 8
        '
        'lblIndicator
        '
        Me.lblIndicator.AutoSize = True
        Me.lblIndicator.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblIndicator.Location = New System.Drawing.Point(5, 3)
        Me.lblIndicator.Name = "lblIndicator"
        Me.lblIndicator.Size = New System.Drawing.Size(48, 13)
        Me.lblIndicator.TabIndex = 6
        Me.lblIndicator.Text = "Indicator"
        '
        'pnlTitleSubtitle
        '
        Me.pnlTitleSubtitle.Controls.Add(Me.chkApplyColor)
        Me.pnlTitleSubtitle.Controls.Add(Me.btnsort)
        Me.pnlTitleSubtitle.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlTitleSubtitle.Location = New System.Drawing.Point(0, 0)
        Me.pnlTitleSubtitle.Name = "pnlTitleSubtitle"
        Me.pnlTitleSubtitle.Size = New System.Drawing.Size(842, 32)
        Me.pnlTitleSubtitle.TabIndex = 41
        '
        'chkApplyColor
        '
        Me.chkApplyColor.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.chkApplyColor.Location = New System.Drawing.Point(8, 10)
        Me.chkApplyColor.Name = "chkApplyColor"
        Me.chkApplyColor.Size = New System.Drawing.Size(628, 17)
        Me.chkApplyColor.TabIndex = 41
        Me.chkApplyColor.Text = "Apply Colors"
        '
        'btnsort
        '
        Me.btnsort.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnsort.BackColor = System.Drawing.Color.Transparent
        Me.btnsort.BackColor1 = System.Drawing.Color.Transparent
        Me.btnsort.BackColor2 = System.Drawing.Color.Transparent
        Me.btnsort.BorderHover = True
        Me.btnsort.BorderHoverColor = System.Drawing.Color.Gray
        Me.btnsort.BorderNormalColor = System.Drawing.Color.Transparent
        Me.btnsort.BorderSelectedColor = System.Drawing.Color.Gray
        Me.btnsort.ClickColor1 = System.Drawing.Color.Transparent
        Me.btnsort.ClickColor2 = System.Drawing.Color.Transparent
        Me.btnsort.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnsort.HoverColor1 = System.Drawing.Color.Transparent
        Me.btnsort.HoverColor2 = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.btnsort.ImageAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnsort.Location = New System.Drawing.Point(1023, 88)
        Me.btnsort.Name = "btnsort"
        Me.btnsort.Size = New System.Drawing.Size(20, 20)
        Me.btnsort.TabIndex = 40
        Me.btnsort.Visible = False
        '
        'pnlStep6
        '
        Me.pnlStep6.Controls.Add(Me.pnlExcel)
        Me.pnlStep6.Controls.Add(Me.pnlTop)
        Me.pnlStep6.Controls.Add(Me.RtlSplitter1)
        Me.pnlStep6.Controls.Add(Me.pnlLeft)
        Me.pnlStep6.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlStep6.Location = New System.Drawing.Point(0, 0)
        Me.pnlStep6.Name = "pnlStep6"
        Me.pnlStep6.Size = New System.Drawing.Size(842, 713)
        Me.pnlStep6.TabIndex = 5
        '
        'pnlExcel
        '
        Me.pnlExcel.Controls.Add(Me.moSpreadsheet)
        Me.pnlExcel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlExcel.Location = New System.Drawing.Point(181, 32)
        Me.pnlExcel.Name = "pnlExcel"
        Me.pnlExcel.Size = New System.Drawing.Size(661, 681)
        Me.pnlExcel.TabIndex = 3
        '
        'moSpreadsheet
        '
        Me.moSpreadsheet.Dock = System.Windows.Forms.DockStyle.Fill
        Me.moSpreadsheet.Location = New System.Drawing.Point(0, 0)
        Me.moSpreadsheet.Name = "moSpreadsheet"
        Me.moSpreadsheet.Size = New System.Drawing.Size(661, 681)
        Me.moSpreadsheet.TabIndex = 0
        Me.moSpreadsheet.Visible = False
        Me.moSpreadsheet.WorkbookSetState = resources.GetString("moSpreadsheet.WorkbookSetState")
        '
        'pnlTop
        '
        Me.pnlTop.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.pnlTop.Controls.Add(Me.DI5_ToolBar1)
        Me.pnlTop.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlTop.Location = New System.Drawing.Point(181, 0)
        Me.pnlTop.Name = "pnlTop"
        Me.pnlTop.Size = New System.Drawing.Size(661, 32)
        Me.pnlTop.TabIndex = 1
        '
        'DI5_ToolBar1
        '
        Me.DI5_ToolBar1.BackColor = System.Drawing.Color.FromArgb(CType(CType(238, Byte), Integer), CType(CType(238, Byte), Integer), CType(CType(238, Byte), Integer))
        Me.DI5_ToolBar1.ButtonSpacing = CType(12, Short)
        Me.DI5_ToolBar1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DI5_ToolBar1.Location = New System.Drawing.Point(0, 0)
        Me.DI5_ToolBar1.Name = "DI5_ToolBar1"
        Me.DI5_ToolBar1.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.DI5_ToolBar1.Size = New System.Drawing.Size(661, 32)
        Me.DI5_ToolBar1.TabIndex = 0
        Me.DI5_ToolBar1.Type = GaltaRio.UC.DI_UCToolbarControl.ToolBarType.Presentation
        '
        'RtlSplitter1
        '
        Me.RtlSplitter1.BackColor = System.Drawing.Color.Gray
        Me.RtlSplitter1.Controls.Add(Me.picShowLeftPanel)
        Me.RtlSplitter1.Location = New System.Drawing.Point(175, 0)
        Me.RtlSplitter1.Name = "RtlSplitter1"
        Me.RtlSplitter1.Size = New System.Drawing.Size(6, 713)
        Me.RtlSplitter1.TabIndex = 0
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
        Me.picShowLeftPanel.TabIndex = 4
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
        Me.pnlLeft.Controls.Add(Me.xptbsRowsColumns)
        Me.pnlLeft.Controls.Add(Me.xptbsThemeLegend)
        Me.pnlLeft.Controls.Add(Me.xptbsWizard)
        Me.pnlLeft.Controls.Add(Me.pnlTopBorder)
        Me.pnlLeft.Controls.Add(Me.pnlLeftSpace)
        Me.pnlLeft.Controls.Add(Me.pnlRightBorder)
        Me.pnlLeft.Dock = System.Windows.Forms.DockStyle.Left
        Me.pnlLeft.Location = New System.Drawing.Point(0, 0)
        Me.pnlLeft.Name = "pnlLeft"
        Me.pnlLeft.Size = New System.Drawing.Size(175, 713)
        Me.pnlLeft.TabIndex = 1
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
        Me.xptbsPrint.Location = New System.Drawing.Point(5, 563)
        Me.xptbsPrint.Name = "xptbsPrint"
        Me.xptbsPrint.Padding = New System.Windows.Forms.Padding(4, 44, 4, 4)
        Me.xptbsPrint.Size = New System.Drawing.Size(148, 170)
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
        Me.pnlPrint.Controls.Add(Me.lnlSaveReportLayout)
        Me.pnlPrint.Controls.Add(Me.lnlSaveAs)
        Me.pnlPrint.Controls.Add(Me.lnlSaveToSidebar)
        Me.pnlPrint.Controls.Add(Me.lnlPrint)
        Me.pnlPrint.Controls.Add(Me.lnlSave)
        Me.pnlPrint.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlPrint.Location = New System.Drawing.Point(4, 44)
        Me.pnlPrint.Name = "pnlPrint"
        Me.pnlPrint.Size = New System.Drawing.Size(140, 122)
        Me.pnlPrint.TabIndex = 6
        '
        'lnlCopyToClipBoard
        '
        Me.lnlCopyToClipBoard.AutoSize = True
        Me.lnlCopyToClipBoard.LinkBehavior = System.Windows.Forms.LinkBehavior.NeverUnderline
        Me.lnlCopyToClipBoard.LinkColor = System.Drawing.Color.Black
        Me.lnlCopyToClipBoard.Location = New System.Drawing.Point(8, 100)
        Me.lnlCopyToClipBoard.Name = "lnlCopyToClipBoard"
        Me.lnlCopyToClipBoard.Size = New System.Drawing.Size(90, 13)
        Me.lnlCopyToClipBoard.TabIndex = 9
        Me.lnlCopyToClipBoard.TabStop = True
        Me.lnlCopyToClipBoard.Text = "Copy to Clipboard"
        '
        'lnlSaveReportLayout
        '
        Me.lnlSaveReportLayout.AutoSize = True
        Me.lnlSaveReportLayout.LinkBehavior = System.Windows.Forms.LinkBehavior.NeverUnderline
        Me.lnlSaveReportLayout.LinkColor = System.Drawing.Color.Black
        Me.lnlSaveReportLayout.Location = New System.Drawing.Point(8, 64)
        Me.lnlSaveReportLayout.Name = "lnlSaveReportLayout"
        Me.lnlSaveReportLayout.Size = New System.Drawing.Size(117, 13)
        Me.lnlSaveReportLayout.TabIndex = 5
        Me.lnlSaveReportLayout.TabStop = True
        Me.lnlSaveReportLayout.Text = "Save As Report Layout"
        '
        'lnlSaveAs
        '
        Me.lnlSaveAs.AutoSize = True
        Me.lnlSaveAs.LinkBehavior = System.Windows.Forms.LinkBehavior.NeverUnderline
        Me.lnlSaveAs.LinkColor = System.Drawing.Color.Black
        Me.lnlSaveAs.Location = New System.Drawing.Point(10, 30)
        Me.lnlSaveAs.Name = "lnlSaveAs"
        Me.lnlSaveAs.Size = New System.Drawing.Size(47, 13)
        Me.lnlSaveAs.TabIndex = 4
        Me.lnlSaveAs.TabStop = True
        Me.lnlSaveAs.Text = "Save As"
        '
        'lnlSaveToSidebar
        '
        Me.lnlSaveToSidebar.AutoSize = True
        Me.lnlSaveToSidebar.LinkBehavior = System.Windows.Forms.LinkBehavior.NeverUnderline
        Me.lnlSaveToSidebar.LinkColor = System.Drawing.Color.Black
        Me.lnlSaveToSidebar.Location = New System.Drawing.Point(8, 82)
        Me.lnlSaveToSidebar.Name = "lnlSaveToSidebar"
        Me.lnlSaveToSidebar.Size = New System.Drawing.Size(87, 13)
        Me.lnlSaveToSidebar.TabIndex = 3
        Me.lnlSaveToSidebar.TabStop = True
        Me.lnlSaveToSidebar.Text = "Save To Sidebar"
        '
        'lnlPrint
        '
        Me.lnlPrint.AutoSize = True
        Me.lnlPrint.LinkBehavior = System.Windows.Forms.LinkBehavior.NeverUnderline
        Me.lnlPrint.LinkColor = System.Drawing.Color.Black
        Me.lnlPrint.Location = New System.Drawing.Point(9, 47)
        Me.lnlPrint.Name = "lnlPrint"
        Me.lnlPrint.Size = New System.Drawing.Size(28, 13)
        Me.lnlPrint.TabIndex = 1
        Me.lnlPrint.TabStop = True
        Me.lnlPrint.Text = "Print"
        '
        'lnlSave
        '
        Me.lnlSave.AutoSize = True
        Me.lnlSave.LinkBehavior = System.Windows.Forms.LinkBehavior.NeverUnderline
        Me.lnlSave.LinkColor = System.Drawing.Color.Black
        Me.lnlSave.Location = New System.Drawing.Point(10, 14)
        Me.lnlSave.Name = "lnlSave"
        Me.lnlSave.Size = New System.Drawing.Size(32, 13)
        Me.lnlSave.TabIndex = 2
        Me.lnlSave.TabStop = True
        Me.lnlSave.Text = "Save"
        '
        'DiPresentationPageSetupControl1
        '
        Me.DiPresentationPageSetupControl1.CustomSize = New System.Drawing.Size(100, 100)
        Me.DiPresentationPageSetupControl1.Dock = System.Windows.Forms.DockStyle.Top
        Me.DiPresentationPageSetupControl1.FitToPage = False
        Me.DiPresentationPageSetupControl1.Location = New System.Drawing.Point(5, 521)
        Me.DiPresentationPageSetupControl1.Name = "DiPresentationPageSetupControl1"
        Me.DiPresentationPageSetupControl1.PageOrientation = GaltaRio.UC.DI_UCPresentationPageSetupControl.Orientation.Landscape
        Me.DiPresentationPageSetupControl1.PageSize = GaltaRio.UC.DI_UCPresentationPageSetupControl.DIPageSize.A4
        Me.DiPresentationPageSetupControl1.Size = New System.Drawing.Size(148, 42)
        Me.DiPresentationPageSetupControl1.TabIndex = 0
        '
        'xptbsFormat
        '
        Me.xptbsFormat.BackColor = System.Drawing.Color.Transparent
        Me.xptbsFormat.BackgroundImage = CType(resources.GetObject("xptbsFormat.BackgroundImage"), System.Drawing.Image)
        Me.xptbsFormat.Controls.Add(Me.pnlFromat)
        Me.xptbsFormat.Dock = System.Windows.Forms.DockStyle.Top
        Me.xptbsFormat.HeaderText = "Format"
        Me.xptbsFormat.Icon = CType(resources.GetObject("xptbsFormat.Icon"), System.Drawing.Icon)
        Me.xptbsFormat.Location = New System.Drawing.Point(5, 444)
        Me.xptbsFormat.Name = "xptbsFormat"
        Me.xptbsFormat.Padding = New System.Windows.Forms.Padding(4, 44, 4, 4)
        Me.xptbsFormat.Size = New System.Drawing.Size(148, 77)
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
        'pnlFromat
        '
        Me.pnlFromat.Controls.Add(Me.picFormatImport)
        Me.pnlFromat.Controls.Add(Me.picFormatSaveAs)
        Me.pnlFromat.Controls.Add(Me.picFormatEdit)
        Me.pnlFromat.Controls.Add(Me.picFormatNew)
        Me.pnlFromat.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlFromat.Location = New System.Drawing.Point(4, 44)
        Me.pnlFromat.Name = "pnlFromat"
        Me.pnlFromat.Size = New System.Drawing.Size(140, 29)
        Me.pnlFromat.TabIndex = 8
        '
        'picFormatImport
        '
        Me.picFormatImport.Cursor = System.Windows.Forms.Cursors.Hand
        Me.picFormatImport.Image = CType(resources.GetObject("picFormatImport.Image"), System.Drawing.Image)
        Me.picFormatImport.Location = New System.Drawing.Point(85, 7)
        Me.picFormatImport.Name = "picFormatImport"
        Me.picFormatImport.Size = New System.Drawing.Size(19, 16)
        Me.picFormatImport.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.picFormatImport.TabIndex = 7
        Me.picFormatImport.TabStop = False
        '
        'picFormatSaveAs
        '
        Me.picFormatSaveAs.Cursor = System.Windows.Forms.Cursors.Hand
    End Sub

End Class
