Imports System.IO
Imports System.Reflection
Imports GaltaRio.DI_UserInterface
Imports GaltaRio.UC.DI_UCTopPanelControl
Imports Xunit

Namespace Shell

    ''' <summary>What the end of a session keeps: the search words (A-J9, A-J21) and a downloaded update (A-J20).</summary>
    Public Class SessionEndTests

        ''' <summary>A pick from the top panel's database list, as frmMain handles it.</summary>
        Private Shared Sub PickDatabase(ByVal main As frmMain, ByVal file As String)
            Dim oEvent As FieldInfo = GetType(TopPanelControl).GetField("DatabaseSelectedEvent", BindingFlags.Instance Or BindingFlags.NonPublic)
            CType(oEvent.GetValue(main.TopPanelControl), TopPanelControl.DatabaseSelectedEventHandler).Invoke("1{[]}" & file, Path.GetFileName(file))
        End Sub

        ''' <summary>A word searched before a database change is in the list the exit writes.</summary>
        <Fact>
        Public Sub SearchWordsOfTheSessionOutlastADatabaseChange()
            Dim oMain As frmMain = MainWindow()
            Dim sList As String = Path.Combine([Global].gsFldrSystem, "AutoComplete.xml")
            File.Delete(sList)
            Dim sSample As String = [Global].goDIConnection.ConnectionStringParameters.DbName
            Controls(Of TextBox)(oMain.TopPanelControl).Single().Text = "water"
            Controls(Of Button)(oMain.TopPanelControl).Single(Function(b) b.Text = "Search").PerformClick()
            Try
                PickDatabase(oMain, SampleCopy("Census.mdb"))
            Finally
                PickDatabase(oMain, sSample)
            End Try
            ' As ExitApplication does.
            oMain.TopPanelControl.SaveFTSAutoCompleteCollectionToFile()
            Assert.Contains("<Item>water</Item>", File.ReadAllText(sList))
        End Sub

        ''' <summary>
        ''' With an update downloaded, the exit's InvokeUpdateClient starts the installer beside
        ''' the program, which puts the new files into the program folder and keeps the old ones
        ''' in its Backup folder.
        ''' </summary>
        <Fact>
        Public Sub ExitInstallsTheDownloadedUpdateAndKeepsTheReplacedFile()
            Program.Start()
            Dim sProgram As String = Application.StartupPath
            Dim sFile As String = Path.Combine(sProgram, "LiveUpdateTest.txt")
            Dim sUpdate As String = Path.Combine(sProgram, "LiveUpdate")
            File.Copy(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "..", "..", "..", "bin", "diLiveUpdate.exe"), Path.Combine(sProgram, "diLiveUpdate.exe"), True)
            Directory.CreateDirectory(sUpdate)
            File.WriteAllText(Path.Combine(sUpdate, "LiveUpdateTest.txt"), "new")
            File.WriteAllText(sFile, "old")
            [Global].gbLiveUpdateReady = True
            Try
                [Global].InvokeUpdateClient()
                Dim dtEnd As Date = Date.Now.AddSeconds(30)
                While Not (File.Exists(sFile) AndAlso File.ReadAllText(sFile) = "new") AndAlso Date.Now < dtEnd
                    Threading.Thread.Sleep(200)
                End While
                Assert.Equal("new", File.ReadAllText(sFile))
                Assert.Equal("old", File.ReadAllText(Path.Combine(sProgram, "Backup", "LiveUpdateTest.txt")))
            Finally
                [Global].gbLiveUpdateReady = False
                Directory.Delete(sUpdate, True)
                If Directory.Exists(Path.Combine(sProgram, "Backup")) Then Directory.Delete(Path.Combine(sProgram, "Backup"), True)
                File.Delete(sFile)
            End Try
        End Sub

    End Class

End Namespace
