' Publishes selected gallery presentations into a folder the user picks as a self-contained search
' site, and copies selected presentations into a sidebar folder. PublishSelectedPresentaions
' drives publishing. It lays down the site template and two DLLs only when
' ChkForExistingPublishFolder finds the structure incomplete. Then, for each presentation,
' PublishPresentaionsToGallery copies the file, records it in the gallery database, exports an MHT
' for .xls files and writes a 75x75 thumbnail named after the gallery id. The shared fields
' ShowOverWriteMessage and UserResponseToOverWrite carry one overwrite answer across a whole
' batch, and ProgressControl is reused between runs.
#Region " Imports "
Imports System.IO
Imports System.Data.OleDb
Imports System.Security

Imports GaltaRio.Lib.DI_LibBAL.UI
Imports GaltaRio.Lib.DI_LibBAL.UI.Gallery
Imports GaltaRio.Lib.DI_LibBAL.UI.MHT
Imports GaltaRio.Lib.DI_LibBAL.UI.Presentations
Imports GaltaRio.Lib.DI_LibBAL.UI.Presentations.Graph
Imports GaltaRio.Lib.DI_LibExcel
Imports GaltaRio.UC.DI_UCMessageBoxControl
Imports GaltaRio.UC.DI_UCProgessControl

Imports GaltaRio.Lib.DI_LibBAL.Utility
Imports GaltaRio.Lib.DI_LibDAL.Connection
Imports GaltaRio.UC.DI_UCGifLoaderControl
#End Region

Partial Public Class frmGallery
    Inherits GaltaRio.UC.DI_UCRTLControl.RTLForm


