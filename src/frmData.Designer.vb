Partial Class frmData
    Inherits GaltaRio.UC.DI_UCRTLControl.RTLForm

    Friend WithEvents DI5_ToolBar1 As GaltaRio.UC.DI_UCToolbarControl.ToolBarControl
    Friend WithEvents pnlToolBarBottom As System.Windows.Forms.Panel
    Friend WithEvents mnuDenominator As System.Windows.Forms.MenuItem
    Friend WithEvents SplitContainerData As System.Windows.Forms.SplitContainer
    Friend WithEvents dgdata As Infragistics.Win.UltraWinGrid.UltraGrid
    Friend WithEvents CommentsControl1 As GaltaRio.UC.DI_UCCommentsControl.CommentsControl
    Friend WithEvents mnuFormatDVGrid As System.Windows.Forms.MenuItem
    Friend WithEvents pnlPreview As System.Windows.Forms.Panel

    Friend WithEvents pnlPreviewControls As System.Windows.Forms.Panel

    Friend WithEvents pnlPreviewSlider As System.Windows.Forms.Panel
    Friend WithEvents pnlPreviewSliderShader As System.Windows.Forms.Panel

    Friend WithEvents picShowGroupyHeader As System.Windows.Forms.PictureBox
    Friend WithEvents SplitContainerDataAndPreview As System.Windows.Forms.SplitContainer
    Friend WithEvents TableLayoutPanel2 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents SplitContainer2 As System.Windows.Forms.SplitContainer
    Friend WithEvents MapPreviewControl As UC.DI_UCMapPreviewControl.MapPreviewControl
    Friend WithEvents SplitContainer3 As System.Windows.Forms.SplitContainer
    Friend WithEvents GraphPreviewControl As UC.DI_UCGraphPreviewControl.GraphPreviewControl
End Class
