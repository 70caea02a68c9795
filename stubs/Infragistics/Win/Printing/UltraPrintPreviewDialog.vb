' Stand-in for the Infragistics UltraPrintPreviewDialog: the WinForms print preview dialog.
Imports System.ComponentModel

Namespace Infragistics.Win.Printing

    Public Class UltraPrintPreviewDialog
        Inherits PrintPreviewDialog

        Public Sub New(ByVal container As IContainer)
            container.Add(Me)
        End Sub

    End Class

End Namespace
