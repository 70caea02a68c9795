Imports GaltaRio.Lib.DI_LibBAL.UI.Presentations
Imports GaltaRio.Lib.DI_LibBAL.UI.Presentations.Table
Imports GaltaRio.Lib.DI_LibBAL.UI.Presentations.Common
Imports GaltaRio.Lib.DI_LibDAL.Metadata.Contents
Imports GaltaRio.Lib.DI_LibBAL.Language
Imports GaltaRio.Lib.DI_LibBAL.UI.Presentations.Map
Imports GaltaRio.UC.DI_UCToolbarFormatControl

Partial Public Class frmTable1
    Inherits GaltaRio.UC.DI_UCRTLControl.RTLForm

#Region " Windows Form Designer generated code "

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponentPart5()
        With pnlGAgg
            .Name = "pnlGAgg"
            .Size = New System.Drawing.Size(637, 325)
            .TabIndex = 44
        End With

        With ucTbFormatGAgg
            .BackColor = System.Drawing.Color.Transparent
            .BorderColor = System.Drawing.Color.White
            .BorderSize = 2
            .CellBorderStyle = FontSetting.CellBorderStyle.None
            .Dock = System.Windows.Forms.DockStyle.Top
            .FontColor = System.Drawing.Color.Black
            .FontName = "Andalus"
            .FontSize = 10.0!
            .FontStyle = System.Drawing.FontStyle.Regular
            .HighlightColor = System.Drawing.Color.White
            .Location = New System.Drawing.Point(0, 0)
            .Name = "ucTbFormatGAgg"
            .Size = New System.Drawing.Size(637, 80)
            .TabIndex = 0
            .TabStop = False
            .TextAlignment = System.Drawing.StringAlignment.Center
        End With

        pnlGrpHdr.Controls.Add(ucTbFormatGrpHdr)
        With pnlGrpHdr
            .Dock = DockStyle.Fill
            .Location = New System.Drawing.Point(0, 0)
            .Name = "pnlGrpHdr"
            .Size = New System.Drawing.Size(637, 325)
            .TabIndex = 45
        End With

        With ucTbFormatGrpHdr
            .BackColor = System.Drawing.Color.Transparent
            .BorderColor = System.Drawing.Color.White
            .BorderSize = 2
            .CellBorderStyle = FontSetting.CellBorderStyle.None
            .Dock = System.Windows.Forms.DockStyle.Top
            .FontColor = System.Drawing.Color.Black
            .FontName = "Andalus"
            .FontSize = 10.0!
            .FontStyle = System.Drawing.FontStyle.Regular
            .HighlightColor = System.Drawing.Color.White
            .Location = New System.Drawing.Point(0, 0)
            .Name = "ucTbFormatGrpHdr"
            .Size = New System.Drawing.Size(637, 80)
            .TabIndex = 0
            .TabStop = False
            .TextAlignment = System.Drawing.StringAlignment.Center
        End With

        With pnlFootnotes
            .Controls.Add(ucTbFormatFootnote)
            .Controls.Add(chkFootnotes)
            .Controls.Add(chkFootnotesInLine)
            .Dock = System.Windows.Forms.DockStyle.Fill
            .Location = New System.Drawing.Point(0, 0)
            .Name = "pnlFootnotes"
            .Size = New System.Drawing.Size(637, 325)
            .TabIndex = 48
        End With

        With ucTbFormatFootnote
            .BackColor = System.Drawing.Color.Transparent
            .BorderColor = System.Drawing.Color.White
            .BorderSize = 2
            .CellBorderStyle = FontSetting.CellBorderStyle.None
            .Dock = System.Windows.Forms.DockStyle.Top
            .FontColor = System.Drawing.Color.Black
            .FontName = "Andalus"
            .FontSize = 10.0!
            .FontStyle = System.Drawing.FontStyle.Regular
            .HighlightColor = System.Drawing.Color.White
            .Location = New System.Drawing.Point(0, 0)
            .Name = "ucTbFormatFootnote"
            .Size = New System.Drawing.Size(637, 80)
            .TabIndex = 0
            .TabStop = False
            .TextAlignment = System.Drawing.StringAlignment.Center
        End With

        With chkFootnotes
            .Anchor = CType(AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right Or AnchorStyles.Top, System.Windows.Forms.AnchorStyles)
            .Location = New System.Drawing.Point(15, 110)
            .Name = "chkFootnotes"
            .Size = New System.Drawing.Size(587, 17)
            .TabIndex = 1
            .Text = "Footnotes"
        End With

        With chkFootnotesInLine
            .Anchor = CType(AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right Or AnchorStyles.Top, System.Windows.Forms.AnchorStyles)
            .Location = New System.Drawing.Point(15, 133)
            .Name = "chkFootnotesInLine"
            .Size = New System.Drawing.Size(587, 17)
            .TabIndex = 2
            .Text = "Inline"
        End With

        With pnlNotes
            .Controls.Add(ucTbFormatNotes)
            .Controls.Add(chkNotes)
            .Controls.Add(chkNotesInline)
            .Dock = System.Windows.Forms.DockStyle.Fill
            .Location = New System.Drawing.Point(0, 0)
            .Name = "pnlNotes"
            .Size = New System.Drawing.Size(637, 325)
            .TabIndex = 48
        End With

        With ucTbFormatNotes
            .BackColor = System.Drawing.Color.Transparent
            .BorderColor = System.Drawing.Color.White
            .BorderSize = 2
            .CellBorderStyle = FontSetting.CellBorderStyle.None
            .Dock = System.Windows.Forms.DockStyle.Top
            .FontColor = System.Drawing.Color.Black
            .FontName = "Andalus"
            .FontSize = 10.0!
            .FontStyle = System.Drawing.FontStyle.Regular
            .HighlightColor = System.Drawing.Color.White
            .Location = New System.Drawing.Point(0, 0)
            .Name = "ucTbFormatNotes"
            .Size = New System.Drawing.Size(637, 80)
            .TabIndex = 0
            .TabStop = False
            .TextAlignment = System.Drawing.StringAlignment.Center
        End With

        With chkNotes
            .Anchor = CType(AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right Or AnchorStyles.Top, System.Windows.Forms.AnchorStyles)
            .Location = New System.Drawing.Point(15, 110)
            .Name = "chkNotes"
            .Size = New System.Drawing.Size(587, 17)
            .TabIndex = 1
            .Text = "Comments"
        End With

        With chkNotesInline
            .Anchor = CType(AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right Or AnchorStyles.Top, System.Windows.Forms.AnchorStyles)
            .Location = New System.Drawing.Point(15, 131)
            .Name = "chkNotesInline"
            .Size = New System.Drawing.Size(587, 17)
            .TabIndex = 2
            .Text = "Inline"
        End With

        With pnlDenominator
            .Controls.Add(ucTbFormatDenominator)
            .Controls.Add(chkDenominator)
            .Dock = System.Windows.Forms.DockStyle.Fill
            .Location = New System.Drawing.Point(0, 0)
            .Name = "pnlDenominator"
            .Size = New System.Drawing.Size(637, 325)
            .TabIndex = 49
        End With

        With ucTbFormatDenominator
            .BackColor = System.Drawing.Color.Transparent
            .BorderColor = System.Drawing.Color.White
            .BorderSize = 2
            .CellBorderStyle = FontSetting.CellBorderStyle.None
            .Dock = System.Windows.Forms.DockStyle.Top
            .FontColor = System.Drawing.Color.Black
            .FontName = "Andalus"
            .FontSize = 10.0!
            .FontStyle = System.Drawing.FontStyle.Regular
            .HighlightColor = System.Drawing.Color.White
            .Location = New System.Drawing.Point(0, 0)
            .Name = "ucTbFormatDenominator"
            .Size = New System.Drawing.Size(637, 80)
            .TabIndex = 0
            .TabStop = False
            .TextAlignment = System.Drawing.StringAlignment.Center
        End With

        With chkDenominator
            .Anchor = CType(AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right Or AnchorStyles.Top, System.Windows.Forms.AnchorStyles)
            .Location = New System.Drawing.Point(15, 110)
            .Name = "chkDenominator"
            .Size = New System.Drawing.Size(587, 17)
            .TabIndex = 1
            .Text = "Denominator"
        End With

        With pnlAreaLevel
            .Controls.Add(nudRowHeight)
            .Controls.Add(lblRowHeight)
            .Controls.Add(ToolBarFormatControl1)
            .Dock = System.Windows.Forms.DockStyle.Fill
            .Location = New System.Drawing.Point(0, 0)
            .Name = "pnlAreaLevel"
            .Size = New System.Drawing.Size(637, 325)
            .TabIndex = 48
        End With

        With nudRowHeight
            .Location = New System.Drawing.Point(14, 117)
            .Maximum = New Decimal(New Integer() {50, 0, 0, 0})
            .Name = "nudRowHeight"
            .Size = New System.Drawing.Size(48, 20)
            .TabIndex = 1
            .Value = New Decimal(New Integer() {12, 0, 0, 0})
        End With

        With lblRowHeight
            .AutoSize = True
            .Location = New System.Drawing.Point(14, 99)
            .Name = "lblRowHeight"
            .Size = New System.Drawing.Size(63, 13)
            .TabIndex = 50
            .Text = "Row Height"
        End With

        With Me.ToolBarFormatControl1
            .BackColor = System.Drawing.Color.Transparent
            .BorderColor = System.Drawing.Color.White
            .BorderSize = 2
            .CellBorderStyle = FontSetting.CellBorderStyle.None
            .Dock = System.Windows.Forms.DockStyle.Top
            .FontColor = System.Drawing.Color.Black
            .FontName = "Arial"
            .FontSize = 10.0!
            .FontStyle = System.Drawing.FontStyle.Regular
            .HighlightColor = System.Drawing.Color.White
            .Location = New System.Drawing.Point(0, 0)
            .Name = "ToolBarFormatControl1"
            .Size = New System.Drawing.Size(637, 80)
            .TabIndex = 0
            .TabStop = False
            .TextAlignment = System.Drawing.StringAlignment.Center
        End With

        With sptTemplateLst
            .Location = New System.Drawing.Point(170, 0)
            .Name = "sptTemplateLst"
            .Size = New System.Drawing.Size(4, 325)
            .TabIndex = 45
            .TabStop = False
        End With

        With pnlTemplateList
            .Controls.Add(lstTemplate)
            .Dock = System.Windows.Forms.DockStyle.Left
            .Location = New System.Drawing.Point(0, 0)
            .Name = "pnlTemplateList"
            .Size = New System.Drawing.Size(170, 325)
            .TabIndex = 0
        End With

        With lstTemplate
            .Anchor = CType(AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right Or AnchorStyles.Top, System.Windows.Forms.AnchorStyles)
            .HideSelection = False
            .Location = New System.Drawing.Point(0, 0)
            .MultiSelect = False
            .Name = "lstTemplate"
            .ShowItemToolTips = True
            .Size = New System.Drawing.Size(168, 325)
            .TabIndex = 5
            .UseCompatibleStateImageBehavior = False
            .View = System.Windows.Forms.View.Details
        End With

        With pnlFormatTop
            .Controls.Add(cmbTemplate)
            .Controls.Add(btnTemplateDelete)
            .Controls.Add(btnTemplateSave)
            .Controls.Add(btnTemplateNew)
            .Dock = System.Windows.Forms.DockStyle.Top
            .Location = New System.Drawing.Point(3, 3)
            .Name = "pnlFormatTop"
            .Size = New System.Drawing.Size(811, 49)
            .TabIndex = 2
        End With

        With cmbTemplate
            .Anchor = CType(((AnchorStyles.Top Or AnchorStyles.Left) _
                        Or AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
            .DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
            .Location = New System.Drawing.Point(3, 18)
            .Name = "cmbTemplate"
            .Size = New System.Drawing.Size(534, 21)
            .TabIndex = 1
        End With

        With btnTemplateDelete
            .Anchor = CType((AnchorStyles.Top Or AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
            .BackColor = System.Drawing.SystemColors.Control
            .FlatStyle = System.Windows.Forms.FlatStyle.System
            .Location = New System.Drawing.Point(625, 18)
            .Name = "btnTemplateDelete"
            .Size = New System.Drawing.Size(75, 21)
            .TabIndex = 3
            .Text = "Delete"
            .UseVisualStyleBackColor = False
        End With

        With btnTemplateSave
            .Anchor = CType((AnchorStyles.Top Or AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
            .BackColor = System.Drawing.SystemColors.Control
            .FlatStyle = System.Windows.Forms.FlatStyle.System
            .Location = New System.Drawing.Point(706, 18)
            .Name = "btnTemplateSave"
            .Size = New System.Drawing.Size(73, 21)
            .TabIndex = 4
            .Text = "&Save"
            .UseVisualStyleBackColor = False
        End With

        With btnTemplateNew
            .Anchor = CType((AnchorStyles.Top Or AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
            .BackColor = System.Drawing.SystemColors.Control
            .FlatStyle = System.Windows.Forms.FlatStyle.System
            .Location = New System.Drawing.Point(544, 18)
            .Name = "btnTemplateNew"
            .Size = New System.Drawing.Size(75, 21)
            .TabIndex = 2
            .Text = "New"
            .UseVisualStyleBackColor = False
        End With

        With btnOk
            .Anchor = CType((AnchorStyles.Bottom Or AnchorStyles.Right Or AnchorStyles.Top), System.Windows.Forms.AnchorStyles)
            .Location = New System.Drawing.Point(595, 12)
            .Name = "btnOk"
            .Size = New System.Drawing.Size(73, 21)
            .TabIndex = 0
            .Text = "OK"
            .UseVisualStyleBackColor = True
            .Visible = False
        End With

        With btnApply
            .Anchor = CType((AnchorStyles.Bottom Or AnchorStyles.Right Or AnchorStyles.Top), System.Windows.Forms.AnchorStyles)
            .Location = New System.Drawing.Point(753, 12)
            .Name = "btnApply"
            .Size = New System.Drawing.Size(73, 21)
            .TabIndex = 1
            .Text = "Apply"
            .UseVisualStyleBackColor = True
            .Visible = False
        End With

        Me.dlgOpen.FileName = "OpenFileDialog1"
        With btnCancel
            .Anchor = CType((AnchorStyles.Bottom Or AnchorStyles.Right Or AnchorStyles.Top), System.Windows.Forms.AnchorStyles)
            .Location = New System.Drawing.Point(674, 12)
            .Name = "btnCancel"
            .Size = New System.Drawing.Size(73, 21)
            .TabIndex = 1
            .Text = "Cancel"
            .UseVisualStyleBackColor = True
            .Visible = False
        End With

        With btnClose
            .Anchor = CType((AnchorStyles.Bottom Or AnchorStyles.Right Or AnchorStyles.Top), System.Windows.Forms.AnchorStyles)
            .Location = New System.Drawing.Point(753, 12)
            .Name = "btnClose"
            .Size = New System.Drawing.Size(73, 21)
            .TabIndex = 2
            .Text = "Close"
            .UseVisualStyleBackColor = True
        End With

        With pnlBottom
            .Controls.Add(btnCancel)
            .Controls.Add(btnClose)
            .Controls.Add(btnOk)
            .Controls.Add(btnApply)
            .Dock = System.Windows.Forms.DockStyle.Bottom
            .Location = New System.Drawing.Point(0, 758)
            .Name = "pnlBottom"
            .Size = New System.Drawing.Size(842, 45)
            .TabIndex = 5
        End With

        With Me
            .AutoScaleBaseSize = New System.Drawing.Size(5, 13)
            .BackColor = System.Drawing.SystemColors.Control
            .ClientSize = New System.Drawing.Size(842, 803)
            .Controls.Add(pnlStep6)
            .Controls.Add(pnlStep1)
            .Controls.Add(pnlStep2)
            .Controls.Add(pnlStep3)
            .Controls.Add(pnlStep4)
            .Controls.Add(pnlStep5)
            .Controls.Add(pnlStep7)
            .Controls.Add(pnlNavigation)
            .Controls.Add(pnlBottom)
            .MinimizeBox = False
            .Name = "frmTable1"
            .ShowInTaskbar = False
            .StartPosition = FormStartPosition.CenterScreen
        End With

        pnlNavigation.ResumeLayout(False)
        pnlStep1.ResumeLayout(False)
        pnlS1RowPrvw.ResumeLayout(False)
        pnlPreview.ResumeLayout(False)
        pnlPreview.PerformLayout()
        pnlS1PreviewTop.ResumeLayout(False)
        pnlRows.ResumeLayout(False)
        pnlS1RowsTop.ResumeLayout(False)
        pnlS1RowsTop.PerformLayout()
        pnlS1AvlCol.ResumeLayout(False)
        pnlCol.ResumeLayout(False)
        pnlS1ColsTop.ResumeLayout(False)
        pnlS1ColsTop.PerformLayout()
        pnlAvl.ResumeLayout(False)
        pnlS1AvlTop.ResumeLayout(False)
        pnlStep2.ResumeLayout(False)
        pnlApplyColor.ResumeLayout(False)
        pnlApplyColor.PerformLayout()
        CType(dgrange, System.ComponentModel.ISupportInitialize).EndInit()
        pnlSmooth.ResumeLayout(False)
        pnlRange.ResumeLayout(False)
        pnlRange.PerformLayout()
        CType(nudDecimal, System.ComponentModel.ISupportInitialize).EndInit()
        CType(nudBreaks, System.ComponentModel.ISupportInitialize).EndInit()
        pnlTitleSubtitle.ResumeLayout(False)
        pnlStep6.ResumeLayout(False)
        pnlExcel.ResumeLayout(False)
        pnlTop.ResumeLayout(False)
        RtlSplitter1.ResumeLayout(False)
        RtlSplitter1.PerformLayout()
        CType(picShowLeftPanel, System.ComponentModel.ISupportInitialize).EndInit()
        pnlLeft.ResumeLayout(False)
        xptbsPrint.ResumeLayout(False)
        pnlPrint.ResumeLayout(False)
        pnlPrint.PerformLayout()
        xptbsFormat.ResumeLayout(False)
        pnlFromat.ResumeLayout(False)
        pnlFromat.PerformLayout()
        CType(picFormatImport, System.ComponentModel.ISupportInitialize).EndInit()
        CType(picFormatSaveAs, System.ComponentModel.ISupportInitialize).EndInit()
        CType(picFormatEdit, System.ComponentModel.ISupportInitialize).EndInit()
        CType(picFormatNew, System.ComponentModel.ISupportInitialize).EndInit()
        xptbsSort.ResumeLayout(False)
        pnlSortOrder.ResumeLayout(False)
        xptbsThemeLegend.ResumeLayout(False)
        pnlLegendMain.ResumeLayout(False)
        pnlLegendBottom.ResumeLayout(False)
        pnlLegendTop.ResumeLayout(False)
        pnlLegendTop.PerformLayout()
        pnlStep7.ResumeLayout(False)
        pnlStep7.PerformLayout()
        pnlStep3.ResumeLayout(False)
        pnlColumnArrange.ResumeLayout(False)
        pnlColMove.ResumeLayout(False)
        pnlIndiClassi.ResumeLayout(False)
        pnlICLists.ResumeLayout(False)
        pnlClassiMove.ResumeLayout(False)
        pnlStep4.ResumeLayout(False)
        pnlRowSortSel.ResumeLayout(False)
        pnlRSSelTop.ResumeLayout(False)
        pnlRowSortAvl.ResumeLayout(False)
        pnlRSAvlTop.ResumeLayout(False)
        pnlS4Top.ResumeLayout(False)
        pnlS4Top.PerformLayout()
        pnlStep5.ResumeLayout(False)
        tcFormats.ResumeLayout(False)
        tbformat.ResumeLayout(False)
        pnlFormatMain.ResumeLayout(False)
        pnlFormatMain.PerformLayout()
        PnlTemplate.ResumeLayout(False)
        pnlTemplateSettings.ResumeLayout(False)
        pnlTitle.ResumeLayout(False)
        pnlTitle.PerformLayout()
        pnlSubTitle.ResumeLayout(False)
        pnlSubTitle.PerformLayout()
        pnlRowHdr.ResumeLayout(False)
        pnlColHdr.ResumeLayout(False)
        pnlColHdr.PerformLayout()
        CType(nudColumnWidth, System.ComponentModel.ISupportInitialize).EndInit()
        pnlContent.ResumeLayout(False)
        pnlContent.PerformLayout()
        CType(nudDecimalPoints, System.ComponentModel.ISupportInitialize).EndInit()
        pnlLegend.ResumeLayout(False)
        pnlAggregate.ResumeLayout(False)
        pnlAggregate.PerformLayout()
        pnlGAgg.ResumeLayout(False)
        pnlGrpHdr.ResumeLayout(False)
        pnlFootnotes.ResumeLayout(False)
        pnlNotes.ResumeLayout(False)
        pnlDenominator.ResumeLayout(False)
        pnlAreaLevel.ResumeLayout(False)
        pnlAreaLevel.PerformLayout()
        CType(nudRowHeight, System.ComponentModel.ISupportInitialize).EndInit()
        pnlTemplateList.ResumeLayout(False)
        pnlFormatTop.ResumeLayout(False)
        pnlBottom.ResumeLayout(False)
        Me.ResumeLayout(False)
    End Sub

#End Region


End Class
