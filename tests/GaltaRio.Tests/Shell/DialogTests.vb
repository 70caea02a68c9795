Imports System.IO
Imports GaltaRio.DI_UserInterface
Imports GaltaRio.Lib.DI_LibDAL.Connection
Imports GaltaRio.Lib.DI_LibDAL.UserSelection
Imports GaltaRio.UC.DI_UCLiveUpdate
Imports Xunit

Namespace Shell

    ''' <summary>The small dialogs of the shell and the portable copy (A-J2, A-J16, A-J17, A-J18, A-J20, A-J23, A-J24, A-J25).</summary>
    Public Class DialogTests

        <Fact>
        Public Sub PortableCopyKeepsTheDepthOfNestedFolders()
            Program.Start()
            ' A folder nested three levels below Bin/Stock in the adaptation folder gets one file,
            ' to check that copying keeps the full depth.
            Dim sNested As String = Path.Combine("Format", "Nested", "Deeper")
            Dim sSource As String = Path.Combine([Global].GetAdaptationFolder(Application.StartupPath), "Bin", "Stock", sNested)
            Directory.CreateDirectory(sSource)
            File.WriteAllText(Path.Combine(sSource, "deep.txt"), "3")
            Try
                ' Initialising copies the adaptation folder into the portable copy's folder, and
                ' the file is looked for at the same nested path there.
                [Global].IntializeGaltaRioLite()
                Assert.True(File.Exists(Path.Combine([Global].gsFldrLiteAdaptation, "Bin", "Stock", sNested, "deep.txt")))
            Finally
                ' Deleting from "Nested" down removes everything the test created, leaving the
                ' "Format" folder in place.
                Directory.Delete(Path.Combine([Global].GetAdaptationFolder(Application.StartupPath), "Bin", "Stock", "Format", "Nested"), True)
            End Try
        End Sub

        ''' <summary>The sidebar start (A-J22) on paths of this system, which hold "/t" (as in "/tmp").</summary>
        <Fact>
        Public Sub PresentationStartOnAPathWithSlashTKeepsItsType()
            ' Each switch is followed by its value, and a value may hold spaces. "/tmp" begins
            ' with "/t" yet is read as part of a path, not as a switch.
            Dim sArgs As String() = [Global].GetCommandLineArgs("DI_UserInterface.exe /a /tmp/Adapt /p /tmp/Infant mortality - Table.xls /pt Table")
            ' Only the values are returned, in the order of their switches; the program name and
            ' the switches are left out.
            Assert.Equal({"/tmp/Adapt", "/tmp/Infant mortality - Table.xls", "Table"}, sArgs)
        End Sub

        ''' <summary>
        ''' The bottom panel's About (A-J16) opens About (A-J17): the tests run the portable copy,
        ''' which About names and which offers its content files but no registration.
        ''' </summary>
        <Fact>
        Public Sub BottomPanelAboutNamesThePortableCopy()
            Dim oMain As frmMain = MainWindow()
            Dim sName As String = Nothing
            Dim bProduct, bRegister As Boolean
            ' Answer runs the handler on each frmAbout shown while the click runs and returns how
            ' many there were. The fields are read before the form is closed.
            Dim iShown As Integer = Gallery.GalleryFormTests.Answer(Of frmAbout)(
                Sub(f)
                    sName = f.lblAppName.Text : bProduct = f.btnProduct.Visible : bRegister = f.btnRegister.Visible
                    f.Close()
                End Sub,
                Sub() Click(Controls(Of Button)(oMain.BottomPanelControl).Single(Function(b) "diAbout".Equals(b.Tag))))
            Assert.Equal(1, iShown)
            Assert.Equal("GaltaRio Lite", sName)
            Assert.True(bProduct)
            Assert.False(bRegister)
        End Sub

        <Fact>
        Public Sub RegistrationTakesOnlyAWellFormedEmail()
            Program.Start()
            Using oForm As New frmRegistration
                ' A valid address needs a dot in the domain and no spaces. Nothing gives False
                ' rather than an error.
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
            ' version.txt holds the version on its first line and then the file names, one per
            ' line, split by line feeds.
            File.WriteAllText(Path.Combine(sSite, "DI_Userinterface", "version.txt"), "999.0" & vbLf & "Notes.txt" & vbLf)
            File.WriteAllText(Path.Combine(sSite, "DI_Userinterface", "Notes.txt"), "new")
            Using oUpdate As New LiveUpdateControl
                oUpdate.LiveUpdateControl_Load("DI_Userinterface", Application.StartupPath, sUpdates, sSite)
                ' The site path is set as a file URI, so the control reads the local folder as it
                ' would a web site.
                oUpdate.DIVersionSitePath = New Uri(sSite).AbsoluteUri
                Dim bDownloaded As Boolean
                AddHandler oUpdate.UpdateDownloaded, Sub(s, e) bDownloaded = True
                ' The control has a single button, and clicking it checks the site and downloads
                ' the listed files into the updates folder.
                Controls(Of Button)(oUpdate).Single().PerformClick()
                Assert.True(bDownloaded)
            End Using
            Assert.Equal("new", File.ReadAllText(Path.Combine(sUpdates, "Notes.txt")))
        End Sub

        ''' <summary>A saved selection moved to the import's selected list becomes the program's selection, the parts it holds only.</summary>
        <Fact>
        Public Sub ImportedSelectionFileBecomesTheSelection()
            Program.Start()
            ' The saved file holds only indicator and area numbers.
            Dim oSaved As New UserSelection With {.IndicatorNIds = "4", .AreaNIds = "2,3"}
            ' The GIds are filled in from the database before saving, so the file carries them as
            ' well as the numbers.
            oSaved.UpdateGIdsFromNIds([Global].goDIConnection, [Global].goDIQueries)
            Dim sFile As String = Path.Combine([Global].gsFldrSelection, "Shell import.xml")
            oSaved.Save(sFile)
            ' A time period is set beforehand. It is empty after the import, so the import
            ' replaces the whole selection rather than merging into it.
            [Global].goUserPreference.UserSelection.TimePeriodNIds = "3"
            Try
                Using oForm As New frmImport
                    oForm.Show()
                    ' The file is picked in the first list, and the first button moves it to the
                    ' selected list before OK.
                    Controls(Of ListBox)(oForm.DI5_SelectionList1)(0).SelectedItem = "Shell import.xml"
                    Click(Controls(Of Button)(oForm.DI5_SelectionList1)(0))
                    oForm.cmdOK.PerformClick()
                End Using
            Finally
                File.Delete(sFile)
            End Try
            Assert.Equal("4", [Global].goUserPreference.UserSelection.IndicatorNIds)
            Assert.Equal("2,3", [Global].goUserPreference.UserSelection.AreaNIds)
            Assert.Equal("", [Global].goUserPreference.UserSelection.TimePeriodNIds)
        End Sub

        <Fact>
        Public Sub NameDialogKeepsTheTypedNameOrNoneOnCancel()
            Program.Start()
            Using oForm As New frmGetFileName
                ' sFileName fills the text box when the form is shown, and OK copies the typed
                ' text back into it.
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
                ' Cancel sets the name to an empty string, which callers read as no name.
                oForm.btnCancel.PerformClick()
                Assert.Equal("", oForm.sFileName)
            End Using
        End Sub

        ''' <summary>Closing the name dialog by its window, not by OK, gives no name, as Cancel does.</summary>
        <Fact>
        Public Sub NameDialogClosedByItsWindowGivesNoName()
            Program.Start()
            Using oForm As New frmGetFileName
                oForm.sFileName = "Inset 3"
                oForm.Show()
                oForm.Close()
                Assert.Equal("", oForm.sFileName)
            End Using
        End Sub

        ''' <summary>Two areas with the same value give a variance of 0, which the statistics show as "0".</summary>
        <Fact>
        Public Sub StatisticsShowAZeroVarianceAsZero()
            Program.Start()
            ' Areas 5 and 9 have the same value for this IUS and period. UserSelectionChanged
            ' makes the data page rebuild from the selection.
            With [Global].goUserPreference.UserSelection
                .ShowIUS = True
                .IndicatorNIds = "1"
                .AreaNIds = "5,9"
                .TimePeriodNIds = "1"
                .UserSelectionChanged = True
            End With
            [Global].goFrmMain.ShowRequiredPage("frmData")
            Dim oPage As frmData = [Global].GetfrmDataFromMdiChildForm()
            Dim sVariance As String = Nothing
            ' The Variance cell of the first statistics row is read as text, and the window is
            ' then closed so the toolbar call can return.
            Dim oRead As Action(Of frmStatics) =
                Sub(f)
                    Dim oView As DataGridView = f.dgStats.Controls.OfType(Of DataGridView)().Single()
                    sVariance = CStr(oView.Rows(0).Cells(oView.Columns("Variance").Index).Value)
                    f.Close()
                End Sub
            ' The toolbar's Statistics button opens exactly one statistics window.
            Assert.Equal(1, Gallery.GalleryFormTests.Answer(oRead, Sub() oPage.DI5_ToolBar1_ButtonClicked(GaltaRio.UC.DI_UCToolbarControl.ButtonTypes.Statistics)))
            Assert.Equal("0", sVariance)
        End Sub

        <Fact>
        Public Sub PresentationDatabaseIsOpenedWhenChosen()
            Program.Start()
            Dim sSurvey As String = SampleCopy("Survey.mdb")
            Dim sTable As String = Gallery.SamplePresentation.WriteTable(New DIConnectionDetails(DIServerType.MSAccess, "", "", sSurvey, "admin", ""), Gallery.SamplePresentation.NewFolder(), "Survey", 4, "2", 3)
            Using oForm As New frmDatabaseChange
                ' The form reads the presentation file and offers the database it was made from as
                ' a radio button captioned with the file name, already checked.
                oForm.PresentationFilenamewithPath = sTable
                oForm.Show()
                Assert.Equal("Survey", oForm.rdbPresentationDb.Text)
                Assert.True(oForm.rdbPresentationDb.Checked)
                ' OK opens a connection to that database and queries with its "UT_" prefix. The
                ' test disposes the connection the form opened.
                oForm.btnOk.PerformClick()
                Assert.Equal(sSurvey, oForm.DbConnection.ConnectionStringParameters.DbName)
                Assert.Equal("UT_", oForm.DbQuery.DataPrefix)
                oForm.DbConnection.Dispose()
            End Using
        End Sub

    End Class

End Namespace
