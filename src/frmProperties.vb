Option Strict Off
Option Explicit On
Imports GaltaRio.UC.DI_UCXPControl
Imports GaltaRio.Lib.DI_LibBAL.Utility
Imports GaltaRio.Lib.DI_LibBAL.UserInterface
Imports GaltaRio.UC.DI_UCLabelPanelControl

Partial Public Class frmProperties
    Inherits GaltaRio.UC.DI_UCRTLControl.RTLForm
End Class
