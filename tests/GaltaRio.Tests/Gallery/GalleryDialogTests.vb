Imports System.IO
Imports System.Reflection
Imports GaltaRio.DI_UserInterface
Imports GaltaRio.Lib.DI_LibBAL.UI.Presentations
Imports GaltaRio.Lib.DI_LibBAL.UI.Presentations.Gallery.Search.DBBuild
Imports GaltaRio.UC.DI_UCGalleryKeywordManager
Imports Xunit

Namespace Gallery

    ''' <summary>The gallery's dialogs: keyword manager, picture size, PowerPoint target.</summary>
    Public Class GalleryDialogTests

        <Fact>
        Public Sub KeywordManagerReplacesTheKeywordsThePresentationsShare()
            ' Each test builds its own gallery database in a new temp folder, so keywords left by
            ' other tests cannot show up here.
            Dim sFolder As String = SamplePresentation.NewFolder()
            Dim sDatabase As String = Path.Combine(sFolder, "GalleryPresentation.mdb")
            Dim oBuild As New GalleryDBBuild(sDatabase)
            ' The two keyword lists overlap only in "people", which is the one keyword the manager
            ' should show as shared by both presentations.
            Dim iFirst As Integer = oBuild.AddPresentationToGalleryDatabase(SamplePresentation.WriteTable(sFolder, "Population", 1, "1", 3), "census, people", sDatabase)
            Dim iSecond As Integer = oBuild.AddPresentationToGalleryDatabase(SamplePresentation.WriteTable(sFolder, "Net primary enrolment", 7, "2", 2), "people, school", sDatabase)
            Using oManager As New frmGalleryKeywordManager()
                oManager.GalleryDBPath = sDatabase
                ' The manager takes the ids as one comma-joined string, such as "1,2" when the
                ' database numbered them 1 and 2.
                oManager.PresNIdsForUpdate = iFirst & "," & iSecond
                oManager.Show()
                Dim txtKeywords As TextBox = oManager.Controls.OfType(Of TextBox)().Single()
                Assert.Equal("people", txtKeywords.Text)
                ' Two lines replace the shared "people". Each presentation keeps its own keywords
                ' and gets the new ones appended in typed order, so "census, people" becomes
                ' "census, persons, headcount".
                txtKeywords.Text = "persons" & Environment.NewLine & "headcount"
                oManager.Controls.OfType(Of Button)().First(Function(b) b.Text = "OK").PerformClick()
            End Using
            Assert.Equal("census, persons, headcount", oBuild.GetUserKeywordsFromDatabase(iFirst))
            Assert.Equal("school, persons, headcount", oBuild.GetUserKeywordsFromDatabase(iSecond))
        End Sub

        <Fact>
        Public Sub ImageSizeDialogGivesTheTypedSizeAndOptions()
            Program.Start()
            Using oDialog As New frmPresentationImageSize()
                oDialog.PresentationImageSize = New Size(200, 100)
                oDialog.MapPresentation = True
                oDialog.Show()
                ' The width box is filled from the preset size when the dialog is shown. Only the
                ' width changes, so the height of 100 passes through to give 640 by 100.
                Assert.Equal("200", oDialog.txtWidth.Text)
                oDialog.txtWidth.Text = "640"
                oDialog.chkLegends.Checked = True
                oDialog.btnOk.PerformClick()
                Assert.Equal(DialogResult.OK, oDialog.DialogResult)
                Assert.Equal(New Size(640, 100), oDialog.PresentationImageSize)
                Assert.True(oDialog.IncludeLegends)
                ' Titles was never ticked, so it stays off while legends is on.
                Assert.False(oDialog.IncludeTitles)
            End Using
        End Sub

        <Fact>
        Public Sub PowerPointTargetNeedsAFileAndSaysNewOrExisting()
            Program.Start()
            Using oDialog As New frmGalleryPPTOption()
                oDialog.Show()
                ' btnOk_Click is private, so it is fetched by reflection and invoked with a null
                ' sender and null event args.
                Dim oOk As MethodInfo = GetType(frmGalleryPPTOption).GetMethod("btnOk_Click", BindingFlags.Instance Or BindingFlags.NonPublic)
                ' With no file name typed, the handler shows exactly one message box and leaves
                ' sOptionSel empty. AnswerMessages closes that box and counts it.
                Assert.Equal(1, GalleryFormTests.AnswerMessages(Sub() oOk.Invoke(oDialog, {Nothing, Nothing})))
                Assert.Equal("", oDialog.sOptionSel)
                oDialog.txtPPTName.Text = "/tmp/slides.ppt"
                ' Choosing the existing-file option, with a name typed, should give the selection
                ' "EDIT".
                oDialog.rbExisting.Checked = True
                oOk.Invoke(oDialog, {Nothing, Nothing})
                Assert.Equal("EDIT", oDialog.sOptionSel)
                Assert.Equal("/tmp/slides.ppt", oDialog.sFileName)
            End Using
        End Sub

    End Class

End Namespace
