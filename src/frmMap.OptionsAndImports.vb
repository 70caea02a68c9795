Option Strict Off
Option Explicit On 

Imports System
Imports System.Drawing.Imaging
Imports System.Data.OleDb


Imports GaltaRio.Lib.DI_LibBAL
Imports GaltaRio.Lib.DI_LibBAL.Connection
Imports GaltaRio.Lib.DI_LibBAL.DataManipulation
Imports GaltaRio.Lib.DI_LibBAL.MetaData
Imports GaltaRio.Lib.DI_LibBAL.UI.Ctrl
Imports GaltaRio.Lib.DI_LibBAL.UI.Grid
Imports GaltaRio.Lib.DI_LibBAL.Utility

Imports GaltaRio.Lib.DI_LibSdmx

Imports SpreadsheetGear
Imports SpreadsheetGear.Advanced.Cells

Partial Public Class frmMap

	Inherits UC.DI_UCRTLControl.RTLForm

End Class
