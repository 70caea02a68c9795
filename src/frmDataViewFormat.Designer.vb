<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmDataViewFormat
    Inherits GaltaRio.UC.DI_UCRTLControl.RTLForm

    'Form overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Me.btnApply = New System.Windows.Forms.Button
        Me.btnCancel = New System.Windows.Forms.Button
        Me.btnOk = New System.Windows.Forms.Button
        Me.btnRestoreDefaults = New System.Windows.Forms.Button
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.ultraButtonOverrideFixedRowCellAppearance = New System.Windows.Forms.Button
        Me.ultraButtonOverrideFixedRowSelectorAppearance = New System.Windows.Forms.Button
        Me.ultraButtonOverrideFixedRowAppearance = New System.Windows.Forms.Button
        Me.ultraButtonSeparatorAppearance = New System.Windows.Forms.Button
        Me.btnGroupAppearance = New System.Windows.Forms.Button
        Me.btnGroupRowAppearance = New System.Windows.Forms.Button
        Me.btnRowAppearance = New System.Windows.Forms.Button
        Me.btnRowAlternateAppearance = New System.Windows.Forms.Button
        Me.btnActiveRowAppearance = New System.Windows.Forms.Button
        Me.btnRowSelectorAppearance = New System.Windows.Forms.Button
        Me.btnHeaderRowAppearance = New System.Windows.Forms.Button
        Me.btnMergedCellAppearance = New System.Windows.Forms.Button
        Me.btnCardRowAppearance = New System.Windows.Forms.Button
        Me.btnCardRowHEaderAppearance = New System.Windows.Forms.Button
        Me.btnCardCaptionAppearance = New System.Windows.Forms.Button
        Me.btnCardAreaAppearance = New System.Windows.Forms.Button
        Me.RtlTabControl1 = New GaltaRio.UC.DI_UCRTLControl.RTLTabControl
        Me.TabPage1 = New System.Windows.Forms.TabPage
        Me.lblRow = New System.Windows.Forms.Label
        Me.lblInterfaceLanguage = New System.Windows.Forms.Label
        Me.ultraNumericEditorSeparatorHeight = New System.Windows.Forms.NumericUpDown
        Me.lblSeperatorHeight = New System.Windows.Forms.Label
        Me.ultraCheckEditorSeparator = New System.Windows.Forms.CheckBox
        Me.lblFixedRowSortOrder = New System.Windows.Forms.Label
        Me.lblFixedRowIndicator = New System.Windows.Forms.Label
        Me.lblFixedRowStyle = New System.Windows.Forms.Label
        Me.ultraComboEditorOverrideFixedRowStyle = New System.Windows.Forms.ComboBox
        Me.ultraComboEditorOverrideFixedRowSortOrder = New System.Windows.Forms.ComboBox
        Me.ultraComboEditorOverrideFixedRowIndicator = New System.Windows.Forms.ComboBox
        Me.TabPage2 = New System.Windows.Forms.TabPage
        Me.RtlTabControl2 = New GaltaRio.UC.DI_UCRTLControl.RTLTabControl
        Me.TabPage8 = New System.Windows.Forms.TabPage
        Me.lblRowAppearance = New System.Windows.Forms.Label
        Me.lblRowSpacingBefore = New System.Windows.Forms.Label
        Me.trbRowSpacingBefore = New System.Windows.Forms.TrackBar
        Me.TabPage6 = New System.Windows.Forms.TabPage
        Me.lblSelectorAppearance = New System.Windows.Forms.Label
        Me.lblSelectorRow = New System.Windows.Forms.Label
        Me.lblSelectorStyle = New System.Windows.Forms.Label
        Me.lblRowSelectorNumStyle = New System.Windows.Forms.Label
        Me.cmbRowSelectorNumStyle = New System.Windows.Forms.ComboBox
        Me.cmbRowSelectorStyle = New System.Windows.Forms.ComboBox
        Me.lblSelectorWidth = New System.Windows.Forms.Label
        Me.trkRowNumbers_RowSelectorWidth = New System.Windows.Forms.TrackBar
        Me.TabPage7 = New System.Windows.Forms.TabPage
        Me.lblHeaderAppearance = New System.Windows.Forms.Label
        Me.lblHeaderStyle = New System.Windows.Forms.Label
        Me.cmbHeaderRowStyle = New System.Windows.Forms.ComboBox
        Me.TabPage3 = New System.Windows.Forms.TabPage
        Me.lblMergeCells = New System.Windows.Forms.Label
        Me.cmbMergeCells = New System.Windows.Forms.ComboBox
        Me.TabPage4 = New System.Windows.Forms.TabPage
        Me.lblCardViewAppearance = New System.Windows.Forms.Label
        Me.lblCardViewSettings = New System.Windows.Forms.Label
        Me.pgCardSettings = New System.Windows.Forms.PropertyGrid
        Me.lblCardViewStyle = New System.Windows.Forms.Label
        Me.liLooks = New System.Windows.Forms.ListBox
        Me.cmbCardCaptionField = New System.Windows.Forms.ComboBox
        Me.lblCardViewCaption = New System.Windows.Forms.Label
        Me.chkCardLayout = New System.Windows.Forms.CheckBox
        Me.RtlTabControl1.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        CType(Me.ultraNumericEditorSeparatorHeight, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabPage2.SuspendLayout()
        Me.RtlTabControl2.SuspendLayout()
        Me.TabPage8.SuspendLayout()
        CType(Me.trbRowSpacingBefore, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabPage6.SuspendLayout()
        CType(Me.trkRowNumbers_RowSelectorWidth, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabPage7.SuspendLayout()
        Me.TabPage3.SuspendLayout()
        Me.TabPage4.SuspendLayout()
        Me.SuspendLayout()
        '
        'btnApply
        '
        Me.btnApply.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnApply.Enabled = False
        Me.btnApply.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnApply.Location = New System.Drawing.Point(384, 392)
        Me.btnApply.Name = "btnApply"
        Me.btnApply.Size = New System.Drawing.Size(74, 21)
        Me.btnApply.TabIndex = 32
        Me.btnApply.Text = "&Apply"
        Me.ToolTip1.SetToolTip(Me.btnApply, "Apply")
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnCancel.Location = New System.Drawing.Point(304, 392)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(74, 21)
        Me.btnCancel.TabIndex = 31
        Me.btnCancel.Text = "&Cancel"
        Me.ToolTip1.SetToolTip(Me.btnCancel, "Cancel")
        '
        'btnOk
        '
        Me.btnOk.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnOk.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnOk.Location = New System.Drawing.Point(224, 392)
        Me.btnOk.Name = "btnOk"
        Me.btnOk.Size = New System.Drawing.Size(74, 21)
        Me.btnOk.TabIndex = 30
        Me.btnOk.Text = "&OK"
        Me.ToolTip1.SetToolTip(Me.btnOk, "OK")
        '
        'btnRestoreDefaults
        '
        Me.btnRestoreDefaults.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnRestoreDefaults.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnRestoreDefaults.Location = New System.Drawing.Point(15, 392)
        Me.btnRestoreDefaults.Name = "btnRestoreDefaults"
        Me.btnRestoreDefaults.Size = New System.Drawing.Size(103, 21)
        Me.btnRestoreDefaults.TabIndex = 33
        Me.btnRestoreDefaults.Text = "&Restore Defaults"
        Me.ToolTip1.SetToolTip(Me.btnRestoreDefaults, "Restore Defaults")
        '
        'ultraButtonOverrideFixedRowCellAppearance
        '
        Me.ultraButtonOverrideFixedRowCellAppearance.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.ultraButtonOverrideFixedRowCellAppearance.Location = New System.Drawing.Point(19, 233)
        Me.ultraButtonOverrideFixedRowCellAppearance.Name = "ultraButtonOverrideFixedRowCellAppearance"
        Me.ultraButtonOverrideFixedRowCellAppearance.Size = New System.Drawing.Size(150, 23)
        Me.ultraButtonOverrideFixedRowCellAppearance.TabIndex = 5
        Me.ultraButtonOverrideFixedRowCellAppearance.Text = "Cell"
        Me.ToolTip1.SetToolTip(Me.ultraButtonOverrideFixedRowCellAppearance, "Cell")
        '
        'ultraButtonOverrideFixedRowSelectorAppearance
        '
        Me.ultraButtonOverrideFixedRowSelectorAppearance.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.ultraButtonOverrideFixedRowSelectorAppearance.Location = New System.Drawing.Point(19, 208)
        Me.ultraButtonOverrideFixedRowSelectorAppearance.Name = "ultraButtonOverrideFixedRowSelectorAppearance"
        Me.ultraButtonOverrideFixedRowSelectorAppearance.Size = New System.Drawing.Size(150, 23)
        Me.ultraButtonOverrideFixedRowSelectorAppearance.TabIndex = 4
        Me.ultraButtonOverrideFixedRowSelectorAppearance.Text = "Selector"
        Me.ToolTip1.SetToolTip(Me.ultraButtonOverrideFixedRowSelectorAppearance, "Selector")
        '
        'ultraButtonOverrideFixedRowAppearance
        '
        Me.ultraButtonOverrideFixedRowAppearance.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.ultraButtonOverrideFixedRowAppearance.Location = New System.Drawing.Point(19, 183)
        Me.ultraButtonOverrideFixedRowAppearance.Name = "ultraButtonOverrideFixedRowAppearance"
        Me.ultraButtonOverrideFixedRowAppearance.Size = New System.Drawing.Size(150, 23)
        Me.ultraButtonOverrideFixedRowAppearance.TabIndex = 3
        Me.ultraButtonOverrideFixedRowAppearance.Text = "Row"
        Me.ToolTip1.SetToolTip(Me.ultraButtonOverrideFixedRowAppearance, "Row")
        '
        'ultraButtonSeparatorAppearance
        '
        Me.ultraButtonSeparatorAppearance.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.ultraButtonSeparatorAppearance.Location = New System.Drawing.Point(40, 278)
        Me.ultraButtonSeparatorAppearance.Name = "ultraButtonSeparatorAppearance"
        Me.ultraButtonSeparatorAppearance.Size = New System.Drawing.Size(150, 23)
        Me.ultraButtonSeparatorAppearance.TabIndex = 7
        Me.ultraButtonSeparatorAppearance.Text = "Separator"
        Me.ToolTip1.SetToolTip(Me.ultraButtonSeparatorAppearance, "Separator")
        '
        'btnGroupAppearance
        '
        Me.btnGroupAppearance.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnGroupAppearance.Location = New System.Drawing.Point(19, 140)
        Me.btnGroupAppearance.Name = "btnGroupAppearance"
        Me.btnGroupAppearance.Size = New System.Drawing.Size(150, 23)
        Me.btnGroupAppearance.TabIndex = 40
        Me.btnGroupAppearance.Text = "Group Column Header"
        Me.ToolTip1.SetToolTip(Me.btnGroupAppearance, "Group Column Header")
        '
        'btnGroupRowAppearance
        '
        Me.btnGroupRowAppearance.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnGroupRowAppearance.Location = New System.Drawing.Point(19, 116)
        Me.btnGroupRowAppearance.Name = "btnGroupRowAppearance"
        Me.btnGroupRowAppearance.Size = New System.Drawing.Size(150, 23)
        Me.btnGroupRowAppearance.TabIndex = 39
        Me.btnGroupRowAppearance.Text = "Group Row Header"
        Me.ToolTip1.SetToolTip(Me.btnGroupRowAppearance, "Group Row Header")
        '
        'btnRowAppearance
        '
        Me.btnRowAppearance.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnRowAppearance.Location = New System.Drawing.Point(19, 41)
        Me.btnRowAppearance.Name = "btnRowAppearance"
        Me.btnRowAppearance.Size = New System.Drawing.Size(150, 23)
        Me.btnRowAppearance.TabIndex = 37
        Me.btnRowAppearance.Text = "Row"
        Me.ToolTip1.SetToolTip(Me.btnRowAppearance, "Row")
        '
        'btnRowAlternateAppearance
        '
        Me.btnRowAlternateAppearance.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnRowAlternateAppearance.Location = New System.Drawing.Point(19, 66)
        Me.btnRowAlternateAppearance.Name = "btnRowAlternateAppearance"
        Me.btnRowAlternateAppearance.Size = New System.Drawing.Size(150, 23)
        Me.btnRowAlternateAppearance.TabIndex = 38
        Me.btnRowAlternateAppearance.Text = "Alternate Row"
        Me.ToolTip1.SetToolTip(Me.btnRowAlternateAppearance, "Alternate Row")
        '
        'btnActiveRowAppearance
        '
        Me.btnActiveRowAppearance.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnActiveRowAppearance.Location = New System.Drawing.Point(19, 91)
        Me.btnActiveRowAppearance.Name = "btnActiveRowAppearance"
        Me.btnActiveRowAppearance.Size = New System.Drawing.Size(150, 23)
        Me.btnActiveRowAppearance.TabIndex = 32
        Me.btnActiveRowAppearance.Text = "Active Row"
        Me.ToolTip1.SetToolTip(Me.btnActiveRowAppearance, "Active Row")
        '
        'btnRowSelectorAppearance
        '
        Me.btnRowSelectorAppearance.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnRowSelectorAppearance.Location = New System.Drawing.Point(19, 146)
        Me.btnRowSelectorAppearance.Name = "btnRowSelectorAppearance"
        Me.btnRowSelectorAppearance.Size = New System.Drawing.Size(150, 23)
        Me.btnRowSelectorAppearance.TabIndex = 33
        Me.btnRowSelectorAppearance.Text = "Row Selector"
        Me.ToolTip1.SetToolTip(Me.btnRowSelectorAppearance, "Row Selector")
        '
        'btnHeaderRowAppearance
        '
        Me.btnHeaderRowAppearance.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnHeaderRowAppearance.Location = New System.Drawing.Point(19, 87)
        Me.btnHeaderRowAppearance.Name = "btnHeaderRowAppearance"
        Me.btnHeaderRowAppearance.Size = New System.Drawing.Size(150, 23)
        Me.btnHeaderRowAppearance.TabIndex = 34
        Me.btnHeaderRowAppearance.Text = "Header Row Appearance"
        Me.ToolTip1.SetToolTip(Me.btnHeaderRowAppearance, "Header Row Appearance")
        '
        'btnMergedCellAppearance
        '
        Me.btnMergedCellAppearance.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnMergedCellAppearance.Location = New System.Drawing.Point(19, 62)
        Me.btnMergedCellAppearance.Name = "btnMergedCellAppearance"
        Me.btnMergedCellAppearance.Size = New System.Drawing.Size(150, 23)
        Me.btnMergedCellAppearance.TabIndex = 34
        Me.btnMergedCellAppearance.Text = "Appearance"
        Me.ToolTip1.SetToolTip(Me.btnMergedCellAppearance, "Appearance")
        '
        'btnCardRowAppearance
        '
        Me.btnCardRowAppearance.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnCardRowAppearance.Location = New System.Drawing.Point(16, 310)
        Me.btnCardRowAppearance.Name = "btnCardRowAppearance"
        Me.btnCardRowAppearance.Size = New System.Drawing.Size(150, 23)
        Me.btnCardRowAppearance.TabIndex = 45
        Me.btnCardRowAppearance.Text = "Row"
        Me.ToolTip1.SetToolTip(Me.btnCardRowAppearance, "Row")
        '
        'btnCardRowHEaderAppearance
        '
        Me.btnCardRowHEaderAppearance.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnCardRowHEaderAppearance.Location = New System.Drawing.Point(16, 287)
        Me.btnCardRowHEaderAppearance.Name = "btnCardRowHEaderAppearance"
        Me.btnCardRowHEaderAppearance.Size = New System.Drawing.Size(150, 23)
        Me.btnCardRowHEaderAppearance.TabIndex = 44
        Me.btnCardRowHEaderAppearance.Text = "Header"
        Me.ToolTip1.SetToolTip(Me.btnCardRowHEaderAppearance, "Header")
        '
        'btnCardCaptionAppearance
        '
        Me.btnCardCaptionAppearance.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnCardCaptionAppearance.Location = New System.Drawing.Point(16, 263)
        Me.btnCardCaptionAppearance.Name = "btnCardCaptionAppearance"
        Me.btnCardCaptionAppearance.Size = New System.Drawing.Size(150, 23)
        Me.btnCardCaptionAppearance.TabIndex = 43
        Me.btnCardCaptionAppearance.Text = "Caption"
        Me.ToolTip1.SetToolTip(Me.btnCardCaptionAppearance, "Caption")
        '
        'btnCardAreaAppearance
        '
        Me.btnCardAreaAppearance.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnCardAreaAppearance.Location = New System.Drawing.Point(16, 239)
        Me.btnCardAreaAppearance.Name = "btnCardAreaAppearance"
        Me.btnCardAreaAppearance.Size = New System.Drawing.Size(150, 23)
        Me.btnCardAreaAppearance.TabIndex = 42
        Me.btnCardAreaAppearance.Text = "Area"
        Me.ToolTip1.SetToolTip(Me.btnCardAreaAppearance, "Area")
        '
        'RtlTabControl1
        '
        Me.RtlTabControl1.Controls.Add(Me.TabPage1)
        Me.RtlTabControl1.Controls.Add(Me.TabPage2)
        Me.RtlTabControl1.Controls.Add(Me.TabPage3)
        Me.RtlTabControl1.Controls.Add(Me.TabPage4)
        Me.RtlTabControl1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.RtlTabControl1.Location = New System.Drawing.Point(15, 7)
        Me.RtlTabControl1.Name = "RtlTabControl1"
        Me.RtlTabControl1.SelectedIndex = 0
        Me.RtlTabControl1.Size = New System.Drawing.Size(449, 377)
        Me.RtlTabControl1.TabIndex = 29
        '
        'TabPage1
        '
        Me.TabPage1.BackColor = System.Drawing.Color.FromArgb(CType(CType(251, Byte), Integer), CType(CType(251, Byte), Integer), CType(CType(252, Byte), Integer))
        Me.TabPage1.Controls.Add(Me.lblRow)
        Me.TabPage1.Controls.Add(Me.lblInterfaceLanguage)
        Me.TabPage1.Controls.Add(Me.ultraNumericEditorSeparatorHeight)
        Me.TabPage1.Controls.Add(Me.lblSeperatorHeight)
        Me.TabPage1.Controls.Add(Me.ultraCheckEditorSeparator)
        Me.TabPage1.Controls.Add(Me.lblFixedRowSortOrder)
        Me.TabPage1.Controls.Add(Me.lblFixedRowIndicator)
        Me.TabPage1.Controls.Add(Me.lblFixedRowStyle)
        Me.TabPage1.Controls.Add(Me.ultraComboEditorOverrideFixedRowStyle)
        Me.TabPage1.Controls.Add(Me.ultraButtonOverrideFixedRowCellAppearance)
        Me.TabPage1.Controls.Add(Me.ultraComboEditorOverrideFixedRowSortOrder)
        Me.TabPage1.Controls.Add(Me.ultraButtonOverrideFixedRowSelectorAppearance)
        Me.TabPage1.Controls.Add(Me.ultraComboEditorOverrideFixedRowIndicator)
        Me.TabPage1.Controls.Add(Me.ultraButtonOverrideFixedRowAppearance)
        Me.TabPage1.Controls.Add(Me.ultraButtonSeparatorAppearance)
        Me.TabPage1.Location = New System.Drawing.Point(4, 22)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage1.Size = New System.Drawing.Size(441, 351)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Text = "#Fixed Rows"
        Me.TabPage1.UseVisualStyleBackColor = True
        '
        'lblRow
        '
        Me.lblRow.AutoSize = True
        Me.lblRow.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblRow.Location = New System.Drawing.Point(16, 19)
        Me.lblRow.Name = "lblRow"
        Me.lblRow.Size = New System.Drawing.Size(44, 13)
        Me.lblRow.TabIndex = 61
        Me.lblRow.Text = "# Row"
        '
        'lblInterfaceLanguage
        '
        Me.lblInterfaceLanguage.AutoSize = True
        Me.lblInterfaceLanguage.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblInterfaceLanguage.Location = New System.Drawing.Point(16, 164)
        Me.lblInterfaceLanguage.Name = "lblInterfaceLanguage"
        Me.lblInterfaceLanguage.Size = New System.Drawing.Size(87, 13)
        Me.lblInterfaceLanguage.TabIndex = 60
        Me.lblInterfaceLanguage.Text = "# Appearance"
        '
        'ultraNumericEditorSeparatorHeight
        '
        Me.ultraNumericEditorSeparatorHeight.Location = New System.Drawing.Point(40, 321)
        Me.ultraNumericEditorSeparatorHeight.Maximum = New Decimal(New Integer() {10, 0, 0, 0})
        Me.ultraNumericEditorSeparatorHeight.Minimum = New Decimal(New Integer() {1, 0, 0, -2147483648})
        Me.ultraNumericEditorSeparatorHeight.Name = "ultraNumericEditorSeparatorHeight"
        Me.ultraNumericEditorSeparatorHeight.Size = New System.Drawing.Size(94, 20)
        Me.ultraNumericEditorSeparatorHeight.TabIndex = 8
        Me.ultraNumericEditorSeparatorHeight.Value = New Decimal(New Integer() {1, 0, 0, -2147483648})
        '
        'lblSeperatorHeight
        '
        Me.lblSeperatorHeight.AutoSize = True
        Me.lblSeperatorHeight.Location = New System.Drawing.Point(37, 304)
        Me.lblSeperatorHeight.Name = "lblSeperatorHeight"
        Me.lblSeperatorHeight.Size = New System.Drawing.Size(48, 13)
        Me.lblSeperatorHeight.TabIndex = 33
        Me.lblSeperatorHeight.Text = "# Height"
        '
        'ultraCheckEditorSeparator
        '
        Me.ultraCheckEditorSeparator.AutoSize = True
        Me.ultraCheckEditorSeparator.Location = New System.Drawing.Point(19, 259)
        Me.ultraCheckEditorSeparator.Name = "ultraCheckEditorSeparator"
        Me.ultraCheckEditorSeparator.Size = New System.Drawing.Size(177, 17)
        Me.ultraCheckEditorSeparator.TabIndex = 6
        Me.ultraCheckEditorSeparator.Text = "# Display Fixed Rows Separator"
        Me.ultraCheckEditorSeparator.UseVisualStyleBackColor = True
        '
        'lblFixedRowSortOrder
        '
        Me.lblFixedRowSortOrder.AutoSize = True
        Me.lblFixedRowSortOrder.Location = New System.Drawing.Point(16, 122)
        Me.lblFixedRowSortOrder.Name = "lblFixedRowSortOrder"
        Me.lblFixedRowSortOrder.Size = New System.Drawing.Size(36, 13)
        Me.lblFixedRowSortOrder.TabIndex = 31
        Me.lblFixedRowSortOrder.Text = "# Sort"
        '
        'lblFixedRowIndicator
        '
        Me.lblFixedRowIndicator.AutoSize = True
        Me.lblFixedRowIndicator.Location = New System.Drawing.Point(16, 80)
        Me.lblFixedRowIndicator.Name = "lblFixedRowIndicator"
        Me.lblFixedRowIndicator.Size = New System.Drawing.Size(56, 13)
        Me.lblFixedRowIndicator.TabIndex = 30
        Me.lblFixedRowIndicator.Text = "# Selector"
        '
        'lblFixedRowStyle
        '
        Me.lblFixedRowStyle.AutoSize = True
        Me.lblFixedRowStyle.Location = New System.Drawing.Point(16, 38)
        Me.lblFixedRowStyle.Name = "lblFixedRowStyle"
        Me.lblFixedRowStyle.Size = New System.Drawing.Size(40, 13)
        Me.lblFixedRowStyle.TabIndex = 29
        Me.lblFixedRowStyle.Text = "# Style"
        '
        'ultraComboEditorOverrideFixedRowStyle
        '
        Me.ultraComboEditorOverrideFixedRowStyle.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ultraComboEditorOverrideFixedRowStyle.Location = New System.Drawing.Point(17, 55)
        Me.ultraComboEditorOverrideFixedRowStyle.Name = "ultraComboEditorOverrideFixedRowStyle"
        Me.ultraComboEditorOverrideFixedRowStyle.Size = New System.Drawing.Size(181, 21)
        Me.ultraComboEditorOverrideFixedRowStyle.TabIndex = 0
        '
        'ultraComboEditorOverrideFixedRowSortOrder
        '
        Me.ultraComboEditorOverrideFixedRowSortOrder.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ultraComboEditorOverrideFixedRowSortOrder.Location = New System.Drawing.Point(17, 139)
        Me.ultraComboEditorOverrideFixedRowSortOrder.Name = "ultraComboEditorOverrideFixedRowSortOrder"
        Me.ultraComboEditorOverrideFixedRowSortOrder.Size = New System.Drawing.Size(181, 21)
        Me.ultraComboEditorOverrideFixedRowSortOrder.TabIndex = 2
        '
        'ultraComboEditorOverrideFixedRowIndicator
        '
        Me.ultraComboEditorOverrideFixedRowIndicator.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ultraComboEditorOverrideFixedRowIndicator.Location = New System.Drawing.Point(17, 97)
        Me.ultraComboEditorOverrideFixedRowIndicator.Name = "ultraComboEditorOverrideFixedRowIndicator"
        Me.ultraComboEditorOverrideFixedRowIndicator.Size = New System.Drawing.Size(181, 21)
        Me.ultraComboEditorOverrideFixedRowIndicator.TabIndex = 1
        '
        'TabPage2
        '
        Me.TabPage2.BackColor = System.Drawing.Color.FromArgb(CType(CType(251, Byte), Integer), CType(CType(251, Byte), Integer), CType(CType(252, Byte), Integer))
        Me.TabPage2.Controls.Add(Me.RtlTabControl2)
        Me.TabPage2.Location = New System.Drawing.Point(4, 22)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage2.Size = New System.Drawing.Size(441, 351)
        Me.TabPage2.TabIndex = 1
        Me.TabPage2.Text = "# Rows"
        Me.TabPage2.UseVisualStyleBackColor = True
        '
        'RtlTabControl2
        '
        Me.RtlTabControl2.Controls.Add(Me.TabPage8)
        Me.RtlTabControl2.Controls.Add(Me.TabPage6)
        Me.RtlTabControl2.Controls.Add(Me.TabPage7)
        Me.RtlTabControl2.Location = New System.Drawing.Point(16, 16)
        Me.RtlTabControl2.Name = "RtlTabControl2"
        Me.RtlTabControl2.SelectedIndex = 0
        Me.RtlTabControl2.Size = New System.Drawing.Size(419, 316)
        Me.RtlTabControl2.TabIndex = 43
        '
        'TabPage8
        '
        Me.TabPage8.BackColor = System.Drawing.Color.FromArgb(CType(CType(251, Byte), Integer), CType(CType(251, Byte), Integer), CType(CType(252, Byte), Integer))
        Me.TabPage8.Controls.Add(Me.lblRowAppearance)
        Me.TabPage8.Controls.Add(Me.lblRowSpacingBefore)
        Me.TabPage8.Controls.Add(Me.btnGroupAppearance)
        Me.TabPage8.Controls.Add(Me.trbRowSpacingBefore)
        Me.TabPage8.Controls.Add(Me.btnGroupRowAppearance)
        Me.TabPage8.Controls.Add(Me.btnRowAppearance)
        Me.TabPage8.Controls.Add(Me.btnRowAlternateAppearance)
        Me.TabPage8.Controls.Add(Me.btnActiveRowAppearance)
        Me.TabPage8.Location = New System.Drawing.Point(4, 22)
        Me.TabPage8.Name = "TabPage8"
        Me.TabPage8.Size = New System.Drawing.Size(411, 290)
        Me.TabPage8.TabIndex = 2
        Me.TabPage8.Text = "# Row"
        Me.TabPage8.UseVisualStyleBackColor = True
        '
        'lblRowAppearance
        '
        Me.lblRowAppearance.AutoSize = True
        Me.lblRowAppearance.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblRowAppearance.Location = New System.Drawing.Point(16, 19)
        Me.lblRowAppearance.Name = "lblRowAppearance"
        Me.lblRowAppearance.Size = New System.Drawing.Size(87, 13)
        Me.lblRowAppearance.TabIndex = 61
        Me.lblRowAppearance.Text = "# Appearance"
        '
        'lblRowSpacingBefore
        '
        Me.lblRowSpacingBefore.AutoSize = True
        Me.lblRowSpacingBefore.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblRowSpacingBefore.Location = New System.Drawing.Point(16, 176)
        Me.lblRowSpacingBefore.Name = "lblRowSpacingBefore"
        Me.lblRowSpacingBefore.Size = New System.Drawing.Size(65, 13)
        Me.lblRowSpacingBefore.TabIndex = 41
        Me.lblRowSpacingBefore.Text = "# Spacing"
        '
        'trbRowSpacingBefore
        '
        Me.trbRowSpacingBefore.AutoSize = False
        Me.trbRowSpacingBefore.Location = New System.Drawing.Point(19, 192)
        Me.trbRowSpacingBefore.Name = "trbRowSpacingBefore"
        Me.trbRowSpacingBefore.Size = New System.Drawing.Size(320, 42)
        Me.trbRowSpacingBefore.TabIndex = 42
        Me.trbRowSpacingBefore.TickStyle = System.Windows.Forms.TickStyle.None
        '
        'TabPage6
        '
        Me.TabPage6.BackColor = System.Drawing.Color.FromArgb(CType(CType(251, Byte), Integer), CType(CType(251, Byte), Integer), CType(CType(252, Byte), Integer))
        Me.TabPage6.Controls.Add(Me.lblSelectorAppearance)
        Me.TabPage6.Controls.Add(Me.lblSelectorRow)
        Me.TabPage6.Controls.Add(Me.lblSelectorStyle)
        Me.TabPage6.Controls.Add(Me.lblRowSelectorNumStyle)
        Me.TabPage6.Controls.Add(Me.cmbRowSelectorNumStyle)
        Me.TabPage6.Controls.Add(Me.cmbRowSelectorStyle)
        Me.TabPage6.Controls.Add(Me.btnRowSelectorAppearance)
        Me.TabPage6.Controls.Add(Me.lblSelectorWidth)
        Me.TabPage6.Controls.Add(Me.trkRowNumbers_RowSelectorWidth)
        Me.TabPage6.Location = New System.Drawing.Point(4, 22)
        Me.TabPage6.Name = "TabPage6"
        Me.TabPage6.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage6.Size = New System.Drawing.Size(411, 290)
        Me.TabPage6.TabIndex = 0
        Me.TabPage6.Text = "# Selector"
        Me.TabPage6.UseVisualStyleBackColor = True
        '
        'lblSelectorAppearance
        '
        Me.lblSelectorAppearance.AutoSize = True
        Me.lblSelectorAppearance.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSelectorAppearance.Location = New System.Drawing.Point(16, 130)
        Me.lblSelectorAppearance.Name = "lblSelectorAppearance"
        Me.lblSelectorAppearance.Size = New System.Drawing.Size(87, 13)
        Me.lblSelectorAppearance.TabIndex = 62
        Me.lblSelectorAppearance.Text = "# Appearance"
        '
        'lblSelectorRow
        '
        Me.lblSelectorRow.AutoSize = True
        Me.lblSelectorRow.Location = New System.Drawing.Point(16, 38)
        Me.lblSelectorRow.Name = "lblSelectorRow"
        Me.lblSelectorRow.Size = New System.Drawing.Size(39, 13)
        Me.lblSelectorRow.TabIndex = 34
        Me.lblSelectorRow.Text = "# Row"
        '
        'lblSelectorStyle
        '
        Me.lblSelectorStyle.AutoSize = True
        Me.lblSelectorStyle.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSelectorStyle.Location = New System.Drawing.Point(16, 19)
        Me.lblSelectorStyle.Name = "lblSelectorStyle"
        Me.lblSelectorStyle.Size = New System.Drawing.Size(47, 13)
        Me.lblSelectorStyle.TabIndex = 31
        Me.lblSelectorStyle.Text = "# Style"
        '
        'lblRowSelectorNumStyle
        '
        Me.lblRowSelectorNumStyle.AutoSize = True
        Me.lblRowSelectorNumStyle.Location = New System.Drawing.Point(16, 80)
        Me.lblRowSelectorNumStyle.Name = "lblRowSelectorNumStyle"
        Me.lblRowSelectorNumStyle.Size = New System.Drawing.Size(86, 13)
        Me.lblRowSelectorNumStyle.TabIndex = 0
        Me.lblRowSelectorNumStyle.Text = "Selector Number"
        '
        'cmbRowSelectorNumStyle
        '
        Me.cmbRowSelectorNumStyle.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbRowSelectorNumStyle.FormattingEnabled = True
        Me.cmbRowSelectorNumStyle.Location = New System.Drawing.Point(17, 99)
        Me.cmbRowSelectorNumStyle.Name = "cmbRowSelectorNumStyle"
        Me.cmbRowSelectorNumStyle.Size = New System.Drawing.Size(200, 21)
        Me.cmbRowSelectorNumStyle.TabIndex = 1
        '
        'cmbRowSelectorStyle
        '
        Me.cmbRowSelectorStyle.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbRowSelectorStyle.Location = New System.Drawing.Point(17, 56)
        Me.cmbRowSelectorStyle.Name = "cmbRowSelectorStyle"
        Me.cmbRowSelectorStyle.Size = New System.Drawing.Size(200, 21)
        Me.cmbRowSelectorStyle.TabIndex = 30
        '
        'lblSelectorWidth
        '
        Me.lblSelectorWidth.AutoSize = True
        Me.lblSelectorWidth.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSelectorWidth.Location = New System.Drawing.Point(16, 184)
        Me.lblSelectorWidth.Name = "lblSelectorWidth"
        Me.lblSelectorWidth.Size = New System.Drawing.Size(52, 13)
        Me.lblSelectorWidth.TabIndex = 3
        Me.lblSelectorWidth.Text = "# Width"
        '
        'trkRowNumbers_RowSelectorWidth
        '
        Me.trkRowNumbers_RowSelectorWidth.Location = New System.Drawing.Point(19, 200)
        Me.trkRowNumbers_RowSelectorWidth.Maximum = 60
        Me.trkRowNumbers_RowSelectorWidth.Name = "trkRowNumbers_RowSelectorWidth"
        Me.trkRowNumbers_RowSelectorWidth.Size = New System.Drawing.Size(320, 45)
        Me.trkRowNumbers_RowSelectorWidth.TabIndex = 2
        '
        'TabPage7
        '
        Me.TabPage7.BackColor = System.Drawing.Color.FromArgb(CType(CType(251, Byte), Integer), CType(CType(251, Byte), Integer), CType(CType(252, Byte), Integer))
        Me.TabPage7.Controls.Add(Me.lblHeaderAppearance)
        Me.TabPage7.Controls.Add(Me.lblHeaderStyle)
        Me.TabPage7.Controls.Add(Me.cmbHeaderRowStyle)
        Me.TabPage7.Controls.Add(Me.btnHeaderRowAppearance)
        Me.TabPage7.Location = New System.Drawing.Point(4, 22)
        Me.TabPage7.Name = "TabPage7"
        Me.TabPage7.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage7.Size = New System.Drawing.Size(411, 290)
        Me.TabPage7.TabIndex = 1
        Me.TabPage7.Text = "# Header"
        Me.TabPage7.UseVisualStyleBackColor = True
        '
        'lblHeaderAppearance
        '
        Me.lblHeaderAppearance.AutoSize = True
        Me.lblHeaderAppearance.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblHeaderAppearance.Location = New System.Drawing.Point(16, 71)
        Me.lblHeaderAppearance.Name = "lblHeaderAppearance"
        Me.lblHeaderAppearance.Size = New System.Drawing.Size(87, 13)
        Me.lblHeaderAppearance.TabIndex = 63
        Me.lblHeaderAppearance.Text = "# Appearance"
        '
        'lblHeaderStyle
        '
        Me.lblHeaderStyle.AutoSize = True
        Me.lblHeaderStyle.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblHeaderStyle.Location = New System.Drawing.Point(16, 19)
        Me.lblHeaderStyle.Name = "lblHeaderStyle"
        Me.lblHeaderStyle.Size = New System.Drawing.Size(47, 13)
        Me.lblHeaderStyle.TabIndex = 37
        Me.lblHeaderStyle.Text = "# Style"
        '
        'cmbHeaderRowStyle
        '
        Me.cmbHeaderRowStyle.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbHeaderRowStyle.Location = New System.Drawing.Point(19, 37)
        Me.cmbHeaderRowStyle.Name = "cmbHeaderRowStyle"
        Me.cmbHeaderRowStyle.Size = New System.Drawing.Size(200, 21)
        Me.cmbHeaderRowStyle.TabIndex = 35
        '
        'TabPage3
        '
        Me.TabPage3.Controls.Add(Me.btnMergedCellAppearance)
        Me.TabPage3.Controls.Add(Me.lblMergeCells)
        Me.TabPage3.Controls.Add(Me.cmbMergeCells)
        Me.TabPage3.Location = New System.Drawing.Point(4, 22)
        Me.TabPage3.Name = "TabPage3"
        Me.TabPage3.Size = New System.Drawing.Size(441, 351)
        Me.TabPage3.TabIndex = 2
        Me.TabPage3.Text = "# Cells"
        Me.TabPage3.UseVisualStyleBackColor = True
        '
        'lblMergeCells
        '
        Me.lblMergeCells.AutoSize = True
        Me.lblMergeCells.Location = New System.Drawing.Point(16, 19)
        Me.lblMergeCells.Name = "lblMergeCells"
        Me.lblMergeCells.Size = New System.Drawing.Size(72, 13)
        Me.lblMergeCells.TabIndex = 32
        Me.lblMergeCells.Text = "# Merge Cells"
        '
        'cmbMergeCells
        '
        Me.cmbMergeCells.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbMergeCells.FormattingEnabled = True
        Me.cmbMergeCells.Location = New System.Drawing.Point(17, 36)
        Me.cmbMergeCells.Name = "cmbMergeCells"
        Me.cmbMergeCells.Size = New System.Drawing.Size(206, 21)
        Me.cmbMergeCells.TabIndex = 33
        '
        'TabPage4
        '
        Me.TabPage4.Controls.Add(Me.lblCardViewAppearance)
        Me.TabPage4.Controls.Add(Me.btnCardRowAppearance)
        Me.TabPage4.Controls.Add(Me.btnCardRowHEaderAppearance)
        Me.TabPage4.Controls.Add(Me.btnCardCaptionAppearance)
        Me.TabPage4.Controls.Add(Me.btnCardAreaAppearance)
        Me.TabPage4.Controls.Add(Me.lblCardViewSettings)
        Me.TabPage4.Controls.Add(Me.pgCardSettings)
        Me.TabPage4.Controls.Add(Me.lblCardViewStyle)
        Me.TabPage4.Controls.Add(Me.liLooks)
        Me.TabPage4.Controls.Add(Me.cmbCardCaptionField)
        Me.TabPage4.Controls.Add(Me.lblCardViewCaption)
        Me.TabPage4.Controls.Add(Me.chkCardLayout)
        Me.TabPage4.Location = New System.Drawing.Point(4, 22)
        Me.TabPage4.Name = "TabPage4"
        Me.TabPage4.Size = New System.Drawing.Size(441, 351)
        Me.TabPage4.TabIndex = 3
        Me.TabPage4.Text = "# Card View"
        Me.TabPage4.UseVisualStyleBackColor = True
        '
        'lblCardViewAppearance
        '
        Me.lblCardViewAppearance.AutoSize = True
        Me.lblCardViewAppearance.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCardViewAppearance.Location = New System.Drawing.Point(13, 220)
        Me.lblCardViewAppearance.Name = "lblCardViewAppearance"
        Me.lblCardViewAppearance.Size = New System.Drawing.Size(87, 13)
        Me.lblCardViewAppearance.TabIndex = 62
        Me.lblCardViewAppearance.Text = "# Appearance"
        '
        'lblCardViewSettings
        '
        Me.lblCardViewSettings.AutoSize = True
        Me.lblCardViewSettings.Location = New System.Drawing.Point(220, 85)
        Me.lblCardViewSettings.Name = "lblCardViewSettings"
        Me.lblCardViewSettings.Size = New System.Drawing.Size(55, 13)
        Me.lblCardViewSettings.TabIndex = 41
        Me.lblCardViewSettings.Text = "# Settings"
        '
        'pgCardSettings
        '
        Me.pgCardSettings.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.pgCardSettings.Enabled = False
        Me.pgCardSettings.HelpVisible = False
        Me.pgCardSettings.LineColor = System.Drawing.SystemColors.ScrollBar
        Me.pgCardSettings.Location = New System.Drawing.Point(223, 102)
        Me.pgCardSettings.Name = "pgCardSettings"
        Me.pgCardSettings.PropertySort = System.Windows.Forms.PropertySort.Alphabetical
        Me.pgCardSettings.Size = New System.Drawing.Size(192, 108)
        Me.pgCardSettings.TabIndex = 40
        Me.pgCardSettings.ToolbarVisible = False
        '
        'lblCardViewStyle
        '
        Me.lblCardViewStyle.AutoSize = True
        Me.lblCardViewStyle.Location = New System.Drawing.Point(13, 85)
        Me.lblCardViewStyle.Name = "lblCardViewStyle"
        Me.lblCardViewStyle.Size = New System.Drawing.Size(40, 13)
        Me.lblCardViewStyle.TabIndex = 39
        Me.lblCardViewStyle.Text = "# Style"
        '
        'liLooks
        '
        Me.liLooks.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.liLooks.Enabled = False
        Me.liLooks.Items.AddRange(New Object() {"Default", "Traditional", "Fun With Gradients", "Fun With Gradients 2", "Fun With Gradients 3", "Corporate", "3D", "Conservative", "High Contrast - Green", "Borders", "Borders 2", "Borders 3", "Borders 4", "Borders 5", "Borders 6", "Borders 7", "Techno"})
        Me.liLooks.Location = New System.Drawing.Point(16, 102)
        Me.liLooks.Name = "liLooks"
        Me.liLooks.Size = New System.Drawing.Size(201, 108)
        Me.liLooks.TabIndex = 38
        '
        'cmbCardCaptionField
        '
        Me.cmbCardCaptionField.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbCardCaptionField.Enabled = False
        Me.cmbCardCaptionField.FormattingEnabled = True
        Me.cmbCardCaptionField.Items.AddRange(New Object() {"Indicator_Name", "Area_Name", "Unit_Name", "Subgroup_Val", "IC_Name", "TimePeriod"})
        Me.cmbCardCaptionField.Location = New System.Drawing.Point(16, 58)
        Me.cmbCardCaptionField.Name = "cmbCardCaptionField"
        Me.cmbCardCaptionField.Size = New System.Drawing.Size(399, 21)
        Me.cmbCardCaptionField.TabIndex = 37
        '
        'lblCardViewCaption
        '
        Me.lblCardViewCaption.AutoSize = True
        Me.lblCardViewCaption.Location = New System.Drawing.Point(13, 39)
        Me.lblCardViewCaption.Name = "lblCardViewCaption"
        Me.lblCardViewCaption.Size = New System.Drawing.Size(53, 13)
        Me.lblCardViewCaption.TabIndex = 36
        Me.lblCardViewCaption.Text = "# Caption"
        '
        'chkCardLayout
        '
        Me.chkCardLayout.AutoSize = True
        Me.chkCardLayout.Location = New System.Drawing.Point(16, 19)
        Me.chkCardLayout.Name = "chkCardLayout"
        Me.chkCardLayout.Size = New System.Drawing.Size(93, 17)
        Me.chkCardLayout.TabIndex = 35
        Me.chkCardLayout.Text = "# Card Layout"
        Me.chkCardLayout.UseVisualStyleBackColor = True
        '
        'frmDataViewFormat
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(478, 420)
        Me.ControlBox = False
        Me.Controls.Add(Me.btnRestoreDefaults)
        Me.Controls.Add(Me.btnApply)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnOk)
        Me.Controls.Add(Me.RtlTabControl1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.Name = "frmDataViewFormat"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Data View Format"
        Me.RtlTabControl1.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        Me.TabPage1.PerformLayout()
        CType(Me.ultraNumericEditorSeparatorHeight, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabPage2.ResumeLayout(False)
        Me.RtlTabControl2.ResumeLayout(False)
        Me.TabPage8.ResumeLayout(False)
        Me.TabPage8.PerformLayout()
        CType(Me.trbRowSpacingBefore, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabPage6.ResumeLayout(False)
        Me.TabPage6.PerformLayout()
        CType(Me.trkRowNumbers_RowSelectorWidth, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabPage7.ResumeLayout(False)
        Me.TabPage7.PerformLayout()
        Me.TabPage3.ResumeLayout(False)
        Me.TabPage3.PerformLayout()
        Me.TabPage4.ResumeLayout(False)
        Me.TabPage4.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents ultraButtonSeparatorAppearance As System.Windows.Forms.Button
    Friend WithEvents ultraButtonOverrideFixedRowAppearance As System.Windows.Forms.Button
    Friend WithEvents ultraButtonOverrideFixedRowSelectorAppearance As System.Windows.Forms.Button
    Friend WithEvents ultraButtonOverrideFixedRowCellAppearance As System.Windows.Forms.Button
    Friend WithEvents ultraComboEditorOverrideFixedRowSortOrder As System.Windows.Forms.ComboBox
    Friend WithEvents ultraComboEditorOverrideFixedRowStyle As System.Windows.Forms.ComboBox
    Friend WithEvents ultraComboEditorOverrideFixedRowIndicator As System.Windows.Forms.ComboBox
    Friend WithEvents RtlTabControl1 As GaltaRio.UC.DI_UCRTLControl.RTLTabControl
    Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage2 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage3 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage4 As System.Windows.Forms.TabPage
    Friend WithEvents lblFixedRowStyle As System.Windows.Forms.Label
    Friend WithEvents lblFixedRowSortOrder As System.Windows.Forms.Label
    Friend WithEvents lblFixedRowIndicator As System.Windows.Forms.Label
    Friend WithEvents btnApply As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents ultraCheckEditorSeparator As System.Windows.Forms.CheckBox
    Friend WithEvents ultraNumericEditorSeparatorHeight As System.Windows.Forms.NumericUpDown
    Friend WithEvents lblSeperatorHeight As System.Windows.Forms.Label
    Friend WithEvents btnRestoreDefaults As System.Windows.Forms.Button
    Friend WithEvents cmbRowSelectorNumStyle As System.Windows.Forms.ComboBox
    Friend WithEvents lblRowSelectorNumStyle As System.Windows.Forms.Label
    Friend WithEvents trkRowNumbers_RowSelectorWidth As System.Windows.Forms.TrackBar
    Friend WithEvents lblSelectorWidth As System.Windows.Forms.Label
    Friend WithEvents lblSelectorStyle As System.Windows.Forms.Label
    Friend WithEvents cmbRowSelectorStyle As System.Windows.Forms.ComboBox
    Friend WithEvents cmbMergeCells As System.Windows.Forms.ComboBox
    Friend WithEvents lblMergeCells As System.Windows.Forms.Label
    Friend WithEvents btnMergedCellAppearance As System.Windows.Forms.Button
    Friend WithEvents btnRowSelectorAppearance As System.Windows.Forms.Button
    Friend WithEvents btnActiveRowAppearance As System.Windows.Forms.Button
    Friend WithEvents btnHeaderRowAppearance As System.Windows.Forms.Button
    Friend WithEvents cmbHeaderRowStyle As System.Windows.Forms.ComboBox
    Friend WithEvents chkCardLayout As System.Windows.Forms.CheckBox
    Friend WithEvents lblCardViewCaption As System.Windows.Forms.Label
    Friend WithEvents cmbCardCaptionField As System.Windows.Forms.ComboBox
    Friend WithEvents liLooks As System.Windows.Forms.ListBox
    Friend WithEvents lblCardViewStyle As System.Windows.Forms.Label
    Friend WithEvents lblCardViewSettings As System.Windows.Forms.Label
    Friend WithEvents pgCardSettings As System.Windows.Forms.PropertyGrid
    Friend WithEvents btnCardRowHEaderAppearance As System.Windows.Forms.Button
    Friend WithEvents btnCardCaptionAppearance As System.Windows.Forms.Button
    Friend WithEvents btnCardAreaAppearance As System.Windows.Forms.Button
    Friend WithEvents btnCardRowAppearance As System.Windows.Forms.Button
    Friend WithEvents btnRowAlternateAppearance As System.Windows.Forms.Button
    Friend WithEvents btnRowAppearance As System.Windows.Forms.Button
    Friend WithEvents btnGroupRowAppearance As System.Windows.Forms.Button
    Friend WithEvents btnGroupAppearance As System.Windows.Forms.Button
    Friend WithEvents trbRowSpacingBefore As System.Windows.Forms.TrackBar
    Friend WithEvents lblRowSpacingBefore As System.Windows.Forms.Label
    Friend WithEvents RtlTabControl2 As GaltaRio.UC.DI_UCRTLControl.RTLTabControl
    Friend WithEvents TabPage6 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage7 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage8 As System.Windows.Forms.TabPage
    Friend WithEvents btnOk As System.Windows.Forms.Button
    Friend WithEvents lblInterfaceLanguage As System.Windows.Forms.Label
    Friend WithEvents lblRowAppearance As System.Windows.Forms.Label
    Friend WithEvents lblSelectorAppearance As System.Windows.Forms.Label
    Friend WithEvents lblSelectorRow As System.Windows.Forms.Label
    Friend WithEvents lblRow As System.Windows.Forms.Label
    Friend WithEvents lblHeaderAppearance As System.Windows.Forms.Label
    Friend WithEvents lblHeaderStyle As System.Windows.Forms.Label
    Friend WithEvents lblCardViewAppearance As System.Windows.Forms.Label
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
End Class
