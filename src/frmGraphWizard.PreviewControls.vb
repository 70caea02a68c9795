' Declares, as part of this partial form, the controls of a preview area: splitters, panels, a
' list view, a hover gradient button, and open and save file dialogs.
#Region "Imports"
Imports System
Imports GaltaRio.Lib.DI_LibBAL
Imports GaltaRio.Lib.DI_LibBAL.DataWizard

Imports GaltaRio.Lib.DI_LibBAL.Utility
Imports GaltaRio.Lib.DI_LibBAL.Utility.Queries
Imports GaltaRio.Lib.DI_LibBAL.Utility.IUSGraphFile
Imports GaltaRio.Lib.DI_LibBAL.MetadataWizard
Imports GaltaRio.Lib.DI_LibBAL.UserManager

#End Region

Partial Public Class frmGraphWizard
    Inherits UC.DI_UCRTLControl.RTLForm

#Region "Declare Vaiables"

    ''' <summary>
    ''' Because these fields are WithEvents, any Handles clauses on them bind when a control is
    ''' assigned and unbind when the field is replaced.
    ''' </summary>
    Friend WithEvents spltRowPreview As UC.DI_UCRTLControl.RTLSplitter
    Friend WithEvents pnlPreview As UC.DI_UCRTLControl.RTLPanel
    Friend WithEvents lstPreview As UC.DI_UCRTLControl.RTLListView

    Friend WithEvents pnlS1PreviewGrad2 As System.Windows.Forms.Panel
    Friend WithEvents pnlS1PrviewGrad1 As System.Windows.Forms.Panel
    Friend WithEvents pnlS1PreviewTop As UC.DI_UCRTLControl.RTLPanel
    Friend WithEvents spltBottom As UC.DI_UCRTLControl.RTLSplitter
    Friend WithEvents btncolsortup As UC.DI_UCXPControl.DI5_HoverGradientButton

    ''' <summary>
    ''' Friend scope lets other code in the same assembly reach these dialogs directly.
    ''' </summary>
    Friend WithEvents dlgOpen As System.Windows.Forms.OpenFileDialog
    Friend WithEvents dlgSaveAs As System.Windows.Forms.SaveFileDialog

#End Region

End Class
