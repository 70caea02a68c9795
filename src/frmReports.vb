' Partial form class holding report-selection state and references to the shared connection, query
' and user-preference globals; the constructor builds the designer components and then sets
' mirroring from the global gbRTL flag.
#Region "Imports"
Imports System.ComponentModel
Imports System.Resources
Imports GaltaRio.Lib.DI_LibDAL.Queries
Imports GaltaRio.Lib.DI_LibDAL.Connection
Imports GaltaRio.Lib.DI_LibDAL.Utility
Imports GaltaRio.Lib.DI_LibDAL
Imports GaltaRio.Lib.DI_LibBAL.UI.UserPreference
Imports GaltaRio.Lib.DI_LibBAL.Utility
Imports GaltaRio.UC.DI_UCRTLControl
Imports GaltaRio.UC.DI_UCToolbarControl
Imports GaltaRio.UC.DI_UCNameDescriptionControl
Imports GaltaRio.Lib.DI_LibBAL

#End Region


Partial Class frmReports
    Inherits GaltaRio.UC.DI_UCRTLControl.RTLForm

    Friend WithEvents tpStandardReports As System.Windows.Forms.TabPage

#Region "variables"
    ''' <summary>
    ''' Both report maps are keyed by Integer, hold String values and start empty.
    ''' </summary>
    Private StandardReports As New Dictionary(Of Integer, String)
    Private AdvancedReports As New Dictionary(Of Integer, String)
    Private _SelcetedReport As String
    Private _ReportType As Report.ReportType
    Private moDatabaseChange As frmDatabaseChange
    ''' <summary>
    ''' These three initializers run at construction, so each field takes the value its global had
    ''' when the form was created.
    ''' </summary>
    Private _DbConnection As DIConnection = goDIConnection
    Private _DbQuery As DIQueries = goDIQueries
    Private _DbUserPreference As UserPreference = goUserPreference

    ''' <summary>
    ''' Starts as an empty string rather than Nothing, so comparisons against it are safe before any
    ''' selection.
    ''' </summary>
    Private msLastSelectedReportType As String = String.Empty
#End Region

#Region "constustor"
    Public Sub New()
        InitializeComponent()
        ' Runs after InitializeComponent, once the designer's components exist.
        Mirrored = gbRTL
    End Sub
#End Region

    'Form overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The components container is released only on an explicit dispose, while the base Dispose
        ' runs on every path.
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub
End Class
