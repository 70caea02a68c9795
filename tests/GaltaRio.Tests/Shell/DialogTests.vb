Imports System.IO
Imports GaltaRio.DI_UserInterface
Imports GaltaRio.Lib.DI_LibDAL.Connection
Imports GaltaRio.UC.DI_UCLiveUpdate
Imports Xunit

Namespace Shell

    ''' <summary>The small dialogs of the shell and the portable copy (A-J2, A-J18, A-J20, A-J24, A-J25).</summary>
    Public Class DialogTests

        <Fact>
        Public Sub PortableCopyKeepsTheDepthOfNestedFolders()
            Program.Start()
            Dim sNested As String = Path.Combine("Format", "Nested", "Deeper")
            Dim sSource As String = Path.Combine([Global].GetAdaptationFolder(Application.StartupPath), "Bin", "Stock", sNested)
            Directory.CreateDirectory(sSource)
            File.WriteAllText(Path.Combine(sSource, "deep.txt"), "3")
            Try
                [Global].IntializeGaltaRioLite()
                Assert.True(File.Exists(Path.Combine([Global].gsFldrLiteAdaptation, "Bin", "Stock", sNested, "deep.txt")))
            Finally
                Directory.Delete(Path.Combine([Global].GetAdaptationFolder(Application.StartupPath), "Bin", "Stock", "Format", "Nested"), True)
            End Try
        End Sub

        ''' <summary>The sidebar start (A-J22) on paths of this system, which hold "/t" (as in "/tmp").</summary>
        <Fact>
        Public Sub PresentationStartOnAPathWithSlashTKeepsItsType()
            Dim sArgs As String() = [Global].GetCommandLineArgs("DI_UserInterface.exe /a /tmp/Adapt /p /tmp/Infant mortality - Table.xls /pt Table")
            Assert.Equal({"/tmp/Adapt", "/tmp/Infant mortality - Table.xls", "Table"}, sArgs)
        End Sub

        <Fact>
        Public Sub RegistrationTakesOnlyAWellFormedEmail()
            Program.Start()
            Using oForm As New frmRegistration
                Assert.True(oForm.IsValidEmail("ada.lovelace@example.org"))
                Assert.False(oForm.IsValidEmail("ada@example"))
                Assert.False(oForm.IsValidEmail("ada lovelace@example.org"))
                Assert.False(oForm.IsValidEmail(Nothing))
            End Using
        End Sub

        ''' <summary>The version site lists the latest version, then its files; a newer one is downloaded.</summary>
        <Fact>
        Public Sub LiveUpdateDownloadsANewerVersionFromTheSite()
            Program.Start()
            Dim sSite As String = Path.GetDirectoryName(SampleCopy("x.mdb"))
            Dim sUpdates As String = Path.Combine(sSite, "LiveUpdate")
            Directory.CreateDirectory(Path.Combine(sSite, "DI_Userinterface"))
            File.WriteAllText(Path.Combine(sSite, "DI_Userinterface", "version.txt"), "999.0" & vbLf & "Notes.txt" & vbLf)
            File.WriteAllText(Path.Combine(sSite, "DI_Userinterface", "Notes.txt"), "new")
            Using oUpdate As New LiveUpdateControl
                oUpdate.LiveUpdateControl_Load("DI_Userinterface", Application.StartupPath, sUpdates, sSite)
                oUpdate.DIVersionSitePath = New Uri(sSite).AbsoluteUri
                Dim bDownloaded As Boolean
                AddHandler oUpdate.UpdateDownloaded, Sub(s, e) bDownloaded = True
                Controls(Of Button)(oUpdate).Single().PerformClick()
                Assert.True(bDownloaded)
            End Using
            Assert.Equal("new", File.ReadAllText(Path.Combine(sUpdates, "Notes.txt")))
        End Sub

        <Fact>
        Public Sub NameDialogKeepsTheTypedNameOrNoneOnCancel()
            Program.Start()
            Using oForm As New frmGetFileName
                oForm.sFileName = "Table"
                oForm.Show()
                Assert.Equal("Table", oForm.txtFileName.Text)
                oForm.txtFileName.Text = "Infant mortality"
                oForm.btnOk.PerformClick()
                Assert.Equal("Infant mortality", oForm.sFileName)
            End Using
            Using oForm As New frmGetFileName
                oForm.sFileName = "Table"
                oForm.Show()
                oForm.btnCancel.PerformClick()
                Assert.Equal("", oForm.sFileName)
            End Using
        End Sub

        <Fact>
        Public Sub PresentationDatabaseIsOpenedWhenChosen()
            Program.Start()
            Dim sSurvey As String = SampleCopy("Survey.mdb")
            Dim sTable As String = Gallery.SamplePresentation.WriteTable(New DIConnectionDetails(DIServerType.MSAccess, "", "", sSurvey, "admin", ""), Gallery.SamplePresentation.NewFolder(), "Survey", 4, "2", 3)
            Using oForm As New frmDatabaseChange
                oForm.PresentationFilenamewithPath = sTable
                oForm.Show()
                Assert.Equal("Survey", oForm.rdbPresentationDb.Text)
                Assert.True(oForm.rdbPresentationDb.Checked)
                oForm.btnOk.PerformClick()
                Assert.Equal(sSurvey, oForm.DbConnection.ConnectionStringParameters.DbName)
                Assert.Equal("UT_", oForm.DbQuery.DataPrefix)
                oForm.DbConnection.Dispose()
            End Using
        End Sub

    End Class

End Namespace
