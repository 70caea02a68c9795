Partial Public Class frmTable1
    Inherits GaltaRio.UC.DI_UCRTLControl.RTLForm
#Region "Windows Form Designer generated code "
    Friend WithEvents btnSortDown As GaltaRio.UC.DI_UCXPControl.DI5_HoverGradientButton
    Friend WithEvents btnSortUp As GaltaRio.UC.DI_UCXPControl.DI5_HoverGradientButton
    Friend WithEvents xptbsFormat As SteepValley.Windows.Forms.ThemedControls.XPTaskBoxSpecial
    Friend WithEvents btnApply As System.Windows.Forms.Button
    Friend WithEvents xptbsWizard As SteepValley.Windows.Forms.ThemedControls.XPTaskBoxSpecial
    Friend WithEvents pnlThemeLegends As GaltaRio.UC.DI_UCRTLControl.RTLPanel
    Friend WithEvents pnlSortOrder As GaltaRio.UC.DI_UCRTLControl.RTLPanel
    Friend WithEvents lvwSort As GaltaRio.UC.DI_UCRTLControl.RTLListView
    Friend WithEvents dlgColor As System.Windows.Forms.ColorDialog
    Friend WithEvents chkNotesInline As System.Windows.Forms.CheckBox
    Friend WithEvents chkFootnotesInLine As System.Windows.Forms.CheckBox
    Friend WithEvents pnlTitleSubtitle As GaltaRio.UC.DI_UCRTLControl.RTLPanel
    Friend WithEvents chkApplyColor As System.Windows.Forms.CheckBox
    Friend WithEvents btnsort As GaltaRio.UC.DI_UCXPControl.DI5_HoverGradientButton
    Friend WithEvents chkFootnotes As System.Windows.Forms.CheckBox
    Friend WithEvents chkNotes As System.Windows.Forms.CheckBox
    Friend WithEvents pnlDenominator As GaltaRio.UC.DI_UCRTLControl.RTLPanel
    Friend WithEvents chkDenominator As System.Windows.Forms.CheckBox
    Friend WithEvents dlgSaveAs As System.Windows.Forms.SaveFileDialog
    Friend WithEvents lnlPrint As System.Windows.Forms.LinkLabel
    Friend WithEvents lnlSave As System.Windows.Forms.LinkLabel
    Friend WithEvents dlgOpen As System.Windows.Forms.OpenFileDialog
#End Region
End Class
