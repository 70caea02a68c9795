' Declares the field state of a form class derived from RTLForm, with no methods in this part.
#Region "Namespace"

Imports System.ComponentModel

Imports GaltaRio.Lib.DI_LibBAL.Utility
Imports GaltaRio.Lib.DI_LibBAL.Resource
Imports GaltaRio.Lib.DI_LibBAL.UI.Presentations
Imports GaltaRio.Lib.DI_LibBAL.UI.Presentations.Common
Imports GaltaRio.Lib.DI_LibBAL.UI.Presentations.Presentation
Imports GaltaRio.Lib.DI_LibBAL.UI.Presentations.Graph
Imports GaltaRio.Lib.DI_LibBAL.UI.Presentations.QuickGraph

Imports GaltaRio.UC.DI_UCRTLControl
Imports GaltaRio.Lib.DI_LibDAL.Utility


Imports Microsoft
#End Region

Partial Public Class frmGraphWizard
    Inherits UC.DI_UCRTLControl.RTLForm

#Region "Declarations for Delegates"

#End Region

#Region "Declarations for Variables"
    Private mbFormLoad As Boolean
    Private msAvl As String
    Private msAvlCols As String
    Private msAvlRows As String
    Private mbSortOrderAsc As Boolean

    Private LanguageFile As String

    ''' <summary>
    ''' Built once per form instance from gsFldrFileTemplates as it stands then, so later changes to
    ''' that folder value don't update this path.
    ''' </summary>
    Private msMaskFolder As String = IO.Path.Combine(gsFldrFileTemplates, "Metadata\Mask")

    Private SupressSortByDataValueEvent As Boolean

    Private DialogueMessage As UC.DI_UCMessageBoxControl.Msg_Buttons
    ''' <summary>
    ''' WithEvents lets this class's methods use Handles clauses for the workbook view's events, and
    ''' assigning a new view moves those handlers to it.
    ''' </summary>
    Private WithEvents moSpreadsheet As SpreadsheetGear.Windows.Forms.WorkbookView
    Private mbIncludeDenominator As Boolean
    Private _DbDataview As GaltaRio.Lib.DI_LibBAL.UI.DataViewPage.DIDataView

#End Region

#Region "Public Declarations"

#End Region

#Region "Private Windows Declarations"
#End Region
    ''' <summary>
    ''' A public field, so any code holding the form can read or overwrite it directly.
    ''' </summary>
    Public PanelSize As System.Drawing.Size

    Private components As System.ComponentModel.IContainer

End Class
