Partial Class frmTable1
	Inherits UC.DI_UCRTLControl.RTLForm

    Friend WithEvents pnlColHdr As UC.DI_UCRTLControl.RTLPanel
    Friend WithEvents pnlRowHdr As UC.DI_UCRTLControl.RTLPanel
    Friend WithEvents pnlTitle As UC.DI_UCRTLControl.RTLPanel
    Friend WithEvents pnlSubTitle As UC.DI_UCRTLControl.RTLPanel
    Friend WithEvents pnlGAgg As UC.DI_UCRTLControl.RTLPanel
    Friend WithEvents pnlGrpHdr As UC.DI_UCRTLControl.RTLPanel
    Friend WithEvents pnlContent As UC.DI_UCRTLControl.RTLPanel

    Friend WithEvents pnlStep6 As UC.DI_UCRTLControl.RTLPanel
    Friend WithEvents pnlStep7 As UC.DI_UCRTLControl.RTLPanel
    Friend WithEvents pnlStep5 As UC.DI_UCRTLControl.RTLPanel
    Friend WithEvents pnlStep4 As UC.DI_UCRTLControl.RTLPanel
    Friend WithEvents lstRowsSortSel As UC.DI_UCRTLControl.RTLListView
    Friend WithEvents lstRowsSortAvl As UC.DI_UCRTLControl.RTLListView
    Friend WithEvents pnlRowSortAvl As UC.DI_UCRTLControl.RTLPanel
    Friend WithEvents pnlRSAvlTop As UC.DI_UCRTLControl.RTLPanel
    Friend WithEvents pnlRowSortSel As UC.DI_UCRTLControl.RTLPanel
    Friend WithEvents pnlRSSelTop As UC.DI_UCRTLControl.RTLPanel
    Friend WithEvents Splitter1 As UC.DI_UCRTLControl.RTLSplitter

    Friend WithEvents pnlRowSortAvlGrad1 As UC.DI_UCRTLControl.RTLPanel
    Friend WithEvents pnlRowSortAvlGrad2 As UC.DI_UCRTLControl.RTLPanel
    Friend WithEvents pnlRowSortSelGrad1 As UC.DI_UCRTLControl.RTLPanel
    Friend WithEvents pnlRowSortSelGrad2 As UC.DI_UCRTLControl.RTLPanel
    Friend WithEvents lblRowSortAvlHeader As UC.DI_UCLabelPanelControl.DI5_LabelPanel
    Friend WithEvents lblRowSortSelHeader As UC.DI_UCLabelPanelControl.DI5_LabelPanel
    Friend WithEvents btnRowSortSelAll As UC.DI_UCXPControl.DI5_HoverGradientButton
    Friend WithEvents btnRowSortSel As UC.DI_UCXPControl.DI5_HoverGradientButton
    Friend WithEvents btnRowSortRemove As UC.DI_UCXPControl.DI5_HoverGradientButton
    Friend WithEvents btnRowSortRemoveAll As UC.DI_UCXPControl.DI5_HoverGradientButton
    Friend WithEvents btnRowsSortSelMoveDown As UC.DI_UCXPControl.DI5_HoverGradientButton
    Friend WithEvents btnRowsSortSelMoveUp As UC.DI_UCXPControl.DI5_HoverGradientButton
    Friend WithEvents pnlS4Top As UC.DI_UCRTLControl.RTLPanel
    Friend WithEvents lblSortBy As System.Windows.Forms.Label
    Friend WithEvents pnlSortGrad1 As UC.DI_UCRTLControl.RTLPanel
    Friend WithEvents pnlSortGrad2 As UC.DI_UCRTLControl.RTLPanel

    Friend WithEvents nudBreaks As System.Windows.Forms.NumericUpDown
    Friend WithEvents nudDecimal As System.Windows.Forms.NumericUpDown
    Friend WithEvents chkBorderLines As System.Windows.Forms.CheckBox
    Friend WithEvents pnlLegend As UC.DI_UCRTLControl.RTLPanel
    Friend WithEvents pnlFootnotes As UC.DI_UCRTLControl.RTLPanel
    Friend WithEvents pnlNotes As UC.DI_UCRTLControl.RTLPanel
    Friend WithEvents dgrange As Infragistics.Win.UltraWinGrid.UltraGrid
    Friend WithEvents btnSmooth As System.Windows.Forms.Button
    Friend WithEvents moSpreadsheet As SpreadsheetGear.Windows.Forms.WorkbookView
    Friend WithEvents pnlLeft As UC.DI_UCRTLControl.RTLPanel
    Friend WithEvents pnlTop As UC.DI_UCRTLControl.RTLPanel
    Friend WithEvents RtlSplitter1 As UC.DI_UCRTLControl.RTLSplitter
    Friend WithEvents xptbsThemeLegend As SteepValley.Windows.Forms.ThemedControls.XPTaskBoxSpecial
    Friend WithEvents chkThemeApplyColor As System.Windows.Forms.CheckBox
    Friend WithEvents xptbsRowsColumns As SteepValley.Windows.Forms.ThemedControls.XPTaskBoxSpecial
    Friend WithEvents xptbsSort As SteepValley.Windows.Forms.ThemedControls.XPTaskBoxSpecial
End Class
