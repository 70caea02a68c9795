' Runs the gallery form's toolbar and search actions. It switches among the classic tree, details
' and tile views, and edits, replicates, deletes, save-as-copies or copies to PowerPoint whichever
' presentations the current view has selected. Toolbar clicks arrive at
' DI5_ToolBar1_ButtonClicked, which dispatches to one handler per button. The handlers share form
' state: GalleryView picks which selection getter and panel are used, GalleryPresentaions maps
' keys to presentation paths, and TotalPresentations holds the count shown. Each view switch reads
' the checked items before changing GalleryView, then updates the toolbar buttons, the panel
' visibility and the new view's contents, in that order.
#Region "IMPORTS..."

Imports System.Collections.Generic
Imports System.Data.OleDb
Imports System.Drawing.Printing
Imports System.Security
Imports System.Windows.Forms
Imports System.Threading

Imports System.IO

Imports Microsoft.Office.Core

Imports GaltaRio.Lib.DI_LibBAL
Imports GaltaRio.Lib.DI_LibBAL.Utility
Imports GaltaRio.Lib.DI_LibBAL.UI.Thumbnail
Imports GaltaRio.Lib.DI_LibBAL.UI
Imports GaltaRio.Lib.DI_LibBAL.UI.Presentations.Presentation
Imports GaltaRio.Lib.DI_LibBAL.UI.Presentations.Gallery

Imports GaltaRio.Lib.DI_LibDAL.Connection
Imports GaltaRio.Lib.DI_LibSDMX



#End Region

Partial Public Class frmGallery
    Inherits UC.DI_UCRTLControl.RTLForm


#Region "Variables"




#End Region

#Region "Controls"

