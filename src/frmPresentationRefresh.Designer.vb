<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmPresentationRefresh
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

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.pnlMain = New GaltaRio.UC.DI_UCRTLControl.RTLPanel
        Me.chkPreserveLegends = New System.Windows.Forms.CheckBox
        Me.btnIndicatorAdvanced = New System.Windows.Forms.Button
        Me.btnCancel = New System.Windows.Forms.Button
        Me.btnAreaAdvanced = New System.Windows.Forms.Button
        Me.btnSaveAs = New System.Windows.Forms.Button
        Me.btnSave = New System.Windows.Forms.Button
        Me.chkMRD = New System.Windows.Forms.CheckBox
        Me.cmbIUS = New Infragistics.Win.UltraWinGrid.UltraCombo
        Me.cmbYearTo = New System.Windows.Forms.ComboBox
        Me.cmbYearFrom = New System.Windows.Forms.ComboBox
        Me.cmbArea = New System.Windows.Forms.ComboBox
        Me.lblIndicator = New System.Windows.Forms.Label
        Me.lblTimePeriod = New System.Windows.Forms.Label
        Me.lblArea = New System.Windows.Forms.Label
        Me.dlgSaveAs = New System.Windows.Forms.SaveFileDialog
        Me.pnlMain.SuspendLayout()
        CType(Me.cmbIUS, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'pnlMain
        '
        Me.pnlMain.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlMain.Controls.Add(Me.chkPreserveLegends)
        Me.pnlMain.Controls.Add(Me.btnIndicatorAdvanced)
        Me.pnlMain.Controls.Add(Me.btnCancel)
        Me.pnlMain.Controls.Add(Me.btnAreaAdvanced)
        Me.pnlMain.Controls.Add(Me.btnSaveAs)
        Me.pnlMain.Controls.Add(Me.btnSave)
        Me.pnlMain.Controls.Add(Me.chkMRD)
        Me.pnlMain.Controls.Add(Me.cmbIUS)
        Me.pnlMain.Controls.Add(Me.cmbYearTo)
        Me.pnlMain.Controls.Add(Me.cmbYearFrom)
        Me.pnlMain.Controls.Add(Me.cmbArea)
        Me.pnlMain.Controls.Add(Me.lblIndicator)
        Me.pnlMain.Controls.Add(Me.lblTimePeriod)
        Me.pnlMain.Controls.Add(Me.lblArea)
        Me.pnlMain.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlMain.Location = New System.Drawing.Point(0, 0)
        Me.pnlMain.Name = "pnlMain"
        Me.pnlMain.Size = New System.Drawing.Size(541, 199)
        Me.pnlMain.TabIndex = 0
        '
        'chkPreserveLegends
        '
        Me.chkPreserveLegends.AutoSize = True
        Me.chkPreserveLegends.Location = New System.Drawing.Point(15, 148)
        Me.chkPreserveLegends.Name = "chkPreserveLegends"
        Me.chkPreserveLegends.Size = New System.Drawing.Size(112, 17)
        Me.chkPreserveLegends.TabIndex = 26
        Me.chkPreserveLegends.Text = "Preserve Legends"
        Me.chkPreserveLegends.UseVisualStyleBackColor = True
        '
        'btnIndicatorAdvanced
        '
        Me.btnIndicatorAdvanced.Location = New System.Drawing.Point(459, 118)
        Me.btnIndicatorAdvanced.Name = "btnIndicatorAdvanced"
        Me.btnIndicatorAdvanced.Size = New System.Drawing.Size(73, 21)
        Me.btnIndicatorAdvanced.TabIndex = 25
        Me.btnIndicatorAdvanced.Text = "&Advanced"
        Me.btnIndicatorAdvanced.UseVisualStyleBackColor = True
        '
        'btnCancel
        '
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(171, 171)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(73, 21)
        Me.btnCancel.TabIndex = 24
        Me.btnCancel.Text = "&Cancel"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'btnAreaAdvanced
        '
        Me.btnAreaAdvanced.Location = New System.Drawing.Point(459, 25)
        Me.btnAreaAdvanced.Name = "btnAreaAdvanced"
        Me.btnAreaAdvanced.Size = New System.Drawing.Size(73, 21)
        Me.btnAreaAdvanced.TabIndex = 2
        Me.btnAreaAdvanced.Text = "&Advanced"
        Me.btnAreaAdvanced.UseVisualStyleBackColor = True
        '
        'btnSaveAs
        '
        Me.btnSaveAs.Location = New System.Drawing.Point(92, 171)
        Me.btnSaveAs.Name = "btnSaveAs"
        Me.btnSaveAs.Size = New System.Drawing.Size(73, 21)
        Me.btnSaveAs.TabIndex = 8
        Me.btnSaveAs.Text = "S&ave As"
        Me.btnSaveAs.UseVisualStyleBackColor = True
        '
        'btnSave
        '
        Me.btnSave.Location = New System.Drawing.Point(13, 171)
        Me.btnSave.Name = "btnSave"
        Me.btnSave.Size = New System.Drawing.Size(73, 21)
        Me.btnSave.TabIndex = 7
        Me.btnSave.Text = "&Save"
        Me.btnSave.UseVisualStyleBackColor = True
        '
        'chkMRD
        '
        Me.chkMRD.AutoSize = True
        Me.chkMRD.Location = New System.Drawing.Point(459, 72)
        Me.chkMRD.Name = "chkMRD"
        Me.chkMRD.Size = New System.Drawing.Size(97, 17)
        Me.chkMRD.TabIndex = 5
        Me.chkMRD.Text = "# Most Recent"
        Me.chkMRD.UseVisualStyleBackColor = True
        '
        'cmbIUS
        '
        Me.cmbIUS.CharacterCasing = System.Windows.Forms.CharacterCasing.Normal
        Me.cmbIUS.DisplayLayout.Override.AllowAddNew = Infragistics.Win.UltraWinGrid.AllowAddNew.No
        Me.cmbIUS.DisplayLayout.Override.AllowDelete = Infragistics.Win.DefaultableBoolean.[False]
        Me.cmbIUS.DisplayLayout.Override.AllowRowFiltering = Infragistics.Win.DefaultableBoolean.[True]
        Me.cmbIUS.DisplayLayout.Override.AllowRowSummaries = Infragistics.Win.UltraWinGrid.AllowRowSummaries.[False]
        Me.cmbIUS.DisplayLayout.Override.AllowUpdate = Infragistics.Win.DefaultableBoolean.[False]
        Me.cmbIUS.DisplayLayout.Override.HeaderClickAction = Infragistics.Win.UltraWinGrid.HeaderClickAction.SortMulti
        Me.cmbIUS.DisplayLayout.UseFixedHeaders = True
        Me.cmbIUS.DisplayLayout.ViewStyleBand = Infragistics.Win.UltraWinGrid.ViewStyleBand.OutlookGroupBy
        Me.cmbIUS.DisplayMember = ""
        Me.cmbIUS.DropDownStyle = Infragistics.Win.UltraWinGrid.UltraComboStyle.DropDownList
        Me.cmbIUS.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbIUS.Location = New System.Drawing.Point(14, 118)
        Me.cmbIUS.Name = "cmbIUS"
        Me.cmbIUS.Size = New System.Drawing.Size(433, 21)
        Me.cmbIUS.TabIndex = 6
        Me.cmbIUS.ValueMember = ""
        '
        'cmbYearTo
        '
        Me.cmbYearTo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbYearTo.FormattingEnabled = True
        Me.cmbYearTo.Location = New System.Drawing.Point(236, 72)
        Me.cmbYearTo.Name = "cmbYearTo"
        Me.cmbYearTo.Size = New System.Drawing.Size(211, 21)
        Me.cmbYearTo.TabIndex = 4
        '
        'cmbYearFrom
        '
        Me.cmbYearFrom.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbYearFrom.FormattingEnabled = True
        Me.cmbYearFrom.Location = New System.Drawing.Point(15, 72)
        Me.cmbYearFrom.Name = "cmbYearFrom"
        Me.cmbYearFrom.Size = New System.Drawing.Size(215, 21)
        Me.cmbYearFrom.TabIndex = 3
        '
        'cmbArea
        '
        Me.cmbArea.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbArea.FormattingEnabled = True
        Me.cmbArea.Location = New System.Drawing.Point(14, 25)
        Me.cmbArea.Name = "cmbArea"
        Me.cmbArea.Size = New System.Drawing.Size(433, 21)
        Me.cmbArea.TabIndex = 0
        '
        'lblIndicator
        '
        Me.lblIndicator.AutoSize = True
        Me.lblIndicator.Location = New System.Drawing.Point(12, 102)
        Me.lblIndicator.Name = "lblIndicator"
        Me.lblIndicator.Size = New System.Drawing.Size(55, 13)
        Me.lblIndicator.TabIndex = 11
        Me.lblIndicator.Text = "#Indicator"
        '
        'lblTimePeriod
        '
        Me.lblTimePeriod.AutoSize = True
        Me.lblTimePeriod.Location = New System.Drawing.Point(11, 55)
        Me.lblTimePeriod.Name = "lblTimePeriod"
        Me.lblTimePeriod.Size = New System.Drawing.Size(70, 13)
        Me.lblTimePeriod.TabIndex = 10
        Me.lblTimePeriod.Text = "#Time Period"
        '
        'lblArea
        '
        Me.lblArea.AutoSize = True
        Me.lblArea.Location = New System.Drawing.Point(11, 8)
        Me.lblArea.Name = "lblArea"
        Me.lblArea.Size = New System.Drawing.Size(36, 13)
        Me.lblArea.TabIndex = 9
        Me.lblArea.Text = "#Area"
        '
        'frmPresentationRefresh
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(541, 199)
        Me.ControlBox = False
        Me.Controls.Add(Me.pnlMain)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmPresentationRefresh2"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Show
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Refresh"
        Me.pnlMain.ResumeLayout(False)
        Me.pnlMain.PerformLayout()
        CType(Me.cmbIUS, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents pnlMain As GaltaRio.UC.DI_UCRTLControl.RTLPanel
    Friend WithEvents lblArea As System.Windows.Forms.Label
    Friend WithEvents cmbYearTo As System.Windows.Forms.ComboBox
    Friend WithEvents cmbYearFrom As System.Windows.Forms.ComboBox
    Friend WithEvents cmbArea As System.Windows.Forms.ComboBox
    Friend WithEvents lblIndicator As System.Windows.Forms.Label
    Friend WithEvents lblTimePeriod As System.Windows.Forms.Label
    Friend WithEvents cmbIUS As Infragistics.Win.UltraWinGrid.UltraCombo
    Friend WithEvents chkMRD As System.Windows.Forms.CheckBox
    Friend WithEvents btnSaveAs As System.Windows.Forms.Button
    Friend WithEvents btnSave As System.Windows.Forms.Button
    Friend WithEvents btnAreaAdvanced As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents dlgSaveAs As System.Windows.Forms.SaveFileDialog
    Friend WithEvents btnIndicatorAdvanced As System.Windows.Forms.Button
    Friend WithEvents chkPreserveLegends As System.Windows.Forms.CheckBox
End Class
