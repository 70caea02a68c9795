' Declares the controls and state fields of a data-filter dialog form built on an RTL-aware base
' form, with the layout itself built by InitializeComponent. The constructor builds the controls
' first and only then sets Mirrored from gbRTL. Dispose releases the designer's component
' container before handing off to the base form.
Imports GaltaRio.Lib.DI_LibBAL.Utility
Imports GaltaRio.Lib.DI_LibDAL.UserSelection
Imports System.Resources
Imports System.ComponentModel
Imports GaltaRio.Lib.DI_LibDAL.Structure

Partial Public Class frmDataFilters
    Inherits GaltaRio.UC.DI_UCRTLControl.RTLForm

    ''' <summary>
    ''' Container for designer-created components; it is disposed only on the explicit disposing
    ''' path in Dispose.
    ''' </summary>
    Private components As System.ComponentModel.IContainer
    Friend WithEvents btnOk As System.Windows.Forms.Button
    Friend WithEvents btnReset As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents chkMRD As System.Windows.Forms.CheckBox
    Friend WithEvents lblFilters As System.Windows.Forms.Label
    Friend WithEvents cmbFilter As System.Windows.Forms.ComboBox
    Friend WithEvents txtFromValue As System.Windows.Forms.TextBox
    Friend WithEvents txtToValue As System.Windows.Forms.TextBox
    Friend WithEvents pnlBottom As GaltaRio.UC.DI_UCRTLControl.RTLPanel
    Friend WithEvents pnlTimeFilter As GaltaRio.UC.DI_UCRTLControl.RTLPanel
    Friend WithEvents lblAnd As System.Windows.Forms.Label
    Friend WithEvents pnlIUSFilters As GaltaRio.UC.DI_UCRTLControl.RTLPanel
    Friend WithEvents dgFilters As Infragistics.Win.UltraWinGrid.UltraGrid
    Friend WithEvents btnShowInd As GaltaRio.UC.DI_UCXPControl.DI5_HoverGradientButton
    Friend WithEvents TbFilters As GaltaRio.UC.DI_UCRTLControl.RTLTabControl
    Friend WithEvents tbPgSelections As GaltaRio.UC.DI_UCRTLControl.RTLTabPage
    Friend WithEvents tbpgTime As GaltaRio.UC.DI_UCRTLControl.RTLTabPage
    Friend WithEvents pnlMain As System.Windows.Forms.Panel
    Friend WithEvents tbPgSource As GaltaRio.UC.DI_UCRTLControl.RTLTabPage
    Friend WithEvents tbPgUnit As GaltaRio.UC.DI_UCRTLControl.RTLTabPage
    Friend WithEvents tbPgSubgroup As GaltaRio.UC.DI_UCRTLControl.RTLTabPage
    Friend WithEvents pnlSource As System.Windows.Forms.Panel
    Friend WithEvents pnlSourceTop As System.Windows.Forms.Panel
    Friend WithEvents pnlSourceBottom As System.Windows.Forms.Panel
    Friend WithEvents lblSourceAvl As GaltaRio.UC.DI_UCLabelPanelControl.DI5_LabelPanel
    Friend WithEvents pnlMainRight As System.Windows.Forms.Panel
    Friend WithEvents pnlMainLeft As System.Windows.Forms.Panel
    Friend WithEvents pnlMainTop As System.Windows.Forms.Panel
    Friend WithEvents pnlFilterTab As System.Windows.Forms.Panel
    Friend WithEvents pnlUnitBottom As System.Windows.Forms.Panel
    Friend WithEvents pnlUnitTop As System.Windows.Forms.Panel
    Friend WithEvents btnUnitIndicator As System.Windows.Forms.Button
    Friend WithEvents lblUnitAvl As GaltaRio.UC.DI_UCLabelPanelControl.DI5_LabelPanel
    Friend WithEvents pnlSubgroupBottom As System.Windows.Forms.Panel
    Friend WithEvents pnlSubgroupTop As System.Windows.Forms.Panel
    Friend WithEvents btnSubgroup As System.Windows.Forms.Button
    Friend WithEvents lblSubgroupAvl As GaltaRio.UC.DI_UCLabelPanelControl.DI5_LabelPanel
    Friend WithEvents dgvSource As System.Windows.Forms.DataGridView
    Friend WithEvents dgvUnit As System.Windows.Forms.DataGridView
    Friend WithEvents dgvSubgroup As System.Windows.Forms.DataGridView
    Friend WithEvents chkIncludeArea As System.Windows.Forms.CheckBox
    Friend WithEvents DiRecommendedSourceUIControl1 As GaltaRio.UC.DI_UCRecommendedSourceUIControl.DIRecommendedSourceUIControl
    Friend WithEvents tbpgData As GaltaRio.UC.DI_UCRTLControl.RTLTabPage

    ''' <summary>
    ''' Column names are kept as constants so the text "From" and "To" is defined in one place.
    ''' </summary>
    Private Const FROM_COLUMN As String = "From"
    Private Const TO_COLUMN As String = "To"
    Private moToolTip As System.Windows.Forms.ToolTip
    ''' <summary>
    ''' These string fields start as String.Empty rather than Nothing, so they can be compared or
    ''' concatenated before anything assigns them.
    ''' </summary>
    Private msOriginalFilterString As String = String.Empty
    Private msSourceDeletedUsed As String = String.Empty
    Private msUnitDeletedUsed As String = String.Empty
    Private msSubgroupDeletedUsed As String = String.Empty
    ''' <summary>
    ''' Both flags start False until code elsewhere sets them.
    ''' </summary>
    Private mbIncludeArea As Boolean = False
    Private mbMRDOriginalValue As Boolean = False
    Private msRecommendedSourceDeletedUsed As String = String.Empty
    ''' <summary>
    ''' Holds Nothing until assigned, so any use before assignment must expect a null reference.
    ''' </summary>
    Dim moTempUserSelection As UserSelection
    ''' <summary>
    ''' These check boxes are created during field initialization, before InitializeComponent runs,
    ''' and WithEvents lets Handles clauses bind to their events.
    ''' </summary>
    Private WithEvents chkSource As New CheckBox
    Private WithEvents chkUnit As New CheckBox
    Private WithEvents chkSubgroup As New CheckBox
    ''' <summary>
    ''' All four display options default to True.
    ''' </summary>
    Dim ShowSourceByIUS As Boolean = True
    Dim ShowRecommendedSourceByRank As Boolean = True
    Dim ShowSubgroupByIndicator As Boolean = True
    Dim ShowUnitByIndicator As Boolean = True
    ''' <summary>
    ''' Defaults to False as a Boolean field.
    ''' </summary>
    Dim _ChangeRequired As Boolean

    Public Sub New()

        'This call is required by Windows Form Designer.
        Try
            InitializeComponent()
        Catch exp As Exception
            ' Throw without an argument rethrows the same exception with its stack trace intact,
            ' so a failed InitializeComponent aborts construction and Mirrored is never set.
            Throw
        End Try
        ' Runs only after InitializeComponent has succeeded, so the controls already exist when
        ' Mirrored is assigned from gbRTL.
        Mirrored = gbRTL

        'Add any initialization after the InitializeComponent() call.

    End Sub

    'Form overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' When disposing is False the call comes from finalization, and other managed objects are
        ' left alone.
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        ' The base form's Dispose runs in both cases, whether or not the container was disposed.
        MyBase.Dispose(disposing)
    End Sub

End Class
