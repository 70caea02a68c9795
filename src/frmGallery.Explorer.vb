' Builds and drives the gallery form's folder explorer and its presentation views.
' LoadGalleryExplorer reads the gallery list from the database and fills the explorer panel in one
' of two layouts: one thumbnail control for each folder that still exists, stacked vertically, or
' a single flat TreeView. Clicking a folder in either layout writes its path into cboGallery. The
' selection helpers turn whatever is checked or selected in the current classic, details or tile
' view into presentation paths, which GetCheckedPresNIds maps to numeric IDs through
' GalleryPresentaions. Editing a presentation writes it to an XML file under the stock Temp
' folder, hides this form while the matching wizard runs modally, and shows the form again
' depending on the dialog result.
Imports GaltaRio.UC.DI_UCToolbarControl
Imports GaltaRio.UC.DI_UCThumbnailViewerControl
Imports GaltaRio.UC.DI_UCMessageBoxControl
Imports GaltaRio.Lib.DI_LibBAL.UI
Imports GaltaRio.Lib.DI_LibBAL.UI.Presentations
Imports GaltaRio.Lib.DI_LibBAL.UI.Presentations.Report
Imports GaltaRio.Lib.DI_LibBAL.UI.Presentations.Gallery
Imports GaltaRio.Lib.DI_LibBAL.UI.Presentations.Gallery.Folder
Imports GaltaRio.Lib.DI_LibBAL.UI.Presentations.Gallery.Search.Search

Partial Public Class frmGallery
    Inherits GaltaRio.UC.DI_UCRTLControl.RTLForm

#Region "Private Variables"

    'To store all the gallery created by user

    'width for single folder object in Folder Explorer

#End Region

