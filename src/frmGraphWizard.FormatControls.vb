' Declares, as Friend WithEvents fields of the partial frmGraphWizard form, the panels, buttons,
' combo boxes, check boxes, numeric spinners, picture boxes, timer, splitter and color dialog that
' carry the wizard's template, grid, axis, legend and layout settings. WithEvents lets handler
' methods anywhere in the class bind to these controls through Handles clauses. Assigning a
' different control to one of these fields moves those handlers from the old control to the new
' one. Option Explicit On makes every variable in this part need a declaration.
Option Explicit On

Imports System
Imports System.Data.OleDb
Imports System.Windows.Forms

Imports Microsoft.VisualBasic

Imports SpreadsheetGear

Imports GaltaRio.Lib.DI_LibBAL
Imports GaltaRio.Lib.DI_LibDAL
Imports GaltaRio.Lib.DI_LibDAL.Utility
Imports GaltaRio.Lib.DI_LibDAL.Connection
Imports GaltaRio.Lib.DI_LibDAL.Queries
Imports GaltaRio.Lib.DI_LibDAL.Bulk
Imports GaltaRio.Lib.DI_LibDAL.DIParameters


Partial Public Class frmGraphWizard
    Inherits UC.DI_UCRTLControl.RTLForm

    ''' <summary>
    ''' Friend makes these fields reachable from any code in the same assembly, not only from this
    ''' form.
    ''' </summary>
    Friend WithEvents pnlTop As UC.DI_UCRTLControl.RTLPanel
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    ''' <summary>
    ''' A Windows Forms timer raises Tick on the UI thread, so its handlers can read and set the
    ''' other controls here without marshalling calls.
    ''' </summary>
    Friend WithEvents Timer1 As System.Windows.Forms.Timer
    Friend WithEvents DI5_ToolBar1 As UC.DI_UCToolbarControl.ToolBarControl
    Friend WithEvents picFormatNew As System.Windows.Forms.PictureBox
    Friend WithEvents picFormatImport As System.Windows.Forms.PictureBox
    Friend WithEvents picFormatSaveAs As System.Windows.Forms.PictureBox
    Friend WithEvents picFormatEdit As System.Windows.Forms.PictureBox
    Friend WithEvents pnlHide As UC.DI_UCRTLControl.RTLPanel
    Friend WithEvents lblDataValue As System.Windows.Forms.Label
    Friend WithEvents picOrderType As System.Windows.Forms.PictureBox
    ''' <summary>
    ''' CheckedChanged fires when code sets Checked as well as when the user clicks, so handlers
    ''' bound to these check boxes also run during programmatic updates.
    ''' </summary>
    Friend WithEvents chkDataValue As System.Windows.Forms.CheckBox
    Friend WithEvents pnlFormat As UC.DI_UCRTLControl.RTLPanel
    Friend WithEvents btnTemplateDelete As System.Windows.Forms.Button
    Friend WithEvents cmbTemplate As System.Windows.Forms.ComboBox
    Friend WithEvents btnTemplateNew As System.Windows.Forms.Button
    Friend WithEvents btnTemplateSave As System.Windows.Forms.Button
    Friend WithEvents pnlTemplate As UC.DI_UCRTLControl.RTLPanel
    Friend WithEvents lvwTemplate As UC.DI_UCRTLControl.RTLListView
    Friend WithEvents ColumnHeader1 As System.Windows.Forms.ColumnHeader
    Friend WithEvents pnlTitle As UC.DI_UCRTLControl.RTLPanel
    Friend WithEvents pnlGrid As UC.DI_UCRTLControl.RTLPanel
    Friend WithEvents pnlGridColor As UC.DI_UCRTLControl.RTLPanel
    Friend WithEvents lblGridColor As System.Windows.Forms.Label
    Friend WithEvents cmbGridStyle As System.Windows.Forms.ComboBox
    Friend WithEvents lblGridStyle As System.Windows.Forms.Label
    ''' <summary>
    ''' NumericUpDown.Value is a Decimal, so code using it as a line width has to convert it.
    ''' Setting Value outside Minimum to Maximum throws ArgumentOutOfRangeException.
    ''' </summary>
    Friend WithEvents nudGridWidth As System.Windows.Forms.NumericUpDown
    Friend WithEvents lblGridWidth As System.Windows.Forms.Label
    Friend WithEvents chkGridVisible As System.Windows.Forms.CheckBox
    Friend WithEvents pnlXAxis As UC.DI_UCRTLControl.RTLPanel
    Friend WithEvents cmbXAxisOrientation As System.Windows.Forms.ComboBox
    Friend WithEvents lblXAxisOrientation As System.Windows.Forms.Label
    Friend WithEvents lblXAxisOrientationAngle As System.Windows.Forms.Label
    Friend WithEvents chkXAxisVisible As System.Windows.Forms.CheckBox
    Friend WithEvents pnlYAxis As UC.DI_UCRTLControl.RTLPanel
    Friend WithEvents chkYAxisVisible As System.Windows.Forms.CheckBox
    Friend WithEvents cmbYAxisOrientation As System.Windows.Forms.ComboBox
    Friend WithEvents lblYAxisOrientation As System.Windows.Forms.Label
    Friend WithEvents lblYAxisOrientationAngle As System.Windows.Forms.Label
    Friend WithEvents pnlLegends As UC.DI_UCRTLControl.RTLPanel
    Friend WithEvents chkLegendVisible As System.Windows.Forms.CheckBox
    Friend WithEvents cmbLegendLocation As System.Windows.Forms.ComboBox
    Friend WithEvents lblLegendLocation As System.Windows.Forms.Label
    Friend WithEvents pnlLegendBorderColor As UC.DI_UCRTLControl.RTLPanel
    ''' <summary>
    ''' ShowDialog returns DialogResult.OK when the user accepts a color, and the pick is then read
    ''' from the Color property. On Cancel that property keeps its earlier value.
    ''' </summary>
    Friend WithEvents dlgColor As System.Windows.Forms.ColorDialog
    ''' <summary>
    ''' Like nudGridWidth, the two angle spinners hold Decimal values bounded by their Minimum and
    ''' Maximum, so the user cannot enter an angle outside that range.
    ''' </summary>
    Friend WithEvents nudXAxisOrientationAngle As System.Windows.Forms.NumericUpDown
    Friend WithEvents nudYAxisOrientationAngle As System.Windows.Forms.NumericUpDown
    Friend WithEvents RtlSplitter1 As UC.DI_UCRTLControl.RTLSplitter
    Friend WithEvents pnlLeft As UC.DI_UCRTLControl.RTLPanel
    Friend WithEvents xptbsPrint As SteepValley.Windows.Forms.ThemedControls.XPTaskBoxSpecial
    Friend WithEvents xptbsFormat As SteepValley.Windows.Forms.ThemedControls.XPTaskBoxSpecial
    Friend WithEvents xptbsSort As SteepValley.Windows.Forms.ThemedControls.XPTaskBoxSpecial
    Friend WithEvents xptbsXYAxis As SteepValley.Windows.Forms.ThemedControls.XPTaskBoxSpecial
    Friend WithEvents xptbsWizard As SteepValley.Windows.Forms.ThemedControls.XPTaskBoxSpecial
    Friend WithEvents pnlExcel As UC.DI_UCRTLControl.RTLPanel
    Friend WithEvents btnApply As System.Windows.Forms.Button
    Friend WithEvents btnOk As System.Windows.Forms.Button
End Class
