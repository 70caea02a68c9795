Imports SteepValley.Windows.Forms.ThemedControls
Imports System.Drawing.Imaging
Imports GaltaRio.Lib.DI_LibDAL.Connection
Imports GaltaRio.Lib.DI_LibDAL.Utility
Imports GaltaRio.Lib.DI_LibExcel
Imports GaltaRio.Lib.DI_LibBAL
Imports GaltaRio.Lib.DI_LibBAL.AreaFilter
Imports GaltaRio.Lib.DI_LibBAL.Utility
Imports GaltaRio.Lib.DI_LibDAL.Utility.DILangExcel
Imports GaltaRio.Lib.DI_LibBAL.WebFormatter
Imports System.Drawing.SystemColors
Imports GaltaRio.Lib.DI_LibSdmx
Imports GaltaRio.Lib.DI_LibBAL.WebFormatter.Common
Imports GaltaRio.Lib.DI_LibBAL.Export
Imports XPCommonControls.SpinnerControl
Imports GaltaRio.Lib.DI_LibDAL.Metadata

Partial Public Class frmMap
    Inherits GaltaRio.UC.DI_UCRTLControl.RTLForm

#Region "Controls"
#End Region

End Class
