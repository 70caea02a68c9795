' Handles the gallery window's life cycle. Loading sizes the window from the primary screen,
' prunes database rows whose workbook files are gone, prepares images and search objects, counts
' the presentations and runs the first search. Closing releases the preview, table, graph,
' PowerPoint and Excel objects. Resize events pass through to the Excel and PowerPoint layout
' helpers. DeletePresentation and ReloadPresentations keep files, tree, list and result label in
' step. BALGallerySearch is shared: DeleteNonExistingPresFromGalleryDB sets it to Nothing, so
' every later user checks for Nothing and creates a new one before use.
Option Strict Off
Imports GaltaRio.Lib.DI_LibBAL.Utility
Imports GaltaRio.Lib.DI_LibBAL.Connection
Imports GaltaRio.Lib.DI_LibBAL.UI.Presentations.Gallery.Search.Search
Imports Microsoft.Office.Interop.PowerPoint
Imports System.IO
Imports GaltaRio.Lib.DI_LibBAL.UI
Imports GaltaRio.UC.DI_UCMessageBoxControl
Imports GaltaRio.UC.DI_UCToolbarControl
Imports GaltaRio.UC.DI_UCGalleryObjectPreviewControl
Partial Public Class frmGallery
    Inherits GaltaRio.UC.DI_UCRTLControl.RTLForm

#Region "Variable declarations"

#End Region

#Region "Call Gallery Wizards"

    ''' <summary>
    ''' These three properties only read backing fields, and no code in this file assigns those
    ''' fields.
    ''' </summary>
    Public ReadOnly Property IsGenerateDataview() As Boolean
        Get
            Return Me._IsGenerateDataview
        End Get
    End Property

    Public ReadOnly Property PresentationPath() As String
        Get
            Return Me._PresentationPath
        End Get
    End Property

    Public ReadOnly Property IsDatabaseChange() As Boolean
        Get
            Return Me._IsDatabaseChange
        End Get
    End Property
