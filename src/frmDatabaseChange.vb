' Lets the user choose between the application's current database and the database recorded inside
' a saved presentation file. On load it reads the presentation file given through
' PresentationFilenamewithPath. From it, the form takes the saved connection details, dataset
' prefix, user preference and database name, and labels the two choices with the database names.
' Pressing OK either builds a new connection and query object from the saved details and converts
' that database to the latest format, or falls back to the shared global connection, queries and
' preferences. Callers then read the chosen objects through the public properties.
Imports GaltaRio.Lib
Imports GaltaRio.Lib.DI_LibDAL.Connection
Imports GaltaRio.Lib.DI_LibDAL.Queries
Imports GaltaRio.Lib.DI_LibBAL.UI.UserPreference
Imports GaltaRio.Lib.DI_LibBAL.UI.Presentations
Imports System.IO
Imports GaltaRio.Lib.DI_LibBAL.Utility
Imports GaltaRio.UC.Common

Public Class frmDatabaseChange

    #Region "Private Members"
    ''' <summary>
    ''' These three default to the shared global objects, so the properties return the current
    ''' database's objects unless OK picks the presentation's database.
    ''' </summary>
    Private _DbConnection As DIConnection = goDIConnection
    Private _DbQuery As DIQueries = goDIQueries
    Private _DbUserPreference As UserPreference = goUserPreference
    Private _PresentationFilenamewithPath As String = String.Empty
    Private DbPrefix As String = String.Empty
    ''' <summary>
    ''' Stays Nothing when the presentation type has no matching branch, or is Excel without an .xml
    ''' extension; Load relies on that to disable the presentation choice.
    ''' </summary>
    Private DbConnectionDetails As DIConnectionDetails
    Private Dbname As String = String.Empty

    #End Region

    #Region "Constructor"

    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

    End Sub

    #End Region

    #Region "Public Members"


    Public Property DbConnection() As DIConnection
        Get
            Return _DbConnection
        End Get
        Set(ByVal mValue As DIConnection)
            _DbConnection = mValue
        End Set
    End Property


    Public Property DbQuery() As DIQueries
        Get
            Return _DbQuery
        End Get
        Set(ByVal mValue As DIQueries)
            _DbQuery = mValue
        End Set
    End Property

    Public Property DbUserPreference() As UserPreference
        Get
            Return _DbUserPreference
        End Get
        Set(ByVal mValue As UserPreference)
            _DbUserPreference = mValue
        End Set
    End Property

    ''' <summary>
    ''' Must be set before the form loads, because Load reads this path to find the saved database.
    ''' </summary>
    Public WriteOnly Property PresentationFilenamewithPath() As String
        Set(ByVal mValue As String)
            _PresentationFilenamewithPath = mValue
        End Set
    End Property


    #End Region

    #Region "Form Events"

    Private Sub frmDatabaseChange_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ApplyLanguageSettings()
        ' Must run before the labels below are set, since it fills Dbname; if no details were
        ' found, Dbname stays empty and so does the label.
        GetConnectionDetails()

        rdbNewDb.Text = Path.GetFileNameWithoutExtension(goDIConnection.ConnectionStringParameters.DbName)
        rdbPresentationDb.Text = Path.GetFileNameWithoutExtension(Dbname)
        ' Without saved details only the current database can be chosen, so the presentation
        ' option is disabled and the current database is preselected.
        If DbConnectionDetails Is Nothing Then
            rdbPresentationDb.Enabled = False
            rdbNewDb.Checked = True
        Else
            rdbPresentationDb.Checked = True
        End If

    End Sub


    Private Sub btnOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOk.Click
        ' OK is set first and reset to None if conversion fails, which keeps the modal dialog open
        ' instead of returning an unusable connection.
        Me.DialogResult = Windows.Forms.DialogResult.OK


        If rdbPresentationDb.Checked = True Then
            _DbConnection = New DIConnection(DbConnectionDetails)
            ' Queries are built with the presentation's dataset prefix and the new connection's
            ' default language for that prefix.
            _DbQuery = New DIQueries(DbPrefix, _DbConnection.DILanguageCodeDefault(DbPrefix))
            If Not SilentlyConvertIntoLatestFormat(_DbConnection, _DbQuery) Then
                Me.DialogResult = Windows.Forms.DialogResult.None
                Exit Sub
            End If
        Else
            ' The user preference is reset here only; in the presentation branch it keeps the
            ' preference loaded by GetConnectionDetails.
            _DbConnection = goDIConnection
            _DbQuery = goDIQueries
            _DbUserPreference = goUserPreference
        End If

    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
    End Sub

    #End Region

    #Region "Methods"

    Private Sub GetConnectionDetails()
        Dim strPresentationData As String = String.Empty
        Dim oPresentationType As Presentation.PresentationType = Presentation.GetPresentationType(_PresentationFilenamewithPath)


        ' Excel files are not read as serialized text; for that type only an .xml file is loaded
        ' directly, in the last branch.
        If oPresentationType <> Presentation.PresentationType.Excel Then
            strPresentationData = Presentation.GetSerializedPresentationText(_PresentationFilenamewithPath, oPresentationType, _DbUserPreference.General.ShowExcel)
        End If


        ' Each branch takes the same four values from the loaded presentation; a graph keeps them
        ' in its embedded table presentation. Any other type leaves the fields unchanged.
        Select Case oPresentationType
            Case Presentation.PresentationType.Table
                Dim oTable As DI_LibBAL.UI.Presentations.Table.TablePresentation
                oTable = DI_LibBAL.UI.Presentations.Table.TablePresentation.LoadFromSerializeText(strPresentationData)
                DbConnectionDetails = oTable.UserPreference.Database.SelectedConnectionDetail
                DbPrefix = oTable.UserPreference.Database.SelectedDatasetPrefix
                _DbUserPreference = oTable.UserPreference
                Dbname = oTable.UserPreference.Database.SelectedConnectionDetail.DbName
            Case Presentation.PresentationType.Graph
                Dim ograph As DI_LibBAL.UI.Presentations.Graph.GraphPresentation
                ograph = DI_LibBAL.UI.Presentations.Graph.GraphPresentation.LoadFromSerializeText(strPresentationData)
                DbConnectionDetails = ograph.TablePresentation.UserPreference.Database.SelectedConnectionDetail
                DbPrefix = ograph.TablePresentation.UserPreference.Database.SelectedDatasetPrefix
                _DbUserPreference = ograph.TablePresentation.UserPreference
                Dbname = ograph.TablePresentation.UserPreference.Database.SelectedConnectionDetail.DbName
            Case Presentation.PresentationType.Map
                Dim oMap As DI_LibBAL.UI.Presentations.Map.Map
                oMap = DI_LibBAL.UI.Presentations.Map.Map.LoadFromSerializeText(strPresentationData)
                DbConnectionDetails = oMap.UserPreference.Database.SelectedConnectionDetail
                DbPrefix = oMap.UserPreference.Database.SelectedDatasetPrefix
                _DbUserPreference = oMap.UserPreference
                Dbname = oMap.UserPreference.Database.SelectedConnectionDetail.DbName
            Case Presentation.PresentationType.Excel
                ' The comparison ignores case, so any ".xml" extension matches.
                If String.Equals(Path.GetExtension(_PresentationFilenamewithPath), ".xml", StringComparison.OrdinalIgnoreCase) Then
                    Dim oSurvey As DI_LibBAL.UI.Presentations.Table.TablePresentation
                    oSurvey = DI_LibBAL.UI.Presentations.Table.TablePresentation.Load(_PresentationFilenamewithPath)
                    DbConnectionDetails = oSurvey.UserPreference.Database.SelectedConnectionDetail
                    DbPrefix = oSurvey.UserPreference.Database.SelectedDatasetPrefix
                    _DbUserPreference = oSurvey.UserPreference
                    Dbname = oSurvey.UserPreference.Database.SelectedConnectionDetail.DbName
                End If
        End Select

    End Sub

    Private Sub ApplyLanguageSettings()
        Me.Text = DILanguage.GetLanguageString("SELECTDATABASE")
        lblSelecteDb.Text = DILanguage.GetLanguageString("SELECTDATABASE")

        ' A new ToolTip component is created on each call, so this is meant to run once, from
        ' Load.
        Dim ToolTip1 As New ToolTip()
        With ToolTip1
            .SetToolTip(btnOk, DILanguage.GetLanguageString("OK"))
            .SetToolTip(btnCancel, DILanguage.GetLanguageString("CANCEL"))
            .ShowAlways = True
        End With

        ' Applied after all text is set, so the captions and the title get the common font.
        Call CommonUtility.ApplyFont(Me)
    End Sub

    #End Region

End Class
