<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmReportLayout
    Inherits GaltaRio.UC.DI_UCRTLControl.RTLForm

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.pnlTop = New GaltaRio.UC.DI_UCRTLControl.RTLPanel
        Me.tcReportLayout = New GaltaRio.UC.DI_UCRTLControl.RTLTabControl
        Me.tpArea = New GaltaRio.UC.DI_UCRTLControl.RTLTabPage
        Me.btnFormat = New System.Windows.Forms.Button
        Me.cboAreaPrimaryLevel = New System.Windows.Forms.ComboBox
        Me.lblAreaLevelShowData = New System.Windows.Forms.Label
        Me.lblAreaSecondary = New System.Windows.Forms.Label
        Me.lblAreaPrimary = New System.Windows.Forms.Label
        Me.pnlAreaLevel = New GaltaRio.UC.DI_UCRTLControl.RTLPanel
        Me.chkViewData = New System.Windows.Forms.CheckBox
        Me.chkSecondaryLevel = New System.Windows.Forms.CheckBox
        Me.tpTimePeriod = New GaltaRio.UC.DI_UCRTLControl.RTLTabPage
        Me.lstTimePeriodExclude = New System.Windows.Forms.CheckedListBox
        Me.lblTimePeriodExclude = New System.Windows.Forms.Label
        Me.lblTimePeriodTo = New System.Windows.Forms.Label
        Me.lblTimePeriodFrom = New System.Windows.Forms.Label
        Me.cboTimePeriodTo = New System.Windows.Forms.ComboBox
        Me.cboTimePeriodFrom = New System.Windows.Forms.ComboBox
        Me.picSeparater = New System.Windows.Forms.PictureBox
        Me.chkTimePeriodMRD = New System.Windows.Forms.CheckBox
        Me.chkTimePeriodFromTo = New System.Windows.Forms.CheckBox
        Me.tpSource = New GaltaRio.UC.DI_UCRTLControl.RTLTabPage
        Me.chkShowRecSources = New System.Windows.Forms.CheckBox
        Me.tpSave = New GaltaRio.UC.DI_UCRTLControl.RTLTabPage
        Me.cboCategory = New System.Windows.Forms.ComboBox
        Me.lblReportCategory = New System.Windows.Forms.Label
        Me.txtReportDescription = New System.Windows.Forms.TextBox
        Me.txtReportFileName = New System.Windows.Forms.TextBox
        Me.lblReportDescription = New System.Windows.Forms.Label
        Me.lblReportName = New System.Windows.Forms.Label
        Me.pnlNavigation = New GaltaRio.UC.DI_UCRTLControl.RTLPanel
        Me.btnFinish = New System.Windows.Forms.Button
        Me.btnNext = New System.Windows.Forms.Button
        Me.btnCancel = New System.Windows.Forms.Button
        Me.btnBack = New System.Windows.Forms.Button
        Me.pnlTop.SuspendLayout()
        Me.tcReportLayout.SuspendLayout()
        Me.tpArea.SuspendLayout()
        Me.pnlAreaLevel.SuspendLayout()
        Me.tpTimePeriod.SuspendLayout()
        CType(Me.picSeparater, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tpSource.SuspendLayout()
        Me.tpSave.SuspendLayout()
        Me.pnlNavigation.SuspendLayout()
        Me.SuspendLayout()
        '
        'pnlTop
        '
        Me.pnlTop.Controls.Add(Me.tcReportLayout)
        Me.pnlTop.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlTop.Location = New System.Drawing.Point(0, 0)
        Me.pnlTop.Name = "pnlTop"
        Me.pnlTop.Size = New System.Drawing.Size(478, 386)
        Me.pnlTop.TabIndex = 0
        '
        'tcReportLayout
        '
        Me.tcReportLayout.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tcReportLayout.Controls.Add(Me.tpArea)
        Me.tcReportLayout.Controls.Add(Me.tpTimePeriod)
        Me.tcReportLayout.Controls.Add(Me.tpSource)
        Me.tcReportLayout.Controls.Add(Me.tpSave)
        Me.tcReportLayout.Location = New System.Drawing.Point(13, 7)
        Me.tcReportLayout.Name = "tcReportLayout"
        Me.tcReportLayout.SelectedIndex = 0
        Me.tcReportLayout.Size = New System.Drawing.Size(449, 379)
        Me.tcReportLayout.TabIndex = 0
        '
        'tpArea
        '
        Me.tpArea.Controls.Add(Me.btnFormat)
        Me.tpArea.Controls.Add(Me.cboAreaPrimaryLevel)
        Me.tpArea.Controls.Add(Me.lblAreaLevelShowData)
        Me.tpArea.Controls.Add(Me.lblAreaSecondary)
        Me.tpArea.Controls.Add(Me.lblAreaPrimary)
        Me.tpArea.Controls.Add(Me.pnlAreaLevel)
        Me.tpArea.Location = New System.Drawing.Point(4, 22)
        Me.tpArea.Name = "tpArea"
        Me.tpArea.Padding = New System.Windows.Forms.Padding(3)
        Me.tpArea.Size = New System.Drawing.Size(441, 353)
        Me.tpArea.TabIndex = 0
        Me.tpArea.Text = "Area"
        Me.tpArea.UseVisualStyleBackColor = True
        '
        'btnFormat
        '
        Me.btnFormat.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnFormat.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnFormat.Location = New System.Drawing.Point(6, 327)
        Me.btnFormat.Name = "btnFormat"
        Me.btnFormat.Size = New System.Drawing.Size(74, 21)
        Me.btnFormat.TabIndex = 73
        Me.btnFormat.Text = "Format"
        '
        'cboAreaPrimaryLevel
        '
        Me.cboAreaPrimaryLevel.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboAreaPrimaryLevel.FormattingEnabled = True
        Me.cboAreaPrimaryLevel.Location = New System.Drawing.Point(9, 31)
        Me.cboAreaPrimaryLevel.Name = "cboAreaPrimaryLevel"
        Me.cboAreaPrimaryLevel.Size = New System.Drawing.Size(194, 21)
        Me.cboAreaPrimaryLevel.TabIndex = 72
        '
        'lblAreaLevelShowData
        '
        Me.lblAreaLevelShowData.AutoSize = True
        Me.lblAreaLevelShowData.Location = New System.Drawing.Point(275, 64)
        Me.lblAreaLevelShowData.Name = "lblAreaLevelShowData"
        Me.lblAreaLevelShowData.Size = New System.Drawing.Size(56, 13)
        Me.lblAreaLevelShowData.TabIndex = 70
        Me.lblAreaLevelShowData.Text = "View Data"
        '
        'lblAreaSecondary
        '
        Me.lblAreaSecondary.AutoSize = True
        Me.lblAreaSecondary.Location = New System.Drawing.Point(6, 64)
        Me.lblAreaSecondary.Name = "lblAreaSecondary"
        Me.lblAreaSecondary.Size = New System.Drawing.Size(82, 13)
        Me.lblAreaSecondary.TabIndex = 70
        Me.lblAreaSecondary.Text = "Include Data by"
        '
        'lblAreaPrimary
        '
        Me.lblAreaPrimary.AutoSize = True
        Me.lblAreaPrimary.Location = New System.Drawing.Point(6, 12)
        Me.lblAreaPrimary.Name = "lblAreaPrimary"
        Me.lblAreaPrimary.Size = New System.Drawing.Size(77, 13)
        Me.lblAreaPrimary.TabIndex = 71
        Me.lblAreaPrimary.Text = "Select Data by"
        '
        'pnlAreaLevel
        '
        Me.pnlAreaLevel.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pnlAreaLevel.AutoScroll = True
        Me.pnlAreaLevel.Controls.Add(Me.chkViewData)
        Me.pnlAreaLevel.Controls.Add(Me.chkSecondaryLevel)
        Me.pnlAreaLevel.Location = New System.Drawing.Point(0, 82)
        Me.pnlAreaLevel.Name = "pnlAreaLevel"
        Me.pnlAreaLevel.Size = New System.Drawing.Size(441, 240)
        Me.pnlAreaLevel.TabIndex = 0
        '
        'chkViewData
        '
        Me.chkViewData.Enabled = False
        Me.chkViewData.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chkViewData.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkViewData.Location = New System.Drawing.Point(278, 3)
        Me.chkViewData.Name = "chkViewData"
        Me.chkViewData.Size = New System.Drawing.Size(16, 24)
        Me.chkViewData.TabIndex = 71
        '
        'chkSecondaryLevel
        '
        Me.chkSecondaryLevel.Enabled = False
        Me.chkSecondaryLevel.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chkSecondaryLevel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkSecondaryLevel.Location = New System.Drawing.Point(9, 3)
        Me.chkSecondaryLevel.Name = "chkSecondaryLevel"
        Me.chkSecondaryLevel.Size = New System.Drawing.Size(259, 24)
        Me.chkSecondaryLevel.TabIndex = 71
        Me.chkSecondaryLevel.Text = "Level 1"
        '
        'tpTimePeriod
        '
        Me.tpTimePeriod.Controls.Add(Me.lstTimePeriodExclude)
        Me.tpTimePeriod.Controls.Add(Me.lblTimePeriodExclude)
        Me.tpTimePeriod.Controls.Add(Me.cboTimePeriodTo)
        Me.tpTimePeriod.Controls.Add(Me.cboTimePeriodFrom)
        Me.tpTimePeriod.Controls.Add(Me.picSeparater)
        Me.tpTimePeriod.Controls.Add(Me.chkTimePeriodMRD)
        Me.tpTimePeriod.Controls.Add(Me.chkTimePeriodFromTo)
        Me.tpTimePeriod.Controls.Add(Me.lblTimePeriodFrom)
        Me.tpTimePeriod.Controls.Add(Me.lblTimePeriodTo)
        Me.tpTimePeriod.Location = New System.Drawing.Point(4, 22)
        Me.tpTimePeriod.Name = "tpTimePeriod"
        Me.tpTimePeriod.Padding = New System.Windows.Forms.Padding(3)
        Me.tpTimePeriod.Size = New System.Drawing.Size(441, 353)
        Me.tpTimePeriod.TabIndex = 1
        Me.tpTimePeriod.Text = "Time Period"
        Me.tpTimePeriod.UseVisualStyleBackColor = True
        '
        'lstTimePeriodExclude
        '
        Me.lstTimePeriodExclude.CheckOnClick = True
        Me.lstTimePeriodExclude.FormattingEnabled = True
        Me.lstTimePeriodExclude.Location = New System.Drawing.Point(15, 128)
        Me.lstTimePeriodExclude.Name = "lstTimePeriodExclude"
        Me.lstTimePeriodExclude.Size = New System.Drawing.Size(410, 214)
        Me.lstTimePeriodExclude.TabIndex = 5
        '
        'lblTimePeriodExclude
        '
        Me.lblTimePeriodExclude.AutoSize = True
        Me.lblTimePeriodExclude.Location = New System.Drawing.Point(16, 109)
        Me.lblTimePeriodExclude.Name = "lblTimePeriodExclude"
        Me.lblTimePeriodExclude.Size = New System.Drawing.Size(45, 13)
        Me.lblTimePeriodExclude.TabIndex = 8
        Me.lblTimePeriodExclude.Text = "Exclude"
        '
        'lblTimePeriodTo
        '
        Me.lblTimePeriodTo.AutoSize = True
        Me.lblTimePeriodTo.Location = New System.Drawing.Point(236, 44)
        Me.lblTimePeriodTo.Name = "lblTimePeriodTo"
        Me.lblTimePeriodTo.Size = New System.Drawing.Size(20, 13)
        Me.lblTimePeriodTo.TabIndex = 7
        Me.lblTimePeriodTo.Text = "To"
        '
        'lblTimePeriodFrom
        '
        Me.lblTimePeriodFrom.AutoSize = True
        Me.lblTimePeriodFrom.Location = New System.Drawing.Point(29, 44)
        Me.lblTimePeriodFrom.Name = "lblTimePeriodFrom"
        Me.lblTimePeriodFrom.Size = New System.Drawing.Size(30, 13)
        Me.lblTimePeriodFrom.TabIndex = 6
        Me.lblTimePeriodFrom.Text = "From"
        '
        'cboTimePeriodTo
        '
        Me.cboTimePeriodTo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboTimePeriodTo.FormattingEnabled = True
        Me.cboTimePeriodTo.Location = New System.Drawing.Point(239, 62)
        Me.cboTimePeriodTo.Name = "cboTimePeriodTo"
        Me.cboTimePeriodTo.Size = New System.Drawing.Size(186, 21)
        Me.cboTimePeriodTo.TabIndex = 4
        '
        'cboTimePeriodFrom
        '
        Me.cboTimePeriodFrom.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboTimePeriodFrom.FormattingEnabled = True
        Me.cboTimePeriodFrom.Location = New System.Drawing.Point(32, 62)
        Me.cboTimePeriodFrom.Name = "cboTimePeriodFrom"
        Me.cboTimePeriodFrom.Size = New System.Drawing.Size(198, 21)
        Me.cboTimePeriodFrom.TabIndex = 3
        '
        'picSeparater
        '
        Me.picSeparater.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.picSeparater.Location = New System.Drawing.Point(15, 99)
        Me.picSeparater.Name = "picSeparater"
        Me.picSeparater.Size = New System.Drawing.Size(411, 1)
        Me.picSeparater.TabIndex = 67
        Me.picSeparater.TabStop = False
        '
        'chkTimePeriodMRD
        '
        Me.chkTimePeriodMRD.AutoSize = True
        Me.chkTimePeriodMRD.Location = New System.Drawing.Point(15, 17)
        Me.chkTimePeriodMRD.Name = "chkTimePeriodMRD"
        Me.chkTimePeriodMRD.Size = New System.Drawing.Size(113, 17)
        Me.chkTimePeriodMRD.TabIndex = 69
        Me.chkTimePeriodMRD.Text = "Most Recent Data"
        Me.chkTimePeriodMRD.UseVisualStyleBackColor = True
        '
        'chkTimePeriodFromTo
        '
        Me.chkTimePeriodFromTo.AutoSize = True
        Me.chkTimePeriodFromTo.Location = New System.Drawing.Point(15, 43)
        Me.chkTimePeriodFromTo.Name = "chkTimePeriodFromTo"
        Me.chkTimePeriodFromTo.Size = New System.Drawing.Size(15, 14)
        Me.chkTimePeriodFromTo.TabIndex = 69
        Me.chkTimePeriodFromTo.UseVisualStyleBackColor = True
        '
        'tpSource
        '
        Me.tpSource.Controls.Add(Me.chkShowRecSources)
        Me.tpSource.Location = New System.Drawing.Point(4, 22)
        Me.tpSource.Name = "tpSource"
        Me.tpSource.Size = New System.Drawing.Size(441, 353)
        Me.tpSource.TabIndex = 2
        Me.tpSource.Text = "Source"
        Me.tpSource.UseVisualStyleBackColor = True
        '
        'chkShowRecSources
        '
        Me.chkShowRecSources.AutoSize = True
        Me.chkShowRecSources.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkShowRecSources.Location = New System.Drawing.Point(14, 14)
        Me.chkShowRecSources.Name = "chkShowRecSources"
        Me.chkShowRecSources.Size = New System.Drawing.Size(170, 17)
        Me.chkShowRecSources.TabIndex = 61
        Me.chkShowRecSources.Text = "Show Recommended Sources"
        Me.chkShowRecSources.UseVisualStyleBackColor = True
        '
        'tpSave
        '
        Me.tpSave.Controls.Add(Me.cboCategory)
        Me.tpSave.Controls.Add(Me.lblReportCategory)
        Me.tpSave.Controls.Add(Me.txtReportDescription)
        Me.tpSave.Controls.Add(Me.txtReportFileName)
        Me.tpSave.Controls.Add(Me.lblReportDescription)
        Me.tpSave.Controls.Add(Me.lblReportName)
        Me.tpSave.Location = New System.Drawing.Point(4, 22)
        Me.tpSave.Name = "tpSave"
        Me.tpSave.Size = New System.Drawing.Size(441, 353)
        Me.tpSave.TabIndex = 3
        Me.tpSave.Text = "Save"
        Me.tpSave.UseVisualStyleBackColor = True
        '
        'cboCategory
        '
        Me.cboCategory.FormattingEnabled = True
        Me.cboCategory.Location = New System.Drawing.Point(14, 28)
        Me.cboCategory.Name = "cboCategory"
        Me.cboCategory.Size = New System.Drawing.Size(414, 21)
        Me.cboCategory.TabIndex = 0
        '
        'lblReportCategory
        '
        Me.lblReportCategory.AutoSize = True
        Me.lblReportCategory.Location = New System.Drawing.Point(12, 11)
        Me.lblReportCategory.Name = "lblReportCategory"
        Me.lblReportCategory.Size = New System.Drawing.Size(49, 13)
        Me.lblReportCategory.TabIndex = 3
        Me.lblReportCategory.Text = "Category"
        '
        'txtReportDescription
        '
        Me.txtReportDescription.Location = New System.Drawing.Point(15, 116)
        Me.txtReportDescription.Multiline = True
        Me.txtReportDescription.Name = "txtReportDescription"
        Me.txtReportDescription.Size = New System.Drawing.Size(413, 224)
        Me.txtReportDescription.TabIndex = 2
        '
        'txtReportFileName
        '
        Me.txtReportFileName.Location = New System.Drawing.Point(13, 72)
        Me.txtReportFileName.Name = "txtReportFileName"
        Me.txtReportFileName.Size = New System.Drawing.Size(417, 20)
        Me.txtReportFileName.TabIndex = 1
        '
        'lblReportDescription
        '
        Me.lblReportDescription.AutoSize = True
        Me.lblReportDescription.Location = New System.Drawing.Point(12, 97)
        Me.lblReportDescription.Name = "lblReportDescription"
        Me.lblReportDescription.Size = New System.Drawing.Size(60, 13)
        Me.lblReportDescription.TabIndex = 5
        Me.lblReportDescription.Text = "Description"
        '
        'lblReportName
        '
        Me.lblReportName.AutoSize = True
        Me.lblReportName.Location = New System.Drawing.Point(11, 55)
        Me.lblReportName.Name = "lblReportName"
        Me.lblReportName.Size = New System.Drawing.Size(35, 13)
        Me.lblReportName.TabIndex = 4
        Me.lblReportName.Text = "Name"
        '
        'pnlNavigation
        '
        Me.pnlNavigation.Controls.Add(Me.btnFinish)
        Me.pnlNavigation.Controls.Add(Me.btnNext)
        Me.pnlNavigation.Controls.Add(Me.btnCancel)
        Me.pnlNavigation.Controls.Add(Me.btnBack)
        Me.pnlNavigation.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pnlNavigation.Location = New System.Drawing.Point(0, 386)
        Me.pnlNavigation.Name = "pnlNavigation"
        Me.pnlNavigation.Size = New System.Drawing.Size(478, 36)
        Me.pnlNavigation.TabIndex = 1
        '
        'btnFinish
        '
        Me.btnFinish.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnFinish.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnFinish.Location = New System.Drawing.Point(388, 8)
        Me.btnFinish.Name = "btnFinish"
        Me.btnFinish.Size = New System.Drawing.Size(74, 21)
        Me.btnFinish.TabIndex = 3
        Me.btnFinish.Text = "Finish"
        '
        'btnNext
        '
        Me.btnNext.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnNext.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnNext.Location = New System.Drawing.Point(308, 8)
        Me.btnNext.Name = "btnNext"
        Me.btnNext.Size = New System.Drawing.Size(74, 21)
        Me.btnNext.TabIndex = 0
        Me.btnNext.Text = "Next"
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCancel.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnCancel.Location = New System.Drawing.Point(148, 8)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(74, 21)
        Me.btnCancel.TabIndex = 2
        Me.btnCancel.Text = "Cancel"
        '
        'btnBack
        '
        Me.btnBack.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnBack.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnBack.Location = New System.Drawing.Point(228, 8)
        Me.btnBack.Name = "btnBack"
        Me.btnBack.Size = New System.Drawing.Size(74, 21)
        Me.btnBack.TabIndex = 1
        Me.btnBack.Text = "Back"
        '
        'frmReportLayout
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(478, 422)
        Me.Controls.Add(Me.pnlTop)
        Me.Controls.Add(Me.pnlNavigation)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmReportLayout"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Save As Report Layout"
        Me.pnlTop.ResumeLayout(False)
        Me.tcReportLayout.ResumeLayout(False)
        Me.tpArea.ResumeLayout(False)
        Me.tpArea.PerformLayout()
        Me.pnlAreaLevel.ResumeLayout(False)
        Me.tpTimePeriod.ResumeLayout(False)
        Me.tpTimePeriod.PerformLayout()
        CType(Me.picSeparater, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tpSource.ResumeLayout(False)
        Me.tpSource.PerformLayout()
        Me.tpSave.ResumeLayout(False)
        Me.tpSave.PerformLayout()
        Me.pnlNavigation.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents pnlTop As GaltaRio.UC.DI_UCRTLControl.RTLPanel
    Friend WithEvents pnlNavigation As GaltaRio.UC.DI_UCRTLControl.RTLPanel
    Friend WithEvents tcReportLayout As GaltaRio.UC.DI_UCRTLControl.RTLTabControl
    Friend WithEvents tpArea As GaltaRio.UC.DI_UCRTLControl.RTLTabPage
    Friend WithEvents tpTimePeriod As GaltaRio.UC.DI_UCRTLControl.RTLTabPage
    Friend WithEvents tpSource As GaltaRio.UC.DI_UCRTLControl.RTLTabPage
    Friend WithEvents btnFinish As System.Windows.Forms.Button
    Friend WithEvents btnNext As System.Windows.Forms.Button
    Friend WithEvents btnBack As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents chkShowRecSources As System.Windows.Forms.CheckBox
    Friend WithEvents pnlAreaLevel As GaltaRio.UC.DI_UCRTLControl.RTLPanel
    Friend WithEvents picSeparater As System.Windows.Forms.PictureBox
    Friend WithEvents lblTimePeriodTo As System.Windows.Forms.Label
    Friend WithEvents lblTimePeriodFrom As System.Windows.Forms.Label
    Friend WithEvents cboTimePeriodTo As System.Windows.Forms.ComboBox
    Friend WithEvents cboTimePeriodFrom As System.Windows.Forms.ComboBox
    Friend WithEvents lblTimePeriodExclude As System.Windows.Forms.Label
    Friend WithEvents lblAreaSecondary As System.Windows.Forms.Label
    Friend WithEvents lblAreaPrimary As System.Windows.Forms.Label
    Friend WithEvents lblAreaLevelShowData As System.Windows.Forms.Label
    Friend WithEvents tpSave As GaltaRio.UC.DI_UCRTLControl.RTLTabPage
    Friend WithEvents lblReportName As System.Windows.Forms.Label
    Friend WithEvents txtReportFileName As System.Windows.Forms.TextBox
    Friend WithEvents lblReportDescription As System.Windows.Forms.Label
    Friend WithEvents txtReportDescription As System.Windows.Forms.TextBox
    Friend WithEvents lstTimePeriodExclude As System.Windows.Forms.CheckedListBox
    Friend WithEvents cboCategory As System.Windows.Forms.ComboBox
    Friend WithEvents lblReportCategory As System.Windows.Forms.Label
    Friend WithEvents cboAreaPrimaryLevel As System.Windows.Forms.ComboBox
    Friend WithEvents btnFormat As System.Windows.Forms.Button
    Friend WithEvents chkSecondaryLevel As System.Windows.Forms.CheckBox
    Friend WithEvents chkTimePeriodFromTo As System.Windows.Forms.CheckBox
    Friend WithEvents chkTimePeriodMRD As System.Windows.Forms.CheckBox
    Friend WithEvents chkViewData As System.Windows.Forms.CheckBox
End Class
