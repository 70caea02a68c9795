Imports System.IO
Imports GaltaRio.DI_UserInterface
Imports GaltaRio.Lib.DI_LibBAL.UI.Presentations.Gallery.Search.DBBuild
Imports GaltaRio.Lib.DI_LibBAL.UI.Presentations.Gallery.Search.Search
Imports GaltaRio.UC.DI_UCThumbnailViewerControl
Imports Xunit

Namespace Gallery

    ''' <summary>
    ''' A DI book (a folder with "pages" and Default.html) and a DI video catalogued in a gallery of
    ''' their own, made the gallery used last, as the gallery window (frmGallery) lists them.
    ''' </summary>
    Public Class GalleryBookVideoTests

        <Fact>
        Public Sub TilesShowTheBooksFirstPageAndTheVideosFramePicture()
            ' Starts the program so that gsFldrSystem, which holds the gallery catalogue, is set.
            Program.Start()
            Dim sDatabase As String = Path.Combine([Global].gsFldrSystem, "GalleryPresentation.mdb")
            ' A fresh folder holding one book and one video becomes a gallery of its own.
            Dim sFolder As String = SamplePresentation.NewFolder()
            Dim sBook As String = Path.Combine(sFolder, "Atlas of Galtaria")
            Directory.CreateDirectory(Path.Combine(sBook, "pages"))
            File.WriteAllText(Path.Combine(sBook, "Default.html"), "<html></html>")
            File.WriteAllText(Path.Combine(sBook, "pages", "page1.html"), "<html></html>")
            ' page2 is written before page1, so the tile's page1.png shows that the picture is not
            ' simply the first file written.
            For Each sPage As String In {"page2.png", "page1.png"}
                Using oPage As New Bitmap(30, 40)
                    oPage.Save(Path.Combine(sBook, "pages", sPage), Imaging.ImageFormat.Png)
                End Using
            Next
            Dim sVideo As String = Path.Combine(sFolder, "Census day.avi")
            ' The video is 1024 zero bytes; the test still expects a Census day.jpg picture beside
            ' it.
            File.WriteAllBytes(sVideo, New Byte(1023) {})
            Dim oBuild As New GalleryDBBuild(sDatabase)
            oBuild.AddDIBookToGallery(sBook, sFolder)
            oBuild.AddDIVideoToGallery(sVideo, sFolder)
            ' The new gallery's ID is looked up by its folder and made the last used one, so
            ' frmGallery opens on it.
            oBuild.UpdateLastUsedGallery(CInt(New GallerySearch(sDatabase).GetAllGalleryFromDB().Select("GalleryFolder = '" & sFolder & "'")(0)(0)))
            Using oGallery As New frmGallery()
                oGallery.Show()
                ' Lets the form finish loading before its tiles are read.
                Application.DoEvents()
                ' Tiles are keyed by caption: the book's folder name and the video's name without
                ' its extension; two tiles with the same caption would make ToDictionary throw.
                Dim oTiles As Dictionary(Of String, ThumbnailViewerControl) = oGallery.rtlPnlTiles.Controls.OfType(Of ThumbnailViewerControl)().ToDictionary(Function(t) t.ThumbnailText)
                Assert.Equal(Path.Combine(sBook, "pages", "page1.png"), oTiles("Atlas of Galtaria").ThumbnailImagePath)
                Assert.Equal(Path.Combine(sFolder, "Census day.jpg"), oTiles("Census day").ThumbnailImagePath)
                Assert.True(File.Exists(oTiles("Census day").ThumbnailImagePath))
                oGallery.Close()
            End Using
        End Sub

    End Class

End Namespace
