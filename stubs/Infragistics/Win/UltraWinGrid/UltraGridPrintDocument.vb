' Stand-in for the Infragistics UltraGridPrintDocument. The program declares one on the data view
' form but prints the data view through its own export, so this is a plain PrintDocument.
Imports System.ComponentModel
Imports System.Drawing.Printing

Namespace Infragistics.Win.UltraWinGrid

    Public Class UltraGridPrintDocument
        Inherits PrintDocument

        Public Sub New(ByVal container As IContainer)
            container.Add(Me)
        End Sub

    End Class

End Namespace
