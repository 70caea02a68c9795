Partial Class frmCalculates
    Inherits GaltaRio.UC.DI_UCRTLControl.RTLForm

    Friend WithEvents lv1_2_Selected As GaltaRio.UC.DI_UCRTLControl.RTLListView
    Friend WithEvents lv1_2_Available As GaltaRio.UC.DI_UCRTLControl.RTLListView

    Friend WithEvents lbl1_2_SelectedCount As GaltaRio.UC.DI_UCLabelPanelControl.DI5_LabelPanel
    Friend WithEvents lbl1_2_AvailableCount As GaltaRio.UC.DI_UCLabelPanelControl.DI5_LabelPanel

    Friend WithEvents nud1_3_Decimals As System.Windows.Forms.NumericUpDown
    Friend WithEvents txt1_3_Unit As System.Windows.Forms.TextBox
    Friend WithEvents cbo1_3_Indicator As System.Windows.Forms.ComboBox
    Friend WithEvents lbl1_3_Indicator As System.Windows.Forms.Label
    Friend WithEvents lbl1_3_Unit As System.Windows.Forms.Label
    Friend WithEvents lbl1_3_Subgroup As System.Windows.Forms.Label
    Friend WithEvents lbl1_3_Decimals As System.Windows.Forms.Label

    Friend WithEvents pnl1_4 As GaltaRio.UC.DI_UCRTLControl.RTLPanel
    Friend WithEvents pnl1_5 As GaltaRio.UC.DI_UCRTLControl.RTLPanel
    Friend WithEvents cbo1_3_Subgroup As System.Windows.Forms.ComboBox
    Friend WithEvents pnl2_1 As GaltaRio.UC.DI_UCRTLControl.RTLPanel
    Friend WithEvents pnl2_1_Selected As GaltaRio.UC.DI_UCRTLControl.RTLPanel
    Friend WithEvents pnl2_1_SubgrpSelTop As GaltaRio.UC.DI_UCRTLControl.RTLPanel
    Friend WithEvents Splitter4 As GaltaRio.UC.DI_UCRTLControl.RTLSplitter
    Friend WithEvents pnl2_1_Available As GaltaRio.UC.DI_UCRTLControl.RTLPanel
    Friend WithEvents pnl2_1_SubgrpAvlTop As GaltaRio.UC.DI_UCRTLControl.RTLPanel
    Friend WithEvents pnl2_2 As GaltaRio.UC.DI_UCRTLControl.RTLPanel
    Friend WithEvents pnl2_4 As GaltaRio.UC.DI_UCRTLControl.RTLPanel
    Friend WithEvents pnl2_3 As GaltaRio.UC.DI_UCRTLControl.RTLPanel
    Friend WithEvents lv2_1_Selected As GaltaRio.UC.DI_UCRTLControl.RTLListView
    Friend WithEvents lbl2_1_SelectedCount As GaltaRio.UC.DI_UCLabelPanelControl.DI5_LabelPanel
    Friend WithEvents btn2_1_RemoveHighlighted As System.Windows.Forms.PictureBox
    Friend WithEvents btn2_1_RemoveAll As System.Windows.Forms.PictureBox
    Friend WithEvents lv2_1_Available As GaltaRio.UC.DI_UCRTLControl.RTLListView
    Friend WithEvents lbl2_1_AvailableCount As GaltaRio.UC.DI_UCLabelPanelControl.DI5_LabelPanel
    Friend WithEvents btn2_1_SelectHighlighted As System.Windows.Forms.PictureBox
    Friend WithEvents btn2_1_SelectAll As System.Windows.Forms.PictureBox

    Friend WithEvents nud2_2_Decimals As System.Windows.Forms.NumericUpDown
    Friend WithEvents txt2_2_Unit As System.Windows.Forms.TextBox
    Friend WithEvents cbo2_2_Indicator As System.Windows.Forms.ComboBox
    Friend WithEvents lbl2_2_Indicator As System.Windows.Forms.Label
    Friend WithEvents lbl2_2_Unit As System.Windows.Forms.Label
    Friend WithEvents cbo2_2_Subgroup As System.Windows.Forms.ComboBox
    Friend WithEvents lbl2_2_Subgroup As System.Windows.Forms.Label
    Friend WithEvents lbl2_2_Decimals As System.Windows.Forms.Label
    Friend WithEvents Splitter5 As GaltaRio.UC.DI_UCRTLControl.RTLSplitter
    Friend WithEvents pnl5_1 As GaltaRio.UC.DI_UCRTLControl.RTLPanel
    Friend WithEvents pnl5_2 As GaltaRio.UC.DI_UCRTLControl.RTLPanel
    Friend WithEvents dg5_2_Conversion As System.Windows.Forms.DataGrid
    Friend WithEvents pnl5_5 As GaltaRio.UC.DI_UCRTLControl.RTLPanel
    Friend WithEvents pnl5_4 As GaltaRio.UC.DI_UCRTLControl.RTLPanel
    Friend WithEvents pnl5_1_Selected As GaltaRio.UC.DI_UCRTLControl.RTLPanel
    Friend WithEvents lv5_1_Selected As GaltaRio.UC.DI_UCRTLControl.RTLListView
End Class
