Imports System.IO
Imports GaltaRio.Lib.DI_LibBAL.UI.UserPreference
Imports GaltaRio.Lib.DI_LibDAL.Connection
Imports GaltaRio.UC.Common

Namespace GaltaRio.UC.DI_UCDatabaseBrowserControl

    ''' <summary>
    ''' Lets the user choose a database: tab 0 lists the database files of the data folder and the
    ''' recent ones (and browses for others), tab 1 the datasets of the saved server connections;
    ''' a new connection made there is added to them.
    ''' </summary>
    Public Class DatabaseBrowserControl
        Inherits UserControl

        ''' <summary>A database file was chosen (double-click or browse).</summary>
        Public Event SetOfflineDBConnection(ByVal DatabasePath As String)
        ''' <summary>A server dataset was selected (ChangeConnection False) or chosen by double-click (True).</summary>
        Public Event SetOnlineConnection(ByVal ConnectionName As String, ByVal ConnectionDetails As DIConnectionDetails, ByVal DatasetPrefix As String, ByVal ChangeConnection As Boolean)

        ''' <summary>
        ''' Pattern for the files listed from the data folder. The browse dialog's filter in
        ''' btnBrowse_Click uses the same extension.
        ''' </summary>
        Private Const DATABASE_FILTER As String = "*.mdb"

        Private ReadOnly tabBrowser As New TabControl
        Private ReadOnly tpFiles As New TabPage
        Private ReadOnly tpServers As New TabPage
        Private WithEvents lvFiles As New ListView
        Private WithEvents btnBrowse As New Button
        Private WithEvents tvServers As New TreeView
        Private ReadOnly tlpConnection As New TableLayoutPanel
        Private ReadOnly txtConnection As New TextBox
        Private ReadOnly txtServer As New TextBox
        Private ReadOnly txtPort As New TextBox
        Private ReadOnly txtDatabase As New TextBox
        Private ReadOnly txtUser As New TextBox
        Private ReadOnly txtPassword As New TextBox
        ''' <summary>
        ''' One label per connection field, in the same order as the fields. ApplyLanguageSettings
        ''' sets their captions by index, so the two orders must match.
        ''' </summary>
        Private ReadOnly moFieldLabels As New List(Of Label)
        Private WithEvents btnConnect As New Button
        ''' <summary>
        ''' Held as passed, not copied. btnConnect_Click adds to or replaces entries in its
        ''' OnlineDatabaseDetails list, so saved connections land in the caller's preference object.
        ''' </summary>
        Private moDatabasePreference As UserPreference.DatabasePreference
        Private msLastBrowsedLocation As String = String.Empty
        ''' <summary>
        ''' Updated by list selection, double-click and browse; reselected in the list on the next
        ''' load.
        ''' </summary>
        Private msSelectedOfflineDB As String = String.Empty
        Private msDIAdaptationsXmlPath As String = String.Empty

        Public Sub New()
            lvFiles.Dock = DockStyle.Fill
            lvFiles.View = View.Details
            lvFiles.FullRowSelect = True
            lvFiles.HideSelection = False
            lvFiles.MultiSelect = False
            lvFiles.Columns.Add("Name", 220)
            lvFiles.Columns.Add("Folder", 400)
            btnBrowse.Dock = DockStyle.Bottom
            tpFiles.Controls.Add(lvFiles)
            tpFiles.Controls.Add(btnBrowse)
            tvServers.Dock = DockStyle.Fill
            tvServers.HideSelection = False
            tpServers.Controls.Add(tvServers)
            tlpConnection.Dock = DockStyle.Bottom
            tlpConnection.AutoSize = True
            tlpConnection.ColumnCount = 2
            tlpConnection.ColumnStyles.Add(New ColumnStyle(SizeType.AutoSize))
            tlpConnection.ColumnStyles.Add(New ColumnStyle(SizeType.Percent, 100))
            ' Only the password field is masked.
            txtPassword.UseSystemPasswordChar = True
            ' The two-column table fills row by row, so each label lands in column 0 and its field
            ' in column 1, using rows 0 to 5.
            For Each txtField As TextBox In New TextBox() {txtConnection, txtServer, txtPort, txtDatabase, txtUser, txtPassword}
                txtField.Dock = DockStyle.Fill
                moFieldLabels.Add(New Label With {.AutoSize = True, .Anchor = AnchorStyles.Left})
                tlpConnection.Controls.Add(moFieldLabels(moFieldLabels.Count - 1))
                tlpConnection.Controls.Add(txtField)
            Next
            btnConnect.AutoSize = True
            ' The explicit cell puts the button in row 6, below the six fields and in the fields'
            ' column.
            tlpConnection.Controls.Add(btnConnect, 1, 6)
            tpServers.Controls.Add(tlpConnection)
            tabBrowser.Dock = DockStyle.Fill
            tabBrowser.TabPages.Add(tpFiles)
            tabBrowser.TabPages.Add(tpServers)
            Me.Controls.Add(tabBrowser)
            ' Runs after the six labels and two list columns exist, since it sets their text by
            ' index.
            ApplyLanguageSettings()
        End Sub

#Region " Properties "

        ''' <summary>The folder the last browse ended in.</summary>
        Public Property LastBrowsedLocation() As String
            Get
                Return msLastBrowsedLocation
            End Get
            Set(ByVal value As String)
                ' Nothing is stored as an empty string, so Directory.Exists and the path
                ' comparisons never receive Nothing.
                msLastBrowsedLocation = If(value, String.Empty)
            End Set
        End Property

        ''' <summary>Full path of the selected database file, "" if none.</summary>
        Public Property SelectedOfflineDB() As String
            Get
                Return msSelectedOfflineDB
            End Get
            Set(ByVal value As String)
                msSelectedOfflineDB = If(value, String.Empty)
            End Set
        End Property

        ''' <summary>0: database files; 1: server connections.</summary>
        Public Property SelectedTabIndex() As Integer
            Get
                Return tabBrowser.SelectedIndex
            End Get
            Set(ByVal value As Integer)
                ' Values outside the tab range are ignored; with two tabs, setting 2 or -1 leaves
                ' the selection unchanged.
                If value >= 0 AndAlso value < tabBrowser.TabCount Then tabBrowser.SelectedIndex = value
            End Set
        End Property

        ''' <summary>Folder of the DIAdaptations.xml of the program.</summary>
        Public Property DIAdaptationsXmlPath() As String
            Get
                Return msDIAdaptationsXmlPath
            End Get
            Set(ByVal value As String)
                msDIAdaptationsXmlPath = value
            End Set
        End Property

#End Region

        ''' <summary>Lists the database files of the data folder and the recent ones, and the saved server datasets.</summary>
        Public Sub LoadDatabaseBrowserControl(ByVal databasePreference As UserPreference.DatabasePreference, ByVal dataFolder As String)
            moDatabasePreference = databasePreference
            ' Repeated on each load so captions follow a language change made since construction.
            ApplyLanguageSettings()

            lvFiles.Items.Clear()
            Dim oPaths As New List(Of String)
            ' A blank or missing data folder contributes nothing; only the recent database, if
            ' any, is listed.
            If Not String.IsNullOrEmpty(dataFolder) AndAlso Directory.Exists(dataFolder) Then
                oPaths.AddRange(Directory.GetFiles(dataFolder, DATABASE_FILTER))
            End If
            ' The recent database is added only for an MS Access connection, whose DbName is a
            ' file path.
            If databasePreference IsNot Nothing AndAlso databasePreference.SelectedConnectionDetail IsNot Nothing _
               AndAlso databasePreference.SelectedConnectionDetail.ServerType = DIServerType.MSAccess Then
                oPaths.Add(databasePreference.SelectedConnectionDetail.DbName)
            End If
            For Each sPath As String In oPaths
                ' Paths that no longer exist are skipped, such as a recent database since moved or
                ' deleted.
                If Not File.Exists(sPath) Then Continue For
                ' Full paths make relative and absolute forms of the same file compare equal. The
                ' case-insensitive comparison then lists a recent database that is also in the
                ' data folder only once.
                Dim sFullPath As String = Path.GetFullPath(sPath)
                Dim bListed As Boolean = False
                For Each oListed As ListViewItem In lvFiles.Items
                    If String.Compare(CStr(oListed.Tag), sFullPath, True) = 0 Then bListed = True
                Next
                If bListed Then Continue For
                Dim oItem As ListViewItem = lvFiles.Items.Add(Path.GetFileName(sFullPath))
                oItem.SubItems.Add(Path.GetDirectoryName(sFullPath))
                oItem.Tag = sFullPath
                ' The file chosen earlier is reselected, which in turn raises
                ' lvFiles_SelectedIndexChanged.
                If String.Compare(sFullPath, msSelectedOfflineDB, True) = 0 Then oItem.Selected = True
            Next

            LoadServers()
        End Sub

        Private Sub LoadServers()
            ' Root nodes are connections tagged with their OnlineConnectionDetail, and child nodes
            ' are datasets tagged with their DatasetInfo. RaiseOnline depends on this two-level
            ' shape.
            tvServers.Nodes.Clear()
            If moDatabasePreference Is Nothing Then Exit Sub
            For Each oConnection As UserPreference.DatabasePreference.OnlineConnectionDetail In moDatabasePreference.OnlineDatabaseDetails
                Dim oNode As TreeNode = tvServers.Nodes.Add(oConnection.Connection)
                oNode.Tag = oConnection
                For Each oDataset As UserPreference.DatabasePreference.DatasetInfo In oConnection.OnlineDatasetInfo
                    oNode.Nodes.Add(oDataset.DatasetName).Tag = oDataset
                Next
            Next
            ' Expanded so each connection's datasets are visible without opening it.
            tvServers.ExpandAll()
        End Sub

        Private Sub ApplyLanguageSettings()
            tpFiles.Text = CommonUtility.LanguageText("DATABASE", "Database")
            tpServers.Text = CommonUtility.LanguageText("SERVER", "Server")
            btnBrowse.Text = CommonUtility.LanguageText("BROWSE", "Browse...")
            lvFiles.Columns(0).Text = CommonUtility.LanguageText("NAME", "Name")
            lvFiles.Columns(1).Text = CommonUtility.LanguageText("FOLDER", "Folder")
            ' The caption order must match the field order used in the constructor. The SERVER and
            ' DATABASE keys are shared with the tab captions.
            Dim sCaptions() As String = {CommonUtility.LanguageText("CONNECTION", "Connection"), CommonUtility.LanguageText("SERVER", "Server"), _
                CommonUtility.LanguageText("PORT", "Port"), CommonUtility.LanguageText("DATABASE", "Database"), _
                CommonUtility.LanguageText("USERNAME", "User name"), CommonUtility.LanguageText("PASSWORD", "Password")}
            For i As Integer = 0 To sCaptions.Length - 1
                moFieldLabels(i).Text = sCaptions(i)
            Next
            btnConnect.Text = CommonUtility.LanguageText("CONNECT", "Connect")
        End Sub

        Private Sub lvFiles_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles lvFiles.SelectedIndexChanged
            ' Clearing the selection leaves the previous value in place, since only a non-empty
            ' selection overwrites it.
            If lvFiles.SelectedItems.Count > 0 Then msSelectedOfflineDB = CStr(lvFiles.SelectedItems(0).Tag)
        End Sub

        Private Sub lvFiles_DoubleClick(ByVal sender As Object, ByVal e As EventArgs) Handles lvFiles.DoubleClick
            If lvFiles.SelectedItems.Count = 0 Then Exit Sub
            msSelectedOfflineDB = CStr(lvFiles.SelectedItems(0).Tag)
            ' Remembering the file's folder makes the next browse start beside it.
            msLastBrowsedLocation = Path.GetDirectoryName(msSelectedOfflineDB)
            RaiseEvent SetOfflineDBConnection(msSelectedOfflineDB)
        End Sub

        Private Sub btnBrowse_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnBrowse.Click
            Using dlgOpen As New OpenFileDialog
                dlgOpen.Filter = "Database (*.mdb)|*.mdb"
                ' An empty or vanished last location leaves the dialog to choose its own start
                ' folder.
                If Directory.Exists(msLastBrowsedLocation) Then dlgOpen.InitialDirectory = msLastBrowsedLocation
                ' A cancelled dialog leaves the selected file and last location unchanged and
                ' raises nothing.
                If dlgOpen.ShowDialog(Me) <> DialogResult.OK Then Exit Sub
                msSelectedOfflineDB = dlgOpen.FileName
                msLastBrowsedLocation = Path.GetDirectoryName(dlgOpen.FileName)
            End Using
            RaiseEvent SetOfflineDBConnection(msSelectedOfflineDB)
        End Sub

        Private Sub tvServers_AfterSelect(ByVal sender As Object, ByVal e As TreeViewEventArgs) Handles tvServers.AfterSelect
            ' Selecting a dataset raises with ChangeConnection False; a double-click raises again
            ' with True.
            RaiseOnline(e.Node, False)
        End Sub

        Private Sub tvServers_NodeMouseDoubleClick(ByVal sender As Object, ByVal e As TreeNodeMouseClickEventArgs) Handles tvServers.NodeMouseDoubleClick
            RaiseOnline(e.Node, True)
        End Sub

        ''' <summary>
        ''' Opens the server database given in the fields, saves the connection with its datasets
        ''' under its name (replacing one of the same name) and selects its first dataset.
        ''' </summary>
        Private Sub btnConnect_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnConnect.Click
            ' Without a preference object or a connection name, nothing is attempted.
            If moDatabasePreference Is Nothing OrElse txtConnection.Text.Trim().Length = 0 Then Exit Sub
            Dim oConnection As New UserPreference.DatabasePreference.OnlineConnectionDetail
            oConnection.Connection = txtConnection.Text.Trim()
            ' The server type is fixed to SQL Server 2005. Every field except the password is
            ' trimmed, so spaces in a password are kept.
            oConnection.DIConnectionDetails = New DIConnectionDetails(DIServerType.MicrosoftSQLServer2005, txtServer.Text.Trim(), txtPort.Text.Trim(), txtDatabase.Text.Trim(), txtUser.Text.Trim(), txtPassword.Text)
            Try
                ' The connection is opened only to read its list of datasets and is disposed right
                ' after.
                Using oDatabase As New DIConnection(oConnection.DIConnectionDetails)
                    For Each oRow As DataRow In oDatabase.DIDataSets().Rows
                        oConnection.OnlineDatasetInfo.Add(New UserPreference.DatabasePreference.DatasetInfo With {.Prefix = CStr(oRow("AvlDB_Prefix")), .DatasetName = CStr(oRow("AvlDB_Name"))})
                    Next
                End Using
            Catch ex As Exception
                DI_UCMessageBoxControl.MessageBoxControl.ShowErrorMessage(ex)
                Exit Sub
            End Try
            ' Names are matched case-insensitively, so "Main" replaces a saved "MAIN" in place,
            ' keeping its position in the list.
            Dim iIndex As Integer = moDatabasePreference.OnlineDatabaseDetails.FindIndex(Function(o) String.Compare(o.Connection, oConnection.Connection, True) = 0)
            If iIndex >= 0 Then
                moDatabasePreference.OnlineDatabaseDetails(iIndex) = oConnection
            Else
                moDatabasePreference.OnlineDatabaseDetails.Add(oConnection)
            End If
            ' After the rebuild, the new connection's node is found by reference to its tag.
            ' Selecting its first dataset fires AfterSelect and so raises SetOnlineConnection with
            ' ChangeConnection False. A connection with no datasets selects nothing.
            LoadServers()
            For Each oNode As TreeNode In tvServers.Nodes
                If oNode.Tag Is oConnection AndAlso oNode.Nodes.Count > 0 Then tvServers.SelectedNode = oNode.Nodes(0)
            Next
        End Sub

        Private Sub RaiseOnline(ByVal node As TreeNode, ByVal changeConnection As Boolean)
            ' Connection nodes have no parent, so selecting or double-clicking one raises nothing;
            ' only dataset nodes do.
            If node Is Nothing OrElse node.Parent Is Nothing Then Exit Sub
            Dim oConnection As UserPreference.DatabasePreference.OnlineConnectionDetail = CType(node.Parent.Tag, UserPreference.DatabasePreference.OnlineConnectionDetail)
            Dim oDataset As UserPreference.DatabasePreference.DatasetInfo = CType(node.Tag, UserPreference.DatabasePreference.DatasetInfo)
            RaiseEvent SetOnlineConnection(oConnection.Connection, oConnection.DIConnectionDetails, oDataset.Prefix, changeConnection)
        End Sub

    End Class

End Namespace
