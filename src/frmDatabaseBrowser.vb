Imports GaltaRio.Lib.DI_LibBAL.UI.UserPreference.LanguagePreference
Imports GaltaRio.UC
Imports GaltaRio.UC.Common.CommonUtility
Imports GaltaRio.Lib.DI_LibDAL.Connection
Imports GaltaRio.Lib.DI_LibDAL.Queries
Imports GaltaRio.Lib.DI_LibBAL.Utility
Imports GaltaRio.UC.DI_UCSummaryReportControl
Imports GaltaRio.UC.DI_UCMetadataInfoControl


Public Class frmDatabaseBrowser
#Region "Global declerations"
    Dim msSelectedConnectionName As String = String.Empty
    Dim msSelectedConnectionDetails As DIConnectionDetails = Nothing
    Dim msSelectedDatasetPrefix As String = String.Empty
    ''' <summary>
    ''' An empty string here means the summary report was last asked for on the server tab.
    ''' </summary>
    Dim SelectedOfflineDBForSummeryReport As Object = String.Empty
#End Region

#Region "Properties"
    Private WithEvents DBSummeryReport As DI_UCDatabaseSummaryReport
    Private _SplashLoad As Boolean = False
    ''' <summary>
    ''' Callers read this after the dialog closes. Cancel and Esc set it True. OK sets it False only
    ''' outside gallery mode, and True again when the database change fails.
    ''' </summary>
    Public mbCanceled As Boolean
    ''' <summary>
    ''' This must be set before the form loads to take effect.
    ''' </summary>
    Public WriteOnly Property SplashLoad() As Boolean
        Set(ByVal Value As Boolean)
            _SplashLoad = Value
        End Set
    End Property

#End Region

#Region "Form events"

    'Sub-routine executed when the browse dialog loads
    Private Sub frmDatabaseBrowser_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' With SplashLoad set, the form stays hidden and skips language settings and the wait
        ' animator, but the browser control is still loaded.
        If _SplashLoad = False Then

            Me.SuspendLayout()
            ' The form is shown and messages are pumped so it paints before the browser control
            ' loads, which can take a while.
            Me.Show()
            Me.ResumeLayout()
            System.Windows.Forms.Application.DoEvents()
            Me.ApplyLanguageSettings()
            goWaitControl.ShowWaitAnimator()
        Else
            Me.Visible = False
        End If

        ' Loading ODB Browser UC to browser control
        DatabaseBrowserControl.LastBrowsedLocation = gsFldrLastBrowsedDatabase
        DatabaseBrowserControl.DIAdaptationsXmlPath = Application.StartupPath
        DatabaseBrowserControl.LoadDatabaseBrowserControl(goUserPreference.Database, gsFldrData)
        goWaitControl.HideWaitAnimator()
    End Sub

    'Sub-routine executed when the cancel button is clicked
    'Raises the cancel event and closes the form
    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        mbCanceled = True
        Me.Close()
    End Sub

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        Try
            ' Gallery mode never changes the application's database; it only fills
            ' SelectedConnectionDetails for the caller.
            If _IsForGallery Then
                SetSelectedConnectionDetails(Me.DatabaseBrowserControl.SelectedOfflineDB)
            Else
                mbCanceled = False
                ' Tab 0 holds local database files and tab 1 holds saved server connections.
                If DatabaseBrowserControl.SelectedTabIndex = 0 Then
                    'To handles case of closing the form with OK click without selecting database
                    If DatabaseBrowserControl.SelectedOfflineDB.Length > 0 Then
                        Me.Cursor = Cursors.WaitCursor
                        SetOfflineDatabase(DatabaseBrowserControl.SelectedOfflineDB)
                        Me.Cursor = Cursors.Default
                    End If
                ElseIf DatabaseBrowserControl.SelectedTabIndex = 1 Then
                    'To handles case of closing the form with OK click without selecting database
                    If Not String.IsNullOrEmpty(msSelectedConnectionName) AndAlso Not IsNothing(msSelectedConnectionDetails) AndAlso Not String.IsNullOrEmpty(msSelectedDatasetPrefix) Then
                        ' Unlike the offline path, this path does not call SavePrefrences.
                        SetOnlineDatabase(msSelectedConnectionName, msSelectedConnectionDetails, msSelectedDatasetPrefix)
                    End If
                End If
            End If
        Catch ex As Exception
            ' A change that failed is shown and counts as cancelled, so the caller does not take
            ' the database as changed.
            mbCanceled = True
            ShowErrorMessage(ex)
        End Try
        ' The form closes whether or not the database change succeeded.
        Me.Close()

    End Sub

    ' To show information regarding the selected online dixtionary
    Private Sub btnInformation_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSummary.Click
        If DatabaseBrowserControl.SelectedTabIndex = 0 Then
            ' In VB, comparing a String to Nothing with = is also true for an empty string, so an
            ' empty selection exits here as well.
            If DatabaseBrowserControl.SelectedOfflineDB = Nothing Then
                Exit Sub
            Else
                SelectedOfflineDBForSummeryReport = DatabaseBrowserControl.SelectedOfflineDB
            End If
        Else
            SelectedOfflineDBForSummeryReport = String.Empty
            ' A server report needs the connection name, its details and the dataset prefix all
            ' set.
            If Not String.IsNullOrEmpty(msSelectedConnectionName) AndAlso Not IsNothing(msSelectedConnectionDetails) AndAlso Not String.IsNullOrEmpty(msSelectedDatasetPrefix) Then
            Else
                Exit Sub
            End If
        End If
        ShowDatabaseSummary()
    End Sub

    'Shared declaration to handle all keys that have been pressed, 
    'if its the ESC key and Return key then process parent form too.
    Private Sub frmDatabaseBrowser_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyUp, btnCancel.KeyUp, btnOK.KeyUp
        If e.KeyCode = Keys.Escape Then
            mbCanceled = True
            Me.Close()
            Return
        ElseIf e.KeyCode = Keys.Enter Then
            ' Enter runs the same logic as the OK button; the handler does not read its event
            ' arguments.
            btnOK_Click(btnOK, Nothing)
            Return
        End If
    End Sub
