' Declares the fields of a right-to-left form: a bottom navigation panel with a navigation bar,
' numbered panels with nested sub-panels, a splitter, a check box and a list view. It also holds
' private wizard state, such as the wizard type, the step counters and the load and validation
' flags. The controls are declared WithEvents, so event handlers in the class can attach to them
' through Handles clauses.
Imports System.Collections.Specialized
Imports System.Data.OleDb
Imports GaltaRio.Lib.DI_LibBAL.UI.Calculates
Imports GaltaRio.Lib.DI_LibBAL.UI
Imports Microsoft.Office.Core
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Excel
Imports System.Data.SqlTypes
Imports GaltaRio.Lib.DI_LibBAL.Utility


Partial Public Class frmCalculates
	Inherits GaltaRio.UC.DI_UCRTLControl.RTLForm

       Private components As System.ComponentModel.IContainer

       Friend WithEvents pnlBottomNavigation As GaltaRio.UC.DI_UCRTLControl.RTLPanel
       Friend WithEvents DI5_NavBar As GaltaRio.UC.DI_UCNavigationBarControl.DI5_NavigationBar

       Friend WithEvents pnl3 As GaltaRio.UC.DI_UCRTLControl.RTLPanel
       Friend WithEvents pnl3_1 As GaltaRio.UC.DI_UCRTLControl.RTLPanel
       Friend WithEvents pnl3_2 As GaltaRio.UC.DI_UCRTLControl.RTLPanel
       Friend WithEvents pnl3_3 As GaltaRio.UC.DI_UCRTLControl.RTLPanel
       Friend WithEvents pnl3_4 As GaltaRio.UC.DI_UCRTLControl.RTLPanel
       Friend WithEvents pnl3_5 As GaltaRio.UC.DI_UCRTLControl.RTLPanel
       Friend WithEvents pnl1 As GaltaRio.UC.DI_UCRTLControl.RTLPanel
       Friend WithEvents pnl2 As GaltaRio.UC.DI_UCRTLControl.RTLPanel
       Friend WithEvents pnl5 As GaltaRio.UC.DI_UCRTLControl.RTLPanel
       Friend WithEvents pnl6 As GaltaRio.UC.DI_UCRTLControl.RTLPanel
       Friend WithEvents pnl3_1_Available As GaltaRio.UC.DI_UCRTLControl.RTLPanel
       Friend WithEvents Splitter1 As GaltaRio.UC.DI_UCRTLControl.RTLSplitter
       Friend WithEvents pnl3_1_Selected As GaltaRio.UC.DI_UCRTLControl.RTLPanel
       Friend WithEvents chk3_1_SubGroup As System.Windows.Forms.CheckBox
       Friend WithEvents lv3_1_Available As GaltaRio.UC.DI_UCRTLControl.RTLListView

       ''' <summary>
       ''' Wizard position state. Until they are assigned, the type, the current step and the total
       ''' step count all start at their field default of zero.
       ''' </summary>
       Private meWizardType As WizardType
       Private miWizardCurrentStep As Integer
       Private miWizardTotalStep As Integer
       Private miCtrFillTo As Integer
       Private mbFormLoad As Boolean
       Private mbValidation As Boolean
       Private mbShowSubgroup As Boolean
       Private moDESheetInfo As DESheetInfo
       Private miClassificationIndex As Integer
       Private msLangugeString As LanguageStrings
       Private miLastAreaLevel As Integer
       ''' <summary>
       ''' A DataView can filter and sort its underlying DataTable's rows without copying them.
       ''' </summary>
       Private mdvPresentationData As DataView

   End Class
