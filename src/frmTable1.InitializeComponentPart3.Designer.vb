Partial Public Class frmTable1
    Inherits GaltaRio.UC.DI_UCRTLControl.RTLForm

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponentPart3()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmTable1))
        '
        'picFormatSaveAs
        '
        Me.picFormatSaveAs.Image = CType(resources.GetObject("picFormatSaveAs.Image"), System.Drawing.Image)
        Me.picFormatSaveAs.Location = New System.Drawing.Point(60, 7)
        Me.picFormatSaveAs.Name = "picFormatSaveAs"
        Me.picFormatSaveAs.Size = New System.Drawing.Size(16, 16)
        Me.picFormatSaveAs.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.picFormatSaveAs.TabIndex = 6
        Me.picFormatSaveAs.TabStop = False
        '
        'picFormatEdit
        '
        Me.picFormatEdit.Cursor = System.Windows.Forms.Cursors.Hand
        Me.picFormatEdit.Image = CType(resources.GetObject("picFormatEdit.Image"), System.Drawing.Image)
        Me.picFormatEdit.Location = New System.Drawing.Point(36, 7)
        Me.picFormatEdit.Name = "picFormatEdit"
        Me.picFormatEdit.Size = New System.Drawing.Size(19, 16)
        Me.picFormatEdit.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.picFormatEdit.TabIndex = 5
        Me.picFormatEdit.TabStop = False
        '
        'picFormatNew
        '
        Me.picFormatNew.Cursor = System.Windows.Forms.Cursors.Hand
        Me.picFormatNew.Image = CType(resources.GetObject("picFormatNew.Image"), System.Drawing.Image)
        Me.picFormatNew.Location = New System.Drawing.Point(12, 7)
        Me.picFormatNew.Name = "picFormatNew"
        Me.picFormatNew.Size = New System.Drawing.Size(16, 16)
        Me.picFormatNew.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.picFormatNew.TabIndex = 4
        Me.picFormatNew.TabStop = False
        '
        'xptbsSort
        '
        Me.xptbsSort.AutoScroll = True
        Me.xptbsSort.BackColor = System.Drawing.Color.Transparent
        Me.xptbsSort.BackgroundImage = CType(resources.GetObject("xptbsSort.BackgroundImage"), System.Drawing.Image)
        Me.xptbsSort.Controls.Add(Me.lvwSort)
        Me.xptbsSort.Controls.Add(Me.pnlSortOrder)
        Me.xptbsSort.Dock = System.Windows.Forms.DockStyle.Top
        Me.xptbsSort.HeaderText = "Sort"
        Me.xptbsSort.Icon = CType(resources.GetObject("xptbsSort.Icon"), System.Drawing.Icon)
        Me.xptbsSort.Location = New System.Drawing.Point(5, 279)
        Me.xptbsSort.Name = "xptbsSort"
        Me.xptbsSort.Padding = New System.Windows.Forms.Padding(4, 44, 4, 4)
        Me.xptbsSort.Size = New System.Drawing.Size(148, 165)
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
        'lvwSort
        '
        Me.lvwSort.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lvwSort.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.lvwSort.CheckBoxes = True
        Me.lvwSort.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.None
        Me.lvwSort.Location = New System.Drawing.Point(3, 74)
        Me.lvwSort.MultiSelect = False
        Me.lvwSort.Name = "lvwSort"
        Me.lvwSort.Size = New System.Drawing.Size(138, 84)
        Me.lvwSort.TabIndex = 3
        Me.lvwSort.UseCompatibleStateImageBehavior = False
        Me.lvwSort.View = System.Windows.Forms.View.Details
        '
        'pnlSortOrder
        '
        Me.pnlSortOrder.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pnlSortOrder.BackColor = System.Drawing.Color.White
        Me.pnlSortOrder.Controls.Add(Me.btnSortUp)
        Me.pnlSortOrder.Controls.Add(Me.btnSortDown)
        Me.pnlSortOrder.Location = New System.Drawing.Point(3, 47)
        Me.pnlSortOrder.Name = "pnlSortOrder"
        Me.pnlSortOrder.Size = New System.Drawing.Size(138, 26)
        Me.pnlSortOrder.TabIndex = 2
        '
        'btnSortUp
        '
        Me.btnSortUp.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnSortUp.BackColor1 = System.Drawing.Color.Transparent
        Me.btnSortUp.BackColor2 = System.Drawing.Color.Transparent
        Me.btnSortUp.BorderSelectedColor = System.Drawing.Color.Transparent
        Me.btnSortUp.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnSortUp.HoverForeColor = System.Drawing.Color.Transparent
        Me.btnSortUp.ImageAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnSortUp.Location = New System.Drawing.Point(86, 3)
        Me.btnSortUp.Name = "btnSortUp"
        Me.btnSortUp.SelectedColor1 = System.Drawing.Color.Transparent
        Me.btnSortUp.SelectedColor2 = System.Drawing.Color.Transparent
        Me.btnSortUp.SelectedHoverColor1 = System.Drawing.Color.Transparent
        Me.btnSortUp.SelectedHoverColor2 = System.Drawing.Color.Transparent
        Me.btnSortUp.Size = New System.Drawing.Size(20, 20)
        Me.btnSortUp.TabIndex = 0
        '
        'btnSortDown
        '
        Me.btnSortDown.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnSortDown.BackColor1 = System.Drawing.Color.Transparent
        Me.btnSortDown.BackColor2 = System.Drawing.Color.Transparent
        Me.btnSortDown.BorderSelectedColor = System.Drawing.Color.Transparent
        Me.btnSortDown.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnSortDown.HoverForeColor = System.Drawing.Color.Transparent
        Me.btnSortDown.ImageAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnSortDown.Location = New System.Drawing.Point(109, 3)
        Me.btnSortDown.Name = "btnSortDown"
        Me.btnSortDown.SelectedColor1 = System.Drawing.Color.Transparent
        Me.btnSortDown.SelectedColor2 = System.Drawing.Color.Transparent
        Me.btnSortDown.SelectedHoverColor1 = System.Drawing.Color.Transparent
        Me.btnSortDown.SelectedHoverColor2 = System.Drawing.Color.Transparent
        Me.btnSortDown.Size = New System.Drawing.Size(20, 20)
        Me.btnSortDown.TabIndex = 1
        '
        'xptbsRowsColumns
        '
        Me.xptbsRowsColumns.BackColor = System.Drawing.Color.Transparent
        Me.xptbsRowsColumns.BackgroundImage = CType(resources.GetObject("xptbsRowsColumns.BackgroundImage"), System.Drawing.Image)
        Me.xptbsRowsColumns.Dock = System.Windows.Forms.DockStyle.Top
        Me.xptbsRowsColumns.HeaderText = "Rows & Columns"
        Me.xptbsRowsColumns.Icon = CType(resources.GetObject("xptbsRowsColumns.Icon"), System.Drawing.Icon)
        Me.xptbsRowsColumns.Location = New System.Drawing.Point(5, 239)
        Me.xptbsRowsColumns.Name = "xptbsRowsColumns"
        Me.xptbsRowsColumns.Padding = New System.Windows.Forms.Padding(4, 44, 4, 4)
        Me.xptbsRowsColumns.Size = New System.Drawing.Size(148, 40)
        Me.xptbsRowsColumns.TabIndex = 4
        Me.xptbsRowsColumns.ThemeFormat.BodyColor = System.Drawing.Color.FromArgb(CType(CType(247, Byte), Integer), CType(CType(247, Byte), Integer), CType(CType(247, Byte), Integer))
        Me.xptbsRowsColumns.ThemeFormat.BodyFont = New System.Drawing.Font("Tahoma", 8.0!)
        Me.xptbsRowsColumns.ThemeFormat.BodyTextColor = System.Drawing.Color.FromArgb(CType(CType(33, Byte), Integer), CType(CType(93, Byte), Integer), CType(CType(198, Byte), Integer))
        Me.xptbsRowsColumns.ThemeFormat.BorderColor = System.Drawing.Color.White
        Me.xptbsRowsColumns.ThemeFormat.ChevronDown = CType(resources.GetObject("resource.ChevronDown3"), System.Drawing.Bitmap)
        Me.xptbsRowsColumns.ThemeFormat.ChevronDownHighlight = CType(resources.GetObject("resource.ChevronDownHighlight3"), System.Drawing.Bitmap)
        Me.xptbsRowsColumns.ThemeFormat.ChevronUp = CType(resources.GetObject("resource.ChevronUp3"), System.Drawing.Bitmap)
        Me.xptbsRowsColumns.ThemeFormat.ChevronUpHighlight = CType(resources.GetObject("resource.ChevronUpHighlight3"), System.Drawing.Bitmap)
        Me.xptbsRowsColumns.ThemeFormat.HeaderFont = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Bold)
        Me.xptbsRowsColumns.ThemeFormat.HeaderTextColor = System.Drawing.Color.Black
        Me.xptbsRowsColumns.ThemeFormat.HeaderTextHighlightColor = System.Drawing.Color.Gray
        Me.xptbsRowsColumns.ThemeFormat.LeftHeaderColor = System.Drawing.Color.White
        Me.xptbsRowsColumns.ThemeFormat.RightHeaderColor = System.Drawing.Color.FromArgb(CType(CType(208, Byte), Integer), CType(CType(208, Byte), Integer), CType(CType(208, Byte), Integer))
        '
        'xptbsThemeLegend
        '
        Me.xptbsThemeLegend.BackColor = System.Drawing.Color.Transparent
        Me.xptbsThemeLegend.BackgroundImage = CType(resources.GetObject("xptbsThemeLegend.BackgroundImage"), System.Drawing.Image)
        Me.xptbsThemeLegend.Controls.Add(Me.pnlLegendMain)
        Me.xptbsThemeLegend.Dock = System.Windows.Forms.DockStyle.Top
        Me.xptbsThemeLegend.HeaderText = "Themes"
        Me.xptbsThemeLegend.Icon = CType(resources.GetObject("xptbsThemeLegend.Icon"), System.Drawing.Icon)
        Me.xptbsThemeLegend.Location = New System.Drawing.Point(5, 47)
        Me.xptbsThemeLegend.Name = "xptbsThemeLegend"
        Me.xptbsThemeLegend.Padding = New System.Windows.Forms.Padding(4, 44, 4, 4)
        Me.xptbsThemeLegend.Size = New System.Drawing.Size(148, 192)
        Me.xptbsThemeLegend.TabIndex = 3
        Me.xptbsThemeLegend.ThemeFormat.BodyColor = System.Drawing.Color.FromArgb(CType(CType(247, Byte), Integer), CType(CType(247, Byte), Integer), CType(CType(247, Byte), Integer))
        Me.xptbsThemeLegend.ThemeFormat.BodyFont = New System.Drawing.Font("Tahoma", 8.0!)
        Me.xptbsThemeLegend.ThemeFormat.BodyTextColor = System.Drawing.Color.FromArgb(CType(CType(33, Byte), Integer), CType(CType(93, Byte), Integer), CType(CType(198, Byte), Integer))
        Me.xptbsThemeLegend.ThemeFormat.BorderColor = System.Drawing.Color.White
        Me.xptbsThemeLegend.ThemeFormat.ChevronDown = CType(resources.GetObject("resource.ChevronDown4"), System.Drawing.Bitmap)
        Me.xptbsThemeLegend.ThemeFormat.ChevronDownHighlight = CType(resources.GetObject("resource.ChevronDownHighlight4"), System.Drawing.Bitmap)
        Me.xptbsThemeLegend.ThemeFormat.ChevronUp = CType(resources.GetObject("resource.ChevronUp4"), System.Drawing.Bitmap)
        Me.xptbsThemeLegend.ThemeFormat.ChevronUpHighlight = CType(resources.GetObject("resource.ChevronUpHighlight4"), System.Drawing.Bitmap)
        Me.xptbsThemeLegend.ThemeFormat.HeaderFont = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Bold)
        Me.xptbsThemeLegend.ThemeFormat.HeaderTextColor = System.Drawing.Color.Black
        Me.xptbsThemeLegend.ThemeFormat.HeaderTextHighlightColor = System.Drawing.Color.Gray
        Me.xptbsThemeLegend.ThemeFormat.LeftHeaderColor = System.Drawing.Color.White
        Me.xptbsThemeLegend.ThemeFormat.RightHeaderColor = System.Drawing.Color.FromArgb(CType(CType(208, Byte), Integer), CType(CType(208, Byte), Integer), CType(CType(208, Byte), Integer))
        '
        'pnlLegendMain
        '
        Me.pnlLegendMain.Controls.Add(Me.pnlThemeLegends)
        Me.pnlLegendMain.Controls.Add(Me.pnlLegendBottom)
        Me.pnlLegendMain.Controls.Add(Me.pnlLegendTop)
        Me.pnlLegendMain.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlLegendMain.Location = New System.Drawing.Point(4, 44)
        Me.pnlLegendMain.Name = "pnlLegendMain"
        Me.pnlLegendMain.Size = New System.Drawing.Size(140, 144)
        Me.pnlLegendMain.TabIndex = 3
        '
        'pnlThemeLegends
        '
        Me.pnlThemeLegends.AutoScroll = True
        Me.pnlThemeLegends.BackColor = System.Drawing.Color.FromArgb(CType(CType(232, Byte), Integer), CType(CType(232, Byte), Integer), CType(CType(232, Byte), Integer))
        Me.pnlThemeLegends.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlThemeLegends.Location = New System.Drawing.Point(0, 22)
        Me.pnlThemeLegends.Name = "pnlThemeLegends"
        Me.pnlThemeLegends.Size = New System.Drawing.Size(140, 100)
        Me.pnlThemeLegends.TabIndex = 2
        Me.pnlThemeLegends.Visible = False
        '
        'pnlLegendBottom
        '
        Me.pnlLegendBottom.BackColor = System.Drawing.Color.Gainsboro
        Me.pnlLegendBottom.Controls.Add(Me.picThemeEdit)
        Me.pnlLegendBottom.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pnlLegendBottom.Location = New System.Drawing.Point(0, 122)
        Me.pnlLegendBottom.Name = "pnlLegendBottom"
        Me.pnlLegendBottom.Size = New System.Drawing.Size(140, 22)
        Me.pnlLegendBottom.TabIndex = 4
        '
        'picThemeEdit
        '
        Me.picThemeEdit.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.picThemeEdit.BackColor1 = System.Drawing.Color.Transparent
        Me.picThemeEdit.BackColor2 = System.Drawing.Color.Transparent
        Me.picThemeEdit.BorderSelectedColor = System.Drawing.Color.Transparent
        Me.picThemeEdit.ClickColor1 = System.Drawing.Color.FromArgb(CType(CType(247, Byte), Integer), CType(CType(247, Byte), Integer), CType(CType(243, Byte), Integer))
        Me.picThemeEdit.ClickColor2 = System.Drawing.Color.FromArgb(CType(CType(247, Byte), Integer), CType(CType(247, Byte), Integer), CType(CType(243, Byte), Integer))
        Me.picThemeEdit.Cursor = System.Windows.Forms.Cursors.Hand
        Me.picThemeEdit.HoverColor1 = System.Drawing.Color.FromArgb(CType(CType(247, Byte), Integer), CType(CType(247, Byte), Integer), CType(CType(243, Byte), Integer))
        Me.picThemeEdit.HoverColor2 = System.Drawing.Color.FromArgb(CType(CType(247, Byte), Integer), CType(CType(247, Byte), Integer), CType(CType(243, Byte), Integer))
        Me.picThemeEdit.HoverForeColor = System.Drawing.Color.FromArgb(CType(CType(247, Byte), Integer), CType(CType(247, Byte), Integer), CType(CType(243, Byte), Integer))
        Me.picThemeEdit.Image = CType(resources.GetObject("picThemeEdit.Image"), System.Drawing.Image)
        Me.picThemeEdit.ImageAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.picThemeEdit.Location = New System.Drawing.Point(7, 3)
        Me.picThemeEdit.Name = "picThemeEdit"
        Me.picThemeEdit.SelectedColor1 = System.Drawing.Color.Transparent
        Me.picThemeEdit.SelectedColor2 = System.Drawing.Color.Transparent
        Me.picThemeEdit.SelectedHoverColor1 = System.Drawing.Color.Transparent
        Me.picThemeEdit.SelectedHoverColor2 = System.Drawing.Color.Transparent
        Me.picThemeEdit.Size = New System.Drawing.Size(19, 16)
        Me.picThemeEdit.TabIndex = 3
        Me.picThemeEdit.Visible = False
        '
        'pnlLegendTop
        '
        Me.pnlLegendTop.Controls.Add(Me.chkThemeApplyColor)
        Me.pnlLegendTop.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlLegendTop.Location = New System.Drawing.Point(0, 0)
        Me.pnlLegendTop.Name = "pnlLegendTop"
        Me.pnlLegendTop.Size = New System.Drawing.Size(140, 22)
        Me.pnlLegendTop.TabIndex = 3
        '
        'chkThemeApplyColor
        '
        Me.chkThemeApplyColor.AutoSize = True
        Me.chkThemeApplyColor.Location = New System.Drawing.Point(7, 4)
        Me.chkThemeApplyColor.Name = "chkThemeApplyColor"
        Me.chkThemeApplyColor.Size = New System.Drawing.Size(79, 17)
        Me.chkThemeApplyColor.TabIndex = 0
        Me.chkThemeApplyColor.Text = "Apply Color"
        Me.chkThemeApplyColor.UseVisualStyleBackColor = True
        '
        'xptbsWizard
        '
        Me.xptbsWizard.BackColor = System.Drawing.Color.Transparent
        Me.xptbsWizard.BackgroundImage = CType(resources.GetObject("xptbsWizard.BackgroundImage"), System.Drawing.Image)
        Me.xptbsWizard.Dock = System.Windows.Forms.DockStyle.Top
        Me.xptbsWizard.HeaderText = "Wizard"
        Me.xptbsWizard.Icon = CType(resources.GetObject("xptbsWizard.Icon"), System.Drawing.Icon)
        Me.xptbsWizard.Location = New System.Drawing.Point(5, 8)
        Me.xptbsWizard.Name = "xptbsWizard"
        Me.xptbsWizard.Padding = New System.Windows.Forms.Padding(4, 44, 4, 4)
        Me.xptbsWizard.Size = New System.Drawing.Size(148, 39)
        Me.xptbsWizard.TabIndex = 2
        Me.xptbsWizard.ThemeFormat.BodyColor = System.Drawing.Color.FromArgb(CType(CType(247, Byte), Integer), CType(CType(247, Byte), Integer), CType(CType(247, Byte), Integer))
        Me.xptbsWizard.ThemeFormat.BodyFont = New System.Drawing.Font("Tahoma", 8.0!)
        Me.xptbsWizard.ThemeFormat.BodyTextColor = System.Drawing.Color.FromArgb(CType(CType(33, Byte), Integer), CType(CType(93, Byte), Integer), CType(CType(198, Byte), Integer))
        Me.xptbsWizard.ThemeFormat.BorderColor = System.Drawing.Color.White
        Me.xptbsWizard.ThemeFormat.ChevronDown = CType(resources.GetObject("resource.ChevronDown5"), System.Drawing.Bitmap)
        Me.xptbsWizard.ThemeFormat.ChevronDownHighlight = CType(resources.GetObject("resource.ChevronDownHighlight5"), System.Drawing.Bitmap)
        Me.xptbsWizard.ThemeFormat.ChevronUp = CType(resources.GetObject("resource.ChevronUp5"), System.Drawing.Bitmap)
        Me.xptbsWizard.ThemeFormat.ChevronUpHighlight = CType(resources.GetObject("resource.ChevronUpHighlight5"), System.Drawing.Bitmap)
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
        Me.pnlTopBorder.Size = New System.Drawing.Size(148, 8)
        Me.pnlTopBorder.TabIndex = 0
        '
        'pnlLeftSpace
        '
        Me.pnlLeftSpace.BackgroundImage = CType(resources.GetObject("pnlLeftSpace.BackgroundImage"), System.Drawing.Image)
        Me.pnlLeftSpace.Dock = System.Windows.Forms.DockStyle.Left
        Me.pnlLeftSpace.Location = New System.Drawing.Point(0, 0)
        Me.pnlLeftSpace.Name = "pnlLeftSpace"
        Me.pnlLeftSpace.Size = New System.Drawing.Size(5, 733)
        Me.pnlLeftSpace.TabIndex = 1
        '
        'pnlRightBorder
        '
        Me.pnlRightBorder.BackgroundImage = CType(resources.GetObject("pnlRightBorder.BackgroundImage"), System.Drawing.Image)
        Me.pnlRightBorder.Dock = System.Windows.Forms.DockStyle.Right
        Me.pnlRightBorder.Location = New System.Drawing.Point(153, 0)
        Me.pnlRightBorder.Name = "pnlRightBorder"
        Me.pnlRightBorder.Size = New System.Drawing.Size(5, 733)
        Me.pnlRightBorder.TabIndex = 0
        '
        'pnlStep7
        '
        Me.pnlStep7.Controls.Add(Me.lstFiles)
        Me.pnlStep7.Controls.Add(Me.txtFileName)
        Me.pnlStep7.Controls.Add(Me.btnBrowse)
        Me.pnlStep7.Controls.Add(Me.txtGalleryLocation)
        Me.pnlStep7.Controls.Add(Me.lblGalleryLocation)
        Me.pnlStep7.Controls.Add(Me.lblPresentationName)
        Me.pnlStep7.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlStep7.Location = New System.Drawing.Point(0, 0)
        Me.pnlStep7.Name = "pnlStep7"
        Me.pnlStep7.Size = New System.Drawing.Size(842, 713)
        Me.pnlStep7.TabIndex = 6
        '
        'lstFiles
        '
        Me.lstFiles.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lstFiles.Location = New System.Drawing.Point(16, 104)
        Me.lstFiles.Name = "lstFiles"
        Me.lstFiles.Size = New System.Drawing.Size(817, 589)
        Me.lstFiles.TabIndex = 10
        '
        'txtFileName
        '
        Me.txtFileName.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtFileName.Location = New System.Drawing.Point(18, 76)
        Me.txtFileName.Name = "txtFileName"
        Me.txtFileName.Size = New System.Drawing.Size(814, 20)
        Me.txtFileName.TabIndex = 9
        '
        'btnBrowse
        '
        Me.btnBrowse.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnBrowse.BackColor = System.Drawing.SystemColors.Control
        Me.btnBrowse.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnBrowse.Location = New System.Drawing.Point(808, 30)
        Me.btnBrowse.Name = "btnBrowse"
        Me.btnBrowse.Size = New System.Drawing.Size(25, 21)
        Me.btnBrowse.TabIndex = 8
        Me.btnBrowse.Text = "..."
        Me.btnBrowse.UseVisualStyleBackColor = False
        '
        'txtGalleryLocation
        '
        Me.txtGalleryLocation.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtGalleryLocation.Location = New System.Drawing.Point(17, 29)
        Me.txtGalleryLocation.Name = "txtGalleryLocation"
        Me.txtGalleryLocation.Size = New System.Drawing.Size(785, 20)
        Me.txtGalleryLocation.TabIndex = 7
        '
        'lblGalleryLocation
        '
        Me.lblGalleryLocation.AutoSize = True
        Me.lblGalleryLocation.Location = New System.Drawing.Point(17, 12)
        Me.lblGalleryLocation.Name = "lblGalleryLocation"
        Me.lblGalleryLocation.Size = New System.Drawing.Size(83, 13)
        Me.lblGalleryLocation.TabIndex = 12
        Me.lblGalleryLocation.Text = "Gallery Location"
        '
        'lblPresentationName
        '
        Me.lblPresentationName.AutoSize = True
        Me.lblPresentationName.Location = New System.Drawing.Point(18, 59)
        Me.lblPresentationName.Name = "lblPresentationName"
        Me.lblPresentationName.Size = New System.Drawing.Size(97, 13)
        Me.lblPresentationName.TabIndex = 11
        Me.lblPresentationName.Text = "Presentation Name"
        '
        'chkh
        '
        Me.chkh.Location = New System.Drawing.Point(80, 3)
        Me.chkh.Name = "chkh"
        Me.chkh.Size = New System.Drawing.Size(152, 24)
        Me.chkh.TabIndex = 56
        Me.chkh.Text = "Row Arrangement"
        '
        'PictureBox3
        '
        Me.PictureBox3.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PictureBox3.BackColor = System.Drawing.Color.Transparent
        Me.PictureBox3.BackColor1 = System.Drawing.Color.Transparent
        Me.PictureBox3.BackColor2 = System.Drawing.Color.Transparent
        Me.PictureBox3.BorderHover = True
        Me.PictureBox3.BorderHoverColor = System.Drawing.Color.Gray
        Me.PictureBox3.BorderNormalColor = System.Drawing.Color.Transparent
        Me.PictureBox3.BorderSelectedColor = System.Drawing.Color.Gray
        Me.PictureBox3.ClickColor1 = System.Drawing.Color.Transparent
        Me.PictureBox3.ClickColor2 = System.Drawing.Color.Transparent
        Me.PictureBox3.Cursor = System.Windows.Forms.Cursors.Hand
        Me.PictureBox3.HoverColor1 = System.Drawing.Color.Transparent
        Me.PictureBox3.HoverColor2 = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.PictureBox3.ImageAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.PictureBox3.Location = New System.Drawing.Point(295, 51)
        Me.PictureBox3.Name = "PictureBox3"
        Me.PictureBox3.Size = New System.Drawing.Size(20, 20)
        Me.PictureBox3.TabIndex = 40
        '
        'PictureBox4
        '
        Me.PictureBox4.BackColor = System.Drawing.Color.Transparent
        Me.PictureBox4.BackColor2 = System.Drawing.Color.FromArgb(CType(CType(129, Byte), Integer), CType(CType(169, Byte), Integer), CType(CType(226, Byte), Integer))
        Me.PictureBox4.Cursor = System.Windows.Forms.Cursors.Hand
        Me.PictureBox4.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.PictureBox4.Location = New System.Drawing.Point(295, 107)
        Me.PictureBox4.Name = "PictureBox4"
        Me.PictureBox4.Size = New System.Drawing.Size(15, 25)
        Me.PictureBox4.TabIndex = 54
        '
        'ListView5
        '
        Me.ListView5.FullRowSelect = True
        Me.ListView5.Location = New System.Drawing.Point(151, 27)
        Me.ListView5.Name = "ListView5"
        Me.ListView5.Size = New System.Drawing.Size(135, 120)
        Me.ListView5.TabIndex = 53
        Me.ListView5.UseCompatibleStateImageBehavior = False
        Me.ListView5.View = System.Windows.Forms.View.Details
        '
        'ListView3
        '
        Me.ListView3.FullRowSelect = True
        Me.ListView3.Location = New System.Drawing.Point(7, 27)
        Me.ListView3.Name = "ListView3"
        Me.ListView3.Size = New System.Drawing.Size(135, 120)
        Me.ListView3.TabIndex = 52
        Me.ListView3.UseCompatibleStateImageBehavior = False
        Me.ListView3.View = System.Windows.Forms.View.Details
        '
        'pnlStep3
        '
        Me.pnlStep3.Controls.Add(Me.pnlColumnArrange)
        Me.pnlStep3.Controls.Add(Me.pnlIndiClassi)
        Me.pnlStep3.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlStep3.Location = New System.Drawing.Point(0, 0)
        Me.pnlStep3.Name = "pnlStep3"
        Me.pnlStep3.Padding = New System.Windows.Forms.Padding(16)
        Me.pnlStep3.Size = New System.Drawing.Size(842, 713)
        Me.pnlStep3.TabIndex = 7
        '
        'pnlColumnArrange
        '
        Me.pnlColumnArrange.Controls.Add(Me.chkColArrang)
        Me.pnlColumnArrange.Controls.Add(Me.lstColVal)
        Me.pnlColumnArrange.Controls.Add(Me.pnlColMove)
        Me.pnlColumnArrange.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlColumnArrange.Location = New System.Drawing.Point(16, 196)
        Me.pnlColumnArrange.Name = "pnlColumnArrange"
        Me.pnlColumnArrange.Size = New System.Drawing.Size(810, 501)
        Me.pnlColumnArrange.TabIndex = 77
        '
        'chkColArrang
        '
        Me.chkColArrang.Location = New System.Drawing.Point(0, 6)
        Me.chkColArrang.Name = "chkColArrang"
        Me.chkColArrang.Size = New System.Drawing.Size(288, 16)
        Me.chkColArrang.TabIndex = 76
        Me.chkColArrang.Text = "Column Arrangement"
        '
        'lstColVal
        '
        Me.lstColVal.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lstColVal.FullRowSelect = True
        Me.lstColVal.Location = New System.Drawing.Point(0, 27)
        Me.lstColVal.MultiSelect = False
        Me.lstColVal.Name = "lstColVal"
        Me.lstColVal.Size = New System.Drawing.Size(810, 474)
        Me.lstColVal.TabIndex = 19
        Me.lstColVal.UseCompatibleStateImageBehavior = False
        Me.lstColVal.View = System.Windows.Forms.View.Details
        '
        'pnlColMove
        '
        Me.pnlColMove.Controls.Add(Me.btnColUp)
        Me.pnlColMove.Controls.Add(Me.btncoldown)
        Me.pnlColMove.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlColMove.Location = New System.Drawing.Point(0, 0)
        Me.pnlColMove.Name = "pnlColMove"
        Me.pnlColMove.Size = New System.Drawing.Size(810, 27)
        Me.pnlColMove.TabIndex = 41
        '
        'btnColUp
        '
        Me.btnColUp.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnColUp.BackColor = System.Drawing.Color.Transparent
        Me.btnColUp.BackColor1 = System.Drawing.Color.Transparent
        Me.btnColUp.BackColor2 = System.Drawing.Color.Transparent
        Me.btnColUp.BorderHover = True
        Me.btnColUp.BorderHoverColor = System.Drawing.Color.Gray
        Me.btnColUp.BorderNormalColor = System.Drawing.Color.Transparent
        Me.btnColUp.BorderSelectedColor = System.Drawing.Color.Gray
        Me.btnColUp.ClickColor1 = System.Drawing.Color.Transparent
        Me.btnColUp.ClickColor2 = System.Drawing.Color.Transparent
        Me.btnColUp.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnColUp.HoverColor1 = System.Drawing.Color.Transparent
        Me.btnColUp.HoverColor2 = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.btnColUp.ImageAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnColUp.Location = New System.Drawing.Point(742, 3)
        Me.btnColUp.Name = "btnColUp"
        Me.btnColUp.Size = New System.Drawing.Size(20, 20)
        Me.btnColUp.TabIndex = 40
        '
        'btncoldown
        '
        Me.btncoldown.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btncoldown.BackColor = System.Drawing.Color.Transparent
        Me.btncoldown.BackColor1 = System.Drawing.Color.Transparent
        Me.btncoldown.BackColor2 = System.Drawing.Color.Transparent
        Me.btncoldown.BorderHover = True
        Me.btncoldown.BorderHoverColor = System.Drawing.Color.Gray
        Me.btncoldown.BorderNormalColor = System.Drawing.Color.Transparent
        Me.btncoldown.BorderSelectedColor = System.Drawing.Color.Gray
        Me.btncoldown.ClickColor1 = System.Drawing.Color.Transparent
        Me.btncoldown.ClickColor2 = System.Drawing.Color.Transparent
        Me.btncoldown.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btncoldown.HoverColor1 = System.Drawing.Color.Transparent
        Me.btncoldown.HoverColor2 = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.btncoldown.ImageAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btncoldown.Location = New System.Drawing.Point(767, 3)
        Me.btncoldown.Name = "btncoldown"
        Me.btncoldown.Size = New System.Drawing.Size(20, 20)
        Me.btncoldown.TabIndex = 40
        '
        'pnlIndiClassi
        '
        Me.pnlIndiClassi.Controls.Add(Me.pnlICLists)
        Me.pnlIndiClassi.Controls.Add(Me.pnlClassiMove)
        Me.pnlIndiClassi.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlIndiClassi.Location = New System.Drawing.Point(16, 16)
        Me.pnlIndiClassi.Name = "pnlIndiClassi"
        Me.pnlIndiClassi.Size = New System.Drawing.Size(810, 180)
        Me.pnlIndiClassi.TabIndex = 72
        '
        'pnlICLists
        '
        Me.pnlICLists.Controls.Add(Me.trvIC)
        Me.pnlICLists.Controls.Add(Me.spltClassi)
        Me.pnlICLists.Controls.Add(Me.lstClassi)
        Me.pnlICLists.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlICLists.Enabled = False
        Me.pnlICLists.Location = New System.Drawing.Point(0, 27)
        Me.pnlICLists.Name = "pnlICLists"
        Me.pnlICLists.Size = New System.Drawing.Size(810, 153)
        Me.pnlICLists.TabIndex = 78
        '
        'trvIC
        '
        Me.trvIC.AreaLevel = 0
        Me.trvIC.AreaTreeSortingType = GaltaRio.Lib.DI_LibBAL.Controls.TreeSelectionBAL.AreaTreeSortType.Level
        Me.trvIC.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.trvIC.DIUserPreference = Nothing
        Me.trvIC.Dock = System.Windows.Forms.DockStyle.Fill
        Me.trvIC.EnableContextMenu = False
        Me.trvIC.ICMaxTreeLevel = 0
        Me.trvIC.IndicatorClassificationType = GaltaRio.Lib.DI_LibDAL.Queries.ICType.Intervention
        Me.trvIC.IsAutoFill = False
        Me.trvIC.Location = New System.Drawing.Point(387, 0)
        Me.trvIC.Name = "trvIC"
        Me.trvIC.Size = New System.Drawing.Size(423, 153)
        Me.trvIC.TabIndex = 70
        '
        'spltClassi
        '
        Me.spltClassi.BackColor = System.Drawing.Color.FromArgb(CType(CType(236, Byte), Integer), CType(CType(233, Byte), Integer), CType(CType(216, Byte), Integer))
        Me.spltClassi.Location = New System.Drawing.Point(384, 0)
        Me.spltClassi.Name = "spltClassi"
        Me.spltClassi.Size = New System.Drawing.Size(3, 153)
        Me.spltClassi.TabIndex = 68
        Me.spltClassi.TabStop = False
        '
        'lstClassi
        '
        Me.lstClassi.BackColor = System.Drawing.Color.White
        Me.lstClassi.Dock = System.Windows.Forms.DockStyle.Left
        Me.lstClassi.FullRowSelect = True
        Me.lstClassi.HideSelection = False
        Me.lstClassi.Location = New System.Drawing.Point(0, 0)
        Me.lstClassi.MultiSelect = False
        Me.lstClassi.Name = "lstClassi"
        Me.lstClassi.Size = New System.Drawing.Size(384, 153)
        Me.lstClassi.TabIndex = 67
        Me.lstClassi.UseCompatibleStateImageBehavior = False
        Me.lstClassi.View = System.Windows.Forms.View.Details
        '
        'pnlClassiMove
        '
        Me.pnlClassiMove.Controls.Add(Me.cmbClassificationLevel)
        Me.pnlClassiMove.Controls.Add(Me.chkICArrang)
        Me.pnlClassiMove.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlClassiMove.Location = New System.Drawing.Point(0, 0)
        Me.pnlClassiMove.Name = "pnlClassiMove"
        Me.pnlClassiMove.Size = New System.Drawing.Size(810, 27)
        Me.pnlClassiMove.TabIndex = 70
        '
        'cmbClassificationLevel
        '
        Me.cmbClassificationLevel.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbClassificationLevel.FormattingEnabled = True
        Me.cmbClassificationLevel.Location = New System.Drawing.Point(386, 6)
        Me.cmbClassificationLevel.Name = "cmbClassificationLevel"
        Me.cmbClassificationLevel.Size = New System.Drawing.Size(61, 21)
        Me.cmbClassificationLevel.TabIndex = 77
        '
        'chkICArrang
        '
        Me.chkICArrang.Location = New System.Drawing.Point(0, 6)
        Me.chkICArrang.Name = "chkICArrang"
        Me.chkICArrang.Size = New System.Drawing.Size(288, 16)
        Me.chkICArrang.TabIndex = 74
        Me.chkICArrang.Text = "Indicator Classification Arrangement"
        '
        'pnlStep4
        '
        Me.pnlStep4.Controls.Add(Me.pnlRowSortSel)
        Me.pnlStep4.Controls.Add(Me.Splitter1)
        Me.pnlStep4.Controls.Add(Me.pnlRowSortAvl)
        Me.pnlStep4.Controls.Add(Me.pnlSortGrad2)
        Me.pnlStep4.Controls.Add(Me.pnlSortGrad1)
        Me.pnlStep4.Controls.Add(Me.pnlS4Top)
        Me.pnlStep4.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlStep4.Location = New System.Drawing.Point(0, 0)
        Me.pnlStep4.Name = "pnlStep4"
        Me.pnlStep4.Size = New System.Drawing.Size(842, 713)
        Me.pnlStep4.TabIndex = 78
        '
        'pnlRowSortSel
        '
        Me.pnlRowSortSel.Controls.Add(Me.lstRowsSortSel)
        Me.pnlRowSortSel.Controls.Add(Me.pnlRowSortSelGrad2)
        Me.pnlRowSortSel.Controls.Add(Me.pnlRowSortSelGrad1)
        Me.pnlRowSortSel.Controls.Add(Me.pnlRSSelTop)
        Me.pnlRowSortSel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlRowSortSel.Location = New System.Drawing.Point(353, 29)
        Me.pnlRowSortSel.Name = "pnlRowSortSel"
        Me.pnlRowSortSel.Size = New System.Drawing.Size(489, 684)
        Me.pnlRowSortSel.TabIndex = 67
        '
        'lstRowsSortSel
        '
        Me.lstRowsSortSel.BackColor = System.Drawing.Color.White
        Me.lstRowsSortSel.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.lstRowsSortSel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lstRowsSortSel.FullRowSelect = True
        Me.lstRowsSortSel.Location = New System.Drawing.Point(0, 29)
        Me.lstRowsSortSel.Name = "lstRowsSortSel"
        Me.lstRowsSortSel.Size = New System.Drawing.Size(489, 655)
        Me.lstRowsSortSel.TabIndex = 64
        Me.lstRowsSortSel.UseCompatibleStateImageBehavior = False
        Me.lstRowsSortSel.View = System.Windows.Forms.View.List
        '
        'pnlRowSortSelGrad2
        '
        Me.pnlRowSortSelGrad2.BackColor = System.Drawing.Color.DarkGray
        Me.pnlRowSortSelGrad2.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlRowSortSelGrad2.Location = New System.Drawing.Point(0, 28)
        Me.pnlRowSortSelGrad2.Name = "pnlRowSortSelGrad2"
        Me.pnlRowSortSelGrad2.Size = New System.Drawing.Size(489, 1)
        Me.pnlRowSortSelGrad2.TabIndex = 66
        '
        'pnlRowSortSelGrad1
        '
        Me.pnlRowSortSelGrad1.BackColor = System.Drawing.Color.DarkGray
        Me.pnlRowSortSelGrad1.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlRowSortSelGrad1.Location = New System.Drawing.Point(0, 27)
        Me.pnlRowSortSelGrad1.Name = "pnlRowSortSelGrad1"
        Me.pnlRowSortSelGrad1.Size = New System.Drawing.Size(489, 1)
        Me.pnlRowSortSelGrad1.TabIndex = 65
        '
        'pnlRSSelTop
        '
        Me.pnlRSSelTop.Controls.Add(Me.btnRowsSortSelMoveDown)
        Me.pnlRSSelTop.Controls.Add(Me.btnRowsSortSelMoveUp)
        Me.pnlRSSelTop.Controls.Add(Me.btnRowSortRemove)
        Me.pnlRSSelTop.Controls.Add(Me.btnRowSortRemoveAll)
        Me.pnlRSSelTop.Controls.Add(Me.lblRowSortSelHeader)
        Me.pnlRSSelTop.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlRSSelTop.Location = New System.Drawing.Point(0, 0)
        Me.pnlRSSelTop.Name = "pnlRSSelTop"
    End Sub

End Class
