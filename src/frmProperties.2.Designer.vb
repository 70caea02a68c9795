Partial Class frmProperties
    Inherits UC.DI_UCRTLControl.RTLForm

End Class
