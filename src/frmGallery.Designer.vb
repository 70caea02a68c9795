Partial Class frmGallery
    Inherits GaltaRio.UC.DI_UCRTLControl.RTLForm

    Friend WithEvents rtlPnlFolderExpTop As GaltaRio.UC.DI_UCRTLControl.RTLPanel
    Friend WithEvents ctxEditDeleteFolderImage As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents tsmItemEditIcon As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsmDeleteIcon As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ctxSetIcon As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents tsmItemSetIcon As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents picFolderExplToggle As System.Windows.Forms.PictureBox
    Private WithEvents picFolderExpClose As System.Windows.Forms.PictureBox
    Friend WithEvents lblFldrGallerytext As System.Windows.Forms.Label
    Friend WithEvents rtlpnlTileExplorerParent1 As GaltaRio.UC.DI_UCRTLControl.RTLPanel
    Friend WithEvents rtlpnlTileExplorer As GaltaRio.UC.DI_UCRTLControl.RTLPanel
    Friend WithEvents lblPanTreeHeader As GaltaRio.UC.DI_UCLabelPanelControl.DI5_LabelPanel
End Class