#End Region

    ''' <summary>
    ''' Copies a presentation under a name the user picks, copies its thumbnail beside it, and
    ''' adds the copy to the gallery database with the original's user keywords. Returns False
    ''' when the dialog is cancelled or gives no file name, or the workbook cannot be copied.
    ''' </summary>
    Private Function SavePresWithDiffName(ByVal presentationPath As String) As Boolean
        Dim bReturn As Boolean = False
        Dim sSaveFilePath As String = String.Empty
        Dim sPresThumbFilePath As String = String.Empty
        Dim sSavedPresThumbFilePath As String = String.Empty
        Dim dPresType As PresentationType = GaltaRio.Lib.DI_LibBAL.UI.Presentations.Presentation.PresentationType.Unknown
        Dim lgalDB As Search.DBBuild.GalleryDBBuild

        ' The type is read from the original path so the copy's name can be given the same type
        ' suffix after the dialog closes.
        dPresType = GaltaRio.Lib.DI_LibBAL.UI.Presentations.Presentation.GetPresentationType(presentationPath)

        ' The dialog is seeded with the original file name and the gallery folder and only offers
        ' .xls files.
        With [Global].goFrmMain.SaveFileDialog1
            .FileName = Path.GetFileName(presentationPath)
            .OverwritePrompt = True
            .CheckPathExists = True
            .AddExtension = True
            .Filter = "Microsoft Excel Files(*.xls)|*.xls"
            .InitialDirectory = [Global].gsFldrGall

            If .ShowDialog() = DialogResult.OK Then
                If (.FileName.Length > 0) Then
                    sSaveFilePath = .FileName
                End If
            End If
        End With

        ' An empty path means the dialog was cancelled or returned no name, so nothing is copied
        ' and False is returned.
        If Not String.IsNullOrEmpty(sSaveFilePath) AndAlso sSaveFilePath.Length > 0 Then
            ' The type suffix is added after the dialog, so the final name can differ from the one
            ' the dialog confirmed. For example, "Sales.xls" for a graph becomes "Sales
            ' Graph.xls".
            sSaveFilePath = ChkAndAddPresTypeSuffix(sSaveFilePath, dPresType)
            Try
                ' An existing target is not overwritten. "Copy of " is prefixed until the name is
                ' free, e.g. "a.xls", then "Copy of a.xls", then "Copy of Copy of a.xls".
                If (File.Exists(sSaveFilePath)) Then
                    sSaveFilePath = Path.Combine(Path.GetDirectoryName(sSaveFilePath), "Copy of " + Path.GetFileName(sSaveFilePath))
                    While (File.Exists(sSaveFilePath))
                        sSaveFilePath = Path.Combine(Path.GetDirectoryName(sSaveFilePath), "Copy of " + Path.GetFileName(sSaveFilePath))
                    End While
                End If

                ' Any exception from naming or copying returns False before the thumbnail or the
                ' database is touched.
                File.Copy(presentationPath, sSaveFilePath, True)
            Catch ex As Exception
                Return False
            End Try

            ' The thumbnail sits beside its workbook with the same base name and
            ' THUMBNAIL_EXTENSION. A missing thumbnail is skipped, and this copy is outside the
            ' Try, so its exceptions reach the caller.
            sPresThumbFilePath = Path.ChangeExtension(presentationPath, THUMBNAIL_EXTENSION)
            sSavedPresThumbFilePath = Path.ChangeExtension(sSaveFilePath, THUMBNAIL_EXTENSION)

            If File.Exists(sPresThumbFilePath) Then
                File.Copy(sPresThumbFilePath, sSavedPresThumbFilePath, True)
            End If

            lgalDB = New Search.DBBuild.GalleryDBBuild
            lgalDB.GalleryDatabase = GalleryDatabashPath

            Dim strKeywords As String

            ' Keywords are looked up by the original presentation's id, so the new database entry
            ' carries the same user keywords.
            strKeywords = lgalDB.GetUserKeywordsFromDatabase(GetPresId(presentationPath))

            Call lgalDB.AddPresentationToGalleryDatabase(sSaveFilePath, strKeywords, GalleryDatabashPath)


            ' The total is recounted from the database for the last used gallery rather than
            ' incremented.
            TotalPresentations = (BALGallerySearch.GetPresentaionCount(LastUsedGalleryId))
            bReturn = True
        Else
            bReturn = False
        End If

        Return bReturn
    End Function

    ''' <summary>
    ''' Returns the path with " Graph.xls", " Table.xls" or " Map.xls" in place of ".xls" unless the
    ''' name already ends with that suffix or its lower-case form. For any other type the suffix is
    ''' empty, EndsWith("") is True, and the path comes back unchanged.
    ''' </summary>
    Private Function ChkAndAddPresTypeSuffix(ByVal presPath As String, ByVal presType As PresentationType) As String
        Dim sReturnPath As String = String.Empty
        Dim sSuffix As String = String.Empty
        Select Case presType
            Case PresentationType.Graph : sSuffix = "Graph.xls"
            Case PresentationType.Table : sSuffix = "Table.xls"
            Case PresentationType.Map : sSuffix = "Map.xls"
        End Select


        If Not presPath.EndsWith(sSuffix) Then
            If Not presPath.EndsWith(sSuffix.ToLower) Then
                ' Replace is case-sensitive and changes every ".xls" in the file name. A name
                ' without that exact text is returned unchanged.
                sReturnPath = Path.Combine(Path.GetDirectoryName(presPath), Path.GetFileName(presPath).Replace(".xls", " " & sSuffix))
            Else
                sReturnPath = presPath
            End If
        Else
            sReturnPath = presPath
        End If
        Return sReturnPath
    End Function


    Private Sub ShowClassicView()
        ' Runs while GalleryView still names the view being left, before the new view is recorded.
        GetCheckedPresentations()
        GalleryView = GalleryPresentationView.ClassicView

        ' Must follow the GalleryView assignment, because the button states are chosen from it.
        ChkUnchkToolbarBtn()


        Me.rtlPnlTiles.Visible = False
        Me.RtlPnlTileBase.Visible = False
        Me.rtlPnlDetails.Visible = False

        Me.rtlPanelClassicView.BringToFront()
        Me.rtlPanelClassicView.Visible = True
        ' The tree is rebuilt only after its panel is in front and visible.
        RefreshClassicView()

    End Sub

    Private Sub ShowDetailsView()
        GetCheckedPresentations()
        GalleryView = GalleryPresentationView.Details

        ChkUnchkToolbarBtn()


        Me.rtlPnlTiles.Visible = False
        Me.RtlPnlTileBase.Visible = False
        Me.rtlPanelClassicView.Visible = False


        Me.rtlPnlDetails.BringToFront()
        Me.rtlPnlDetails.Visible = True
        RefreshDetailsView()

    End Sub

    Private Sub ShowTilesView()
        ' Called before GalleryView changes, as in the other view switches.
        GetCheckedPresentations()
        GalleryView = GalleryPresentationView.Tiles

        ChkUnchkToolbarBtn()


        Me.rtlPnlDetails.Visible = False
        Me.rtlPanelClassicView.Visible = False

        Me.RtlPnlTileBase.BringToFront()
        Me.RtlPnlTileBase.Visible = True
        ' The tile panel is brought forward after its base panel so it sits above it.
        Me.rtlPnlTiles.BringToFront()
        Me.rtlPnlTiles.Visible = True

        RefreshTileView()

    End Sub

    Private Sub ShowHideFolderExplorer()
        ' Flips the flag, then rebuilds the explorer so the new setting takes effect.
        If ShowGalleryFolderExplorer = True Then
            ShowGalleryFolderExplorer = False
        Else
            ShowGalleryFolderExplorer = True
        End If
        LoadGalleryExplorer()
    End Sub

    Private Sub ChkUnchkToolbarBtn()
        ' Exactly one view button is checked. The folder explorer button is visible only in the
        ' tile view.
        Select Case GalleryView
            Case GalleryPresentationView.ClassicView
                Me.DI5_ToolBar1.Buttons(UC.DI_UCToolbarControl.ButtonTypes.btnClassic).Checked = True
                Me.DI5_ToolBar1.Buttons(UC.DI_UCToolbarControl.ButtonTypes.btnDetail).Checked = False
                Me.DI5_ToolBar1.Buttons(UC.DI_UCToolbarControl.ButtonTypes.btnTile).Checked = False
                Me.DI5_ToolBar1.Buttons(UC.DI_UCToolbarControl.ButtonTypes.btnFolderExplorer).Visible = False
            Case GalleryPresentationView.Details
                Me.DI5_ToolBar1.Buttons(UC.DI_UCToolbarControl.ButtonTypes.btnClassic).Checked = False
                Me.DI5_ToolBar1.Buttons(UC.DI_UCToolbarControl.ButtonTypes.btnDetail).Checked = True
                Me.DI5_ToolBar1.Buttons(UC.DI_UCToolbarControl.ButtonTypes.btnTile).Checked = False
                Me.DI5_ToolBar1.Buttons(UC.DI_UCToolbarControl.ButtonTypes.btnFolderExplorer).Visible = False
            Case GalleryPresentationView.Tiles
                Me.DI5_ToolBar1.Buttons(UC.DI_UCToolbarControl.ButtonTypes.btnClassic).Checked = False
                Me.DI5_ToolBar1.Buttons(UC.DI_UCToolbarControl.ButtonTypes.btnDetail).Checked = False
                Me.DI5_ToolBar1.Buttons(UC.DI_UCToolbarControl.ButtonTypes.btnTile).Checked = True
                Me.DI5_ToolBar1.Buttons(UC.DI_UCToolbarControl.ButtonTypes.btnFolderExplorer).Visible = True
        End Select
    End Sub

    Private Sub GalleryEdit()
        Dim strPresentationPath As String = String.Empty
        Dim alSelPresetntation As ArrayList

        ' Each view keeps its selection differently, so the getter is chosen by GalleryView.
        Select Case GalleryView
            Case GalleryPresentationView.ClassicView

                alSelPresetntation = GetAllCheckedPresentationFromClassicView()
            Case GalleryPresentationView.Details

                alSelPresetntation = GetSelectedPresentationPathFromDetailView()
            Case GalleryPresentationView.Tiles

                alSelPresetntation = GetSelectedPresentationPathFormTileView()
        End Select


        ' With several selected, a warning is shown and the path stays empty, so nothing opens.
        ' With none selected, nothing happens and no message is shown.
        If alSelPresetntation.Count > 0 Then
            If alSelPresetntation.Count > 1 Then
                UC.DI_UCMessageBoxControl.MessageBoxControl.ShowMsg(UC.DI_UCMessageBoxControl.DIMessage.Gallery_Messages_Select_Single_Presentation, UC.DI_UCMessageBoxControl.Msg_IconType.Warning, UC.DI_UCMessageBoxControl.Msg_ButtonType.MsgButton_OK)
            Else
                strPresentationPath = (alSelPresetntation.Item(0)).ToString

            End If
        End If

        ' The file must still exist on disk before it is opened for editing.
        If Not String.IsNullOrEmpty(strPresentationPath) AndAlso File.Exists(strPresentationPath) Then
            PresentaionEdit(strPresentationPath)
        End If

    End Sub

    Private Sub PresentaionEdit(ByVal presentationPath As String)
        ' An empty or missing path shows the no-selection warning instead of opening.
        If Not String.IsNullOrEmpty(presentationPath) AndAlso File.Exists(presentationPath) Then
            OpenPresentaionForEdit(presentationPath)
        Else
            UC.DI_UCMessageBoxControl.MessageBoxControl.ShowMsg(UC.DI_UCMessageBoxControl.DIMessage.NoPresentationSelected, UC.DI_UCMessageBoxControl.Msg_IconType.Warning, UC.DI_UCMessageBoxControl.Msg_ButtonType.MsgButton_OK)
        End If
    End Sub

    Private Sub GalleryReplicate()
        Dim strPresentationPath As String = String.Empty
        Dim alSelPresetntation As ArrayList

        Select Case GalleryView
            Case GalleryPresentationView.ClassicView

                alSelPresetntation = GetAllCheckedPresentationFromClassicView()
            Case GalleryPresentationView.Details

                alSelPresetntation = GetSelectedPresentationPathFromDetailView()
            Case GalleryPresentationView.Tiles

                alSelPresetntation = GetSelectedPresentationPathFormTileView()
        End Select


        If alSelPresetntation.Count > 0 Then
            ' Unlike GalleryEdit, this exits at once after warning about a multiple selection.
            If alSelPresetntation.Count > 1 Then
                UC.DI_UCMessageBoxControl.MessageBoxControl.ShowMsg(UC.DI_UCMessageBoxControl.DIMessage.Gallery_Messages_Select_Single_Presentation, UC.DI_UCMessageBoxControl.Msg_IconType.Warning, UC.DI_UCMessageBoxControl.Msg_ButtonType.MsgButton_OK)
                Exit Sub
            Else
                strPresentationPath = (alSelPresetntation.Item(0)).ToString

            End If
        End If

        ' No file-existence check here; ReplicatePresentation checks the path itself.
        If Not String.IsNullOrEmpty(strPresentationPath) Then
            ReplicatePresentation(strPresentationPath)
        End If
    End Sub

    ''' <summary>
    ''' Returns True when the presentation's connection validates or the user accepts the
    ''' database change dialog. An exception returns False, so the caller does not go on
    ''' with whatever connection moDatabaseChange holds.
    ''' </summary>
    Private Function CheckForPresentationConnection(ByVal presentationFilePath As String) As Boolean
        Dim bConnReturn As Boolean = False

        Try
            ' When validation fails, the database change dialog gets the file path and the user's
            ' choice decides the result. When it succeeds, the dialog object is loaded with the
            ' global connection, queries and preferences. Either way, ReplicatePresentation reads
            ' its connection from moDatabaseChange.
            If Not ValidateConnection(goDIConnection, presentationFilePath, [Global].goUserPreference.General.ShowExcel) Then
                moDatabaseChange.PresentationFilenamewithPath = presentationFilePath
                If moDatabaseChange.ShowDialog() = DialogResult.OK Then
                    bConnReturn = True
                End If
            Else
                moDatabaseChange.DbConnection = [Global].goDIConnection
                moDatabaseChange.DbQuery = [Global].goDIQueries
                moDatabaseChange.DbUserPreference = [Global].goUserPreference
                bConnReturn = True
            End If
        Catch ex As Exception
            bConnReturn = False
        End Try

        Return bConnReturn
    End Function

    Private Sub ReplicatePresentation(ByVal SelectedPresentaionForRefresh As String)
        ' Only paths ending in ".xls", compared case-sensitively, are replicated. Other gallery
        ' items such as videos and books get the no-selection warning.
        If Not String.IsNullOrEmpty(SelectedPresentaionForRefresh) AndAlso SelectedPresentaionForRefresh.EndsWith(".xls") Then
            If CheckForPresentationConnection(SelectedPresentaionForRefresh) Then
                ' Memory is flushed before a new refresh form is built.
                GaltaRio.Lib.DI_LibExcel.MemoryManagement.FlushMemory()
                PresentationRefresh = New frmPresentationRefresh
                PresentationRefresh.Owner = Me
                ' Connection and queries come from moDatabaseChange, filled by
                ' CheckForPresentationConnection, whether the original connection validated or the
                ' user chose another.
                PresentationRefresh.DbConnection = moDatabaseChange.DbConnection
                PresentationRefresh.DbQuery = moDatabaseChange.DbQuery
                ' Replicated output goes to the gallery folder, and the refresh runs in gallery
                ' mode.
                PresentationRefresh.OutputFolderPath = gsFldrGall
                PresentationRefresh.FilePath = SelectedPresentaionForRefresh
                PresentationRefresh.RefreshFileType = ReplicateType.Gallery
                ' Excel is closed before the refresh form opens; in Classic view the workbook
                ' embedded in the main form's panel is closed as well. The refresh form is
                ' modal: under Mono a form shown modeless from this modal window never gets
                ' the focus, so its lists could not be dropped down.
                CloseExcel()
                If GalleryView = GalleryPresentationView.ClassicView Then
                    goExcel.CloseWorkbook()
                    goExcel.CloseExcelApplication(goFrmMain.pnlExcelParent.Handle)
                End If
                PresentationRefresh.ShowDialog()
            End If
        Else
            UC.DI_UCMessageBoxControl.MessageBoxControl.ShowMsg(UC.DI_UCMessageBoxControl.DIMessage.NoPresentationSelected, UC.DI_UCMessageBoxControl.Msg_IconType.Warning, UC.DI_UCMessageBoxControl.Msg_ButtonType.MsgButton_OK)
        End If
    End Sub

    Private Sub GalleryDelete()
        ' The toolbar is re-enabled or disabled after deletion because the selection and item
        ' count have changed.
        DeleteGalleryPresentations()
        EnabledDisabledToolbar()
    End Sub

    Private Sub DeleteGalleryPresentations()

        Dim alCheckedPres As ArrayList = GetSelectedPresentaion()

        If alCheckedPres.Count > 0 Then
            Dim strPresentaion As String
            ' Nothing is deleted unless the user answers Yes.
            If UC.DI_UCMessageBoxControl.MessageBoxControl.ShowMsg(UC.DI_UCMessageBoxControl.DIMessage.DeleteGalleryPresentation, UC.DI_UCMessageBoxControl.Msg_IconType.Question, UC.DI_UCMessageBoxControl.Msg_ButtonType.MsgButton_YesNo) = UC.DI_UCMessageBoxControl.Msg_Buttons.Yes Then
                Try
                    [Global].goWaitControl.ShowWaitAnimator()
                    For Each strPresentaion In alCheckedPres
                        ' TotalPresentations drops only when an entry actually left
                        ' GalleryPresentaions. A workbook whose deletion fails keeps both its
                        ' entry and the count. An exception stops the remaining deletions, but the
                        ' animator is still hidden and the result and view are still refreshed.
                        Dim iCountBefore As Integer = GalleryPresentaions.Count
                        DeleteIndividualPres(strPresentaion)
                        If GalleryPresentaions.Count < iCountBefore Then
                            TotalPresentations = TotalPresentations - 1
                        End If

                    Next
                Catch ex As Exception

                Finally
                    [Global].goWaitControl.HideWaitAnimator()
                End Try
                SetSearchResult()
                RefreshView()

            End If
        End If

    End Sub

    Private Sub DeleteIndividualPres(ByVal presentaionPath As String)
        ' A workbook leaves the in-memory list only when DeletePresentation reports success.
        ' Videos and books leave it after their database call regardless of outcome. Any other
        ' path is left untouched.
        If presentaionPath.EndsWith(".xls") Then
            If DeletePresentation(presentaionPath) Then
                RemovePresentaionDetails(presentaionPath)
            End If
        Else
            If IsDIVideo(presentaionPath) Then
                DeleteDIVideoFromGallery(presentaionPath)
                RemovePresentaionDetails(presentaionPath)
                Return
            ElseIf IsDIBook(presentaionPath) Then
                DeleteDIBookFromGallery(presentaionPath)
                RemovePresentaionDetails(presentaionPath)
                Return
            End If
        End If

    End Sub

    Private Sub RemovePresentaionDetails(ByVal presentaionPath As String)

        ' Only the first entry with a matching path is removed. Exit For is needed because
        ' removing from a Dictionary invalidates its enumerator, and the next loop step would
        ' throw.
        For Each kP As KeyValuePair(Of Integer, String) In GalleryPresentaions
            If kP.Value = presentaionPath Then
                GalleryPresentaions.Remove(kP.Key)
                Exit For
            End If
        Next
        ' The search result count is reset to whatever remains in the list.
        SearchResultCount = GalleryPresentaions.Count
    End Sub


    Private Sub DeleteDIBookFromGallery(ByVal presentaionPath As String)

        ' The database builder is created on first use and then shared by book and video
        ' deletions.
        If IsNothing(GalleryDbBuild) Then
            GalleryDbBuild = New Search.DBBuild.GalleryDBBuild(GalleryDatabashPath)
        End If
        ' The gallery is identified by the text shown in the gallery combo box.
        GalleryDbBuild.DeleteDiBookFromGalleryDatabase(presentaionPath, CStr(cboGallery.Text))

    End Sub

    Private Sub DeleteDIVideoFromGallery(ByVal presentaionPath As String)

        If IsNothing(GalleryDbBuild) Then
            GalleryDbBuild = New Search.DBBuild.GalleryDBBuild(GalleryDatabashPath)

        End If
        GalleryDbBuild.DeleteDiVideoFromGalleryDatabase(presentaionPath, CStr(cboGallery.Text))

    End Sub


    Private Sub GalleryCopyToPPt()
        ' The thread culture is switched to en-US for the PowerPoint work and restored in Finally,
        ' including after the early Exit Sub for an empty selection.
        Dim loCulture As System.Globalization.CultureInfo = System.Threading.Thread.CurrentThread.CurrentCulture

        System.Threading.Thread.CurrentThread.CurrentCulture = New System.Globalization.CultureInfo("en-US")

        Try

            If GetSelectedPresentaion.Count = 0 Then
                Exit Sub
            End If

            ' Map layout counters are reset before each copy run.
            MapShapeCount = 0
            LegendWidth = 0
            InsetHeight = 0

            If mbShowPPT = False Then
                ' If PowerPoint cannot be started, the copy is abandoned.
                If ShowPPT() = False Then Exit Sub

                moPPT.PowerPointApp.Visible = MsoTriState.msoTrue

                mbShowPPT = False
            End If

            CopyPres()


            ' The folder is read from the active presentation before moPPT.Close, which saves the
            ' slide show; Explorer is started after it, so a failed start loses no slides.
            Dim sPPTFolder As String = Path.GetDirectoryName(moPPT.PowerPointApp.ActivePresentation.FullName)
            moPPT.Close()
            System.Diagnostics.Process.Start("explorer.exe", sPPTFolder)
        Catch ex As Exception

        Finally
            System.Threading.Thread.CurrentThread.CurrentCulture = loCulture
        End Try

        ' Focus returns to the gallery after PowerPoint and Explorer have opened, even when an
        ' exception was swallowed above.
        Me.Activate()

    End Sub

    Private Sub SaveAs()
        Dim strPresentationPath As String = String.Empty
        ' Exactly one selection is required. Several selected shows the no-selection warning and
        ' leaves the path empty.
        If GetSelectedPresentaion.Count > 0 Then
            If GetSelectedPresentaion.Count = 1 Then
                strPresentationPath = GetSelectedPresentaion(0).ToString
            Else
                UC.DI_UCMessageBoxControl.MessageBoxControl.ShowMsg(UC.DI_UCMessageBoxControl.DIMessage.NoPresentationSelected, UC.DI_UCMessageBoxControl.Msg_IconType.Warning, UC.DI_UCMessageBoxControl.Msg_ButtonType.MsgButton_OK)
            End If
        End If

        If Not String.IsNullOrEmpty(strPresentationPath) Then
            PresentaionSaveAs(strPresentationPath)
        End If
    End Sub

    Private Sub PresentaionSaveAs(ByVal PresentationPath As String)
        ' Runs only when the copy succeeded. With an empty search box a full search is run again;
        ' otherwise the total is recounted and the view refreshed without repeating the current
        ' search.
        If SavePresWithDiffName(PresentationPath) Then
            Try
                [Global].goWaitControl.ShowWaitAnimator()
                If (searchControl.SearchText = String.Empty) Then
                    PerformSearch()
                Else
                    TotalPresentations = (BALGallerySearch.GetPresentaionCount(LastUsedGalleryId))
                    RefreshView()
                End If
            Catch ex As Exception

            Finally
                [Global].goWaitControl.HideWaitAnimator()
            End Try
        End If
    End Sub


    Private Sub DI5_ToolBar1_ButtonClicked(ByVal ButtonType As UC.DI_UCToolbarControl.ButtonTypes) Handles DI5_ToolBar1.ButtonClicked
        ' The clip gallery button is matched but does nothing.
        Select Case ButtonType
            Case UC.DI_UCToolbarControl.ButtonTypes.btnTile
                ShowTilesView()
            Case UC.DI_UCToolbarControl.ButtonTypes.btnDetail
                ShowDetailsView()
            Case UC.DI_UCToolbarControl.ButtonTypes.btnClassic
                ShowClassicView()
            Case UC.DI_UCToolbarControl.ButtonTypes.btnReplicate
                GalleryReplicate()
            Case UC.DI_UCToolbarControl.ButtonTypes.btnEdit
                GalleryEdit()



            Case UC.DI_UCToolbarControl.ButtonTypes.btnSaveas
                SaveAs()
            Case UC.DI_UCToolbarControl.ButtonTypes.btnDelete
                GalleryDelete()
            Case UC.DI_UCToolbarControl.ButtonTypes.btnCopyToPPt
                GalleryCopyToPPt()
            Case UC.DI_UCToolbarControl.ButtonTypes.btnAdd
                ImportPresToDatabase()
            Case UC.DI_UCToolbarControl.ButtonTypes.btnSidebar 'move to sidebar stamp button in gallery Edit
                MoveToSidebar()
            Case UC.DI_UCToolbarControl.ButtonTypes.btnPublish
                PublishPresentations()
            Case UC.DI_UCToolbarControl.ButtonTypes.btnClipGallery

            Case UC.DI_UCToolbarControl.ButtonTypes.btnFolderExplorer
                ShowHideFolderExplorer()
        End Select
    End Sub

    Private Sub searchControl_AdvanceSearchClicked() Handles searchControl.AdvanceSearchClicked

        ' The logo image is loaded from the gallery image folder each time the advanced panel
        ' opens.
        picAdvLogo.ImageLocation = Path.Combine(GallleryImageFolderPath, LOGO_IMAGE)

        If GalleryView = GalleryPresentationView.Tiles Then
            rtlPnlTiles.Controls.Add(pnlAdvanced)
            ' The advanced panel is moved into the current view's panel and centred horizontally.
            ' For example, a panel width of 800 and a pnlAdvanced width of 400 give Left = 200.
            pnlAdvanced.Left = (rtlPnlTiles.Width - pnlAdvanced.Width) / 2
        ElseIf GalleryView = GalleryPresentationView.ClassicView Then
            rtlPanelClassicView.Controls.Add(pnlAdvanced)
            pnlAdvanced.Left = (rtlPanelClassicView.Width - pnlAdvanced.Width) / 2
        ElseIf GalleryView = GalleryPresentationView.Details Then
            rtlPnlDetails.Controls.Add(pnlAdvanced)
            pnlAdvanced.Left = (rtlPnlDetails.Width - pnlAdvanced.Width) / 2
        End If

        pnlAdvanced.BringToFront()
        pnlAdvanced.Visible = True
    End Sub

    Private Sub searchControl_SearchIconClicked(ByVal SearchText As String) Handles searchControl.SearchIconClicked
        PerformSearch()

    End Sub

    Private Sub searchControl_SearchCancelIconClicked() Handles searchControl.SearchCancelIconClicked
        ' The wait animator surrounds only the clearing of the search, not any dialogs.
        goWaitControl.ShowWaitAnimator()
        ClearSearchResult()
        goWaitControl.HideWaitAnimator()
    End Sub

    Private Sub ClearSearchResult()
        ' Any open workbook is closed before the search object is created on first use, the total
        ' is recounted and an unfiltered search runs.
        CloseExcel()
        If IsNothing(BALGallerySearch) Then
            BALGallerySearch = New Search.Search.GallerySearch(GalleryDatabashPath)
        End If
        TotalPresentations = (BALGallerySearch.GetPresentaionCount(LastUsedGalleryId))
        PerformSearch()

    End Sub

    Private Sub searchControl_SearchTextBoxKeyDown(ByVal SearchText As String) Handles searchControl.SearchTextBoxKeyDown
        ' Each key event reruns the search while the wait animator is shown.
        goWaitControl.ShowWaitAnimator()
        PerformSearch()
        goWaitControl.HideWaitAnimator()
    End Sub


    Private Sub searchControl_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles searchControl.Load

    End Sub


#Region "GalleryView ClassicView"
    Private Sub RefreshClassicView()
        Dim loFolderNode As TreeNode
        Dim iMinCheckedNo As Integer = 0
        ' Toolbar state is set and the tree is emptied before the nodes are rebuilt.
        EnabledDisabledToolbar()
        trvFolders.Nodes.Clear()

        Try
            ' Any open workbook is closed first. Without the Excel display, the in-process
            ' spreadsheet is closed under its lock. With it, the embedded Excel application is
            ' shut down, closing its workbook first when one is open.
            If goUserPreference.General.ShowExcel = False Then
                moSpreadSheet.GetLock()
                If Not IsNothing(moSpreadSheet.ActiveWorkbook) Then
                    moSpreadSheet.ActiveWorkbook.Close()
                End If
                moSpreadSheet.ReleaseLock()
            Else
                If Not IsNothing(goExcel) AndAlso Not IsNothing(goExcel.ExcelApp) AndAlso goExcel.ExcelApp.Workbooks.Count > 0 Then
                    goExcel.CloseWorkbook()
                    goExcel.CloseExcelApplication(goFrmMain.pnlExcelParent.Handle)
                ElseIf Not IsNothing(goExcel) AndAlso Not IsNothing(goExcel.ExcelApp) Then
                    goExcel.CloseExcelApplication(goFrmMain.pnlExcelParent.Handle)
                End If
            End If
            ' One node per presentation shows the file name without its extension, and the Tag
            ' keeps the full path for later lookups.
            For Each kP As KeyValuePair(Of Integer, String) In GalleryPresentaions
                loFolderNode = New TreeNode
                loFolderNode.Text = Path.GetFileNameWithoutExtension(kP.Value)
                loFolderNode.Tag = kP.Value
                ' Previously checked paths are re-checked. iMinCheckedNo takes the key of the
                ' checked item only when exactly one is checked; otherwise it stays 0.
                If CheckedPresentations.Count > 0 And CheckedPresentations.Contains(loFolderNode.Tag) Then
                    loFolderNode.Checked = True
                    If CheckedPresentations.Count = 1 Then
                        If iMinCheckedNo = 0 Then
                            iMinCheckedNo = kP.Key
                        End If
                    End If
                End If

                loFolderNode.ImageIndex = 24
                loFolderNode.SelectedImageIndex = 24
                trvFolders.Nodes.Add(loFolderNode)

            Next

            Try
                If GalleryPresentaions.Count > 0 Then
                    Try
                        ' Selects the single checked item, or else the entry with key 0. If key 0
                        ' is absent, Item throws and the first node is selected instead.
                        SetSelectedNode(GalleryPresentaions.Item(iMinCheckedNo))
                    Catch ex As Exception
                        trvFolders.SelectedNode = trvFolders.Nodes(0)
                    End Try
                Else
                    ' With an empty list, the Excel panel is hidden and its header label is
                    ' cleared.
                    If pnlExlApp.Visible = True Then
                        pnlExlApp.Visible = False
                    End If
                    SetLabelPanel(lblPanExlHeader, "", "")
                End If
            Catch ex As Exception

            End Try
        Catch ex As Exception

        End Try
        ' The search result is updated even when an exception above was swallowed.
        SetSearchResult()

    End Sub

#End Region


End Class
