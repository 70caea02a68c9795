Partial Class frmCalculates
    Inherits GaltaRio.UC.DI_UCRTLControl.RTLForm

    Friend WithEvents pnl4_1_Available As GaltaRio.UC.DI_UCRTLControl.RTLPanel
    Friend WithEvents lv4_1_Available As GaltaRio.UC.DI_UCRTLControl.RTLListView
    Friend WithEvents pnl4_1_SubgrpAvlTop As GaltaRio.UC.DI_UCRTLControl.RTLPanel
    Friend WithEvents lbl4_1_AvailableCount As GaltaRio.UC.DI_UCLabelPanelControl.DI5_LabelPanel
    Friend WithEvents btn4_1_SelectHighlighted As System.Windows.Forms.PictureBox
    Friend WithEvents btn4_1_SelectAll As System.Windows.Forms.PictureBox
    Friend WithEvents pnl4 As GaltaRio.UC.DI_UCRTLControl.RTLPanel
    Friend WithEvents pnl4_4 As GaltaRio.UC.DI_UCRTLControl.RTLPanel
    Friend WithEvents pnl4_3 As GaltaRio.UC.DI_UCRTLControl.RTLPanel
    Friend WithEvents pnl4_2 As GaltaRio.UC.DI_UCRTLControl.RTLPanel
    Friend WithEvents lv4_2_Level As GaltaRio.UC.DI_UCRTLControl.RTLListView
    Friend WithEvents cbo1_3_IC As System.Windows.Forms.ComboBox
    Friend WithEvents tv1_3_IC As GaltaRio.UC.DI_UCRTLControl.RTLTreeView
    Friend WithEvents tv2_2_IC As GaltaRio.UC.DI_UCRTLControl.RTLTreeView
    Friend WithEvents cbo2_2_IC As System.Windows.Forms.ComboBox
    Friend WithEvents lbl2_2_IC As System.Windows.Forms.Label
    Friend WithEvents tv3_3_IC As GaltaRio.UC.DI_UCRTLControl.RTLTreeView
    Friend WithEvents cbo3_3_IC As System.Windows.Forms.ComboBox
    Friend WithEvents lbl3_3_IC As System.Windows.Forms.Label
    Friend WithEvents cbo5_3_IC As System.Windows.Forms.ComboBox
    Friend WithEvents lbl5_3_IC As System.Windows.Forms.Label
    Friend WithEvents tv6_2_IC As GaltaRio.UC.DI_UCRTLControl.RTLTreeView
    Friend WithEvents cbo6_2_IC As System.Windows.Forms.ComboBox
    Friend WithEvents lbl6_2_IC As System.Windows.Forms.Label
    Friend WithEvents tv5_3_IC As GaltaRio.UC.DI_UCRTLControl.RTLTreeView
    Friend WithEvents pnlTop As GaltaRio.UC.DI_UCRTLControl.RTLPanel
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents pnl1_3 As GaltaRio.UC.DI_UCRTLControl.RTLPanel
    Friend WithEvents lblNumDen As System.Windows.Forms.Label
    Friend WithEvents lbl1_3_IC As System.Windows.Forms.Label
    Friend WithEvents pnlCalculate As System.Windows.Forms.Panel
    Friend WithEvents lstCalculate As System.Windows.Forms.ListBox
    Friend WithEvents pnlCalculateHeader As GaltaRio.UC.DI_UCRTLControl.RTLPanel
    Friend WithEvents lblCalculate As GaltaRio.UC.DI_UCLabelPanelControl.DI5_LabelPanel
    Friend WithEvents pnlCalculateBottom As GaltaRio.UC.DI_UCRTLControl.RTLPanel
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents btnOk As System.Windows.Forms.Button
    Friend WithEvents moSpreadsheet As SpreadsheetGear.Windows.Forms.WorkbookView

End Class
