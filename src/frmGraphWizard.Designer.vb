Partial Class frmGraphWizard
    Inherits UC.DI_UCRTLControl.RTLForm

    Friend WithEvents btnClose As System.Windows.Forms.Button
    Friend WithEvents lnlSave As System.Windows.Forms.LinkLabel
    Friend WithEvents lnlPrint As System.Windows.Forms.LinkLabel
    Friend WithEvents pnlStep4 As UC.DI_UCRTLControl.RTLPanel
    Friend WithEvents pnlNavigation As UC.DI_UCRTLControl.RTLPanel
    Friend WithEvents NvBar As UC.DI_UCNavigationBarControl.DI5_NavigationBar
    Friend WithEvents pnlStep1 As UC.DI_UCRTLControl.RTLPanel
    Friend WithEvents pnlS1RowPrvw As UC.DI_UCRTLControl.RTLPanel
    Friend WithEvents spltTopBottom As UC.DI_UCRTLControl.RTLSplitter
    Friend WithEvents pnlS1AvlCol As UC.DI_UCRTLControl.RTLPanel
    Friend WithEvents spltAvlCol As UC.DI_UCRTLControl.RTLSplitter
    Friend WithEvents pnlAvl As UC.DI_UCRTLControl.RTLPanel
    Friend WithEvents pnlS1AvlTop As UC.DI_UCRTLControl.RTLPanel
    Friend WithEvents pnlSettings As UC.DI_UCRTLControl.RTLPanel
    Friend WithEvents pnlStep3 As UC.DI_UCRTLControl.RTLPanel
    Friend WithEvents btnBrowse As System.Windows.Forms.Button
    Friend WithEvents txtFileName As System.Windows.Forms.TextBox
    Friend WithEvents lstFiles As System.Windows.Forms.ListBox
    Friend WithEvents lblPresentationName As System.Windows.Forms.Label
    Friend WithEvents lblGalleryLocation As System.Windows.Forms.Label
    Friend WithEvents txtGalleryLocation As System.Windows.Forms.TextBox
    Friend WithEvents pnlAvlGrad1 As System.Windows.Forms.Panel
    Friend WithEvents pnlAvlGrad2 As System.Windows.Forms.Panel
    Friend WithEvents lstAvl As UC.DI_UCRTLControl.RTLListView
    Friend WithEvents lblAvlHeader As UC.DI_UCLabelPanelControl.DI5_LabelPanel
    Friend WithEvents pnlCol As UC.DI_UCRTLControl.RTLPanel
    Friend WithEvents lstColumns As UC.DI_UCRTLControl.RTLListView
    Friend WithEvents pnlS1ColsGrad2 As System.Windows.Forms.Panel
    Friend WithEvents pnlS1ColsGrad1 As System.Windows.Forms.Panel
    Friend WithEvents pnlS1ColsTop As UC.DI_UCRTLControl.RTLPanel
    Friend WithEvents lblColsHeader As UC.DI_UCLabelPanelControl.DI5_LabelPanel
    Friend WithEvents btnColRemove As UC.DI_UCXPControl.DI5_HoverGradientButton
    Friend WithEvents btnColRemoveAll As UC.DI_UCXPControl.DI5_HoverGradientButton
    Friend WithEvents lblColSortSep As System.Windows.Forms.Label
    Friend WithEvents btnColSortDown As UC.DI_UCXPControl.DI5_HoverGradientButton
    Friend WithEvents splitter1 As UC.DI_UCRTLControl.RTLSplitter
    Friend WithEvents pnlRows As UC.DI_UCRTLControl.RTLPanel
    Friend WithEvents lstRows As UC.DI_UCRTLControl.RTLListView
    Friend WithEvents pnlS1RowsGrad2 As System.Windows.Forms.Panel
    Friend WithEvents pnlS1RowsGrad1 As System.Windows.Forms.Panel
    Friend WithEvents pnlS1RowsTop As UC.DI_UCRTLControl.RTLPanel
    Friend WithEvents lblRowsHeader As UC.DI_UCLabelPanelControl.DI5_LabelPanel
    Friend WithEvents btnRowRemove As UC.DI_UCXPControl.DI5_HoverGradientButton
    Friend WithEvents btnRowRemoveAll As UC.DI_UCXPControl.DI5_HoverGradientButton
    Friend WithEvents lblRowsSortSep As System.Windows.Forms.Label
    Friend WithEvents btnRowSortUp As UC.DI_UCXPControl.DI5_HoverGradientButton
    Friend WithEvents btnRowSortDown As UC.DI_UCXPControl.DI5_HoverGradientButton

End Class