#Region "Private Methods"

    ''' <summary>
    ''' Rebuilds the explorer panel from scratch on each call. With the explorer enabled it clears
    ''' rtlpnlTileExplorer and, depending on ShowGalleryFolderExplorerIconView, adds either
    ''' thumbnail tiles or one TreeView. With it disabled it only hides the panel and its splitter.
    ''' Rows whose folder path (column 1) no longer exists on disk are skipped in both layouts.
    ''' </summary>
    Private Sub LoadGalleryExplorer()

        ' Centres a tile of FolderObjectWidth horizontally, shifted 5 px left. Example: panel
        ' width 200 and FolderObjectWidth 150 give (50 / 2) - 5 = 20. The division yields a Double
        ' and CInt rounds halves to even, so width 201 gives 20.5, which becomes 20.
        Dim X As Integer = CInt(((rtlpnlTileExplorer.Width - FolderObjectWidth) / 2) - 5)
        ' Top of the first tile; it grows after each tile is placed.
        Dim Y As Integer = 10

        Dim sGalleryFolderImagePath As String = String.Empty
        Dim sGalleryFolderText As String = String.Empty

        rtlpnlTileExplorerParent.BackColor = Color.White

        Dim dtblGalleryFolders As DataTable

        If ShowGalleryFolderExplorer Then
            dtblGalleryFolders = BALGallerySearch.GetAllGalleryFromDB()

            If ShowGalleryFolderExplorerIconView Then

                ' Disposes the first TreeView found and then stops, because the For Each must not
                ' go on over a collection that the disposal has just changed.
                For Each cntrl As Control In rtlpnlTileExplorer.Controls
                    If TypeOf cntrl Is TreeView Then
                        cntrl.Dispose()
                        Exit For
                    End If
                Next

                ' Disposing a child removes it from its parent's Controls, so Count drops on each
                ' pass and the loop ends with the panel empty.
                While rtlpnlTileExplorer.Controls.Count > 0
                    rtlpnlTileExplorer.Controls(0).Dispose()
                End While

                picFolderExplToggle.Image = My.Resources.icon_view

                ' Column 0 becomes part of the control Name, which later tells tiles apart. Column
                ' 1 is the folder path kept in Tag. Column 2 is read as a Boolean that decides the
                ' caption style.
                For Each dr As DataRow In dtblGalleryFolders.Rows
                    If System.IO.Directory.Exists(Convert.ToString(dr(1))) Then
                        ' Reset for each row so that a previous folder's icon path is never
                        ' carried over.
                        sGalleryFolderImagePath = String.Empty
                        Dim ctrlGalleryFolderIcon As ThumbnailViewerControl = New ThumbnailViewerControl()
                        ctrlGalleryFolderIcon.ShowCheckBox = False

                        ctrlGalleryFolderIcon.Name = "pic" & Convert.ToString(dr(0)) 'disply name
                        ctrlGalleryFolderIcon.Tag = Convert.ToString(dr(1)) 'path

                        ctrlGalleryFolderIcon.Top = Y
                        ctrlGalleryFolderIcon.Left = X

                        ctrlGalleryFolderIcon.Cursor = Cursors.Hand
                        AddHandler ctrlGalleryFolderIcon.ThumbnailViewer_Clicked, AddressOf GalleryFolderClicked
                        AddHandler ctrlGalleryFolderIcon.ThumbnailViewer_RightClicked, AddressOf ShowGalleryFolderSetIconMenu

                        Dim objDir As New System.IO.DirectoryInfo(Convert.ToString(dr(1)))
                        sGalleryFolderText = objDir.Name

                        Dim fleInfo As System.IO.FileInfo

                        Dim childFiles As System.IO.FileInfo() = objDir.GetFiles()

                        Dim flCount As Integer
                        ' Takes the first file in the folder whose lower-cased name starts with
                        ' GalleryFolderIconFileName. Only the file name is lower-cased, so the
                        ' prefix matches only if it is itself lower case.
                        For flCount = 0 To childFiles.Length - 1
                            fleInfo = childFiles(flCount)

                            If fleInfo.Name.ToLower.StartsWith(GalleryFolderIconFileName) Then
                                sGalleryFolderImagePath = fleInfo.FullName
                                Exit For
                            End If
                        Next flCount

                        'if default image does not exists
                        If String.IsNullOrEmpty(sGalleryFolderImagePath) AndAlso System.IO.File.Exists(DefaultGalleryFolderImagePath) Then
                            ' The folder has no icon file, so the shared default image, copied
                            ' into the stock Temp folder, is used instead.
                            sGalleryFolderImagePath = SetDefaultGalleryFolderImage()
                        End If

                        ctrlGalleryFolderIcon.IsGalleryFolderThumbnail = True

                        ' The image is loaded only to size the tile and is disposed straight
                        ' after, which releases the file that Image.FromFile holds open.
                        Dim picThumbnail As Image = Image.FromFile(sGalleryFolderImagePath)

                        ' Example: a 100 x 100 thumbnail gives a 115 x 125 tile, and Y then moves
                        ' 135 down, leaving 10 px between tiles.
                        ctrlGalleryFolderIcon.ThumbnailViewerSize = New Size((picThumbnail.Width + 15), (picThumbnail.Height + 25))

                        ctrlGalleryFolderIcon.ThumbnailBtnSize = New Size((picThumbnail.Width + 15), (picThumbnail.Height + 25))

                        Y = Y + picThumbnail.Height + 35

                        picThumbnail.Dispose()

                        ' Column 2 is passed through as the third argument and, when True, also
                        ' makes the caption bold.
                        If Convert.ToBoolean(dr(2)) Then
                            ctrlGalleryFolderIcon.LoadThumbnailViewerControl(sGalleryFolderImagePath, sGalleryFolderText, True)
                            ctrlGalleryFolderIcon.ShowThumbnailTextInBold = True
                        Else
                            ctrlGalleryFolderIcon.LoadThumbnailViewerControl(sGalleryFolderImagePath, sGalleryFolderText, False)
                        End If
                        rtlpnlTileExplorer.Controls.Add(ctrlGalleryFolderIcon)
                    End If
                Next dr
            Else

                ' Tree layout: empties the panel the same way, then shows the list-view toggle
                ' image.
                While rtlpnlTileExplorer.Controls.Count > 0
                    rtlpnlTileExplorer.Controls(0).Dispose()
                End While
                picFolderExplToggle.Image = My.Resources.list_view

                ' Builds a flat list in which each existing gallery folder becomes a root node
                ' showing the folder name, with its full path in Tag for Trv_AfterSelect.
                Dim trvListIcon As New TreeView
                trvListIcon.Dock = DockStyle.Fill
                trvListIcon.Cursor = Cursors.Hand
                'BorderStyle-Do not show the Leaf (+) in TreeView
                For Each dr As DataRow In dtblGalleryFolders.Rows
                    If System.IO.Directory.Exists(Convert.ToString(dr(1))) Then
                        Dim trvNode As New TreeNode
                        Dim objDir As New System.IO.DirectoryInfo(Convert.ToString(dr(1)))
                        trvNode.Text = objDir.Name
                        trvNode.Tag = Convert.ToString(dr(1))

                        trvNode.ImageIndex = ToolBarIconTypes.frmGalleryTab 'fro Icon Image
                        trvNode.SelectedImageIndex = ToolBarIconTypes.frmGalleryTab

                        trvListIcon.Nodes.Add(trvNode)
                    End If
                Next dr
                trvListIcon.Top = 10
                trvListIcon.Left = 10
                trvListIcon.BorderStyle = BorderStyle.None
                trvListIcon.ShowLines = False
                trvListIcon.ShowRootLines = False
                AddHandler trvListIcon.AfterSelect, AddressOf Trv_AfterSelect
                rtlpnlTileExplorer.Controls.Add(trvListIcon)
            End If
            ' ResizeTilePanel is True only while the panel and splitter visibility change, and is
            ' cleared right after.
            ResizeTilePanel = True
            rtlpnlTileExplorerParent.Visible = True
            SplitterRtlTileView.Visible = True
            ResizeTilePanel = False
        Else
            ResizeTilePanel = True
            rtlpnlTileExplorerParent.Visible = False
            SplitterRtlTileView.Visible = False
            ResizeTilePanel = False
        End If

    End Sub

    ''' <summary>
    ''' Returns the path of a copy of DefaultGalleryFolderImagePath kept at
    ''' gsFldrStock\Temp\&lt;same file name&gt;. The copy is made only when that file is absent, and
    ''' a failed copy is ignored. The file attributes are reset to Normal on every call, which
    ''' clears flags such as read-only.
    ''' </summary>
    Private Function SetDefaultGalleryFolderImage() As String
        Dim sDefaultImage As String

        sDefaultImage = System.IO.Path.Combine(System.IO.Path.Combine(gsFldrStock, "Temp"), System.IO.Path.GetFileName(DefaultGalleryFolderImagePath))

        If Not System.IO.File.Exists(sDefaultImage) Then
            Try
                System.IO.File.Copy(DefaultGalleryFolderImagePath, sDefaultImage, True)
            Catch ex As Exception
            End Try
        End If
        System.IO.File.SetAttributes(sDefaultImage, IO.FileAttributes.Normal)

        Return sDefaultImage
    End Function

    ''' <summary>
    ''' Handles selection in the tree layout. The node's Tag, the full folder path, is written into
    ''' cboGallery, and then the nodes are recoloured by hand. Matching is by node Text, the folder
    ''' name, so every root node with that name gets the highlight and all others get white and
    ''' black. Any error during recolouring is ignored.
    ''' </summary>
    Private Sub Trv_AfterSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs)

        Dim nodOrig As TreeNode = e.Node
        Dim sColName As String = Convert.ToString(nodOrig.Tag)
        cboGallery.Text = sColName

        Try
            For Each trvNode As TreeNode In CType(sender, TreeView).Nodes
                If trvNode.Text = nodOrig.Text Then
                    trvNode.BackColor = Color.FromKnownColor(KnownColor.Highlight)
                    trvNode.ForeColor = Color.FromKnownColor(KnownColor.White)
                Else
                    trvNode.BackColor = Color.FromKnownColor(KnownColor.White)
                    trvNode.ForeColor = Color.FromKnownColor(KnownColor.Black)
                End If
            Next
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Click handler for a folder tile. It clears the selection, bold text and selected view on
    ''' every other tile, compared by Name, which carries the gallery's column 0 value. It then
    ''' selects and bolds the clicked tile and writes its Tag, the folder path, into cboGallery.
    ''' </summary>
    Private Sub GalleryFolderClicked(ByVal sender As Object)

        Dim ctrlGalleryFolder As Control
        For Each ctrlGalleryFolder In rtlpnlTileExplorer.Controls
            If TypeOf ctrlGalleryFolder Is ThumbnailViewerControl Then
                If CType(ctrlGalleryFolder, ThumbnailViewerControl).Name <> CType(sender, ThumbnailViewerControl).Name Then
                    CType(ctrlGalleryFolder, ThumbnailViewerControl).ThumbnailSelected = False
                    CType(ctrlGalleryFolder, ThumbnailViewerControl).ShowThumbnailTextInBold = False
                    CType(ctrlGalleryFolder, ThumbnailViewerControl).ClearSelectedView()
                End If
            End If
        Next

        CType(sender, ThumbnailViewerControl).ThumbnailSelected = True
        CType(sender, ThumbnailViewerControl).ShowThumbnailTextInBold = True

        Dim sColName As String = Convert.ToString(CType(sender, ThumbnailViewerControl).Tag)
        cboGallery.Text = sColName

    End Sub

    ''' <summary>
    ''' Right-click handler for a folder tile. A tile whose image path contains
    ''' GalleryFolderIconFileName is showing a custom folder icon and gets the edit/delete menu; any
    ''' other tile gets the set-icon menu. The clicked tile is stored in the menu's Tag, and the
    ''' menu is attached to the tile before it is shown.
    ''' </summary>
    Private Sub ShowGalleryFolderSetIconMenu(ByVal sender As Object)
        If CType(sender, ThumbnailViewerControl).ThumbnailImagePath.Contains(GalleryFolderIconFileName) Then
            CType(sender, ThumbnailViewerControl).ContextMenuStrip = ctxEditDeleteFolderImage
            ctxEditDeleteFolderImage.Tag = CType(sender, ThumbnailViewerControl)
            ctxEditDeleteFolderImage.Show()
        Else
            CType(sender, ThumbnailViewerControl).ContextMenuStrip = ctxSetIcon
            ctxSetIcon.Tag = CType(sender, ThumbnailViewerControl)
            ctxSetIcon.Show()
        End If
    End Sub

    ''' <summary>
    ''' Scans only the root nodes of trvFolders and returns the Tag of the last checked one, or an
    ''' empty string when none is checked. A checked node with no Tag throws inside the Try and is
    ''' skipped.
    ''' </summary>
    Private Function GetSelectedPresentationFromClassicView() As String

        Dim strSelecetdPres As String = String.Empty

        For Index As Integer = 0 To trvFolders.Nodes.Count - 1
            If trvFolders.Nodes(Index).Checked Then
                Try
                    strSelecetdPres = trvFolders.Nodes(Index).Tag.ToString
                Catch ex As Exception

                End Try
            End If
        Next

        Return strSelecetdPres

    End Function

    ''' <summary>
    ''' Same scan as above, but collects the Tag of every checked root node in tree order; checked
    ''' nodes without a Tag are skipped.
    ''' </summary>
    Private Function GetAllSelectedPresentationFromClassicView() As ArrayList

        Dim alist As New ArrayList

        For Index As Integer = 0 To trvFolders.Nodes.Count - 1
            If trvFolders.Nodes(Index).Checked Then
                Try
                    alist.Add(trvFolders.Nodes(Index).Tag.ToString)
                Catch ex As Exception
                End Try
            End If
        Next

        Return alist

    End Function

    ''' <summary>
    ''' Despite its name, this follows the current GalleryView, because GetCheckedPresentations
    ''' does. The list returned is the CheckedPresentations object itself, so in classic view a
    ''' later call clears and refills the very list handed out earlier.
    ''' </summary>
    Private Function GetAllCheckedPresentationFromClassicView() As ArrayList
        Dim alCheckedPresentation As New ArrayList
        GetCheckedPresentations()
        alCheckedPresentation = CheckedPresentations
        Return alCheckedPresentation
    End Function

    ''' <summary>
    ''' Collects one path for each selected tile in rtlPnlTiles. Book tiles yield the folder two
    ''' levels above the thumbnail, for example A\Book1\Thumbs\cover.png gives A\Book1. Video tiles
    ''' yield their PresentaionPath. Any other tile yields the thumbnail path with its extension
    ''' swapped, so A\Sales.png gives A\Sales.xls. An exception ends the scan and returns the paths
    ''' gathered so far.
    ''' </summary>
    Private Function GetSelectedPresentationPathFormTileView() As ArrayList

        Dim alist As New ArrayList

        Dim sGalleryFolder As String = String.Empty
        Dim sGalleryName As String = String.Empty
        Dim sGalleryFullPath As String = String.Empty

        Try
            For Each ctrlTILE As Control In rtlPnlTiles.Controls
                If TypeOf ctrlTILE Is ThumbnailViewerControl AndAlso CType(ctrlTILE, ThumbnailViewerControl).ThumbnailSelected Then
                    If CType(ctrlTILE, ThumbnailViewerControl).IsDIBookThumbnail Then
                        alist.Add(System.IO.Path.GetDirectoryName(System.IO.Path.GetDirectoryName(CType(ctrlTILE, ThumbnailViewerControl).ThumbnailImagePath)))
                    ElseIf CType(ctrlTILE, ThumbnailViewerControl).IsDIVideoThumbnail Then
                        alist.Add(CType(ctrlTILE, ThumbnailViewerControl).PresentaionPath)
                    Else
                        alist.Add(System.IO.Path.ChangeExtension(CType(ctrlTILE, ThumbnailViewerControl).ThumbnailImagePath, ".xls"))
                    End If
                End If
            Next
        Catch ex As Exception

        End Try

        Return alist

    End Function

    ''' <summary>
    ''' Returns the trimmed Tag of each checked row in lsvDetails. A row without a Tag throws, which
    ''' ends the scan with the paths collected up to that row.
    ''' </summary>
    Private Function GetSelectedPresentationPathFromDetailView() As ArrayList

        Dim alist As New ArrayList
        Try
            For Each item As ListViewItem In lsvDetails.Items
                If item.Checked Then
                    alist.Add(item.Tag.ToString().Trim)
                End If
            Next
        Catch ex As Exception

        End Try

        Return alist

    End Function

    ''' <summary>
    ''' Dispatches to the collector for the current GalleryView; any other view value returns an
    ''' empty list.
    ''' </summary>
    Private Function GetSelectedPresentaion() As ArrayList

        Dim aList As New ArrayList

        Select Case GalleryView
            Case GalleryPresentationView.ClassicView
                aList = GetAllCheckedPresentationFromClassicView()

            Case GalleryPresentationView.DetailsView
                aList = GetSelectedPresentationPathFromDetailView()
            Case GalleryPresentationView.TileView
                aList = GetSelectedPresentationPathFormTileView()
        End Select

        Return aList

    End Function

    ''' <summary>
    ''' Builds a comma-separated list of IDs for the selected presentations. A path with no ID adds
    ''' nothing, and a missing first ID leaves the string empty, so the next ID found starts it
    ''' without a leading comma. Example: paths with IDs none, 5, none, 9 give "5,9". Any exception
    ''' returns whatever was built so far.
    ''' </summary>
    Private Function GetCheckedPresNIds() As String

        Dim sPresNIds As String = String.Empty
        Dim sPresPaths As ArrayList
        Dim sPres As String

        Try
            sPresPaths = GetSelectedPresentaion()
            If sPresPaths.Count > 0 Then

                For Each sPres In sPresPaths
                    If String.IsNullOrEmpty(sPresNIds) Then
                        sPresNIds = GetPresNIdUsingPresPath(sPres)
                    Else
                        If Not String.IsNullOrEmpty(GetPresNIdUsingPresPath(sPres)) Then
                            sPresNIds &= "," & GetPresNIdUsingPresPath(sPres)
                        End If
                    End If
                Next


            End If
        Catch ex As Exception

        End Try

        Return sPresNIds

    End Function

    ''' <summary>
    ''' Scans GalleryPresentaions in order for the first entry whose value equals presPath exactly,
    ''' case included. Returns its key as text, or an empty string if no entry matches.
    ''' </summary>
    Private Function GetPresNIdUsingPresPath(ByVal presPath As String) As String

        Dim sGalleryName As String = String.Empty

        For Each PresInfo As KeyValuePair(Of Integer, String) In GalleryPresentaions
            If PresInfo.Value = presPath Then
                sGalleryName = CStr(PresInfo.Key)
                Exit For
            End If
        Next

        Return sGalleryName

    End Function

    ''' <summary>
    ''' Opens a Table, Graph or Map presentation in its wizard for editing. The serialized text must
    ''' not be empty, or an error message is shown and the form stays visible. Each wizard is
    ''' created only if its field is Nothing and is given the database connection and query from
    ''' moDatabaseChange. It is pointed at the Temp XML file and the presentation's folder, run
    ''' modally, and then released, so the next edit starts with a new instance.
    ''' </summary>
    Private Sub OpenPresentaionForEdit(ByVal presentationPath As String)

        Dim sPresentationText As String = String.Empty
        Dim sPresentation As String = String.Empty
        Dim pType As GaltaRio.Lib.DI_LibBAL.UI.Presentations.Presentation.PresentationType

        Try

            'To close all open documents from Excel before selected document opens
            ClosePresentationOrReport(presentationPath, False, False)

            ' The type is read before serializing because it chooses both the serialization and
            ' the wizard below.
            pType = Presentation.GetPresentationType(presentationPath)

            sPresentationText = Presentation.GetSerializedPresentationText(presentationPath, pType, goUserPreference.General.ShowExcel)
            ' The editor reads the serialized presentation from Temp\<name>.xml. An earlier file
            ' with the same name is overwritten.
            sPresentation = System.IO.Path.Combine(gsFldrStock, "Temp\" & IO.Path.GetFileNameWithoutExtension(presentationPath) & ".xml")

            If Not String.IsNullOrEmpty(sPresentationText) Then
                System.IO.File.WriteAllText(sPresentation, sPresentationText)

                Dim diag As DialogResult = DialogResult.None
                ' The form is hidden before any wizard opens; the result checks below decide
                ' whether it is shown again.
                Me.Hide()

                Select Case pType
                    Case Presentation.PresentationType.Table
                        ' When the connection check fails, no wizard opens and diag stays None,
                        ' which only shows this form again.
                        If CheckForPresentationConnection(presentationPath) Then
                            If IsNothing(frmTable) Then frmTable = New frmTable1
                            frmTable.DbConnection = moDatabaseChange.DbConnection
                            frmTable.DbQuery = moDatabaseChange.DbQuery
                            frmTable.DbUserPreference = moDatabaseChange.DbUserPreference
                            frmTable.WizardMode = Presentation.WizardMode.Edit

                            frmTable.ReportName = sPresentation
                            frmTable.PresentationPath = System.IO.Path.GetDirectoryName(presentationPath)
                            frmTable.ReportSelectionType = frmTable1.SelectionReportType.ReportSelection
                            diag = frmTable.ShowDialog()
                            frmTable = Nothing
                        End If
                    Case Presentation.PresentationType.Graph
                        If CheckForPresentationConnection(presentationPath) Then
                            If IsNothing(frmGraph) Then frmGraph = New frmGraphWizard
                            frmGraph.DbConnection = moDatabaseChange.DbConnection
                            frmGraph.DbQuery = moDatabaseChange.DbQuery
                            frmGraph.WizardMode = Presentation.WizardMode.Edit

                            frmGraph.ReportName = sPresentation
                            frmGraph.PresentationPath = System.IO.Path.GetDirectoryName(presentationPath)
                            diag = frmGraph.ShowDialog()
                            frmGraph = Nothing
                        End If

                    Case Presentation.PresentationType.Map
                        If CheckForPresentationConnection(presentationPath) Then
                            If IsNothing(frmMap) Then frmMap = New frmMap
                            frmMap.DbConnection = moDatabaseChange.DbConnection
                            frmMap.DbQuery = moDatabaseChange.DbQuery
                            frmMap.WizardMode = Presentation.WizardMode.Edit
                            frmMap.PresentationPath = System.IO.Path.GetDirectoryName(presentationPath)

                            frmMap.ReportName = sPresentation
                            diag = frmMap.ShowDialog()
                            frmMap = Nothing
                        End If
                End Select


                ' OK and Cancel reload the edited presentation through ShowPresentation before the
                ' form reappears. None, from a failed connection check or an unmatched type, just
                ' shows the form again. Other results leave the form hidden.
                If diag = System.Windows.Forms.DialogResult.OK Or diag = System.Windows.Forms.DialogResult.Cancel Then
                    ShowPresentation(presentationPath)
                    Me.Show()
                ElseIf diag = System.Windows.Forms.DialogResult.Yes Then

                ElseIf diag = System.Windows.Forms.DialogResult.None Then
                    Me.Show()
                End If
            Else
                MessageBoxControl.ShowMsg(DIMessage.GALLERY_EDIT_FAILED, Msg_IconType.ERR, Msg_ButtonType.OK, True)
            End If

        Catch ex As Exception
            ' Any failure restores the hidden form before reporting the error.
            Me.Show()
            MessageBoxControl.ShowMsg(DIMessage.GALLERY_EDIT_FAILED, Msg_IconType.ERR, Msg_ButtonType.OK, True)

        End Try

    End Sub

#End Region

#Region "Presnetation - Gallery Detail View"

    Private Sub lsvDetails_ItemChecked(ByVal sender As Object, ByVal e As System.Windows.Forms.ItemCheckedEventArgs) Handles lsvDetails.ItemChecked

    End Sub

    ''' <summary>
    ''' Acts on the row and cell under the mouse, and the clicked subitem's position in its row
    ''' chooses the action. Position 2 opens the presentation and 3 opens it for editing. Position 4
    ''' saves it under another name and, on success, reruns the search and refreshes the details
    ''' view. A click outside any row leaves objInfo.Item as Nothing, and the resulting exception is
    ''' swallowed, so nothing happens.
    ''' </summary>
    Private Sub lsvDetails_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lsvDetails.MouseUp
        Dim objInfo As ListViewHitTestInfo
        Dim sPresPath As String = String.Empty, iItemSelected As Integer = 0
        Dim bSaveDiffName As Boolean = False

        Try
            objInfo = lsvDetails.HitTest(e.Location)

            iItemSelected = objInfo.Item.SubItems.IndexOf(objInfo.SubItem)
            sPresPath = objInfo.Item.Tag.ToString().Trim()

            If String.IsNullOrEmpty(sPresPath) = False Then
                If iItemSelected = 2 Then
                    OpenSelectedPresentaion(sPresPath)

                ElseIf iItemSelected = 3 Then
                    OpenPresentaionForEdit(sPresPath)

                ElseIf iItemSelected = 4 Then
                    bSaveDiffName = SavePresWithDiffName(sPresPath)
                    If bSaveDiffName Then
                        PerformSearch()
                        RefreshDetailsView()
                    End If
                End If
            End If


        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Chooses how to open by path. A path ending in lower-case ".xls" opens the viewer dialog with
    ''' the whole GalleryPresentaions map. A path that IsDIBook accepts opens as a book, and
    ''' anything else is opened as a video.
    ''' </summary>
    Private Sub OpenSelectedPresentaion(ByVal presentationPath As String)

        If presentationPath.EndsWith(".xls") Then
            Dim objpres As New frmGalleryOpenPresentation(presentationPath, GalleryPresentaions)
            objpres.ShowDialog()
        ElseIf IsDIBook(presentationPath) Then
            OpenDIBook(presentationPath)
        Else
            OpenDIVideo(presentationPath)
        End If

    End Sub

#End Region

    ''' <summary>
    ''' Refreshes the CheckedPresentations field for the current view. The existing list is cleared
    ''' first in every case. Classic view then refills that same list from the checked root nodes of
    ''' trvFolders, while details and tile views replace the field with a new list from their
    ''' collectors.
    ''' </summary>
    Private Sub GetCheckedPresentations()

        CheckedPresentations.Clear()

        Select Case GalleryView

            Case GalleryPresentationView.ClassicView
                For Each trvNode As TreeNode In trvFolders.Nodes
                    If trvNode.Checked Then
                        CheckedPresentations.Add(trvNode.Tag.ToString)
                    End If
                Next

            Case GalleryPresentationView.DetailsView
                CheckedPresentations = GetSelectedPresentationPathFromDetailView()

            Case GalleryPresentationView.TileView
                CheckedPresentations = GetSelectedPresentationPathFormTileView()

        End Select

    End Sub

    ''' <summary>
    ''' Rename and SaveAs are enabled only in classic view and disabled in the details and tile
    ''' views.
    ''' </summary>
    Private Sub EnableDisableToolbarBtn()
        If GalleryView = GalleryPresentationView.ClassicView Then
            DI5_ToolBar1.Buttons(ButtonTypes.Rename).Enabled = True
            DI5_ToolBar1.Buttons(ButtonTypes.SaveAs).Enabled = True
        Else
            DI5_ToolBar1.Buttons(ButtonTypes.Rename).Enabled = False
            DI5_ToolBar1.Buttons(ButtonTypes.SaveAs).Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Sorting is handed to ApplyColumnSort with the index of the clicked column.
    ''' </summary>
    Private Sub lsvDetails_ColumnClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ColumnClickEventArgs) Handles lsvDetails.ColumnClick

        ApplyColumnSort(lsvDetails, e.Column)

    End Sub

End Class
