Imports System.IO
Imports System.Reflection
Imports GaltaRio.DI_UserInterface
Imports GaltaRio.Lib.DI_LibBAL.Converter.Database
Imports GaltaRio.Lib.DI_LibBAL.UI.UserPreference
Imports GaltaRio.Lib.DI_LibBAL.Utility
Imports GaltaRio.Lib.DI_LibDAL.Connection
Imports GaltaRio.Lib.DI_LibDAL.Queries
Imports GaltaRio.UC.DI_UCDatabaseBrowserControl
Imports GaltaRio.UC.DI_UCSummaryReportControl
Imports GaltaRio.UC.DI_UCTopPanelControl
Imports Xunit

Namespace Shell

    ''' <summary>Opening, changing, converting and summing up databases (A-J4 to A-J8).</summary>
    Public Class DatabaseTests

        ''' <summary>
        ''' These are the text tables that carry a language suffix. The old-format test drops the
        ''' "_fr" copy of each and renames the "_en" copy to the bare name.
        ''' </summary>
        Private Shared ReadOnly msTextTables() As String = {"Indicator", "Unit", "Subgroup_Type", "Subgroup", "Subgroup_Vals", "Indicator_Classifications", "Area", "Area_Level", "Area_Map_Metadata", "FootNote", "Notes_Classification", "Notes"}

        ''' <summary>
        ''' Opens an Access file as user admin with an empty password.
        ''' </summary>
        Private Shared Function Open(ByVal file As String) As DIConnection
            Return New DIConnection(DIServerType.MSAccess, "", "", file, "admin", "")
        End Function

        <Fact>
        Public Sub BrowserFileAndRecentDatabaseSwitchTheOpenDatabase()
            Dim oMain As frmMain = MainWindow()
            ' The current database file is remembered so that the program can be switched back to
            ' it.
            Dim sSample As String = [Global].goDIConnection.ConnectionStringParameters.DbName
            Dim sCensus As String = SampleCopy("Census.mdb")
            ' The area page is shown first, so the test can see that changing the database makes
            ' the indicator page the active child.
            oMain.ShowRequiredPage("frmArea")
            Try
                [Global].ChangeDatabase([Global].DBLocation.offline, "", New DIConnectionDetails(DIServerType.MSAccess, "", "", sCensus, "admin", ""), "")
                ' The window title ends with the file name without its extension.
                Assert.Equal("GaltaRio Lite 6.0 - Census", oMain.Text)
                Assert.Equal(sCensus, [Global].goDIConnection.ConnectionStringParameters.DbName)
                Assert.Equal("frmIndicator", oMain.ActiveMdiChild.Name)
            Finally
                ' The top panel's recent list takes the program back, as a pick from its menu does.
                Dim oEvent As FieldInfo = GetType(TopPanelControl).GetField("DatabaseSelectedEvent", BindingFlags.Instance Or BindingFlags.NonPublic)
                CType(oEvent.GetValue(oMain.TopPanelControl), TopPanelControl.DatabaseSelectedEventHandler).Invoke("1{[]}" & sSample, "Sample.mdb")
            End Try
            Assert.Equal("GaltaRio Lite 6.0 - Sample", oMain.Text)
            Assert.Equal(sSample, [Global].goDIConnection.ConnectionStringParameters.DbName)
        End Sub

        ''' <summary>OK on a saved server connection whose server does not answer shows the error and counts as cancelled.</summary>
        <Fact>
        Public Sub BrowserOkOnAServerThatDoesNotAnswerShowsTheErrorAndCancels()
            Program.Start()
            ' A saved server connection is pointed at a host that is only a local folder path,
            ' which the test expects to get no answer.
            Dim oStopped As New UserPreference.DatabasePreference.OnlineConnectionDetail With {.Connection = "Stopped server", .DIConnectionDetails = New DIConnectionDetails(DIServerType.MicrosoftSQLServer2005, Path.GetDirectoryName(SampleCopy("x.mdb")), "", "galtario_sample", "postgres", "")}
            ' A dataset entry gives the connection's node a child that can be selected.
            oStopped.OnlineDatasetInfo.Add(New UserPreference.DatabasePreference.DatasetInfo With {.Prefix = "UT", .DatasetName = "Galtaria Sample"})
            ' The entry is added to the global preferences and removed again in Finally, so other
            ' tests do not see it.
            [Global].goUserPreference.Database.OnlineDatabaseDetails.Add(oStopped)
            Try
                Using oForm As New frmDatabaseBrowser
                    oForm.Show()
                    oForm.DatabaseBrowserControl.SelectedTabIndex = 1
                    Dim oServers As TreeView = Controls(Of TreeView)(oForm.DatabaseBrowserControl).Single()
                    ' The dataset node under the connection is selected, as OK acts on a dataset.
                    oServers.SelectedNode = oServers.Nodes.Cast(Of TreeNode)().Single(Function(n) n.Text = "Stopped server").Nodes(0)
                    ' Exactly one message box is answered, and it carries the error. The form then
                    ' reports itself as cancelled.
                    Assert.Equal(1, Gallery.GalleryFormTests.AnswerMessages(Sub() oForm.btnOK.PerformClick()))
                    Assert.True(oForm.mbCanceled)
                End Using
            Finally
                [Global].goUserPreference.Database.OnlineDatabaseDetails.Remove(oStopped)
            End Try
        End Sub

        <Fact>
        Public Sub ServerTabSavesANewConnectionWithItsDatasets()
            Program.Start()
            ' A new, empty preference is used so that Single later finds only the connection this
            ' test saves.
            Dim oDatabases As New UserPreference.DatabasePreference
            Using oForm As New Form, oBrowser As New DatabaseBrowserControl
                oForm.Controls.Add(oBrowser)
                oBrowser.LoadDatabaseBrowserControl(oDatabases, "")
                oForm.Show()
                oBrowser.SelectedTabIndex = 1
                ' The text boxes of the form's single TableLayoutPanel are filled in order:
                ' connection name, host, port, database and user.
                Dim oFields As List(Of TextBox) = Controls(Of TextBox)(Controls(Of TableLayoutPanel)(oBrowser).Single())
                oFields(0).Text = "Local server"
                ' Host, port, database and user come from the PostgreSQL environment variables, so
                ' the test needs a server named there.
                oFields(1).Text = Environment.GetEnvironmentVariable("PGHOST")
                oFields(2).Text = Environment.GetEnvironmentVariable("PGPORT")
                oFields(3).Text = Environment.GetEnvironmentVariable("PGDATABASE")
                oFields(4).Text = Environment.GetEnvironmentVariable("PGUSER")
                ' Connect saves the new connection into oDatabases, together with the datasets
                ' found on the server.
                Controls(Of Button)(oBrowser).Single(Function(b) b.Text = "Connect").PerformClick()
            End Using
            Dim oSaved As UserPreference.DatabasePreference.OnlineConnectionDetail = oDatabases.OnlineDatabaseDetails.Single()
            Assert.Equal("Local server", oSaved.Connection)
            Assert.Equal("UT", oSaved.OnlineDatasetInfo.Single().Prefix)
            Assert.Equal("Galtaria Sample", oSaved.OnlineDatasetInfo.Single().DatasetName)
        End Sub

        ''' <summary>
        ''' The older format: no language table and text tables without a language code. Conversion
        ''' gives the texts the interface language (English) and reports its steps up to the maximum,
        ''' at which the program closes its progress window.
        ''' </summary>
        <Fact>
        Public Sub OldFormatFileIsConvertedToTheCurrentFormat()
            Program.Start()
            Dim sFile As String = SampleCopy("Old.mdb")
            Using oDatabase As DIConnection = Open(sFile)
                ' Each text table of the copy is turned into its old form, and then the language
                ' table is dropped.
                For Each sTable As String In msTextTables
                    oDatabase.ExecuteNonQuery("DROP TABLE UT_" & sTable & "_fr")
                    oDatabase.ExecuteNonQuery("ALTER TABLE UT_" & sTable & "_en RENAME TO UT_" & sTable)
                Next
                oDatabase.ExecuteNonQuery("DROP TABLE UT_Language")
            End Using
            ' The changed file still counts as a valid database but no longer as a version-6 one.
            Assert.True(DICommon.ISVaildGaltaRioDatabase(New DIConnectionDetails(DIServerType.MSAccess, "", "", sFile, "admin", "")))
            Assert.False(DICommon.ISGaltaRio6Database(sFile))

            Dim oConverter As New DBConverterDecorator(sFile)
            Dim iMaximum, iLast As Integer
            ' ProcessStarted gives the number of steps and ProcessInfo gives each step reached.
            ' The last step reported must equal that number.
            AddHandler oConverter.ProcessStarted, Sub(n) iMaximum = n
            AddHandler oConverter.ProcessInfo, Sub(n) iLast = n
            Assert.True(oConverter.DoConversion(False))
            Assert.Equal(iMaximum, iLast)

            Assert.True(DICommon.ISGaltaRio6Database(sFile))
            Using oDatabase As DIConnection = Open(sFile)
                ' After conversion the default language is "_en", and the five indicators can be
                ' read through the language-suffixed queries.
                Assert.Equal("_en", oDatabase.DILanguageCodeDefault("UT_"))
                Assert.Equal(5, oDatabase.ExecuteDataTable(New DIQueries("UT_", "_en").Indicators.GetIndicator(FilterFieldType.None, "", FieldSelection.Light)).Rows.Count)
            End Using
        End Sub

        <Fact>
        Public Sub SilentUpgradeAddsTheTablesAndColumnsTheDatabaseLacks()
            Using oDatabase As DIConnection = Open(SampleCopy("Upgrade.mdb"))
                ' Notes_Data is dropped and Notes_Profile is recreated with only two columns and
                ' one row, so the upgrade has both a missing table and missing columns to add.
                oDatabase.ExecuteNonQuery("DROP TABLE UT_Notes_Data")
                oDatabase.ExecuteNonQuery("DROP TABLE UT_Notes_Profile")
                oDatabase.ExecuteNonQuery("CREATE TABLE UT_Notes_Profile (Profile_NId INTEGER PRIMARY KEY, Profile_Name TEXT)")
                oDatabase.ExecuteNonQuery("INSERT INTO UT_Notes_Profile VALUES (1, 'Ada')")

                ' This constructor works on an already open connection with its queries, instead
                ' of a file path.
                Assert.True(New DBConverterDecorator(oDatabase, New DIQueries("UT_", "_en")).DoConversion(False))
                Dim dtProfiles As DataTable = oDatabase.ExecuteDataTable("SELECT * FROM UT_Notes_Profile")
                ' The missing column is added, the existing row keeps its value, and Notes_Data is
                ' created again empty.
                Assert.True(dtProfiles.Columns.Contains("Profile_Org_Type"))
                Assert.Equal("Ada", dtProfiles.Rows(0)("Profile_Name"))
                Assert.Equal(0, oDatabase.ExecuteDataTable("SELECT * FROM UT_Notes_Data").Rows.Count)
            End Using
        End Sub

        <Fact>
        Public Sub SummaryReportCountsTheDatabaseAndWritesItsWorkbook()
            Program.Start()
            Dim sReport As String = Path.Combine(Path.GetDirectoryName(SampleCopy("x.mdb")), "DB_SummaryReport_Sample.xls")
            Using oDatabase As DIConnection = Open(Data.QueryParameterTests.SampleDatabase), oReport As New DI_UCDatabaseSummaryReport(oDatabase, New DIQueries("UT_", "_en"), sReport, "Arial", 8)
                oReport.Show()
                Dim oCounts As ListView.ListViewItemCollection = Controls(Of ListView)(oReport).Single().Items
                ' The first row of the counts list is the indicator count and the fifth is the
                ' area count; the value sits in the second column.
                Assert.Equal({"Indicator", "5"}, {oCounts(0).Text, oCounts(0).SubItems(1).Text})
                Assert.Equal({"Area", "12"}, {oCounts(4).Text, oCounts(4).SubItems(1).Text})
            End Using
            ' The file is checked after the Using block, once the report form has been disposed.
            Assert.True(File.Exists(sReport))
        End Sub

    End Class

End Namespace
