Partial Public Class frmTable1
   Inherits GaltaRio.UC.DI_UCRTLControl.RTLForm

#Region "Designer Handel"
#End Region

 End Class
