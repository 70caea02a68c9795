Partial Class frmTable1
    Inherits GaltaRio.UC.DI_UCRTLControl.RTLForm

#Region " Windows Form Designer generated code "


    Friend WithEvents pnlFormatTop As UC.DI_UCRTLControl.RTLPanel
    Friend WithEvents txtTitle As System.Windows.Forms.TextBox
    Friend WithEvents lblTitle As System.Windows.Forms.Label
    Friend WithEvents txtSubtitle As System.Windows.Forms.TextBox
    Friend WithEvents lblSubtitle As System.Windows.Forms.Label
    Friend WithEvents chkAggregateAreabyParent As System.Windows.Forms.CheckBox
    Friend WithEvents lnlCopyToClipBoard As System.Windows.Forms.LinkLabel
#End Region

End Class