#End Region

    Private Sub frmGallery_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        pnlAdvanced.Visible = False


        ' In wizard mode the search control is not loaded here; instead, the end of Load clears
        ' its text and marks it as a gallery search.
        If Not gbDIWizardMode Then
            searchControl.LoadSearchControl(True, True)
        End If

        If goUserPreference.General.ShowExcel Then
            moSpreadSheet.Visible = False
        End If

        Dim iFormHght, iFormWdth, iFormTop, iFormLeft As Integer
        ' The window is 80% of the primary screen in each dimension, with a 10% margin on the left
        ' and top, so it ends up centred. On a 1920x1080 screen this gives 1536x864 at (192, 108).
        ' iFormTop holds the x offset and iFormLeft the y offset. The Double results are converted
        ' to Integer implicitly because Option Strict is Off.
        iFormWdth = System.Windows.Forms.Screen.PrimaryScreen.Bounds.Width - (System.Windows.Forms.Screen.PrimaryScreen.Bounds.Width * 20 / 100)
        iFormHght = System.Windows.Forms.Screen.PrimaryScreen.Bounds.Height - (System.Windows.Forms.Screen.PrimaryScreen.Bounds.Height * 20 / 100)
        iFormTop = System.Windows.Forms.Screen.PrimaryScreen.Bounds.Width * 10 / 100
        iFormLeft = System.Windows.Forms.Screen.PrimaryScreen.Bounds.Height * 10 / 100
        Me.Size = New Size(iFormWdth, iFormHght)
        Me.Location = New Point(iFormTop, iFormLeft)

        ' Showing the form here makes it visible while the database pruning, search and result
        ' steps below are still running.
        Me.Show()

        ' This call sets BALGallerySearch to Nothing, so the Nothing check further down creates a
        ' new one.
        DeleteNonExistingPresFromGalleryDB()

        SetLogoAndBackgroundImage()

        picFolderExplToggle.Image = My.Resources.list_view

        [Global].SetControlGradientEffect(Me.pnlToolBarBottom, [Global].GRAD_EffectFor.BOTTOM_LINE1, Nothing)

        ' Any workbook left open in the embedded spreadsheet is closed while holding its lock. The
        ' lock is released on the next line.
        moSpreadSheet.GetLock()
        If Not IsNothing(moSpreadSheet.ActiveWorkbook) Then : moSpreadSheet.ActiveWorkbook.Close() : End If
        moSpreadSheet.ReleaseLock()

        Me.Icon = goFrmMain.Icon

        ActivateForm()

        ' Until this flag is set, pnlExcel_Resize ignores calls, so resize events raised earlier
        ' in Load do not touch Excel.
        Me.ResizeExcelPanel = True

        'Nov 28,08
        Me.GalleryObjPreviewCtrl = New GalleryObjectPreviewControl(Me.GalleryDatabashPath, goAdaptation.Presentation.ThumbnailImageSize)

        moDatabaseChange = New frmDatabaseChange()
        If IsNothing(BALGallerySearch) Then
            BALGallerySearch = New GallerySearch(Me.GalleryDatabashPath)
        End If

        ' The Excel and PowerPoint buttons both follow the ShowExcel preference.
        If goUserPreference.General.ShowExcel Then
            DI5_ToolBar1.Buttons(ButtonTypes.Excel).Enabled = True
        Else
            DI5_ToolBar1.Buttons(ButtonTypes.Excel).Enabled = False
        End If

        DI5_ToolBar1.Buttons(ButtonTypes.PowerPoint).Enabled = goUserPreference.General.ShowExcel

        LoadGalleryCombo()
        ' The flag is raised only after the gallery combo has been filled.
        bSearchOnGalleryChange = True

        rtlPnlTiles.Controls.Clear()

        If IsNothing(BALGallerySearch) Then
            BALGallerySearch = New GallerySearch(Me.GalleryDatabashPath)
        End If

        ' The total for the last-used gallery becomes the denominator in the "found/total" text
        ' that SetSearchResult builds.
        TotalPresentations = BALGallerySearch.GetPresentaionCount(LastUsedGalleryId)

        PerformSearch()

        SetSearchResult()

        If gbDIWizardMode Then
            searchControl.SearchText = String.Empty
            searchControl.IsForGallery = True
        End If

    End Sub

    ''' <summary>
    ''' bFormLoad changes from False to True on the first activation only and stays True afterwards.
    ''' </summary>
    Private Sub frmGallery_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated
        If Not bFormLoad Then
            bFormLoad = True
        End If

    End Sub


    ''' <summary>
    ''' References are released in a fixed order: search object, preview form, table form, graph
    ''' form. An exception is swallowed, which skips the remaining releases but does not stop the
    ''' form from closing.
    ''' </summary>
    Private Sub frmGallery_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Try
            If Not IsNothing(BALGallerySearch) Then
                BALGallerySearch = Nothing
            End If

            If Not IsNothing(Me.GalleryObjPreviewCtrl) Then
                Me.GalleryObjPreviewCtrl.ClosePreviewForm()
                Me.GalleryObjPreviewCtrl = Nothing
            End If

            If Not IsNothing(Me.frmTable) Then
                Me.frmTable.Dispose()
                Me.frmTable = Nothing
            End If

            If Not IsNothing(Me.frmGraph) Then
                Me.frmGraph.Dispose()
                Me.frmGraph = Nothing
            End If
        Catch ex As Exception

        End Try
    End Sub


    ''' <summary>
    ''' Logo and background images come from the adaptation images folder. A missing file leaves the
    ''' designer default in place, and any error is swallowed.
    ''' </summary>
    Private Sub SetLogoAndBackgroundImage()
        Try
            Dim sFldrPth As String = Path.Combine(gsFldrAdaptaionImages, "TopPanel")
            Dim sFile As String = Path.Combine(sFldrPth, "datapanel_background.png")
            ' This path joins by string concatenation, so gsFldrAdaptaionImages must end with a
            ' path separator for the indicator image to be found.
            Dim sFilePPT As String = Path.Combine(gsFldrAdaptaionImages & "diWizard\tool bars", "indicator.png")

            GallleryImageFolderPath = Path.Combine(gsFldrAdaptaionImages, GalleryImageFldrName)

            Dim BackgroundImageName As String = "digallery_background.jpg"

            ' The logo is set through ImageLocation, so the PictureBox loads it. The backgrounds
            ' use Image.FromFile, which keeps each file locked for as long as the image is in use.
            If Directory.Exists(GallleryImageFolderPath) Then
                If System.IO.File.Exists(Path.Combine(GallleryImageFolderPath, LOGO_IMAGE)) Then
                    Me.picLogo.ImageLocation = Path.Combine(GallleryImageFolderPath, LOGO_IMAGE)
                End If

                ' The background is loaded only when its file exists.
                If System.IO.File.Exists(Path.Combine(GallleryImageFolderPath, BackgroundImageName)) Then
                    Me.pnlTop.BackgroundImage = Image.FromFile(Path.Combine(GallleryImageFolderPath, BackgroundImageName))
                End If

            End If

            If System.IO.File.Exists(sFile) Then
                Me.pnlSearchResult.BackgroundImage = Image.FromFile(sFile)
            End If

            If System.IO.File.Exists(sFilePPT) Then
                Me.pnlSearchAll.BackgroundImage = Image.FromFile(sFilePPT)
            End If

        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Builds the result label as the localized "RESULTS" word followed by "found/total". For
    ''' example, 12 hits out of 40 in 0.5 s give "RESULTS 12/40 (0.5 seconds) ". When the total is
    ''' zero the label is blank.
    ''' </summary>
    Private Sub SetSearchResult()
        Dim tempSearchResultCount
        Dim sbSearchString As String = DILanguage.GetLanguageString("RESULTS")
        tempSearchResultCount = 0

        If Me.TotalPresentations > 0 Then

            ' Elapsed seconds are added only when a timing exists and the search box contains
            ' non-blank text. The other two branches produce the same text without the time.
            If SearchTimeSpan > 0 AndAlso Me.searchControl.SearchText.Trim.Length > 0 Then
                lblSearchResult.Text = sbSearchString & " " & SearchResultCount & "/" & TotalPresentations & " (" & SearchTimeSpan.ToString & " seconds) "
            ElseIf GallerySearchType <> GallerySearch.SearchType.ViewAll AndAlso SearchResultCount > 0 Then
                lblSearchResult.Text = sbSearchString & " " & SearchResultCount & "/" & TotalPresentations
            Else
                lblSearchResult.Text = sbSearchString & " " & SearchResultCount & "/" & TotalPresentations
            End If

        Else
            lblSearchResult.Text = ""
        End If

        ' Right-aligns the label 5 pixels inside the right edge of pnlSearchAll. This has to run
        ' after the text is set, because the label's width depends on the text.
        lblSearchResult.Left = pnlSearchAll.Right - lblSearchResult.Width - 5
        EnabledDisabledToolbar()
    End Sub

    ''' <summary>
    ''' PowerPoint is closed first, then Excel. The open workbook is closed only when one exists,
    ''' but both branches close the Excel application hosted in the main form's panel. Errors are
    ''' swallowed so the form can still close.
    ''' </summary>
    Private Sub frmGallery_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        Try
            If Not moPPT Is Nothing Then
                moPPT.Close()
            End If

            If Not IsNothing(goExcel) AndAlso Not IsNothing(goExcel.ExcelApp) AndAlso goExcel.ExcelApp.Workbooks.Count > 0 Then
                goExcel.CloseWorkbook()
                goExcel.CloseExcelApplication(goFrmMain.pnlExcelParent.Handle.ToInt32())
            Else
                goExcel.CloseExcelApplication(goFrmMain.pnlExcelParent.Handle.ToInt32())
            End If

            mbShowPPT = False
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' This handler has no Handles clause. frmGallery_Resize and frmGallery_ResizeEnd call it
    ''' directly with Nothing arguments.
    ''' </summary>
    Private Sub pnlExcel_Resize(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Excel is hidden while ResizeExcelApp runs and shown again afterwards. If resizing
        ' throws, Excel can stay hidden because the exception is swallowed.
        If Me.ResizeExcelPanel Then
            If IsNothing(goExcel) Then : Exit Sub : End If

            Try
                goExcel.ExcelApp.Visible = False
                ResizeExcelApp()
                goExcel.ExcelApp.Visible = True
            Catch ex As Exception

            End Try
        End If
    End Sub

    Private Sub pnlPPT_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles pnlPPT.Resize
        ResizePPTApp()
    End Sub

    Private Sub frmGallery_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        If GalleryView = GalleryPresentationView.ClassicView Then
            pnlExcel_Resize(Nothing, Nothing)
        End If
        ' Centres pnlTop horizontally over pnlClassification. An 800-pixel-wide classification
        ' panel and a 300-pixel pnlTop give Left = 400 - 150 = 250.
        pnlTop.Left = (pnlClassification.Width / 2) - (pnlTop.Width / 2)

        SetGalleryTextLocationSize()
    End Sub

    Private Sub SetGalleryTextLocationSize_old()
    End Sub

    ''' <summary>
    ''' Lays out the gallery caption as a constant label, the gallery name and the "more" picture.
    ''' AutoSize must be on before the widths are read, so that the name label's width matches its
    ''' text.
    ''' </summary>
    Private Sub SetGalleryTextLocationSize()
        pnlGalleryText.Visible = True
        pnlGalleryText.BringToFront()

        lblGalleryText.TextAlign = ContentAlignment.MiddleCenter

        lblGalleryText.AutoSize = True

        picMore.Left = lblGalleryText.Right + 2

        ' The panel width is the sum of the three widths plus 5. For example, 120 + 200 + 16 + 5 =
        ' 341 pixels.
        pnlGalleryText.Width = lblGalleryTextConstant.Width + lblGalleryText.Width + picMore.Width + 5

    End Sub

    ''' <summary>
    ''' At the end of a user resize, classic view re-lays out Excel at once. Tiles view only sets
    ''' ResizeTilePanel for whichever code reads it.
    ''' </summary>
    Private Sub frmGallery_ResizeEnd(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.ResizeEnd

        If GalleryView = GalleryPresentationView.ClassicView Then
            pnlExcel_Resize(Nothing, Nothing)
        End If

        If GalleryView = GalleryPresentationView.Tiles Then
            ResizeTilePanel = True
        End If

    End Sub

    ''' <summary>
    ''' One handler paints the gradient bar for both splitters. The painted control is taken from
    ''' sender.
    ''' </summary>
    Private Sub spltExcel_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles spltExcel.Paint, spltPPT.Paint
        [Global].SetControlGradientEffect(CType(sender, Control), [Global].GRAD_EffectFor.BARS, e)
    End Sub

    ''' <summary>
    ''' Returns True only when the file is deleted and its database row is removed without an
    ''' IOException. A locked or open file shows the "presentation opened" message and returns
    ''' False.
    ''' </summary>
    Private Function DeletePresentation(ByVal sFileName As String) As Boolean
        Dim bDeleteFromDB As Boolean = False

        Dim sGalleryDatabase As String = Path.Combine(gsFldrSystem, "GalleryPresentation.mdb")
        ' GalleryDbBuild is not created in this method. It must already exist, because this line
        ' runs before the Try block.
        GalleryDbBuild.GalleryDatabase = sGalleryDatabase

        Try

            Dim nCntr As Integer
            Dim sPath As String

            Dim bIsPresentatioClosed As Boolean = False
            ' The Folders view works through checked tree nodes whose Tag matches sFileName,
            ' ignoring case. The Tiles and Table views delete sFileName directly after closing its
            ' workbooks.
            Select Case Me.GalleryView
                Case GalleryPresentationView.Folders
                    For nCntr = 0 To trvFolders.Nodes.Count - 1
                        If trvFolders.Nodes(nCntr).Checked Then
                            sPath = trvFolders.Nodes(nCntr).Tag.ToString
                            If sPath.ToLower = sFileName.ToLower Then

                                ' Open workbooks are closed first only when the matching node is
                                ' also the selected one. bIsPresentatioClosed records this, and
                                ' the reselection logic below depends on it.
                                If Not IsNothing(trvFolders.SelectedNode) AndAlso sPath.ToLower = trvFolders.SelectedNode.Tag.ToString.ToLower Then
                                    ClosePresentationOrReport(sFileName, False, True)
                                    bIsPresentatioClosed = True
                                End If

                                Try

                                    ' For an .xls file, its thumbnail, its stored details and its
                                    ' tree node are removed too. For example, C:\Gal\Sales.xls
                                    ' takes C:\Gal\Sales plus THUMBNAIL_EXTENSION with it.
                                    File.Delete(sPath)
                                    If sPath.ToLower.EndsWith(".xls") Then
                                        Dim sThumbnailFile As String = System.IO.Path.Combine(System.IO.Path.GetDirectoryName(sPath), System.IO.Path.GetFileNameWithoutExtension(sPath) & THUMBNAIL_EXTENSION)
                                        File.Delete(sThumbnailFile)
                                        RemovePresentaionDetails(sPath)
                                        trvFolders.Nodes.Remove(trvFolders.Nodes(nCntr))
                                        nCntr -= 1
                                    End If
                                    GalleryDbBuild.DeletePresentationFromGalleryDatabase(sPath)

                                    bDeleteFromDB = True
                                    Exit For
                                Catch ioEx As IOException
                                    [Global].goWaitControl.HideWaitAnimator()
                                    MessageBoxControl.ShowMsg(DIMessage.PresentationOpened, Msg_IconType.Error, Msg_ButtonType.OK, True)
                                    bDeleteFromDB = False
                                End Try
                            End If
                        End If
                    Next
                    Me.SelectNodeAfterTreeFill = False
                    ' If the workbook was not closed, the node for sFileName is reselected when it
                    ' still exists. If it was closed, the first remaining .xls node is selected
                    ' instead.
                    If Not bIsPresentatioClosed Then
                        For nCntr = 0 To trvFolders.Nodes.Count - 1
                            If trvFolders.Nodes(nCntr).Tag.ToString.ToLower = sFileName.ToLower Then
                                trvFolders.SelectedNode = trvFolders.Nodes(nCntr)
                                Exit For
                            End If
                        Next
                    ElseIf trvFolders.Nodes.Count > 0 And bIsPresentatioClosed Then
                        '' Select some Wd stat, chart or table result if exists
                        '' Else close Excel and make presentation title 
                        Me.SelectNodeAfterTreeFill = True
                        For nCntr = 0 To trvFolders.Nodes.Count - 1
                            If trvFolders.Nodes(nCntr).Tag.ToString.ToLower.EndsWith(".xls") Then
                                trvFolders.SelectedNode = trvFolders.Nodes(nCntr)
                                Exit For
                            End If
                        Next
                    End If

                    ' When the tree is empty after deletion, nothing is left to show, so Excel is
                    ' closed.
                    Me.SelectNodeAfterTreeFill = True
                    If trvFolders.Nodes.Count = 0 Then
                        CloseExcel()
                    End If
                ' The Tiles and Table branches are the same. Any non-IO error in them is swallowed
                ' and leaves the result False.
                Case GalleryPresentationView.Tiles
                    Try
                        ClosePresentationOrReport(sFileName, False, True)
                        bIsPresentatioClosed = True
                        Try
                            File.Delete(sFileName)
                            If sFileName.ToLower.EndsWith(".xls") Then
                                Dim sThumbnailFile As String = System.IO.Path.Combine(System.IO.Path.GetDirectoryName(sFileName), System.IO.Path.GetFileNameWithoutExtension(sFileName) & THUMBNAIL_EXTENSION)
                                File.Delete(sThumbnailFile)
                            End If
                            GalleryDbBuild.DeletePresentationFromGalleryDatabase(sFileName)

                            bDeleteFromDB = True
                        Catch ioEx As IOException
                            [Global].goWaitControl.HideWaitAnimator()
                            MessageBoxControl.ShowMsg(DIMessage.PresentationOpened, Msg_IconType.Error, Msg_ButtonType.OK, True)
                            bDeleteFromDB = False
                        End Try

                    Catch ex As Exception

                    End Try
                Case GalleryPresentationView.Table
                    Try
                        ClosePresentationOrReport(sFileName, False, True)
                        bIsPresentatioClosed = True
                        Try
                            File.Delete(sFileName)
                            If sFileName.ToLower.EndsWith(".xls") Then
                                Dim sThumbnailFile As String = System.IO.Path.Combine(System.IO.Path.GetDirectoryName(sFileName), System.IO.Path.GetFileNameWithoutExtension(sFileName) & THUMBNAIL_EXTENSION)
                                File.Delete(sThumbnailFile)
                            End If
                            GalleryDbBuild.DeletePresentationFromGalleryDatabase(sFileName)

                            bDeleteFromDB = True
                        Catch ioEx As IOException
                            [Global].goWaitControl.HideWaitAnimator()
                            MessageBoxControl.ShowMsg(DIMessage.PresentationOpened, Msg_IconType.Error, Msg_ButtonType.OK, True)
                            bDeleteFromDB = False
                        End Try

                    Catch ex As Exception

                    End Try
            End Select


        Catch ex As Exception
            bDeleteFromDB = False
        End Try

        ' Every path that does not complete both the file deletion and the database deletion
        ' leaves bDeleteFromDB False.
        DeletePresentation = bDeleteFromDB

    End Function

    ''' <summary>
    ''' when presentations are deleted externally(throgh explorer), remove the presentation from gallery database
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub DeleteNonExistingPresFromGalleryDB()
        Dim sFile As String = String.Empty
        Dim dtResult As DataTable
        Dim dr As DataRow

        If IsNothing(BALGallerySearch) Then
            BALGallerySearch = New GallerySearch(Me.GalleryDatabashPath)
        End If

        ' The whole presentation list is read once, and then the search object is dropped. Later
        ' users therefore create a new one against GalleryDatabashPath.
        dtResult = BALGallerySearch.GetAllPresentaions()

        BALGallerySearch = Nothing

        If Not IsNothing(dtResult) AndAlso dtResult.Rows.Count > 0 Then

            If IsNothing(GalleryDbBuild) Then
                GalleryDbBuild = New GaltaRio.Lib.DI_LibBAL.UI.Presentations.Gallery.Search.DBBuild.GalleryDBBuild
            End If
            GalleryDbBuild.GalleryDatabase = GalleryDatabashPath

            For Each dr In dtResult.Rows
                ' Each row's file path is built as gallery folder, file name and ".xls". For
                ' example, gallery C:\Gal with file Sales checks C:\Gal\Sales.xls. A row is
                ' deleted only when that file is missing.
                sFile = Path.Combine(dr.Item("gallery").ToString, dr.Item("file").ToString & ".xls")
                If Not File.Exists(sFile) Then
                    GalleryDbBuild.DeletePresentationFromGalleryDatabase(sFile)
                End If
            Next
        End If


    End Sub

    ''' <summary>
    ''' Acts only on names ending in ".xls". All open workbooks are closed with changes saved, not
    ''' just the named one. Errors are swallowed.
    ''' </summary>
    Private Sub ClosePresentationOrReport(ByVal filename As String, ByVal deletefile As Boolean, ByVal deleteThumbnail As Boolean)
        Try
            Dim objWorkbook As Object

            If filename.ToLower.EndsWith(".xls") Then
                If Not (goExcel Is Nothing) AndAlso Not goExcel.ExcelApp Is Nothing Then
                    goExcel.ExcelApp.Visible = False

                    ' Excel is hidden before the workbooks are closed.
                    For Each objWorkbook In goExcel.ExcelApp.Workbooks
                        objWorkbook.Close(SaveChanges:=True)
                    Next

                Else
                    goExcel.CloseWorkbook()
                End If

                If deletefile Then

                    'Calling file.IO.file.delete will remove the file from the file
                    'system regardless of whether the file exists or not.
                    File.Delete(filename)
                End If
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' This handler has no Handles clause. It does nothing when no PowerPoint object exists.
    ''' </summary>
    Private Sub cmdClosePPT_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If Not moPPT Is Nothing Then
            moPPT.Close()
            ShowHidePPTPanel(False)
            ' Excel is resized after the PowerPoint panel is hidden, so it is laid out against the
            ' new panel size.
            ResizeExcelApp()
            mbShowPPT = False
        End If
    End Sub

    ''' <summary>
    ''' Reloads only when the search box is empty. With text in the box, the call does nothing.
    ''' </summary>
    Public Sub ReloadPresentations(ByVal searchType As GallerySearch.SearchType)
        Dim sPresentations As String = String.Empty

        If Me.searchControl.SearchText = String.Empty Then
            If IsNothing(BALGallerySearch) Then
                BALGallerySearch = New GallerySearch(Me.GalleryDatabashPath)
            End If
            sPresentations = BALGallerySearch.GetAllPresentaions(searchType, LastUsedGalleryId)

            ' A search that finds nothing gives a result with no tables; the list is then emptied.
            Dim dsPresentations As DataSet = GetDatasetFromSearchResult(sPresentations)
            If dsPresentations.Tables.Count > 0 Then
                UpdateGalleryPresentationsFromSearchResult(dsPresentations)
            Else
                GalleryPresentaions.Clear()
            End If

            ' The total is recounted only for ViewAll. Other search types keep the previous
            ' denominator and update only the found count, which is the size of the list.
            If searchType = GallerySearch.SearchType.ViewAll Then
                TotalPresentations = BALGallerySearch.GetPresentaionCount(LastUsedGalleryId)
            End If
            SearchResultCount = GalleryPresentaions.Count
            SetSearchResult()
            ' The wait animator is shown just for RefreshView and hidden again straight after it.
            [Global].goWaitControl.ShowWaitAnimator()
            RefreshView()

            [Global].goWaitControl.HideWaitAnimator()
        End If

    End Sub


End Class
