' Handles the gallery form's preview-toolbar, search, gallery-picker and folder-icon events. A
' preview toolbar click sends a presentation path to the open, replicate, edit, delete, move,
' publish, keyword or data-view routine. Save and refresh events from the table, graph and map
' forms go to EditPresentaionInGalleryView or AddPresentaionToGalleryView. Those two keep the
' GalleryPresentaions dictionary (presentation id to full path) in step with whichever view is
' showing: tiles, details or the classic tree. Search options set GallerySearchType and call
' PerformSearch, and bSearchOnGalleryChange stops the gallery combo from searching while it is
' reloaded or set from code.
Imports GaltaRio.Lib
Imports GaltaRio.Lib.DI_LibBAL.UI.Presentations.Gallery.Search.Search
Imports GaltaRio.UC
Imports System.IO


Partial Public Class frmGallery
    Inherits GaltaRio.UC.DI_UCRTLControl.RTLForm

#Region "Events Declaration"

#Region "Search Events"

    ''' <summary>
    ''' Each button acts on the single presentation path passed by the preview control. For Present,
    ''' a path ending in ".xls" opens a presentation form. Any other path opens as a book or a
    ''' video, and a path that is neither does nothing. EndsWith here is case-sensitive and does not
    ''' trim, so a path ending in ".XLS" falls to the book/video branch.
    ''' </summary>
    Private Sub GalleryObjPreviewCtrl_ToolbarBtnClicked(ByVal PresPath As String, ByVal BtnType As UC.DI_UCToolbarControl.ButtonTypes) Handles GalleryObjPreviewCtrl.ToolbarBtnClicked
        Dim PresentationPaths As ArrayList
        Select Case BtnType
            Case UC.DI_UCToolbarControl.ButtonTypes.Present
                GalleryObjPreviewCtrl.Hide()
                If (PresPath.EndsWith(".xls")) Then
                    Dim obj_frm As New frmGalleryOpenPresentation(PresPath, GalleryPresentaions)
                    obj_frm.Show(Me)
                    obj_frm.BringToFront()
                Else
                    If IsDIBook(PresPath) Then
                        OpenDIBook(PresPath)
                    ElseIf IsDIVideo(PresPath) Then
                        OpenDIVideo(PresPath)
                    End If
                End If
            Case UC.DI_UCToolbarControl.ButtonTypes.SearchReplicate
                GalleryObjPreviewCtrl.Hide()
                ' Repaints the form once the preview is hidden, before replication starts.
                Me.Refresh()
                ReplicatePresentation(PresPath)
            Case UC.DI_UCToolbarControl.ButtonTypes.Edit
                GalleryObjPreviewCtrl.Hide()
                PresentaionEdit(PresPath)
            Case UC.DI_UCToolbarControl.ButtonTypes.SaveAs
                PresentaionSaveAs(PresPath)
            Case UC.DI_UCToolbarControl.ButtonTypes.DeletePresentation
                ' Only a Yes answer deletes; No leaves the preview open and the counts untouched.
                If UC.DI_UCMessageBoxControl.MessageBoxControl.ShowMsg(UC.DI_UCMessageBoxControl.DIMessage.ConfirmDeletePresentation, UC.DI_UCMessageBoxControl.Msg_IconType.warning, UC.DI_UCMessageBoxControl.Msg_ButtonType.YesNo) = UC.DI_UCMessageBoxControl.Msg_Buttons.yes Then
                    GalleryObjPreviewCtrl.Hide()
                    DeleteIndividualPres(PresPath)
                    ' The total is lowered before SetSearchResult runs, so the result text shows
                    ' the count after the deletion, e.g. 20 becomes 19.
                    TotalPresentations = TotalPresentations - 1
                    SetSearchResult()
                    RefreshView()
                Else
                    'Do nothing'
                End If
            Case UC.DI_UCToolbarControl.ButtonTypes.MovePresentaion
                ' Move and publish take a list of paths, so the one previewed path is wrapped in a
                ' one-element ArrayList.
                PresentationPaths = New ArrayList
                PresentationPaths.Add(PresPath)
                MoveSelectedPresToSideBar(PresentationPaths)
            Case UC.DI_UCToolbarControl.ButtonTypes.PublishPresentaion
                PresentationPaths = New ArrayList
                PresentationPaths.Add(PresPath)
                PublishSelectedPresentaions(PresentationPaths)
            Case UC.DI_UCToolbarControl.ButtonTypes.KeywordManager
                ' The keyword manager works on presentation NIds, so the path is turned into its
                ' NId first. The multi-selection case in ManageKeywords passes the checked NIds
                ' instead.
                OpenGalleryKeywordManager(GetPresNIdUsingPresPath(PresPath))
            Case UC.DI_UCToolbarControl.ButtonTypes.GenerateDataView
                ' The reset-filter flag is set before GenerateDataview runs, because that routine
                ' may close this form.
                [Global].gbResetFilter = True
                GenerateDataview(PresPath)
        End Select
    End Sub

    ''' <summary>
    ''' Treats the path as a folder and opens its Default.html in a new Internet Explorer window. If
    ''' that process cannot start, it falls back to the shell's default handler for the HTML file.
    ''' That fallback is outside the Try, so its failure reaches the caller. A folder without
    ''' Default.html opens nothing.
    ''' </summary>
    Private Sub OpenDIBook(ByVal dIBookPath As String)
        Dim bookDefHTMLFilePath As String = String.Empty
        bookDefHTMLFilePath = Path.Combine(dIBookPath, "Default.html")
        Dim objSInfo As New System.Diagnostics.ProcessStartInfo

        If File.Exists(bookDefHTMLFilePath) Then
            With objSInfo
                .Arguments = String.Concat("-new ", bookDefHTMLFilePath)
                .FileName = "iexplore.exe"
            End With
            Try
                Process.Start(objSInfo)
            Catch ex As Exception
                Process.Start(bookDefHTMLFilePath)
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Opens the video file with whatever program the shell associates with it. A missing file, or
    ''' any failure to start, is silently ignored.
    ''' </summary>
    Private Sub OpenDIVideo(ByVal dIVideoPath As String)
        Dim objSInfo As New System.Diagnostics.ProcessStartInfo
        If File.Exists(dIVideoPath) Then
            Try
                Process.Start(dIVideoPath)
            Catch ex As Exception
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Serializes the presentation, then checks its data connection. If the presentation uses a
    ''' connection other than the current one, the database preferences are copied from
    ''' moDatabaseChange and the global connection and query objects are rebuilt. It then leaves
    ''' _IsGenerateDataview, _IsDatabaseChange and _PresentationPath set, and closes both the
    ''' preview and this form. Any exception is swallowed, so a failure leaves the form open with no
    ''' message.
    ''' </summary>
    Private Sub GenerateDataview(ByVal presentationPath As String)
        Try
            Dim strSerializedPresentation As String = GaltaRio.Lib.DI_LibBAL.UI.Presentations.Presentation.GetSerializedPresentationText(presentationPath, GaltaRio.Lib.DI_LibBAL.UI.Presentations.Presentation.GetPresentationType(presentationPath), goUserPreference.General.ShowExcel)
            If Not String.IsNullOrEmpty(strSerializedPresentation) Then
                ' When the connection check returns False nothing further happens, and no message
                ' is shown.
                If CheckForPresentationConnection(presentationPath) = True Then
                    If moDatabaseChange.DbConnection.ConnectionStringParameters.Equals(goUserPreference.Database.SelectedConnectionDetail) = True Then
                        ' Same connection as the user preference, so nothing is switched and
                        ' _IsDatabaseChange records that.
                        _IsDatabaseChange = False
                    Else
                        'Change Connection Detail'
                        goUserPreference.Database.SelectedConnectionDetail = moDatabaseChange.DbUserPreference.Database.SelectedConnectionDetail
                        goUserPreference.Database.SelectedConnectionName = moDatabaseChange.DbUserPreference.Database.SelectedConnectionName
                        goUserPreference.Database.SelectedDatasetName = moDatabaseChange.DbUserPreference.Database.SelectedDatasetName
                        goUserPreference.Database.SelectedDatasetName = moDatabaseChange.DbUserPreference.Database.SelectedDatasetName
                        goUserPreference.Database.SelectedDatasetPrefix = moDatabaseChange.DbUserPreference.Database.SelectedDatasetPrefix
                        goUserPreference.Database.SelectedDbInfo = moDatabaseChange.DbUserPreference.Database.SelectedDbInfo
                        goUserPreference.Database.DatabaseLanguage = moDatabaseChange.DbUserPreference.Database.DatabaseLanguage
                        goUserPreference.DataView = moDatabaseChange.DbUserPreference.DataView
                        goUserPreference.UserSelection.CopyUserSelection(moDatabaseChange.DbUserPreference.UserSelection)
                        ' The connection and query objects are rebuilt only after the preferences
                        ' have been copied, so both the globals and the preferences point at the
                        ' presentation's database.
                        goDIConnection = New GaltaRio.Lib.DI_LibDAL.Connection.DIConnection(moDatabaseChange.DbConnection.ConnectionStringParameters)
                        goDIQueries = New GaltaRio.Lib.DI_LibDAL.Queries.DIQueries(moDatabaseChange.DbQuery.DataPrefix, moDatabaseChange.DbQuery.LanguageCode)
                        _IsDatabaseChange = True
                    End If
                    _IsGenerateDataview = True
                    _PresentationPath = presentationPath
                    ' The preview is closed before the form itself, since Me.Close ends this
                    ' form's handling.
                    GalleryObjPreviewCtrl.ClosePreviewForm()
                    Me.Close()
                End If
            Else
                UC.DI_UCMessageBoxControl.MessageBoxControl.ShowMsg(UC.DI_UCMessageBoxControl.DIMessage.ErrorDataviewGen, UC.DI_UCMessageBoxControl.Msg_IconType.error, UC.DI_UCMessageBoxControl.Msg_ButtonType.Ok, True)
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' An empty NId string means nothing is checked, and then the manager is not opened.
    ''' </summary>
    Private Sub ManageKeywords()
        Dim presNIdsForKeywordManagment As String = String.Empty
        presNIdsForKeywordManagment = GetCheckedPresNIds()
        If Not String.IsNullOrEmpty(presNIdsForKeywordManagment) Then
            OpenGalleryKeywordManager(presNIdsForKeywordManagment)
        End If
    End Sub

    ''' <summary>
    ''' Shows the keyword manager modally for the given NIds against this gallery's database file.
    ''' Any error is swallowed.
    ''' </summary>
    Private Sub OpenGalleryKeywordManager(ByVal presNIdsForKeywordManagment As String)
        Try


            Dim objFrmKeyword As New UC.DI_UCGalleryKeywordManager.frmGalleryKeywordManager
            objFrmKeyword.GalleryDBPath = GalleryDatabashPath
            objFrmKeyword.PresNIdsForUpdate = presNIdsForKeywordManagment
            objFrmKeyword.ShowDialog()
        Catch ex As Exception

        End Try
    End Sub

#End Region


    ''' <summary>
    ''' A path already in the dictionary is treated as an edit; ContainsValue scans the paths, not
    ''' the ids. For a new path, AutoScroll is switched off while the tile is added and switched
    ''' back on afterwards.
    ''' </summary>
    Private Sub PresentationRefresh_AddPresentationToGallery(ByVal presId As Integer, ByVal presFullPath As String) Handles PresentationRefresh.AddPresentationToGallery
        If Not GalleryPresentaions.ContainsValue(presFullPath) Then
            Me.rtlPnlTiles.AutoScroll = False
            AddPresentaionToGalleryView(presId, presFullPath)
            Me.rtlPnlTiles.AutoScroll = True
        Else
            EditPresentaionInGalleryView(presId, presFullPath)
        End If
    End Sub

    ''' <summary>
    ''' The count is re-read from the gallery database for the current gallery rather than adjusted
    ''' by one, and then the search is rerun. Every save from the table, graph, map or refresh form
    ''' therefore rebuilds the result list.
    ''' </summary>
    Private Sub frmTable_PresentationSave() Handles frmTable.PresentationSave, PresentationRefresh.PresentationSave, frmGraph.PresentationSave, frmMap.Presentation_Saved
        TotalPresentations = New GaltaRio.Lib.DI_LibBAL.UI.Presentations.Gallery.Search.Search.GallerySearch(Me.GalleryDatabashPath).GetPresentaionCount(LastUsedGalleryId)
        PerformSearch()
    End Sub

    ''' <summary>
    ''' Updates an existing entry to a new id. GetPresNIdUsingPresPath returns the old id for the
    ''' path (-1 if unknown), and in tile view the tile is looked up by the name "Pic" plus that old
    ''' id. For example, with old id 7 and new id 12, tile "Pic7" gets Tag 12 and the new thumbnail,
    ''' and the dictionary entry 7 is replaced by 12. The control's Name keeps the old id.
    ''' </summary>
    Private Sub EditPresentaionInGalleryView(ByVal presId As Integer, ByVal presFullPath As String)
        Dim thumbnailImagePath As String = String.Empty
        Dim thumbViewer As UC.DI_UCThumbnailViewerControl.ThumbnailViewerControl = Nothing
        Dim itemIndex As Integer = -1
        Dim controlNodeKey As String = "Pic"
        itemIndex = GetPresNIdUsingPresPath(presFullPath)
        ' The thumbnail path is derived by swapping the extension for THUMBNAIL_EXTENSION. For
        ' example, "Report.xls" becomes "Report" followed by THUMBNAIL_EXTENSION.
        thumbnailImagePath = Path.ChangeExtension(presFullPath, THUMBNAIL_EXTENSION)
        If GalleryView = GalleryPresentationView.Tiles Then
            If itemIndex <> -1 Then
                ' use current control name to find the control'
                Try
                    ' Find searches only direct children. When nothing matches it returns an empty
                    ' array, so indexing (0) throws, and the Catch falls back to matching on Tag.
                    thumbViewer = CType(Me.rtlPnlTiles.Controls.Find("Pic" & itemIndex, False)(0), DI_UCThumbnailViewerControl.ThumbnailViewerControl)
                Catch ex As Exception
                    For Each ctrl As Control In Me.rtlPnlTiles.Controls
                        'Added in condition because some control have not tag property '
                        If Not String.IsNullOrEmpty(ctrl.Tag) AndAlso ctrl.Tag = itemIndex Then
                            thumbViewer = CType(ctrl, DI_UCThumbnailViewerControl.ThumbnailViewerControl)
                            Exit For
                        End If
                    Next
                End Try
                If Not IsNothing(thumbViewer) Then

                    ' The old image is cleared before the new path is set and loaded, then the
                    ' tile is repainted.
                    thumbViewer.ClearImage()
                    thumbViewer.Tag = presId
                    thumbViewer.ThumbnailImagePath = thumbnailImagePath
                    thumbViewer.SetThumbnailImage()
                    thumbViewer.Refresh()
                End If
            End If
        End If
        ' The dictionary is re-keyed in every view, not only in tiles. An unknown path (-1) leaves
        ' it unchanged.
        If itemIndex <> -1 Then
            ' The key changes, so the entry is removed and re-added; when the new id equals the
            ' old one this still succeeds, because the Remove happens first.
            GalleryPresentaions.Remove(itemIndex)
            GalleryPresentaions.Add(presId, presFullPath)
        End If
    End Sub

    ''' <summary>
    ''' Adds the id to the dictionary unless it is already a key, then builds the item for the
    ''' current view. SearchResultCount and TotalPresentations each go up by one in every view, even
    ''' when the id was already present.
    ''' </summary>
    Private Sub AddPresentaionToGalleryView(ByVal presId As Integer, ByVal presPath As String)

        If GalleryPresentaions.ContainsKey(presId) = False Then
            GalleryPresentaions.Add(presId, presPath)
        End If

        If GalleryView = GalleryPresentationView.Tiles Then
            ' The tile's thumbnail image is found the same way as in EditPresentaionInGalleryView,
            ' by swapping the presentation's extension for THUMBNAIL_EXTENSION.
            Dim thmbViewer As New UC.DI_UCThumbnailViewerControl.ThumbnailViewerControl
            SetNewThumbnailViewer(thmbViewer, presId, presPath)
            thmbViewer.PresentaionPath = presPath
            Dim thumbnailPath As String = Path.ChangeExtension(presPath, THUMBNAIL_EXTENSION)
            thmbViewer.IsDIBookThumbnail = False
            thmbViewer.LoadThumbnailViewerControl(thumbnailPath, Path.GetFileNameWithoutExtension(presPath), False)
            rtlPnlTiles.Controls.Add(thmbViewer)
            ' Moves the placement position on, so the next tile added does not overlap this one.
            ResetLocationForNextThumbnail()
        ElseIf GalleryView = GalleryPresentationView.Details Then
            Dim lstItem As New ListViewItem
            lstItem = New ListViewItem()
            ' Turned off so that the blue-on-white link colours set on each sub-item are used
            ' instead of the row style.
            lstItem.UseItemStyleForSubItems = False
            lstItem.Tag = presPath
            ' Columns in order: file name with extension, last-write time, an Open link, and for
            ' ".xls" files an Edit and a SaveAs link.
            lstItem.SubItems(0).Text = Path.GetFileName(presPath)
            Dim fileInfo As New FileInfo(presPath)
            ' "HH" is a 24-hour clock, so 14:05 shows as 14:05.
            lstItem.SubItems.Add(New ListViewItem.ListViewSubItem(lstItem, fileInfo.LastWriteTime.ToString("dd-MM-yyyy HH:mm")))
            lstItem.SubItems.Add(New ListViewItem.ListViewSubItem(lstItem, GaltaRio.Lib.DI_LibBAL.Utility.DILanguage.GetLanguageString("Open"), Color.Blue, Color.White, Me.Font))
            ' Unlike the toolbar check, the path is trimmed before the ".xls" test.
            If presPath.Trim.EndsWith(".xls") Then
                lstItem.SubItems.Add(New ListViewItem.ListViewSubItem(lstItem, GaltaRio.Lib.DI_LibBAL.Utility.DILanguage.GetLanguageString("Edit"), Color.Blue, Color.White, Me.Font))
                lstItem.SubItems.Add(New ListViewItem.ListViewSubItem(lstItem, GaltaRio.Lib.DI_LibBAL.Utility.DILanguage.GetLanguageString("SaveAs"), Color.Blue, Color.White, Me.Font))
            End If
            lsvDetails.Items.Add(lstItem)
        ElseIf GalleryView = GalleryPresentationView.ClassicView Then
            ' In classic view the presentation becomes a root-level tree node whose Tag holds the
            ' full path and whose icon index is 24.
            Dim nodePres As New TreeNode
            ' A selected folder node is needed to reselect the folder and reload its presentations.
            Dim hasSelectedFolder As Boolean = Not IsNothing(Me.trvFolders.SelectedNode)
            Dim selectedGalleryfolder As String = String.Empty
            If hasSelectedFolder Then selectedGalleryfolder = CStr(Me.trvFolders.SelectedNode.Tag)
            nodePres.Text = Path.GetFileNameWithoutExtension(presPath)
            nodePres.Tag = presPath
            nodePres.ImageIndex = 24
            nodePres.SelectedImageIndex = 24
            ' Added to the root Nodes collection, not under the selected folder node.
            Me.trvFolders.Nodes.Add(nodePres)
            ' When a folder was selected, it is reselected after the node is added, then its presentations are
            ' reloaded. Only ApplicationException is ignored here, and other errors propagate.
            If hasSelectedFolder Then SetSelectedNode(selectedGalleryfolder)
            Me.trvFolders.Refresh()
            If hasSelectedFolder Then
                Try
                    ShowPresentation(selectedGalleryfolder)
                Catch ex As ApplicationException
                End Try
            End If
        End If
        ' Both counters rise before SetSearchResult, so the result text includes the new item.
        SearchResultCount += 1
        TotalPresentations += 1
        SetSearchResult()
    End Sub

    ''' <summary>
    ''' Routes the same way as the AddPresentationToGallery handler, but does not turn off the tile
    ''' panel's AutoScroll.
    ''' </summary>
    Private Sub frmTable_RefreshEditedPresentation1(ByVal presId As Integer, ByVal presFullPath As String) Handles frmTable.RefreshEditedPresentation, frmGraph.RefreshEditedPresentation, frmMap.RefreshEditedPresentation
        'For edited presentation goes into if case'
        If GalleryPresentaions.ContainsValue(presFullPath) Then
            EditPresentaionInGalleryView(presId, presFullPath)
        Else
            'For newly added presentation (Save As case) goes into else case.'
            AddPresentaionToGalleryView(presId, presFullPath)
        End If
    End Sub

    Private Sub chkSelectAll_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
    End Sub

    'Select All option'
    Private Sub SetAllPresentaionCheckedStatus(ByVal chkState As Boolean)
        ' Classic view sets only the root-level nodes. Tile view sets ThumbnailSelected on
        ' thumbnail controls and skips any other control in the panel.
        Select Case GalleryView
            Case GalleryPresentationView.ClassicView
                For i As Integer = 0 To trvFolders.Nodes.Count - 1
                    trvFolders.Nodes(i).Checked = chkState
                Next
            Case GalleryPresentationView.Details
                For Each itm As ListViewItem In lsvDetails.Items
                    itm.Checked = chkState
                Next
            Case GalleryPresentationView.Tiles
                For Each cntrl As Control In Me.rtlPnlTiles.Controls
                    If TypeOf cntrl Is DI_UCThumbnailViewerControl.ThumbnailViewerControl Then
                        CType(cntrl, DI_UCThumbnailViewerControl.ThumbnailViewerControl).ThumbnailSelected = chkState
                    End If
                Next
        End Select
    End Sub

    ''' <summary>
    ''' When the user picks a different gallery and searching is enabled, this clears the checks,
    ''' records and saves the new gallery, recounts it and reruns the search. In every case it then
    ''' replaces the combo with a label: id -1 shows the combo text, and any other gallery's text is
    ''' read as a folder path and only its last part is shown. For example, "D:\Galleries\Health"
    ''' shows as "Health". The folder explorer's selection is synced to match.
    ''' </summary>
    Private Sub cboGallery_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboGallery.SelectedIndexChanged
        Dim objDir As DirectoryInfo
        'Bug 26781'
        If cboGallery.SelectedValue <> LastUsedGalleryId And bSearchOnGalleryChange Then
            lblClearAll_Click(Nothing, Nothing) ' Bug 26465 : clear selection for selected table/list for graph
            LastUsedGalleryId = CInt(cboGallery.SelectedValue) 'to avoid effect of GalleryChange on Explr node selection
            If IsNothing(GalleryDbBuild) Then
                GalleryDbBuild = New GaltaRio.Lib.DI_LibBAL.UI.Presentations.Gallery.Search.DBBuild.GalleryDBBuild
            End If
            GalleryDbBuild.GalleryDatabase = GalleryDatabashPath
            ' The choice is saved to the gallery database before the search runs.
            GalleryDbBuild.UpdateLastUsedGallery(CInt(cboGallery.SelectedValue))
            If bSearchOnGalleryChange Then
                ' bGalleryChanged is True only while this PerformSearch runs.
                bGalleryChanged = True
                TotalPresentations = New GaltaRio.Lib.DI_LibBAL.UI.Presentations.Gallery.Search.Search.GallerySearch(Me.GalleryDatabashPath).GetPresentaionCount(LastUsedGalleryId)
                PerformSearch()
                bGalleryChanged = False
            End If
        End If
        lblGalleryText.Visible = True
        If LastUsedGalleryId = -1 Then  'for My Presentainos'
            lblGalleryText.Text = cboGallery.Text
            If ShowGalleryFolderExplorer Then
                ' The explorer selection is reset only when something was selected there.
                If Not String.IsNullOrEmpty(SelectedGalleryInExplorer) Then
                    SelectedGalleryInExplorer = String.Empty
                    SetSelectedGalleryFldrInExplorer()
                End If
            End If
        Else
            objDir = New DirectoryInfo(cboGallery.Text)
            lblGalleryText.Text = objDir.Name
            lblGalleryText.AutoSize = True
            If ShowGalleryFolderExplorer Then
                If SelectedGalleryInExplorer <> objDir.Name Then
                    'selection as per changed from search result due to new addition'
                    SelectedGalleryInExplorer = objDir.Name
                    SetSelectedGalleryFldrInExplorer()
                End If
            End If
        End If
        cboGallery.Visible = False
        SetGalleryTextLocationSize()
    End Sub

    Private Sub cboGallery_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboGallery.Click
        cboGallery.DroppedDown = True
    End Sub

    ''' <summary>
    ''' Swaps the label for the combo at 70% of the top panel's width, e.g. 350 pixels for a
    ''' 500-pixel panel. Searching is disabled while LoadGalleryCombo fills the list, so the
    ''' selection changes caused by the reload do not run a search. It is turned back on before the
    ''' list drops down, so the user's pick does search.
    ''' </summary>
    Private Sub lblGalleryText_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblGalleryText.Click, lblGalleryTextConstant.Click, picMore.Click
        lblGalleryText.Visible = False
        cboGallery.BringToFront()
        cboGallery.Width = Convert.ToInt32(Convert.ToInt32(pnlTop.Width * 0.7))
        cboGallery.Visible = True
        bSearchOnGalleryChange = False
        LoadGalleryCombo()
        bSearchOnGalleryChange = True
        cboGallery.DroppedDown = True
    End Sub


    Private Sub cboGallery_Leave(ByVal sender As Object, ByVal e As System.EventArgs)
    End Sub

    'Bug -11938'
    Private Sub cboGallery_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboGallery.MouseLeave
        ' Moving the mouse off the combo hides it and brings the label back without applying any
        ' selection.
        cboGallery.Visible = False
        pnlGalleryText.BringToFront()
        pnlGalleryText.Visible = True
        lblGalleryText.BringToFront()
        lblGalleryText.Visible = True
    End Sub

    ''' <summary>
    ''' Builds one query from the two boxes. All words alone gives type "A", and an exact phrase
    ''' alone is wrapped in quotes and gives "X". Both together give "AX": for example, child health
    ''' and under five become child health "under five" followed by a trailing space. The emptiness
    ''' checks use the untrimmed text, and with both boxes empty no search runs.
    ''' </summary>
    Private Sub btnAdvSearch_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAdvSearch.Click
        Dim sSearchString As String = String.Empty
        Dim sSearchType As String = ""

        'Bug 26894'
        If String.IsNullOrEmpty(txtExactPhrase.Text) Then
            If Not String.IsNullOrEmpty(txtWithAllWords.Text) Then
                sSearchString = txtWithAllWords.Text.Trim
                sSearchType = "A"
            End If
        Else
            If String.IsNullOrEmpty(txtWithAllWords.Text) Then
                sSearchString = """" & txtExactPhrase.Text.Trim & """"
                sSearchType = "X"
            Else
                sSearchString = txtWithAllWords.Text.Trim & " """ & txtExactPhrase.Text.Trim & """ "
                sSearchType = "AX"
            End If
        End If

        ' The advanced panel closes whether or not a search is run.
        pnlAdvanced.Visible = False
        If Not String.IsNullOrEmpty(sSearchString) Then
            ' The search box is set to the composed query so it shows what was searched.
            searchControl.SearchText = sSearchString
            PerformSearch(sSearchString, sSearchType)
        End If
    End Sub

    Private Sub txtWithAllWords_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtWithAllWords.KeyDown, txtExactPhrase.KeyDown
        ' Enter in either box acts like the search button.
        If e.KeyCode = Keys.Enter Then
            btnAdvSearch_Click(Nothing, Nothing)
        End If
    End Sub

    Private Sub btnAdvCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnAdvCancel.Click
        pnlAdvanced.Visible = False
    End Sub

    ''' <summary>
    ''' Switches to gallery -1 with searching turned off, so setting SelectedValue does not trigger
    ''' a search. The flag is left False when this returns. The search control is loaded in both
    ''' branches, and its text is set only for a non-empty string.
    ''' </summary>
    Public Sub SetGalleryForDiWizard(ByVal dIWizrdsearchString As String)
        bSearchOnGalleryChange = False
        LastUsedGalleryId = -1
        cboGallery.SelectedValue = -1
        If (Not String.IsNullOrEmpty(dIWizrdsearchString)) Then
            searchControl.LoadSearchControl(True)
            searchControl.SearchText = dIWizrdsearchString
        Else
            searchControl.LoadSearchControl(True)
        End If
    End Sub

    Private Sub searchControl_GalleryAdvOptionClicked(ByVal AdvOptionName As String) Handles searchControl.GalleryAdvOptionClicked
        ' Option names are compared in lower case, and an unrecognised name changes nothing.
        If (AdvOptionName.ToLower = "all") Then
            GallerySearchType = GallerySearch.SearchType.All
            ' With no search text, or an empty gallery list, the dictionary is cleared before the
            ' search so that it is rebuilt from the new results.
            If Not String.IsNullOrEmpty(searchControl.SearchText) AndAlso GalleryPresentaions.Count > 0 Then
                PerformSearch()
            Else
                GalleryPresentaions.Clear()
                PerformSearch()
            End If
        ElseIf (AdvOptionName.ToLower = "table") Then
            GallerySearchType = GallerySearch.SearchType.Table
            PerformSearch()
        ElseIf (AdvOptionName.ToLower = "graph") Then
            GallerySearchType = GallerySearch.SearchType.Graph
            PerformSearch()
        ElseIf (AdvOptionName.ToLower = "map") Then
            GallerySearchType = GallerySearch.SearchType.Map
            PerformSearch()
        End If
    End Sub

    'Select All option'
    Private Sub lblSelectAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblSelectAll.Click
        SetAllPresentaionCheckedStatus(True)
    End Sub

    'Clear All Option'
    Private Sub lblClearAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblClearAll.Click
        SetAllPresentaionCheckedStatus(False)
    End Sub


    Private Sub PresentationRefresh_RefreshFormClosing(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PresentationRefresh.RefreshFormClosing
        Try
            ' A node with no Tag throws on ToString; that exception is swallowed, and Focus is
            ' then skipped.
            If Not IsNothing(trvFolders.SelectedNode) AndAlso GalleryView = GalleryPresentationView.ClassicView Then
                ShowPresentation(trvFolders.SelectedNode.Tag.ToString)
            End If
            Me.Focus()
        Catch ex As Exception
        End Try
    End Sub

    Private Sub rtlPnlTiles_SizeChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rtlPnlTiles.SizeChanged
    End Sub

    Private Sub RtlPnlTileBase_SizeChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles RtlPnlTileBase.SizeChanged
        ResizeTilePanel = True
    End Sub

    Private Sub frmGallery_LocationChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.LocationChanged
    End Sub

    Private Sub tsmItemEditIcon_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsmItemEditIcon.Click
        Dim objThumbnailViewer As UC.DI_UCThumbnailViewerControl.ThumbnailViewerControl
        ' The shared open-file dialog of the main form is reused. The menu's owner Tag holds the
        ' thumbnail control, and that control's Tag holds the folder path.
        With [Global].goFrmMain.OpenFileDialog1
            .Filter = "Picture files(*.gif)|*.gif| Picture files(*.jpg)|*.jpg"
            .FileName = ""
            .InitialDirectory = gsLastSavedPresentationLocation
            .Multiselect = False
            If .ShowDialog = DialogResult.OK Then
                Dim filePath As String = .FileName
                objThumbnailViewer = CType(CType(sender, ToolStripMenuItem).Owner.Tag, DI_UCThumbnailViewerControl.ThumbnailViewerControl)
                Dim dir As System.IO.DirectoryInfo
                Dim fles() As FileInfo
                Try
                    dir = New System.IO.DirectoryInfo(objThumbnailViewer.Tag.ToString)
                    fles = dir.GetFiles
                    For Each fImage As FileInfo In fles
                        ' Deletes every file whose lower-cased base name equals
                        ' GalleryFolderIconFileName, whatever its extension. An old .gif icon is
                        ' therefore removed when a .jpg is chosen.
                        If (Path.GetFileNameWithoutExtension(fImage.FullName).ToLower = GalleryFolderIconFileName) Then
                            System.IO.File.Delete(fImage.FullName)
                        End If
                    Next
                    Dim FolderPath As String = objThumbnailViewer.Tag.ToString
                    ' The new icon is written only after the old ones are deleted, and the
                    ' explorer is then reloaded to show it. Any error along the way is swallowed.
                    SaveImageUsingAspectRatio(FolderPath, filePath)
                    LoadGalleryExplorer()
                Catch ex As Exception
                End Try
            End If
        End With
    End Sub

    Private Sub tsmDeleteIcon_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsmDeleteIcon.Click
        ' Deletes the thumbnail's image file and reloads the explorer. Any error, such as a
        ' missing file, is ignored.
        Dim objThumbnailViewer As UC.DI_UCThumbnailViewerControl.ThumbnailViewerControl = CType(CType(sender, ToolStripMenuItem).Owner.Tag, DI_UCThumbnailViewerControl.ThumbnailViewerControl)
        Dim filePath As String = objThumbnailViewer.ThumbnailImagePath
        Try
            System.IO.File.Delete(filePath)
            LoadGalleryExplorer()
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Unlike the edit item, this does not remove existing icons with other extensions.
    ''' SaveImageUsingAspectRatio replaces only an icon with the same extension as the chosen file.
    ''' </summary>
    Private Sub tsmItemSetIcon_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsmItemSetIcon.Click
        Dim objThumbnailViewer As UC.DI_UCThumbnailViewerControl.ThumbnailViewerControl
        With [Global].goFrmMain.OpenFileDialog1
            .Filter = "Picture files(*.gif)|*.gif| Picture files(*.jpg)|*.jpg"
            .FileName = ""
            .InitialDirectory = gsLastSavedPresentationLocation
            .Multiselect = False
            If .ShowDialog = DialogResult.OK Then
                Dim filePath As String = .FileName
                Dim FolderPath As String
                objThumbnailViewer = CType(CType(sender, ToolStripMenuItem).Owner.Tag, DI_UCThumbnailViewerControl.ThumbnailViewerControl)
                Try
                    FolderPath = objThumbnailViewer.Tag.ToString
                    SaveImageUsingAspectRatio(FolderPath, filePath)
                    LoadGalleryExplorer()
                Catch ex As Exception
                End Try
            End If
        End With

    End Sub

    ''' <summary>
    ''' Fits the image inside the FolderObjectWidth by FolderObjectHeight box while keeping its
    ''' shape. rw is width divided by height. With an 80 by 60 box, a 200 by 100 image (rw 2)
    ''' becomes 80 by 30. A 100 by 200 image (rw 0.5) becomes 40 by 60, and a square image keeps the
    ''' full width. The result is saved in the folder as GalleryFolderIconFileName plus the source
    ''' file's extension.
    ''' </summary>
    Private Sub SaveImageUsingAspectRatio(ByVal FolderPath As String, ByVal ImageFilePath As String)
        Dim objDest As System.Drawing.Image = Nothing
        ' Loaded outside the Try, so an unreadable file throws to the caller before any cleanup is
        ' needed.
        Dim objSource As System.Drawing.Image = System.Drawing.Image.FromFile(ImageFilePath)
        Try
            Dim objWidthDest As Integer = FolderObjectWidth
            Dim objHeightDest As Integer = FolderObjectHeight
            Dim rw As Single = CSng(objSource.Width / objSource.Height)
            If (rw > 1) Then
                objHeightDest = CInt(objHeightDest / rw)
            Else
                objWidthDest = CInt(objWidthDest * rw)
            End If
            objDest = [Global].ScaleByPixels(objSource, objWidthDest, objHeightDest)
            If Not IsNothing(objDest) Then
                If File.Exists(Path.Combine(FolderPath, GalleryFolderIconFileName & Path.GetExtension(ImageFilePath))) Then
                    System.IO.File.Delete(Path.Combine(FolderPath, GalleryFolderIconFileName & Path.GetExtension(ImageFilePath)))
                End If
                objDest.Save(Path.Combine(FolderPath, GalleryFolderIconFileName & Path.GetExtension(ImageFilePath)))
            End If
        Finally
            ' The scaled image is disposed only when it is a different object from the source; the
            ' source is disposed in every case.
            If Not IsNothing(objDest) AndAlso Not objDest Is objSource Then objDest.Dispose()
            objSource.Dispose()
        End Try
    End Sub

    Private Sub picFolderExplToggle_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles picFolderExplToggle.Click
        ' The current explorer selection is read before the reload so it can be restored
        ' afterwards.
        GetSelectedGalleryFldrFromExplorer()
        If ShowGalleryFolderExplorerIconView Then
            ShowGalleryFolderExplorerIconView = False
        Else
            ShowGalleryFolderExplorerIconView = True
        End If
        LoadGalleryExplorer()
        SetSelectedGalleryFldrInExplorer()
    End Sub

    Private Sub picFolderExpClose_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles picFolderExpClose.Click
        ShowHideFolderExplorer()
        ' The BookExplorer toolbar button is unchecked so that it matches the hidden explorer.
        DI5_ToolBar1.Buttons(UC.DI_UCToolbarControl.ButtonTypes.BookExplorer).Checked = False
    End Sub

#End Region

End Class
