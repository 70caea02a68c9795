Imports System.IO
Imports GaltaRio.DI_UserInterface
Imports GaltaRio.Lib.DI_LibBAL.Controls
Imports GaltaRio.Lib.DI_LibBAL.UI.UserPreference
Imports GaltaRio.UC.DI_UCDIWizardControl
Imports GaltaRio.UC.DI_UCTablePreviewControl
Imports Xunit

Namespace Shell

    ''' <summary>The pages of the main window and what leads to them (A-J3, A-J9, A-J10, A-J11, A-J12, A-J13).</summary>
    Public Class NavigationTests

        ''' <summary>
        ''' Picks the first button anywhere under the top panel whose Tag equals the requested page
        ''' type and clicks it through Click. Because the enum is boxed and compared with the Tag, a
        ''' button whose Tag is Nothing or of another type never matches, and First throws when no
        ''' button carries that page.
        ''' </summary>
        Private Shared Sub ClickPage(ByVal main As frmMain, ByVal page As TopPanelBAL.ButtonType)
            Click(Controls(Of Button)(main.TopPanelControl).First(Function(b) page.Equals(b.Tag)))
        End Sub

        ''' <summary>
        ''' Clicking Area must make frmArea the active page and move the panel's selection with it.
        ''' Clicking Database afterwards must bring back frmHome, so the second click checks a
        ''' switch away from a page that is already shown.
        ''' </summary>
        <Fact>
        Public Sub PageButtonsShowTheirPages()
            ' MainWindow starts the program on first use and shows the window with frmHome, so the
            ' window and its pages carry over from test to test.
            Dim oMain As frmMain = MainWindow()
            ClickPage(oMain, TopPanelBAL.ButtonType.Area)
            Assert.Equal("frmArea", oMain.ActiveMdiChild.Name)
            Assert.Equal(TopPanelBAL.ButtonType.Area, oMain.TopPanelControl.SelectedButtonType)
            ClickPage(oMain, TopPanelBAL.ButtonType.Database)
            Assert.Equal("frmHome", oMain.ActiveMdiChild.Name)
        End Sub

        ''' <summary>The home page's Images link fills the images folder from the adaptation.</summary>
        <Fact>
        Public Sub HomeImagesLinkFillsTheImagesFolder()
            ' Single fails if the home page is missing or open twice among the MDI children.
            Dim oHome As frmHome = MainWindow().MdiChildren.OfType(Of frmHome)().Single()
            Dim sImages As String = Path.Combine([Global].gsFldrStock, "Images")
            ' Removing the folder first means blue.jpg can only exist afterwards if the click
            ' wrote it again.
            If Directory.Exists(sImages) Then Directory.Delete(sImages, True)
            ' The folder then goes to the desktop's opener; here its browser fallback does nothing.
            Environment.SetEnvironmentVariable("BROWSER", "true")
            ' The Finally clears BROWSER even if the click throws, so later tests in the same
            ' process do not inherit it.
            Try
                Click(oHome.lblImages)
            Finally
                Environment.SetEnvironmentVariable("BROWSER", Nothing)
            End Try
            Assert.True(File.Exists(Path.Combine(sImages, "blue.jpg")))
        End Sub

        ''' <summary>The search finds indicators; the selection, which shows IUS, gets their IUS.</summary>
        <Fact>
        Public Sub TopPanelSearchShowsTheDataOfWhatItFound()
            Dim oMain As frmMain = MainWindow()
            ' With ShowIUS on, IndicatorNIds holds IUS numbers, so the search result is compared
            ' as IUS ("4,5,6") and not as indicator numbers.
            [Global].goUserPreference.UserSelection.ShowIUS = True
            Controls(Of TextBox)(oMain.TopPanelControl).Single().Text = "infant mortality"
            Controls(Of Button)(oMain.TopPanelControl).Single(Function(b) b.Text = "Search").PerformClick()
            Assert.Equal("4,5,6", [Global].goUserPreference.UserSelection.IndicatorNIds)
            Assert.Equal("frmData", oMain.ActiveMdiChild.Name)
        End Sub

        ''' <summary>A settings change (the dialog compares with its copy) reaches the data view page when it is active.</summary>
        <Fact>
        Public Sub SettingsChangeReachesTheActiveDataViewPage()
            ' The selection is set before the data page opens, so frmData has a single indicator
            ' and area to show.
            Dim oMain As frmMain = MainWindow()
            [Global].goUserPreference.UserSelection.ShowIUS = True
            [Global].goUserPreference.UserSelection.IndicatorNIds = "4"
            [Global].goUserPreference.UserSelection.AreaNIds = "2"
            oMain.ShowRequiredPage("frmData")
            Dim oData As frmData = CType(oMain.ActiveMdiChild, frmData)
            ' Making the data page the window's active control is what marks it as the active page
            ' that the settings change must reach.
            oMain.ActiveControl = oData
            ' The clone is the "before" copy. Flipping ShowComments on the live preference then
            ' gives UserPreferenceAffected one difference to find.
            Dim oBefore As UserPreference = CType([Global].goUserPreference.Clone(), UserPreference)
            [Global].goUserPreference.General.ShowComments = Not oBefore.General.ShowComments
            Try
                [Global].goUserPreference.UserPreferenceAffected(oBefore)
                ' The collapse state follows the new setting. If comments were off before (False),
                ' they are now on and Panel2Collapsed must be False, which equals the old value.
                Assert.Equal(oBefore.General.ShowComments, oData.SplitContainerData.Panel2Collapsed)
            Finally
                ' The global preference is shared by every test, so the flipped setting is put
                ' back even when the assertion fails.
                [Global].goUserPreference.General.ShowComments = oBefore.General.ShowComments
            End Try
        End Sub

        <Fact>
        Public Sub WizardShowsTheDataOfItsOwnSelectionAndLaunchesTheTable()
            Program.Start()
            ' The wizard works on a reset clone with its own IUS and area selection, so its data
            ' view does not come from the main window's selection.
            Dim oPreference As UserPreference = CType([Global].goUserPreference.Clone(), UserPreference)
            oPreference.UserSelection.Reset()
            oPreference.UserSelection.ShowIUS = True
            oPreference.UserSelection.IndicatorNIds = "4,5,6"
            oPreference.UserSelection.AreaNIds = "2,3,4"
            Using oForm As New Form, oWizard As New DIWizard1
                oForm.Controls.Add(oWizard)
                oWizard.DbConnection = [Global].goDIConnection
                oWizard.DbQueries = [Global].goDIQueries
                oWizard.UserPreference = oPreference
                oPreference.UserSelection.AreaNIds = "2"
                oWizard.LoadDIWizardControl(Application.StartupPath, [Global].gsFldrGraphTemplate)
                oForm.Show()
                Dim oLaunched As TablePreviewControl = Nothing
                ' The handler keeps the preview control passed by LaunchTablePresentation; it
                ' stays Nothing if the event is never raised.
                AddHandler oWizard.LaunchTablePresentation, Sub(oPreview) oLaunched = oPreview
                ' Moving the wizard's tab control to index 3, its fourth tab, is what builds the
                ' data view counted below.
                Controls(Of TabControl)(oWizard).Single().SelectedIndex = 3
                Assert.Equal(27, oWizard.DbDataview.RecordCount)
                Controls(Of Button)(Controls(Of TablePreviewControl)(oWizard).Single()).First().PerformClick()
                Assert.NotNull(oLaunched)
            End Using
        End Sub

        <Fact>
        Public Sub GalleryPresentationBecomesTheDataView()
            Dim oMain As frmMain = MainWindow()
            ' The sample table holds indicator 4 and areas "2,3". The asserts check that
            ' GenerateDataview copies exactly that selection into the global preference before
            ' opening frmData.
            Dim sTable As String = Gallery.SamplePresentation.WriteTable(Gallery.SamplePresentation.NewFolder(), "Infant mortality", 4, "2,3", 3)
            [Global].GenerateDataview(sTable, False)
            Assert.Equal("4", [Global].goUserPreference.UserSelection.IndicatorNIds)
            Assert.Equal("2,3", [Global].goUserPreference.UserSelection.AreaNIds)
            Assert.Equal("frmData", oMain.ActiveMdiChild.Name)
        End Sub

    End Class

End Namespace