#End Region

#Region "Private Subs"

    ''' <summary>
    ''' This sub is used to set the connection details of the selected connection type from database browser
    ''' </summary>
    ''' <param name="DatabasePath"></param>
    ''' <remarks></remarks>
    Private Sub SetSelectedConnectionDetails(ByVal DatabasePath As String)
        'apply job of command to change database
        If DatabaseBrowserControl.SelectedTabIndex = 0 Then
            'this code is used to change database to offline
            If Me.DatabaseBrowserControl.SelectedOfflineDB.Length > 0 Then

                If System.IO.Path.GetExtension(DatabasePath) = ".mdb" Then
                    Me._SelectedConnectionDetails = New DIConnectionDetails(DIServerType.MsAccess, "", "", DatabasePath, "admin", "<ACCESS_DB_PASSWORD>")

                Else
                    ' The server name is "." (the local machine) followed by the configured SQL
                    ' Server Express instance name.
                    Me._SelectedConnectionDetails = New DIConnectionDetails(DIServerType.SqlServerExpress, "." & goUserPreference.Database.SqlExpressInstanceName, "", DatabasePath, "", "")

                End If

            End If

        ElseIf DatabaseBrowserControl.SelectedTabIndex = 1 Then
            'this code is used to change database to online
            If Not String.IsNullOrEmpty(msSelectedConnectionName) AndAlso Not IsNothing(msSelectedConnectionDetails) AndAlso Not String.IsNullOrEmpty(msSelectedDatasetPrefix) Then
                Me._SelectedConnectionDetails = msSelectedConnectionDetails
            End If

        End If
    End Sub
    'Sub-routine executed when a database is selected
    Private Sub DatabaseBrowserControl_SetOfflineDBConnection(ByVal DatabasePath As String) Handles DatabaseBrowserControl.SetOfflineDBConnection
        Me.Cursor = Cursors.WaitCursor
        ' This path always closes the form, in gallery mode too.
        If _IsForGallery Then
            SetSelectedConnectionDetails(Me.DatabaseBrowserControl.SelectedOfflineDB)
        Else
            SetOfflineDatabase(DatabasePath)
        End If
        ' The folder last browsed becomes the start folder of the main form's save dialog and is
        ' kept in the global setting.
        goFrmMain.SaveFileDialog1.InitialDirectory = Me.DatabaseBrowserControl.LastBrowsedLocation
        gsFldrLastBrowsedDatabase = Me.DatabaseBrowserControl.LastBrowsedLocation
        Me.Cursor = System.Windows.Forms.Cursors.Default

        Me.Close()
    End Sub

    'Sub-routine executed when an database is selected
    'Sets the dataset prefix and database details
    'Raises the SetOnlineConnection event 
    Private Sub DatabaseBrowserControl_SetOnlineConnection(ByVal ConnectionName As String, ByVal ConnectionDetails As DIConnectionDetails, ByVal DatasetPrefix As String, ByVal ChangeConnection As Boolean) Handles DatabaseBrowserControl.SetOnlineConnection

        If _IsForGallery Then
            msSelectedConnectionDetails = ConnectionDetails
            msSelectedConnectionName = ConnectionName
            msSelectedDatasetPrefix = DatasetPrefix
            ' The path argument is not used on the server tab; the fields set just above supply
            ' the details.
            Me.SetSelectedConnectionDetails(String.Empty)
            Return
        End If
        ' When ChangeConnection is True, the choice is applied, saved and the form closes at once.
        ' Otherwise it is only remembered for OK and the summary report.
        If ChangeConnection Then
            ' If the database name, server name or prefix is empty, nothing is applied or stored
            ' and the form stays open.
            If ConnectionDetails.DbName.Length > 0 And ConnectionDetails.ServerName.Length > 0 And DatasetPrefix.Length > 0 Then

                ChangeDatabase(DBLocation.online, ConnectionName, ConnectionDetails, DatasetPrefix)
                SavePrefrences()
                Me.Close()
            End If
        Else
            msSelectedConnectionDetails = ConnectionDetails
            msSelectedConnectionName = ConnectionName
            msSelectedDatasetPrefix = DatasetPrefix

        End If

    End Sub

    'Sets the global variables for the database
    'Raises the SetOfflineDB event
    Private Sub SetOfflineDatabase(ByVal DatabasePath As String)
        Me.Cursor = Cursors.WaitCursor
        Dim newCDet As DIConnectionDetails
        If System.IO.Path.GetExtension(DatabasePath) = ".mdb" Then
            newCDet = New DIConnectionDetails(DIServerType.MsAccess, "", "", DatabasePath, "admin", "<ACCESS_DB_PASSWORD>")
        Else
            newCDet = New DIConnectionDetails(DIServerType.SqlServerExpress, "." & goUserPreference.Database.SqlExpressInstanceName, "", _
                                              DatabasePath, "", "")
        End If

        ' Local databases carry no connection name or dataset prefix.
        ChangeDatabase(DBLocation.offline, String.Empty, newCDet, String.Empty)
        ' The cursor is reset before saving preferences.
        Me.Cursor = Cursors.Default
        SavePrefrences()
    End Sub

    'Sets the global variables for online connection
    'Raises the SetOnlineConnection event
    Private Sub SetOnlineDatabase(ByVal ConnectionName As String, ByVal ConnectionDetails As DIConnectionDetails, ByVal DatasetPrefix As String)
        ChangeDatabase(DBLocation.online, ConnectionName, ConnectionDetails, DatasetPrefix)
    End Sub

#End Region

#Region "Application settings"
    'Sets the language and font settings for the application
    Private Sub ApplyLanguageSettings()
        Dim xmlLngDoc As System.Xml.XmlDocument = GetLanguageFile()

        Dim oToolTip As New System.Windows.Forms.ToolTip
        GaltaRio.UC.Common.CommonUtility.ApplyFont(Me)

        oToolTip.SetToolTip(Me.btnCancel, GetLngStringValue(xmlLngDoc, "CANCEL"))
        oToolTip.SetToolTip(Me.btnOK, GetLngStringValue(xmlLngDoc, "OK"))
        oToolTip.SetToolTip(Me.btnSummary, GetLngStringValue(xmlLngDoc, "SUMMARY_REPORT"))

        If _IsForGallery Then
            Me.Text = GetLngStringValue(xmlLngDoc, "GALLERY_SELECT_DATBASE")
        Else
            Me.Text = GetLngStringValue(xmlLngDoc, "OPEN")
        End If

        oToolTip = Nothing
        xmlLngDoc = Nothing

    End Sub

    ''' <summary>
    ''' This method is called when user chooses the Information button. It displays the summary of dictionary on a separate form.
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub ShowDatabaseSummary()
        Dim sFileName As String = String.Empty
        Dim odiConnection As DIConnection = Nothing
        Dim odiQuery As DIQueries = Nothing
        Dim ofrmInformation As New MetaDataInformationForm()
        Dim i As Integer

        If Not String.IsNullOrEmpty(SelectedOfflineDBForSummeryReport) Then
            ' For a selected file "C:\data\Sample.mdb" the report file name is
            ' "DB_SummaryReport_Sample.xls".
            sFileName = "DB_SummaryReport_" + System.IO.Path.GetFileNameWithoutExtension(Me.DatabaseBrowserControl.SelectedOfflineDB) + ".xls"
            ' As when the file is opened, an .mdb file is read with the Access server type and any
            ' other local file through the SQL Server Express instance.
            If System.IO.Path.GetExtension(SelectedOfflineDBForSummeryReport) = ".mdb" Then
                odiConnection = New DIConnection(DIServerType.MsAccess, String.Empty, String.Empty, SelectedOfflineDBForSummeryReport, String.Empty, "<ACCESS_DB_PASSWORD>")
            Else
                odiConnection = New DIConnection(DIServerType.SqlServerExpress, "." & goUserPreference.Database.SqlExpressInstanceName, String.Empty, SelectedOfflineDBForSummeryReport, String.Empty, String.Empty)
            End If
            ' The queries use the file's default dataset and that dataset's default language.
            odiQuery = New DIQueries(odiConnection.DIDataSetDefault(), odiConnection.DILanguageCodeDefault(odiConnection.DIDataSetDefault))
        ElseIf Not String.IsNullOrEmpty(msSelectedConnectionName) AndAlso Not IsNothing(msSelectedConnectionDetails) AndAlso Not String.IsNullOrEmpty(msSelectedDatasetPrefix) Then
            For Each ocDetails As GaltaRio.Lib.DI_LibBAL.UI.UserPreference.UserPreference.DatabasePreference.OnlineConnectionDetail In goUserPreference.Database.OnlineDatabaseDetails
                If String.Compare(ocDetails.Connection, msSelectedConnectionName, True) = 0 Then
                    For i = 0 To ocDetails.OnlineDatasetInfo.Count - 1
                        If String.Compare(ocDetails.OnlineDatasetInfo.Item(i).Prefix, msSelectedDatasetPrefix, True) = 0 Then
                            ' The active global connection and queries are reused when the chosen
                            ' connection is already the application's database and the prefixes
                            ' match without regard to case.
                            If Not IsNothing(goUserPreference.Database.SelectedConnectionDetail) AndAlso (ocDetails.DIConnectionDetails.Equals(goUserPreference.Database.SelectedConnectionDetail) And _
                            goUserPreference.Database.SelectedDatasetPrefix.ToLower = msSelectedDatasetPrefix.ToLower()) Then
                                odiConnection = goDIConnection
                                odiQuery = goDIQueries
                            Else
                                odiConnection = New DIConnection(ocDetails.DIConnectionDetails.ServerType, ocDetails.DIConnectionDetails.ServerName, ocDetails.DIConnectionDetails.PortNo, ocDetails.DIConnectionDetails.DbName, ocDetails.DIConnectionDetails.UserName, ocDetails.DIConnectionDetails.Password)
                                ' The stored prefix gets an underscore appended before use, so a
                                ' prefix "UT" becomes "UT_".
                                odiQuery = New DIQueries(msSelectedDatasetPrefix + "_", odiConnection.DILanguageCodeDefault(msSelectedDatasetPrefix + "_"))
                            End If
                            Exit For
                        End If
                    Next
                    sFileName = "DB_SummaryReport_" + ocDetails.OnlineDatasetInfo.Item(i).DatasetName + ".xls"
                End If
            Next
        End If
        Try
            ' Reports are written to a "temp" folder under the stock folder.
            Dim sSummaryReportPath As String = System.IO.Path.Combine(gsFldrStock, "temp")
            DBSummeryReport = New DI_UCDatabaseSummaryReport(odiConnection, odiQuery, System.IO.Path.Combine(sSummaryReportPath, sFileName), goUserPreference.Language.FontName, goUserPreference.Language.FontSize)
            DBSummeryReport.StartPosition = FormStartPosition.CenterParent
            ' Shown modally, so the browser waits until the report closes.
            DBSummeryReport.ShowDialog()
        Catch ex As Exception

        End Try
    End Sub

    Private Sub DBSummeryReport_ProgressBar_Close() Handles DBSummeryReport.ProgressBar_Close
        goWaitControl.HideWaitAnimator()
    End Sub

    ''' <summary>
    ''' The wait animator tracks report progress; maximumValue is not used.
    ''' </summary>
    Private Sub DBSummeryReport_ProgressBar_Initialize(ByVal maximumValue As Integer) Handles DBSummeryReport.ProgressBar_Initialize
        goWaitControl.ShowWaitAnimator()
    End Sub

#End Region

    ''' <summary>
    ''' This flag is introduced to enable this browser for Gallery services.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private _IsForGallery As Boolean = False
    ''' <summary>
    ''' This must be set before the form loads, because the title is chosen from it then, and before
    ''' OK is pressed.
    ''' </summary>
    Public Property IsForGallery() As Boolean
        Get
            Return _IsForGallery
        End Get
        Set(ByVal value As Boolean)
            _IsForGallery = value
        End Set
    End Property

    Private _SelectedConnectionDetails As DIConnectionDetails
    ''' <summary>
    ''' This is filled only in gallery mode and stays Nothing until a valid selection is made.
    ''' </summary>
    Public ReadOnly Property SelectedConnectionDetails() As DIConnectionDetails
        Get
            Return _SelectedConnectionDetails
        End Get
    End Property

    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Right-to-left mirroring follows the global setting and is applied after the controls are
        ' created.
        Mirrored = gbRTL
        ' Add any initialization after the InitializeComponent() call.

    End Sub
End Class