#Region "Publish"

    ''' <summary>
    ''' Returns True only when the presentation ends up copied to GallPresPath. When no file exists
    ''' there, the copy happens without asking. When one exists, the user is asked once per batch:
    ''' the first existing file shows the prompt and clears ShowOverWriteMessage, and the stored
    ''' answer is reused for every later file. For example, answering No on the second of five files
    ''' skips every later existing file silently.
    ''' </summary>
    Private Function CopyPresToGalleryFolder(ByVal GallPresPath As String, ByVal originalPresPath As String) As Boolean
        Dim blnIsCopied As Boolean = False
        Dim IsFileExist As Boolean = File.Exists(GallPresPath)

        If IsFileExist Then
            goWaitControl.HideWaitAnimator()
            If ShowOverWriteMessage Then
                ' The progress form is taken off top-most so the message box is not hidden behind
                ' it. It is set back to top-most afterwards even if it was not top-most before.
                Dim isProgressOnTop As Boolean = (Not IsNothing(ProgressControl) AndAlso ProgressControl.TopMost)
                If isProgressOnTop = True Then ProgressControl.TopMost = False

                If (MessageBoxControl.ShowMsg(DIMessage.msg_EXISTING_FILE_OVERWRITE, Msg_IconType.MsgIcon_Info, Msg_ButtonType.MsgButtons_YesNo) = Msg_Buttons.Yes) Then
                    UserResponseToOverWrite = True
                Else
                    UserResponseToOverWrite = False
                End If
                ShowOverWriteMessage = False
                If Not IsNothing(ProgressControl) Then
                    ProgressControl.TopMost = True
                End If
            End If

            If UserResponseToOverWrite Then
                goWaitControl.ShowWaitAnimator()
                Try
                    System.IO.File.Delete(GallPresPath)
                    ' Set before the copy on purpose; if either the delete or the copy throws an
                    ' IOException, the catch resets it to False.
                    blnIsCopied = True
                    System.IO.File.Copy(originalPresPath, GallPresPath, True)
                Catch ex As System.IO.IOException
                    goWaitControl.HideWaitAnimator()
                    MessageBoxControl.ShowMsg(DIMessage.msg_FileLocked, Msg_IconType.MsgIcon_Error, Msg_ButtonType.MsgButtons_OK)
                    goWaitControl.ShowWaitAnimator()
                    blnIsCopied = False

                End Try
            Else
                blnIsCopied = False
            End If
        Else
            System.IO.File.Copy(originalPresPath, GallPresPath, True)
            blnIsCopied = True
        End If

        Return blnIsCopied

    End Function

    ''' <summary>
    ''' Renders a thumbnail image for a map, table or graph presentation and saves it beside the
    ''' presentation under the same base name with THUMBNAIL_EXTENSION. Any exception is swallowed
    ''' and leads to a False result.
    ''' </summary>
    Private Function CreateThumbnail(ByVal PresPath As String, ByVal presType As Presentation.PresentationType) As Boolean
        Dim isThumbNailCreated As Boolean = False
        Dim exlPresType As clsExcel.PresentationType
        Try
            ' Presentation types other than these three leave exlPresType at its default value; it
            ' is only read in the non-graph branch.
            Select Case presType
                Case Presentation.PresentationType.MapPresentation
                    exlPresType = clsExcel.PresentationType.Map

                Case Presentation.PresentationType.TablePresentation
                    exlPresType = clsExcel.PresentationType.Table

                Case Presentation.PresentationType.GraphPresentation
                    exlPresType = clsExcel.PresentationType.Chart
            End Select
            Dim bmpPresFile As Image
            ' Graphs are imaged through Excel when the user preference says so. Otherwise the
            ' serialized graph is loaded and drawn at the adaptation's thumbnail size.
            If (presType = Presentation.PresentationType.GraphPresentation) Then
                If (goUserPreference.General.ShowExcel = True) Then
                    bmpPresFile = clsExcel.GetExcelGraphImage(goExcel, PresPath, goAdaptation.Presentation.ThumbnailImageSize.Width, goAdaptation.Presentation.ThumbnailImageSize.Height)
                Else
                    Dim objSerializedText As String = Presentation.GetSerializedPresentationText(PresPath, Presentation.PresentationType.GraphPresentation, False)
                    Dim objGraphPres As GraphPresentation = GraphPresentation.LoadFromSerializeText(objSerializedText)
                    objGraphPres.Width = goAdaptation.Presentation.ThumbnailImageSize.Width
                    objGraphPres.Height = goAdaptation.Presentation.ThumbnailImageSize.Height
                    bmpPresFile = objGraphPres.GenerateGraphImage(PresPath)
                End If
            Else
                bmpPresFile = clsExcel.GetPresentationImage(PresPath, exlPresType, System.Drawing.Imaging.ImageFormat.Png, goAdaptation.Presentation.ThumbnailImageSize)
            End If

            If Not IsNothing(bmpPresFile) Then
                ' An older thumbnail is deleted first so the Save below writes a fresh file at the
                ' same path.
                If System.IO.File.Exists(Path.Combine(Path.GetDirectoryName(PresPath), Path.GetFileNameWithoutExtension(PresPath) & THUMBNAIL_EXTENSION)) Then
                    System.IO.File.Delete(Path.Combine(Path.GetDirectoryName(PresPath), Path.GetFileNameWithoutExtension(PresPath) & THUMBNAIL_EXTENSION))
                End If
                bmpPresFile.Save(Path.Combine(Path.GetDirectoryName(PresPath), Path.GetFileNameWithoutExtension(PresPath) & THUMBNAIL_EXTENSION))
                isThumbNailCreated = True
                bmpPresFile.Dispose()
                bmpPresFile = Nothing
            End If
        Catch ex As Exception
        End Try

        Return isThumbNailCreated
    End Function

    ''' <summary>
    ''' Collects the current selection and hands it to MoveSelectedPresToSideBar.
    ''' </summary>
    Private Sub MoveToSidebar()
        Dim selectedPresForSidebar As New ArrayList

        selectedPresForSidebar = GetSelectedPresentaion()

        MoveSelectedPresToSideBar(selectedPresForSidebar)
    End Sub

    ''' <summary>
    ''' Saves each selected .xls map, graph or table presentation into the sidebar folder, then
    ''' shows a "DONE" message.
    ''' </summary>
    Private Sub MoveSelectedPresToSideBar(ByVal selectedPresForSidebar As ArrayList)
        Dim PresType As Presentation.PresentationType = Presentation.PresentationType.DIBookPresentation
        ' The Graph, Map and Table subfolders are only created together with the root. If the root
        ' already exists, they are assumed to be present.
        If Not Directory.Exists(gsFldrSidebar) Then
            Directory.CreateDirectory(gsFldrSidebar)
            Directory.CreateDirectory(Path.Combine(gsFldrSidebar, "Graph"))
            Directory.CreateDirectory(Path.Combine(gsFldrSidebar, "Map"))
            Directory.CreateDirectory(Path.Combine(gsFldrSidebar, "Table"))
        End If

        If selectedPresForSidebar.Count > 0 Then
            Try
                Dim presPath As String
                For Each presPath In selectedPresForSidebar
                    ' Empty serialized text marks a presentation that cannot be read.
                    Dim presSerializeText As String = Presentation.GetSerializedPresentationText(presPath, Presentation.GetPresentationType(presPath), goUserPreference.General.ShowExcel)
                    If (Not String.IsNullOrEmpty(presSerializeText)) Then
                        If presPath.EndsWith(".xls") Then
                            PresType = GetPresentaionType(presPath)
                            If (PresType = Presentation.PresentationType.MapPresentation Or PresType = Presentation.PresentationType.GraphPresentation Or PresType = Presentation.PresentationType.TablePresentation) Then
                                Presentation.SaveToSidebar(gsFldrSidebar, presPath, Path.GetFileName(presPath), PresType)
                            End If
                        End If
                    Else
                        ' With a single selection the user is told the presentation is missing and
                        ' nothing else happens. In a multi-selection the unreadable item is
                        ' skipped quietly and the rest still go to the sidebar.
                        If selectedPresForSidebar.Count = 1 Then
                            MessageBoxControl.ShowMsg(DIMessage.msg_PresentationNotExist, Msg_IconType.MsgIcon_Error, Msg_ButtonType.MsgButtons_OK, True)
                            Return
                        End If
                    End If
                Next

                MessageBoxControl.ShowCustomMsg(DILanguage.GetLanguageString("DONE"), Msg_IconType.MsgIcon_Info, Msg_ButtonType.MsgButtons_OK, True)
            Catch ex As Exception

            End Try
        End If

    End Sub

    ''' <summary>
    ''' Entry point for publishing; does nothing when no presentation is selected.
    ''' </summary>
    Private Sub PublishPresentations()
        Dim selectedPresentaionsForPublish As New ArrayList

        selectedPresentaionsForPublish = GetSelectedPresentaion()

        If selectedPresentaionsForPublish.Count > 0 Then
            PublishSelectedPresentaions(selectedPresentaionsForPublish)
        End If

    End Sub


    ''' <summary>
    ''' Asks for a target folder, prepares the site structure there and publishes each presentation
    ''' while updating the progress form. A cancelled dialog or an empty path ends the call with
    ''' nothing written.
    ''' </summary>
    Private Sub PublishSelectedPresentaions(ByVal selectedPresentaionsForPublish As ArrayList)
        Dim blnResult As Boolean
        Dim fldrGalleryPublish As String = String.Empty
        blnResult = False
        Dim PublishTemplateFolder As String = Path.Combine(gsFldrFileTemplates, "GalleryPublish")
        Dim GallPresentationsFldr As String = String.Empty
        Dim Result As DialogResult = DialogResult.None

        Try
            If (selectedPresentaionsForPublish.Count > 0) Then


                With goFrmMain.FolderBrowserDialog1
                    .ShowNewFolderButton = True
                    .Description = ""
                    Result = .ShowDialog()
                    If (Result = Windows.Forms.DialogResult.OK AndAlso .SelectedPath.Length > 0) Then
                        fldrGalleryPublish = .SelectedPath
                        Dim strSourceFolder As String

                        ' Re-arms the overwrite prompt so each publish batch asks at most once
                        ' (see CopyPresToGalleryFolder).
                        ShowOverWriteMessage = True
                        ' The template and DLLs are copied only when at least one expected folder
                        ' or file is missing, so republishing to a complete site keeps its
                        ' existing files.
                        If ChkForExistingPublishFolder(fldrGalleryPublish) = False Then
                            CopyGallTemplateStructure(fldrGalleryPublish, PublishTemplateFolder)
                            strSourceFolder = Application.StartupPath
                            GetRequiredDLLintoPublishFldr(Application.StartupPath, Path.Combine(fldrGalleryPublish, "Bin"))
                        End If
                        GallPresentationsFldr = Path.Combine(fldrGalleryPublish, Presentations)


                        If (Directory.Exists(GallPresentationsFldr) = False) Then
                            Directory.CreateDirectory(GallPresentationsFldr)
                        End If

                        Try
                            Dim intCurrent As Integer
                            Dim strCurrent As String
                            ShowProgressBar()
                            intCurrent = 0
                            For Each strCurrent In selectedPresentaionsForPublish
                                ' Each presentation is recorded in the site's own
                                ' Data\GallerySearch.mdb, which comes from the template copy.
                                PublishPresentaionsToGallery(strCurrent, GallPresentationsFldr, Path.Combine(fldrGalleryPublish, "Data\GallerySearch.mdb"))
                                intCurrent += 1
                                ProgressControl.Row2.Text = DILanguage.GetLanguageString("PUBLISH") & " " & intCurrent.ToString() & " \ " & selectedPresentaionsForPublish.Count.ToString()
                                ProgressControl.Row3.Text = Path.GetFileName(strCurrent)
                                ' VB's / operator gives a Double, so with 4 presentations the
                                ' third pass sets CInt(3 / 4 * 100) = 75.
                                ProgressControl.SetProgressBarValue(CInt((intCurrent / selectedPresentaionsForPublish.Count) * 100))
                                ' Lets the progress form repaint between presentations, because
                                ' the loop runs on the UI thread.
                                Application.DoEvents()
                            Next

                            HideTrueProgressBar()

                            MessageBoxControl.ShowCustomMsg(DILanguage.GetLanguageString("DONE"), Msg_IconType.MsgIcon_Info, Msg_ButtonType.MsgButtons_OK, True)

                        Catch ex As Exception
                            ' A failure part-way through hides the progress form with no message.
                            ' Presentations published before the failure remain in the site.
                            HideTrueProgressBar()
                        End Try
                    End If
                End With
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Reuses the progress form unless it was never created or has been disposed, for example after
    ''' being closed. It is always reset to 0–100 and shown centred and top-most.
    ''' </summary>
    Private Sub ShowProgressBar()
        If IsNothing(ProgressControl) Then
            ProgressControl = New ProgressFrom
        ElseIf ProgressControl.IsDisposed Then
            ProgressControl = New ProgressFrom
        End If

        ProgressControl.TopMost = True
        ProgressControl.StartPosition = FormStartPosition.CenterScreen
        ProgressControl.RunProgressBar(0, 100)
        ProgressControl.Show()
        Application.DoEvents()
    End Sub

    ''' <summary>
    ''' Returns True only when every listed folder and every site file exists under the publish
    ''' folder. A single missing item makes the caller copy the whole template again.
    ''' </summary>
    Private Function ChkForExistingPublishFolder(ByVal fldrGalleryPublish As String) As Boolean
        Dim fldrMHT As String
        Dim fldrBin As String
        Dim fldrData As String
        Dim fldrThumbnails As String
        Dim filePublishMdb As String
        Dim fileWebConfig As String
        Dim fileSearchCss As String
        Dim filesearchaspx As String
        Dim fileResultXsl As String

        Dim blnResult As Boolean = False
        Dim GallPresentationsFldr As String
        GallPresentationsFldr = Path.Combine(fldrGalleryPublish, Presentations)

        fldrMHT = Path.Combine(GallPresentationsFldr, MHTFiles)
        fldrThumbnails = Path.Combine(GallPresentationsFldr, Thumbnails)
        fldrBin = Path.Combine(fldrGalleryPublish, "Bin")
        fldrData = Path.Combine(fldrGalleryPublish, "Data")
        filePublishMdb = Path.Combine(fldrData, "GallerySearch.mdb")
        fileWebConfig = Path.Combine(fldrGalleryPublish, "Web.Config")
        fileSearchCss = Path.Combine(fldrGalleryPublish, "search.css")
        filesearchaspx = Path.Combine(fldrGalleryPublish, "Search.aspx.cs")
        fileResultXsl = Path.Combine(fldrGalleryPublish, "result.xsl")

        If Directory.Exists(fldrMHT) AndAlso Directory.Exists(fldrMHT) AndAlso Directory.Exists(fldrBin) AndAlso Directory.Exists(fldrData) Then
            If File.Exists(filePublishMdb) AndAlso File.Exists(fileWebConfig) AndAlso File.Exists(fileSearchCss) AndAlso File.Exists(filesearchaspx) AndAlso File.Exists(fileResultXsl) Then
                blnResult = True
            Else
                blnResult = False
            End If
        Else
            blnResult = False
        End If

        Return blnResult
    End Function

    ''' <summary>
    ''' Copies the template folder's top-level files and then its whole subfolder tree into the
    ''' publish folder, overwriting files with the same names. Errors are swallowed, so a partial
    ''' copy gives no message.
    ''' </summary>
    Private Function CopyGallTemplateStructure(ByVal fldrGalleryPublish As String, ByVal templateFolder As String) As Boolean
        Dim blnIsCopied As Boolean = False
        Dim diSourceFldr As DirectoryInfo
        diSourceFldr = New DirectoryInfo(templateFolder)
        Dim templatefile As FileInfo
        Try
            For Each templatefile In diSourceFldr.GetFiles()
                File.Copy(templatefile.FullName, Path.Combine(fldrGalleryPublish, templatefile.Name), True)
            Next

            CopyDirectoryAndFiles(diSourceFldr, fldrGalleryPublish)

        Catch ex As Exception
        End Try

        Return blnIsCopied
    End Function

    ''' <summary>
    ''' Recursively mirrors mainSrcDir's subfolders and files under trgPath. Copied folders and
    ''' files get Normal attributes, so read-only flags from the template do not carry over to the
    ''' published site.
    ''' </summary>
    Private Sub CopyDirectoryAndFiles(ByVal mainSrcDir As DirectoryInfo, ByVal trgPath As String)
        Dim mainSrcDirlst As DirectoryInfo() = mainSrcDir.GetDirectories()
        Dim mainDir As DirectoryInfo
        For Each mainDir In mainSrcDirlst
            Dim newPath As String = trgPath + "\" + mainDir.Name
            Directory.CreateDirectory(newPath)
            Dim destDir As DirectoryInfo
            destDir = New DirectoryInfo(newPath)
            destDir.Attributes = FileAttributes.Normal
            Dim filePath As System.IO.FileInfo
            For Each filePath In mainDir.GetFiles()

                Dim destFile As String = newPath + "\" + filePath.Name
                System.IO.File.Copy(filePath.FullName, destFile, True)
                System.IO.File.SetAttributes(destFile, FileAttributes.Normal)
            Next

            Dim diSourceSubDir As DirectoryInfo
            diSourceSubDir = New DirectoryInfo(mainDir.FullName)

            ' The recursion is only needed for subfolders that have subfolders of their own; the
            ' files directly in mainDir were already copied by the loop above.
            If diSourceSubDir.GetDirectories().Length > 0 Then
                CopyDirectoryAndFiles(diSourceSubDir, newPath)
            End If
        Next

        Dim currentfile As FileInfo

        ' Files directly in mainSrcDir are copied last. For the top-level call this repeats the
        ' copy done in CopyGallTemplateStructure, and overwrite is on, so it succeeds.
        For Each currentfile In mainSrcDir.GetFiles
            File.Copy(currentfile.FullName, Path.Combine(trgPath, currentfile.Name), True)
        Next
    End Sub

    ''' <summary>
    ''' Publishes one presentation: copies it into the site, adds a database row and produces its
    ''' MHT and thumbnail.
    ''' </summary>
    Private Sub PublishPresentaionsToGallery(ByVal presPath As String, ByVal fldrPublishPresentaions As String, ByVal gallDBPath As String)
        Dim mhtFolder As String = Path.Combine(fldrPublishPresentaions, MHTFiles)
        Dim thumbnailFldr As String
        thumbnailFldr = Path.Combine(fldrPublishPresentaions, Thumbnails)
        Dim GallPresPath As String = String.Empty
        Dim presId As Integer
        Dim galleryId As Integer = 0
        Dim thumbNailPath As String = String.Empty
        presId = GetPresId(presPath)
        GallPresPath = GetPresIntoGalleryFolder(presPath, Presentation.PresentationType.GalleryPresentation, fldrPublishPresentaions, False)

        ' An empty path means the presentation was not placed in the gallery folder, for example
        ' after the user declined to overwrite. In that case no database row, MHT or thumbnail is
        ' made.
        If GallPresPath.Length > 0 Then
            ' The returned gallery id becomes the thumbnail's file name, so thumbnails and
            ' database rows stay paired.
            galleryId = AddPresentaionToGalleryDB(presId, GallPresPath, gallDBPath)
            If presPath.EndsWith(".xls") Then
                CreateMHT(GallPresPath, mhtFolder)
                ' Excel presentations use the thumbnail saved beside the source file. Types that
                ' are neither DIBook nor DIVideo leave thumbNailPath empty, so no thumbnail is
                ' written.
                thumbNailPath = Path.ChangeExtension(presPath, THUMBNAIL_EXTENSION)
            Else
                If IsDIBook(presPath) Then
                    thumbNailPath = GetDiBookThumbnailImagePath(presPath)
                ElseIf IsDIVideo(presPath) Then
                    thumbNailPath = GetDiVideoThumbnailImagePath(presPath)
                End If
            End If

            CopyThumbnailToPublishFolder(thumbNailPath, thumbnailFldr, galleryId)
        End If

    End Sub

    ''' <summary>
    ''' Opens an Excel presentation in the shared Excel instance and saves it as an .mht file with
    ''' the same base name in mhtFolderPath. Errors are swallowed, and the thread culture is always
    ''' restored.
    ''' </summary>
    Private Sub CreateMHT(ByVal exlFilePath As String, ByVal mhtFolderPath As String)

        Dim strMht As String = String.Empty
        Dim mhtFilePath As String = String.Empty
        Dim mhtExt As String = ".mht"

        If Not Directory.Exists(mhtFolderPath) Then
            Directory.CreateDirectory(mhtFolderPath)
        End If

        ' The thread runs under en-US while Excel is driven through late-bound calls, and the
        ' caller's culture comes back in Finally.
        Dim previousCulture As System.Globalization.CultureInfo = Threading.Thread.CurrentThread.CurrentCulture
        Try
            Dim curCulture As System.Globalization.CultureInfo = New Globalization.CultureInfo("en-US")
            Threading.Thread.CurrentThread.CurrentCulture = curCulture

            Dim workbook As Object
            If goExcel.ExcelApp.Visible = True Then goExcel.ExcelApp.Visible = False
            ' Any workbook already open in the shared instance is closed first, so the Workbooks
            ' collection holds only the one opened next.
            If Not IsNothing(goExcel) AndAlso Not IsNothing(goExcel.ExcelApp) AndAlso goExcel.ExcelApp.Workbooks.Count > 0 Then
                goExcel.CloseWorkbook()
            End If
            workbook = goExcel.ExcelApp.Workbooks.Open(exlFilePath)
            strMht = Path.GetFileNameWithoutExtension(exlFilePath) & mhtExt
            mhtFilePath = Path.Combine(mhtFolderPath, strMht)

            Dim chartPresentaion As Excel.Chart = Nothing
            ' A workbook without a chart sheet makes Charts(1) throw. The empty catch leaves
            ' chartPresentaion as Nothing, which selects the worksheet branch below.
            Try
                chartPresentaion = DirectCast(workbook.Charts(1), Excel.Chart)
                chartPresentaion.Activate()

            Catch ex As Exception
            End Try

            Dim sheetName As String = "Table"

            If IsNothing(chartPresentaion) Then
                DirectCast(workbook.Worksheets(1), Excel.Worksheet).Activate()

                ' Only a first sheet named "Table" gets its first two rows merged across the whole
                ' row before export. Merge failures are ignored.
                If DirectCast(workbook.Worksheets(1), Excel.Worksheet).Name = sheetName Then
                    Try
                        DirectCast(DirectCast(workbook.Worksheets(1), Excel.Worksheet).Cells(1, 1), Excel.Range).EntireRow.Merge()
                        DirectCast(DirectCast(workbook.Worksheets(1), Excel.Worksheet).Cells(2, 1), Excel.Range).EntireRow.Merge()
                    Catch ex As Exception

                    End Try
                End If
            End If
            ' The old .mht is removed first so SaveAs does not find an existing file at the target
            ' path.
            If File.Exists(mhtFilePath) Then File.Delete(mhtFilePath)

            ' The format code passed as the second argument controls the export format. Closing
            ' afterwards keeps the workbook from staying open in the shared instance.
            workbook.SaveAs(mhtFilePath, 45)
            workbook.Close()

        Catch ex As Exception
        Finally

            Threading.Thread.CurrentThread.CurrentCulture = previousCulture

        End Try


    End Sub

    ''' <summary>
    ''' Makes sure the site's Bin folder exists and copies the two runtime DLLs from the application
    ''' folder into it, overwriting older copies.
    ''' </summary>
    Private Sub GetRequiredDLLintoPublishFldr(ByVal srcFolder As String, ByVal destFolder As String)
        If Not Directory.Exists(destFolder) Then
            Directory.CreateDirectory(destFolder)
        End If

        ' The search site's libraries (DI_LibBAL, DI_LibDAL, DI5_INIFile, DI_LibDataCapture, SpreadsheetGear) are built into GaltaRio.dll and Stubs.dll here.
        System.IO.File.Copy(Path.Combine(srcFolder, "GaltaRio.dll"), Path.Combine(destFolder, "GaltaRio.dll"), True)
        System.IO.File.Copy(Path.Combine(srcFolder, "Stubs.dll"), Path.Combine(destFolder, "Stubs.dll"), True)

    End Sub

    ''' <summary>
    ''' Writes the presentation's thumbnail as &lt;thumbnailId&gt;.gif in the site's thumbnail
    ''' folder. A missing or empty source path writes nothing, although the folder is still created.
    ''' </summary>
    Private Sub CopyThumbnailToPublishFolder(ByVal thumbnailPath As String, ByVal thumbnailFldr As String, ByVal thumbnailId As Integer)
        Dim thumbnailImage As String = String.Empty
        Dim presImage As Image = Nothing
        Dim thumbnailExt As String = ".gif"
        If Not Directory.Exists(thumbnailFldr) Then
            Directory.CreateDirectory(thumbnailFldr)
        End If

        thumbnailImage = System.IO.Path.Combine(thumbnailFldr, thumbnailId.ToString & thumbnailExt)
        If File.Exists(thumbnailPath) Then
            presImage = Image.FromFile(thumbnailPath)
            Try
                ' The image is stretched to exactly 75x75 with no regard to aspect ratio, so a
                ' 150x100 source is halved in width and shrunk to three quarters in height.
                Using bm As New Bitmap(75, 75)
                    Using graphic As Graphics = Graphics.FromImage(bm)
                        graphic.DrawImage(presImage, 0, 0, 75, 75)
                    End Using

                    bm.Save(thumbnailImage)
                End Using
            Finally
                ' Disposing the source image releases the lock Image.FromFile keeps on the file,
                ' even if drawing or saving throws.
                presImage.Dispose()
            End Try

        End If

    End Sub
#End Region

    ''' <summary>
    ''' Steps the preview to the neighbouring tile by simulating a click on it. At the first or last
    ''' tile the index is out of range, the exception is swallowed and the preview stays where it
    ''' is.
    ''' </summary>
    Private Sub GalleryObjPreviewCtrl_BackNextClicked(ByVal ControlIndex As Int32, ByVal Forward As Boolean) Handles GalleryObjPreviewCtrl.BackNextClicked

        Try
            If Forward Then
                ucThumbnailViewer_Click(rtlPnlTiles.Controls(ControlIndex + 1))
            Else
                ucThumbnailViewer_Click(rtlPnlTiles.Controls(ControlIndex - 1))
            End If

        Catch ex As Exception
        End Try
    End Sub

End Class
