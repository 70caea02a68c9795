' Adds one part of the gallery form, a picture box field whose events other parts of the form's
' partial class can handle.
Imports System

Imports GaltaRio.DI_UserInterface.WordIndexerTransLator.WordIndexBuilder
Imports GaltaRio.Lib.DI_LibBAL.UI.Gallery
Imports GaltaRio.Lib.DI_LibDAL.Connection
Imports GaltaRio.Lib.DI_LibBAL.UI.ImportExport.Excel
Imports GaltaRio.Lib.DI_LibDAL.Utility
Imports Infragistics.Win.UltraWinGrid
Imports Infragistics.Win
Imports XpCommonControls
Imports SpreadsheetGear.Shapes
Imports SpreadsheetGear
Imports SpreadsheetGear.Windows.Forms
Imports GaltaRio.Lib.DI_LibBAL.UI.CFClasses
Imports GaltaRio.Lib.DI_LibSDMX.Import.XML
Imports GaltaRio.Lib.DI_LibSDMX.Export
Imports GaltaRio.Lib.DI_LibBAL.UI.ImportExport
Imports GaltaRio.Lib.DI_LibBAL.Utility
Imports GaltaRio.Lib.DI_LibBAL.UI
Imports GaltaRio.Lib.DI_LibBAL.Energy
Imports System.Drawing.Drawing2D
Imports PowerPoint = Microsoft.Office.Interop.PowerPoint
Imports GaltaRio.Lib.DI_LibSDMX
Imports IWshRuntimeLibrary


Partial Public Class frmGallery

    Inherits GaltaRio.UC.DI_UCRTLControl.RTLForm

#Region "Declarations"

    ''' <summary>
    ''' Because it is declared WithEvents, methods of this class can attach to its events with a
    ''' Handles clause. The field starts as Nothing, so those handlers only run once a PictureBox
    ''' has been assigned to it.
    ''' </summary>
    Private WithEvents picMore As System.Windows.Forms.PictureBox

#End Region

End Class
