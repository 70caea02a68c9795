Partial Public Class frmTable1
    Inherits GaltaRio.UC.DI_UCRTLControl.RTLForm
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponentPart4()
        Me.pnlRSSelTop.Size = New System.Drawing.Size(489, 27)
        Me.pnlRSSelTop.TabIndex = 0
        Me.btnRowsSortSelMoveDown.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnRowsSortSelMoveDown.BackColor = System.Drawing.Color.Transparent
        Me.btnRowsSortSelMoveDown.BackColor1 = System.Drawing.Color.Transparent
        Me.btnRowsSortSelMoveDown.BackColor2 = System.Drawing.Color.Transparent
        Me.btnRowsSortSelMoveDown.BorderHover = True
        Me.btnRowsSortSelMoveDown.BorderHoverColor = System.Drawing.Color.Gray
        Me.btnRowsSortSelMoveDown.BorderNormalColor = System.Drawing.Color.Transparent
        Me.btnRowsSortSelMoveDown.BorderSelectedColor = System.Drawing.Color.Gray
        Me.btnRowsSortSelMoveDown.ClickColor1 = System.Drawing.Color.Transparent
        Me.btnRowsSortSelMoveDown.ClickColor2 = System.Drawing.Color.Transparent
        Me.btnRowsSortSelMoveDown.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnRowsSortSelMoveDown.HoverColor1 = System.Drawing.Color.Transparent
        Me.btnRowsSortSelMoveDown.HoverColor2 = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.btnRowsSortSelMoveDown.ImageAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnRowsSortSelMoveDown.Location = New System.Drawing.Point(289, 3)
        Me.btnRowsSortSelMoveDown.Name = "btnRowsSortSelMoveDown"
        Me.btnRowsSortSelMoveDown.Size = New System.Drawing.Size(20, 20)
        Me.btnRowsSortSelMoveDown.TabIndex = 59
        Me.btnRowsSortSelMoveUp.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnRowsSortSelMoveUp.BackColor = System.Drawing.Color.Transparent
        Me.btnRowsSortSelMoveUp.BackColor1 = System.Drawing.Color.Transparent
        Me.btnRowsSortSelMoveUp.BackColor2 = System.Drawing.Color.Transparent
        Me.btnRowsSortSelMoveUp.BorderHover = True
        Me.btnRowsSortSelMoveUp.BorderHoverColor = System.Drawing.Color.Gray
        Me.btnRowsSortSelMoveUp.BorderNormalColor = System.Drawing.Color.Transparent
        Me.btnRowsSortSelMoveUp.BorderSelectedColor = System.Drawing.Color.Gray
        Me.btnRowsSortSelMoveUp.ClickColor1 = System.Drawing.Color.Transparent
        Me.btnRowsSortSelMoveUp.ClickColor2 = System.Drawing.Color.Transparent
        Me.btnRowsSortSelMoveUp.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnRowsSortSelMoveUp.HoverColor1 = System.Drawing.Color.Transparent
        Me.btnRowsSortSelMoveUp.HoverColor2 = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.btnRowsSortSelMoveUp.ImageAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnRowsSortSelMoveUp.Location = New System.Drawing.Point(311, 3)
        Me.btnRowsSortSelMoveUp.Name = "btnRowsSortSelMoveUp"
        Me.btnRowsSortSelMoveUp.Size = New System.Drawing.Size(20, 20)
        Me.btnRowsSortSelMoveUp.TabIndex = 58
        Me.btnRowSortRemove.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnRowSortRemove.BackColor = System.Drawing.Color.Transparent
        Me.btnRowSortRemove.BackColor1 = System.Drawing.Color.Transparent
        Me.btnRowSortRemove.BackColor2 = System.Drawing.Color.Transparent
        Me.btnRowSortRemove.BorderHover = True
        Me.btnRowSortRemove.BorderHoverColor = System.Drawing.Color.Gray
        Me.btnRowSortRemove.BorderNormalColor = System.Drawing.Color.Transparent
        Me.btnRowSortRemove.BorderSelectedColor = System.Drawing.Color.Gray
        Me.btnRowSortRemove.ClickColor1 = System.Drawing.Color.Transparent
        Me.btnRowSortRemove.ClickColor2 = System.Drawing.Color.Transparent
        Me.btnRowSortRemove.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnRowSortRemove.HoverColor1 = System.Drawing.Color.Transparent
        Me.btnRowSortRemove.HoverColor2 = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.btnRowSortRemove.ImageAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnRowSortRemove.Location = New System.Drawing.Point(237, 3)
        Me.btnRowSortRemove.Name = "btnRowSortRemove"
        Me.btnRowSortRemove.Size = New System.Drawing.Size(20, 20)
        Me.btnRowSortRemove.TabIndex = 57
        Me.btnRowSortRemoveAll.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnRowSortRemoveAll.BackColor = System.Drawing.Color.Transparent
        Me.btnRowSortRemoveAll.BackColor1 = System.Drawing.Color.Transparent
        Me.btnRowSortRemoveAll.BackColor2 = System.Drawing.Color.Transparent
        Me.btnRowSortRemoveAll.BorderHover = True
        Me.btnRowSortRemoveAll.BorderHoverColor = System.Drawing.Color.Gray
        Me.btnRowSortRemoveAll.BorderNormalColor = System.Drawing.Color.Transparent
        Me.btnRowSortRemoveAll.BorderSelectedColor = System.Drawing.Color.Gray
        Me.btnRowSortRemoveAll.ClickColor1 = System.Drawing.Color.Transparent
        Me.btnRowSortRemoveAll.ClickColor2 = System.Drawing.Color.Transparent
        Me.btnRowSortRemoveAll.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnRowSortRemoveAll.HoverColor1 = System.Drawing.Color.Transparent
        Me.btnRowSortRemoveAll.HoverColor2 = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.btnRowSortRemoveAll.ImageAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnRowSortRemoveAll.Location = New System.Drawing.Point(263, 3)
        Me.btnRowSortRemoveAll.Name = "btnRowSortRemoveAll"
        Me.btnRowSortRemoveAll.Size = New System.Drawing.Size(20, 20)
        Me.btnRowSortRemoveAll.TabIndex = 56
        Me.lblRowSortSelHeader.Location = New System.Drawing.Point(6, 4)
        Me.lblRowSortSelHeader.Name = "lblRowSortSelHeader"
        Me.lblRowSortSelHeader.Size = New System.Drawing.Size(129, 19)
        Me.lblRowSortSelHeader.TabIndex = 53
        Me.Splitter1.BackColor = System.Drawing.Color.FromArgb(CType(CType(236, Byte), Integer), CType(CType(233, Byte), Integer), CType(CType(216, Byte), Integer))
        Me.Splitter1.Location = New System.Drawing.Point(350, 29)
        Me.Splitter1.Name = "Splitter1"
        Me.Splitter1.Size = New System.Drawing.Size(3, 684)
        Me.Splitter1.TabIndex = 68
        Me.Splitter1.TabStop = False
        Me.pnlRowSortAvl.Controls.Add(Me.lstRowsSortAvl)
        Me.pnlRowSortAvl.Controls.Add(Me.pnlRowSortAvlGrad2)
        Me.pnlRowSortAvl.Controls.Add(Me.pnlRowSortAvlGrad1)
        Me.pnlRowSortAvl.Controls.Add(Me.pnlRSAvlTop)
        Me.pnlRowSortAvl.Dock = System.Windows.Forms.DockStyle.Left
        Me.pnlRowSortAvl.Location = New System.Drawing.Point(0, 29)
        Me.pnlRowSortAvl.Name = "pnlRowSortAvl"
        Me.pnlRowSortAvl.Size = New System.Drawing.Size(350, 684)
        Me.pnlRowSortAvl.TabIndex = 66
        Me.lstRowsSortAvl.BackColor = System.Drawing.Color.White
        Me.lstRowsSortAvl.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.lstRowsSortAvl.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lstRowsSortAvl.FullRowSelect = True
        Me.lstRowsSortAvl.Location = New System.Drawing.Point(0, 29)
        Me.lstRowsSortAvl.Name = "lstRowsSortAvl"
        Me.lstRowsSortAvl.Size = New System.Drawing.Size(350, 655)
        Me.lstRowsSortAvl.TabIndex = 63
        Me.lstRowsSortAvl.UseCompatibleStateImageBehavior = False
        Me.lstRowsSortAvl.View = System.Windows.Forms.View.List
        Me.pnlRowSortAvlGrad2.BackColor = System.Drawing.Color.DarkGray
        Me.pnlRowSortAvlGrad2.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlRowSortAvlGrad2.Location = New System.Drawing.Point(0, 28)
        Me.pnlRowSortAvlGrad2.Name = "pnlRowSortAvlGrad2"
        Me.pnlRowSortAvlGrad2.Size = New System.Drawing.Size(350, 1)
        Me.pnlRowSortAvlGrad2.TabIndex = 65
        Me.pnlRowSortAvlGrad1.BackColor = System.Drawing.Color.Gainsboro
        Me.pnlRowSortAvlGrad1.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlRowSortAvlGrad1.Location = New System.Drawing.Point(0, 27)
        Me.pnlRowSortAvlGrad1.Name = "pnlRowSortAvlGrad1"
        Me.pnlRowSortAvlGrad1.Size = New System.Drawing.Size(350, 1)
        Me.pnlRowSortAvlGrad1.TabIndex = 64
        Me.pnlRSAvlTop.Controls.Add(Me.btnRowSortSel)
        Me.pnlRSAvlTop.Controls.Add(Me.btnRowSortSelAll)
        Me.pnlRSAvlTop.Controls.Add(Me.lblRowSortAvlHeader)
        Me.pnlRSAvlTop.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlRSAvlTop.Location = New System.Drawing.Point(0, 0)
        Me.pnlRSAvlTop.Name = "pnlRSAvlTop"
        Me.pnlRSAvlTop.Size = New System.Drawing.Size(350, 27)
        Me.pnlRSAvlTop.TabIndex = 0
        Me.btnRowSortSel.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnRowSortSel.BackColor = System.Drawing.Color.Transparent
        Me.btnRowSortSel.BackColor1 = System.Drawing.Color.Transparent
        Me.btnRowSortSel.BackColor2 = System.Drawing.Color.Transparent
        Me.btnRowSortSel.BorderHover = True
        Me.btnRowSortSel.BorderHoverColor = System.Drawing.Color.Gray
        Me.btnRowSortSel.BorderNormalColor = System.Drawing.Color.Transparent
        Me.btnRowSortSel.BorderSelectedColor = System.Drawing.Color.Gray
        Me.btnRowSortSel.ClickColor1 = System.Drawing.Color.Transparent
        Me.btnRowSortSel.ClickColor2 = System.Drawing.Color.Transparent
        Me.btnRowSortSel.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnRowSortSel.HoverColor1 = System.Drawing.Color.Transparent
        Me.btnRowSortSel.HoverColor2 = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.btnRowSortSel.ImageAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnRowSortSel.Location = New System.Drawing.Point(300, 3)
        Me.btnRowSortSel.Name = "btnRowSortSel"
        Me.btnRowSortSel.Size = New System.Drawing.Size(20, 20)
        Me.btnRowSortSel.TabIndex = 55
        Me.btnRowSortSelAll.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnRowSortSelAll.BackColor = System.Drawing.Color.Transparent
        Me.btnRowSortSelAll.BackColor1 = System.Drawing.Color.Transparent
        Me.btnRowSortSelAll.BackColor2 = System.Drawing.Color.Transparent
        Me.btnRowSortSelAll.BorderHover = True
        Me.btnRowSortSelAll.BorderHoverColor = System.Drawing.Color.Gray
        Me.btnRowSortSelAll.BorderNormalColor = System.Drawing.Color.Transparent
        Me.btnRowSortSelAll.BorderSelectedColor = System.Drawing.Color.Gray
        Me.btnRowSortSelAll.ClickColor1 = System.Drawing.Color.Transparent
        Me.btnRowSortSelAll.ClickColor2 = System.Drawing.Color.Transparent
        Me.btnRowSortSelAll.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnRowSortSelAll.HoverColor1 = System.Drawing.Color.Transparent
        Me.btnRowSortSelAll.HoverColor2 = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.btnRowSortSelAll.ImageAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnRowSortSelAll.Location = New System.Drawing.Point(323, 3)
        Me.btnRowSortSelAll.Name = "btnRowSortSelAll"
        Me.btnRowSortSelAll.Size = New System.Drawing.Size(20, 20)
        Me.btnRowSortSelAll.TabIndex = 54
        Me.lblRowSortAvlHeader.Location = New System.Drawing.Point(6, 4)
        Me.lblRowSortAvlHeader.Name = "lblRowSortAvlHeader"
        Me.lblRowSortAvlHeader.Size = New System.Drawing.Size(129, 19)
        Me.lblRowSortAvlHeader.TabIndex = 53
        Me.pnlSortGrad2.BackColor = System.Drawing.Color.DarkGray
        Me.pnlSortGrad2.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlSortGrad2.Location = New System.Drawing.Point(0, 28)
        Me.pnlSortGrad2.Name = "pnlSortGrad2"
        Me.pnlSortGrad2.Size = New System.Drawing.Size(842, 1)
        Me.pnlSortGrad2.TabIndex = 12
        Me.pnlSortGrad1.BackColor = System.Drawing.Color.Gainsboro
        Me.pnlSortGrad1.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlSortGrad1.Location = New System.Drawing.Point(0, 27)
        Me.pnlSortGrad1.Name = "pnlSortGrad1"
        Me.pnlSortGrad1.Size = New System.Drawing.Size(842, 1)
        Me.pnlSortGrad1.TabIndex = 11
        Me.pnlS4Top.Controls.Add(Me.lblSortBy)
        Me.pnlS4Top.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlS4Top.Location = New System.Drawing.Point(0, 0)
        Me.pnlS4Top.Name = "pnlS4Top"
        Me.pnlS4Top.Size = New System.Drawing.Size(842, 27)
        Me.pnlS4Top.TabIndex = 69
        Me.lblSortBy.AutoSize = True
        Me.lblSortBy.Location = New System.Drawing.Point(16, 8)
        Me.lblSortBy.Name = "lblSortBy"
        Me.lblSortBy.Size = New System.Drawing.Size(41, 13)
        Me.lblSortBy.TabIndex = 0
        Me.lblSortBy.Text = "Sort By"
        Me.pnlStep5.Controls.Add(Me.tcFormats)
        Me.pnlStep5.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlStep5.Location = New System.Drawing.Point(0, 0)
        Me.pnlStep5.Name = "pnlStep5"
        Me.pnlStep5.Size = New System.Drawing.Size(842, 713)
        Me.pnlStep5.TabIndex = 8
        Me.tcFormats.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tcFormats.Controls.Add(Me.tbformat)
        Me.tcFormats.Location = New System.Drawing.Point(10, 10)
        Me.tcFormats.Name = "tcFormats"
        Me.tcFormats.SelectedIndex = 0
        Me.tcFormats.Size = New System.Drawing.Size(825, 700)
        Me.tcFormats.TabIndex = 39
        Me.tbformat.Controls.Add(Me.pnlFormatMain)
        Me.tbformat.Controls.Add(Me.PnlTemplate)
        Me.tbformat.Controls.Add(Me.pnlFormatTop)
        Me.tbformat.Location = New System.Drawing.Point(4, 22)
        Me.tbformat.Name = "tbformat"
        Me.tbformat.Padding = New System.Windows.Forms.Padding(3)
        Me.tbformat.Size = New System.Drawing.Size(817, 674)
        Me.tbformat.TabIndex = 0
        Me.tbformat.Text = "Format"
        Me.tbformat.UseVisualStyleBackColor = True
        Me.pnlFormatMain.Controls.Add(Me.lblBorderLine)
        Me.pnlFormatMain.Controls.Add(Me.chkBorderLines)
        Me.pnlFormatMain.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlFormatMain.Location = New System.Drawing.Point(3, 377)
        Me.pnlFormatMain.Name = "pnlFormatMain"
        Me.pnlFormatMain.Size = New System.Drawing.Size(811, 294)
        Me.pnlFormatMain.TabIndex = 1
        Me.lblBorderLine.AutoSize = True
        Me.lblBorderLine.Location = New System.Drawing.Point(33, 12)
        Me.lblBorderLine.Name = "lblBorderLine"
        Me.lblBorderLine.Size = New System.Drawing.Size(81, 13)
        Me.lblBorderLine.TabIndex = 38
        Me.lblBorderLine.Text = "chkBorderLines"
        Me.chkBorderLines.Location = New System.Drawing.Point(11, 10)
        Me.chkBorderLines.Name = "chkBorderLines"
        Me.chkBorderLines.Size = New System.Drawing.Size(15, 18)
        Me.chkBorderLines.TabIndex = 11
        Me.PnlTemplate.Controls.Add(Me.pnlTemplateSettings)
        Me.PnlTemplate.Controls.Add(Me.sptTemplateLst)
        Me.PnlTemplate.Controls.Add(Me.pnlTemplateList)
        Me.PnlTemplate.Dock = System.Windows.Forms.DockStyle.Top
        Me.PnlTemplate.Location = New System.Drawing.Point(3, 52)
        Me.PnlTemplate.Name = "PnlTemplate"
        Me.PnlTemplate.Size = New System.Drawing.Size(811, 325)
        Me.PnlTemplate.TabIndex = 0
        Me.pnlTemplateSettings.Controls.Add(Me.pnlTitle)
        Me.pnlTemplateSettings.Controls.Add(Me.pnlSubTitle)
        Me.pnlTemplateSettings.Controls.Add(Me.pnlRowHdr)
        Me.pnlTemplateSettings.Controls.Add(Me.pnlColHdr)
        Me.pnlTemplateSettings.Controls.Add(Me.pnlContent)
        Me.pnlTemplateSettings.Controls.Add(Me.pnlLegend)
        Me.pnlTemplateSettings.Controls.Add(Me.pnlAggregate)
        Me.pnlTemplateSettings.Controls.Add(Me.pnlGAgg)
        Me.pnlTemplateSettings.Controls.Add(Me.pnlGrpHdr)
        Me.pnlTemplateSettings.Controls.Add(Me.pnlFootnotes)
        Me.pnlTemplateSettings.Controls.Add(Me.pnlNotes)
        Me.pnlTemplateSettings.Controls.Add(Me.pnlDenominator)
        Me.pnlTemplateSettings.Controls.Add(Me.pnlAreaLevel)
        Me.pnlTemplateSettings.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlTemplateSettings.Location = New System.Drawing.Point(174, 0)
        Me.pnlTemplateSettings.Name = "pnlTemplateSettings"
        Me.pnlTemplateSettings.Size = New System.Drawing.Size(637, 325)
        Me.pnlTemplateSettings.TabIndex = 1
        Me.pnlTitle.Controls.Add(Me.txtTitle)
        Me.pnlTitle.Controls.Add(Me.lblTitle)
        Me.pnlTitle.Controls.Add(Me.ucTbFormatTitle)
        Me.pnlTitle.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlTitle.Location = New System.Drawing.Point(0, 0)
        Me.pnlTitle.Name = "pnlTitle"
        Me.pnlTitle.Size = New System.Drawing.Size(637, 325)
        Me.pnlTitle.TabIndex = 2
        Me.txtTitle.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtTitle.Location = New System.Drawing.Point(18, 122)
        Me.txtTitle.Name = "txtTitle"
        Me.txtTitle.Size = New System.Drawing.Size(604, 20)
        Me.txtTitle.TabIndex = 1
        Me.lblTitle.AutoSize = True
        Me.lblTitle.Location = New System.Drawing.Point(15, 105)
        Me.lblTitle.Name = "lblTitle"
        Me.lblTitle.Size = New System.Drawing.Size(27, 13)
        Me.lblTitle.TabIndex = 46
        Me.lblTitle.Text = "Title"
        Me.ucTbFormatTitle.BackColor = System.Drawing.Color.Transparent
        Me.ucTbFormatTitle.BorderColor = System.Drawing.Color.White
        Me.ucTbFormatTitle.BorderSize = 2
        Me.ucTbFormatTitle.CellBorderStyle = GaltaRio.Lib.DI_LibBAL.UI.Presentations.Common.FontSetting.CellBorderStyle.None
        Me.ucTbFormatTitle.Dock = System.Windows.Forms.DockStyle.Top
        Me.ucTbFormatTitle.FontColor = System.Drawing.Color.Black
        Me.ucTbFormatTitle.FontName = "Andalus"
        Me.ucTbFormatTitle.FontSize = 10.0!
        Me.ucTbFormatTitle.FontStyle = System.Drawing.FontStyle.Regular
        Me.ucTbFormatTitle.HighlightColor = System.Drawing.Color.White
        Me.ucTbFormatTitle.Location = New System.Drawing.Point(0, 0)
        Me.ucTbFormatTitle.Name = "ucTbFormatTitle"
        Me.ucTbFormatTitle.Size = New System.Drawing.Size(637, 80)
        Me.ucTbFormatTitle.TabIndex = 0
        Me.ucTbFormatTitle.TabStop = False
        Me.ucTbFormatTitle.TextAlignment = System.Drawing.StringAlignment.Center
        Me.pnlSubTitle.Controls.Add(Me.txtSubtitle)
        Me.pnlSubTitle.Controls.Add(Me.lblSubtitle)
        Me.pnlSubTitle.Controls.Add(Me.ucTbFormatSubTitle)
        Me.pnlSubTitle.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlSubTitle.Location = New System.Drawing.Point(0, 0)
        Me.pnlSubTitle.Name = "pnlSubTitle"
        Me.pnlSubTitle.Size = New System.Drawing.Size(637, 325)
        Me.pnlSubTitle.TabIndex = 43
        Me.txtSubtitle.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtSubtitle.Location = New System.Drawing.Point(16, 122)
        Me.txtSubtitle.Name = "txtSubtitle"
        Me.txtSubtitle.Size = New System.Drawing.Size(596, 20)
        Me.txtSubtitle.TabIndex = 1
        Me.lblSubtitle.AutoSize = True
        Me.lblSubtitle.Location = New System.Drawing.Point(15, 105)
        Me.lblSubtitle.Name = "lblSubtitle"
        Me.lblSubtitle.Size = New System.Drawing.Size(46, 13)
        Me.lblSubtitle.TabIndex = 52
        Me.lblSubtitle.Text = "SubTitle"
        Me.ucTbFormatSubTitle.BackColor = System.Drawing.Color.Transparent
        Me.ucTbFormatSubTitle.BorderColor = System.Drawing.Color.White
        Me.ucTbFormatSubTitle.BorderSize = 2
        Me.ucTbFormatSubTitle.CellBorderStyle = GaltaRio.Lib.DI_LibBAL.UI.Presentations.Common.FontSetting.CellBorderStyle.None
        Me.ucTbFormatSubTitle.Dock = System.Windows.Forms.DockStyle.Top
        Me.ucTbFormatSubTitle.FontColor = System.Drawing.Color.Black
        Me.ucTbFormatSubTitle.FontName = "Andalus"
        Me.ucTbFormatSubTitle.FontSize = 10.0!
        Me.ucTbFormatSubTitle.FontStyle = System.Drawing.FontStyle.Regular
        Me.ucTbFormatSubTitle.HighlightColor = System.Drawing.Color.White
        Me.ucTbFormatSubTitle.Location = New System.Drawing.Point(0, 0)
        Me.ucTbFormatSubTitle.Name = "ucTbFormatSubTitle"
        Me.ucTbFormatSubTitle.Size = New System.Drawing.Size(637, 80)
        Me.ucTbFormatSubTitle.TabIndex = 0
        Me.ucTbFormatSubTitle.TabStop = False
        Me.ucTbFormatSubTitle.TextAlignment = System.Drawing.StringAlignment.Center
        Me.pnlRowHdr.Controls.Add(Me.chkWordWrap)
        Me.pnlRowHdr.Controls.Add(Me.chkRowBackColor)
        Me.pnlRowHdr.Controls.Add(Me.chkShowRowHeader)
        Me.pnlRowHdr.Controls.Add(Me.ucTbFormatRowHdr)
        Me.pnlRowHdr.Controls.Add(Me.btnRowAlternateColor2)
        Me.pnlRowHdr.Controls.Add(Me.btnRowAlternateColor1)
        Me.pnlRowHdr.Controls.Add(Me.chkAlternateColor)
        Me.pnlRowHdr.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlRowHdr.Location = New System.Drawing.Point(0, 0)
        Me.pnlRowHdr.Name = "pnlRowHdr"
        Me.pnlRowHdr.Size = New System.Drawing.Size(637, 325)
        Me.pnlRowHdr.TabIndex = 41
        Me.chkWordWrap.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.chkWordWrap.Location = New System.Drawing.Point(19, 184)
        Me.chkWordWrap.Name = "chkWordWrap"
        Me.chkWordWrap.Size = New System.Drawing.Size(587, 17)
        Me.chkWordWrap.TabIndex = 5
        Me.chkWordWrap.Text = "#Word Wrap"
        Me.chkWordWrap.UseVisualStyleBackColor = True
        Me.chkRowBackColor.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.chkRowBackColor.Location = New System.Drawing.Point(18, 109)
        Me.chkRowBackColor.Name = "chkRowBackColor"
        Me.chkRowBackColor.Size = New System.Drawing.Size(587, 17)
        Me.chkRowBackColor.TabIndex = 1
        Me.chkRowBackColor.Text = "#Back Color"
        Me.chkRowBackColor.UseVisualStyleBackColor = True
        Me.chkShowRowHeader.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.chkShowRowHeader.Location = New System.Drawing.Point(19, 212)
        Me.chkShowRowHeader.Name = "chkShowRowHeader"
        Me.chkShowRowHeader.Size = New System.Drawing.Size(587, 17)
        Me.chkShowRowHeader.TabIndex = 6
        Me.chkShowRowHeader.Text = "#Row Header"
        Me.chkShowRowHeader.UseVisualStyleBackColor = True
        Me.ucTbFormatRowHdr.BackColor = System.Drawing.Color.Transparent
        Me.ucTbFormatRowHdr.BorderColor = System.Drawing.Color.White
        Me.ucTbFormatRowHdr.BorderSize = 2
        Me.ucTbFormatRowHdr.CellBorderStyle = GaltaRio.Lib.DI_LibBAL.UI.Presentations.Common.FontSetting.CellBorderStyle.None
        Me.ucTbFormatRowHdr.Dock = System.Windows.Forms.DockStyle.Top
        Me.ucTbFormatRowHdr.FontColor = System.Drawing.Color.Black
        Me.ucTbFormatRowHdr.FontName = "Andalus"
        Me.ucTbFormatRowHdr.FontSize = 10.0!
        Me.ucTbFormatRowHdr.FontStyle = System.Drawing.FontStyle.Regular
        Me.ucTbFormatRowHdr.HighlightColor = System.Drawing.Color.White
        Me.ucTbFormatRowHdr.Location = New System.Drawing.Point(0, 0)
        Me.ucTbFormatRowHdr.Name = "ucTbFormatRowHdr"
        Me.ucTbFormatRowHdr.Size = New System.Drawing.Size(637, 80)
        Me.ucTbFormatRowHdr.TabIndex = 0
        Me.ucTbFormatRowHdr.TabStop = False
        Me.ucTbFormatRowHdr.TextAlignment = System.Drawing.StringAlignment.Center
        Me.btnRowAlternateColor2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.btnRowAlternateColor2.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnRowAlternateColor2.Location = New System.Drawing.Point(45, 157)
        Me.btnRowAlternateColor2.Name = "btnRowAlternateColor2"
        Me.btnRowAlternateColor2.Size = New System.Drawing.Size(16, 13)
        Me.btnRowAlternateColor2.TabIndex = 4
        Me.btnRowAlternateColor1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.btnRowAlternateColor1.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnRowAlternateColor1.Location = New System.Drawing.Point(18, 157)
        Me.btnRowAlternateColor1.Name = "btnRowAlternateColor1"
        Me.btnRowAlternateColor1.Size = New System.Drawing.Size(16, 13)
        Me.btnRowAlternateColor1.TabIndex = 3
        Me.chkAlternateColor.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.chkAlternateColor.Location = New System.Drawing.Point(18, 134)
        Me.chkAlternateColor.Name = "chkAlternateColor"
        Me.chkAlternateColor.Size = New System.Drawing.Size(587, 17)
        Me.chkAlternateColor.TabIndex = 2
        Me.chkAlternateColor.Text = "#Alternate Color"
        Me.chkAlternateColor.UseVisualStyleBackColor = True
        Me.pnlColHdr.Controls.Add(Me.ucTbFormatColHdr)
        Me.pnlColHdr.Controls.Add(Me.nudColumnWidth)
        Me.pnlColHdr.Controls.Add(Me.lblColumnWidth)
        Me.pnlColHdr.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlColHdr.Location = New System.Drawing.Point(0, 0)
        Me.pnlColHdr.Name = "pnlColHdr"
        Me.pnlColHdr.Size = New System.Drawing.Size(637, 325)
        Me.pnlColHdr.TabIndex = 40
        Me.ucTbFormatColHdr.BackColor = System.Drawing.Color.Transparent
        Me.ucTbFormatColHdr.BorderColor = System.Drawing.Color.White
        Me.ucTbFormatColHdr.BorderSize = 2
        Me.ucTbFormatColHdr.CellBorderStyle = GaltaRio.Lib.DI_LibBAL.UI.Presentations.Common.FontSetting.CellBorderStyle.None
        Me.ucTbFormatColHdr.Dock = System.Windows.Forms.DockStyle.Top
        Me.ucTbFormatColHdr.FontColor = System.Drawing.Color.Black
        Me.ucTbFormatColHdr.FontName = "Andalus"
        Me.ucTbFormatColHdr.FontSize = 10.0!
        Me.ucTbFormatColHdr.FontStyle = System.Drawing.FontStyle.Regular
        Me.ucTbFormatColHdr.HighlightColor = System.Drawing.Color.White
        Me.ucTbFormatColHdr.Location = New System.Drawing.Point(0, 0)
        Me.ucTbFormatColHdr.Name = "ucTbFormatColHdr"
        Me.ucTbFormatColHdr.Size = New System.Drawing.Size(637, 80)
        Me.ucTbFormatColHdr.TabIndex = 0
        Me.ucTbFormatColHdr.TabStop = False
        Me.ucTbFormatColHdr.TextAlignment = System.Drawing.StringAlignment.Center
        Me.nudColumnWidth.Location = New System.Drawing.Point(16, 128)
        Me.nudColumnWidth.Maximum = New Decimal(New Integer() {1000, 0, 0, 0})
        Me.nudColumnWidth.Minimum = New Decimal(New Integer() {10, 0, 0, 0})
        Me.nudColumnWidth.Name = "nudColumnWidth"
        Me.nudColumnWidth.Size = New System.Drawing.Size(48, 20)
        Me.nudColumnWidth.TabIndex = 1
        Me.nudColumnWidth.Value = New Decimal(New Integer() {22, 0, 0, 0})
        Me.lblColumnWidth.AutoSize = True
        Me.lblColumnWidth.Location = New System.Drawing.Point(15, 110)
        Me.lblColumnWidth.Name = "lblColumnWidth"
        Me.lblColumnWidth.Size = New System.Drawing.Size(80, 13)
        Me.lblColumnWidth.TabIndex = 61
        Me.lblColumnWidth.Text = "#Column Width"
        Me.pnlContent.Controls.Add(Me.lblDecimalPoints)
        Me.pnlContent.Controls.Add(Me.nudDecimalPoints)
        Me.pnlContent.Controls.Add(Me.chkDecimalPoint)
        Me.pnlContent.Controls.Add(Me.chkDataValueBackColor)
        Me.pnlContent.Controls.Add(Me.ucTbFormatDataValue)
        Me.pnlContent.Controls.Add(Me.chkFormatDataValue)
        Me.pnlContent.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlContent.Location = New System.Drawing.Point(0, 0)
        Me.pnlContent.Name = "pnlContent"
        Me.pnlContent.Size = New System.Drawing.Size(637, 325)
        Me.pnlContent.TabIndex = 46
        Me.lblDecimalPoints.AutoSize = True
        Me.lblDecimalPoints.Location = New System.Drawing.Point(77, 161)
        Me.lblDecimalPoints.Name = "lblDecimalPoints"
        Me.lblDecimalPoints.Size = New System.Drawing.Size(84, 13)
        Me.lblDecimalPoints.TabIndex = 5
        Me.lblDecimalPoints.Text = "#Decimal Points"
        Me.nudDecimalPoints.Location = New System.Drawing.Point(40, 157)
        Me.nudDecimalPoints.Maximum = New Decimal(New Integer() {10, 0, 0, 0})
        Me.nudDecimalPoints.Name = "nudDecimalPoints"
        Me.nudDecimalPoints.Size = New System.Drawing.Size(31, 20)
        Me.nudDecimalPoints.TabIndex = 4
        Me.chkDecimalPoint.AutoSize = True
        Me.chkDecimalPoint.Checked = True
        Me.chkDecimalPoint.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkDecimalPoint.Location = New System.Drawing.Point(19, 160)
        Me.chkDecimalPoint.Name = "chkDecimalPoint"
        Me.chkDecimalPoint.Size = New System.Drawing.Size(15, 14)
        Me.chkDecimalPoint.TabIndex = 3
        Me.chkDecimalPoint.UseVisualStyleBackColor = True
        Me.chkDataValueBackColor.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.chkDataValueBackColor.Location = New System.Drawing.Point(19, 110)
        Me.chkDataValueBackColor.Name = "chkDataValueBackColor"
        Me.chkDataValueBackColor.Size = New System.Drawing.Size(587, 17)
        Me.chkDataValueBackColor.TabIndex = 1
        Me.chkDataValueBackColor.Text = "Back Color"
        Me.chkDataValueBackColor.UseVisualStyleBackColor = True
        Me.ucTbFormatDataValue.BackColor = System.Drawing.Color.Transparent
        Me.ucTbFormatDataValue.BorderColor = System.Drawing.Color.White
        Me.ucTbFormatDataValue.BorderSize = 2
        Me.ucTbFormatDataValue.CellBorderStyle = GaltaRio.Lib.DI_LibBAL.UI.Presentations.Common.FontSetting.CellBorderStyle.None
        Me.ucTbFormatDataValue.Dock = System.Windows.Forms.DockStyle.Top
        Me.ucTbFormatDataValue.FontColor = System.Drawing.Color.Black
        Me.ucTbFormatDataValue.FontName = "Andalus"
        Me.ucTbFormatDataValue.FontSize = 10.0!
        Me.ucTbFormatDataValue.FontStyle = System.Drawing.FontStyle.Regular
        Me.ucTbFormatDataValue.HighlightColor = System.Drawing.Color.White
        Me.ucTbFormatDataValue.Location = New System.Drawing.Point(0, 0)
        Me.ucTbFormatDataValue.Name = "ucTbFormatDataValue"
        Me.ucTbFormatDataValue.Size = New System.Drawing.Size(637, 80)
        Me.ucTbFormatDataValue.TabIndex = 0
        Me.ucTbFormatDataValue.TabStop = False
        Me.ucTbFormatDataValue.TextAlignment = System.Drawing.StringAlignment.Center
        Me.chkFormatDataValue.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.chkFormatDataValue.Location = New System.Drawing.Point(19, 135)
        Me.chkFormatDataValue.Name = "chkFormatDataValue"
        Me.chkFormatDataValue.Size = New System.Drawing.Size(587, 17)
        Me.chkFormatDataValue.TabIndex = 2
        Me.chkFormatDataValue.Text = "#Format Data Value"
        Me.chkFormatDataValue.UseVisualStyleBackColor = True
        Me.pnlLegend.Controls.Add(Me.chkLegendRange)
        Me.pnlLegend.Controls.Add(Me.chkLegendLabel)
        Me.pnlLegend.Controls.Add(Me.ucTbFormatLegend)
        Me.pnlLegend.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlLegend.Location = New System.Drawing.Point(0, 0)
        Me.pnlLegend.Name = "pnlLegend"
        Me.pnlLegend.Size = New System.Drawing.Size(637, 325)
        Me.pnlLegend.TabIndex = 47
        Me.chkLegendRange.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.chkLegendRange.Checked = True
        Me.chkLegendRange.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkLegendRange.Location = New System.Drawing.Point(14, 126)
        Me.chkLegendRange.Name = "chkLegendRange"
        Me.chkLegendRange.Size = New System.Drawing.Size(587, 17)
        Me.chkLegendRange.TabIndex = 2
        Me.chkLegendRange.Text = "#Range"
        Me.chkLegendRange.UseVisualStyleBackColor = True
        Me.chkLegendLabel.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.chkLegendLabel.Checked = True
        Me.chkLegendLabel.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkLegendLabel.Location = New System.Drawing.Point(14, 104)
        Me.chkLegendLabel.Name = "chkLegendLabel"
        Me.chkLegendLabel.Size = New System.Drawing.Size(587, 17)
        Me.chkLegendLabel.TabIndex = 1
        Me.chkLegendLabel.Text = "#Caption"
        Me.chkLegendLabel.UseVisualStyleBackColor = True
        Me.ucTbFormatLegend.BackColor = System.Drawing.Color.Transparent
        Me.ucTbFormatLegend.BorderColor = System.Drawing.Color.White
        Me.ucTbFormatLegend.BorderSize = 2
        Me.ucTbFormatLegend.CellBorderStyle = GaltaRio.Lib.DI_LibBAL.UI.Presentations.Common.FontSetting.CellBorderStyle.None
        Me.ucTbFormatLegend.Dock = System.Windows.Forms.DockStyle.Top
        Me.ucTbFormatLegend.FontColor = System.Drawing.Color.Black
        Me.ucTbFormatLegend.FontName = "Andalus"
        Me.ucTbFormatLegend.FontSize = 10.0!
        Me.ucTbFormatLegend.FontStyle = System.Drawing.FontStyle.Regular
        Me.ucTbFormatLegend.HighlightColor = System.Drawing.Color.White
        Me.ucTbFormatLegend.Location = New System.Drawing.Point(0, 0)
        Me.ucTbFormatLegend.Name = "ucTbFormatLegend"
        Me.ucTbFormatLegend.Size = New System.Drawing.Size(637, 80)
        Me.ucTbFormatLegend.TabIndex = 0
        Me.ucTbFormatLegend.TabStop = False
        Me.ucTbFormatLegend.TextAlignment = System.Drawing.StringAlignment.Center
        Me.pnlAggregate.Controls.Add(Me.chkAggregateAreabyParent)
        Me.pnlAggregate.Controls.Add(Me.ucTbFormatAggregate)
        Me.pnlAggregate.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlAggregate.Location = New System.Drawing.Point(0, 0)
        Me.pnlAggregate.Name = "pnlAggregate"
        Me.pnlAggregate.Size = New System.Drawing.Size(637, 325)
        Me.pnlAggregate.TabIndex = 39
        Me.chkAggregateAreabyParent.AutoSize = True
        Me.chkAggregateAreabyParent.Checked = True
        Me.chkAggregateAreabyParent.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkAggregateAreabyParent.Location = New System.Drawing.Point(18, 103)
        Me.chkAggregateAreabyParent.Name = "chkAggregateAreabyParent"
        Me.chkAggregateAreabyParent.Size = New System.Drawing.Size(171, 17)
        Me.chkAggregateAreabyParent.TabIndex = 1
        Me.chkAggregateAreabyParent.Text = "# Aggregate Area by parent ID"
        Me.chkAggregateAreabyParent.UseVisualStyleBackColor = True
        Me.ucTbFormatAggregate.BackColor = System.Drawing.Color.Transparent
        Me.ucTbFormatAggregate.BorderColor = System.Drawing.Color.White
        Me.ucTbFormatAggregate.BorderSize = 2
        Me.ucTbFormatAggregate.CellBorderStyle = GaltaRio.Lib.DI_LibBAL.UI.Presentations.Common.FontSetting.CellBorderStyle.None
        Me.ucTbFormatAggregate.Dock = System.Windows.Forms.DockStyle.Top
        Me.ucTbFormatAggregate.FontColor = System.Drawing.Color.Black
        Me.ucTbFormatAggregate.FontName = "Andalus"
        Me.ucTbFormatAggregate.FontSize = 10.0!
        Me.ucTbFormatAggregate.FontStyle = System.Drawing.FontStyle.Regular
        Me.ucTbFormatAggregate.HighlightColor = System.Drawing.Color.White
        Me.ucTbFormatAggregate.Location = New System.Drawing.Point(0, 0)
        Me.ucTbFormatAggregate.Name = "ucTbFormatAggregate"
        Me.ucTbFormatAggregate.Size = New System.Drawing.Size(637, 80)
        Me.ucTbFormatAggregate.TabIndex = 0
        Me.ucTbFormatAggregate.TabStop = False
        Me.ucTbFormatAggregate.TextAlignment = System.Drawing.StringAlignment.Center
        Me.pnlGAgg.Controls.Add(Me.ucTbFormatGAgg)
        Me.pnlGAgg.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlGAgg.Location = New System.Drawing.Point(0, 0)
    End Sub
End Class
