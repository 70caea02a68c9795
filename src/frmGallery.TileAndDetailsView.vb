' Builds and refreshes the gallery's two list views of presentations, a grid of thumbnail tiles
' and a details list, from the GalleryPresentaions id-to-path collection, and imports presentation
' files into the gallery. RefreshView picks the builder for the current GalleryView. The tile
' builder moves a position cursor left to right and wraps rows at the usable width. It stores the
' next free position in NextThumbnailXAxis and NextThumbnailYAxis, which SetNewThumbnailViewer and
' ResetLocationForNextThumbnail use to append tiles one at a time. Both views mark the entries
' whose paths are in CheckedPresentations. The import routine copies .xls files into the gallery
' folder, or rebuilds XML presentations against a chosen database, and then registers them in the
' gallery database.
Imports System.IO
Imports System.Xml
Imports System.Text
Imports System.Threading
Imports System.Globalization

Imports Microsoft.VisualBasic

Imports GaltaRio
Imports GaltaRio.Lib
Imports GaltaRio.Lib.DI_LibSDMX
Imports GaltaRio.Lib.DI_LibBAL
Imports GaltaRio.Lib.DI_LibBAL.Utility
Imports GaltaRio.Lib.DI_LibBAL.DIBookBAL
Imports GaltaRio.Lib.DI_LibBAL.Table.TableLayoutBAL
Imports GaltaRio.Lib.DI_LibBAL.Table.TableLayoutBAL.TableLayout
Imports GaltaRio.Lib.DI_LibBAL.Table.TableLayoutBAL.TableLayoutCell
Imports GaltaRio.Lib.DI_LibBAL.Table.TableLayoutBAL.TableLayoutHeader

Imports GaltaRio.Lib.DI_LibBAL.UI.Presentations
Imports GaltaRio.Lib.DI_LibBAL.UI.Presentations.Table
Imports GaltaRio.Lib.DI_LibBAL.UI.Presentations.Map
Imports GaltaRio.Lib.DI_LibBAL.UI.Presentations.Graph

Imports GaltaRio.Lib.DI_LibBAL.UI.Presentations.Gallery.Search.Search

Imports GaltaRio.Lib.DI_LibDAL
Imports GaltaRio.Lib.DI_LibDAL.Connection
Imports GaltaRio.Lib.DI_LibDAL.Queries
Imports GaltaRio.Lib.DI_LibDAL.UserSelection

Imports GaltaRio.Lib.DI_LibBAL.Controls
Imports GaltaRio.Lib.DI_LibBAL.Controls.DataFlagBAL
Imports GaltaRio.Lib.DI_LibBAL.Controls.VideoFrameBAL

Imports GaltaRio.Lib.DI_LibExcel
Imports GaltaRio.Lib.DI_LibExcel.DataImportInExcel

Imports GaltaRio.UC
Imports GaltaRio.UC.DI_UCMessageBoxControl
Imports GaltaRio.UC.DI_UCProgessControl
Imports GaltaRio.UC.DI_UCMapImageItem
Imports GaltaRio.UC.DI_UCThumbnailViewerControl
Imports GaltaRio.UC.DI_UCGalleryObjectPreviewControl
Imports GaltaRio.UC.DI_UCRTLControl
Imports GaltaRio.UC.DI_UCPresentationEditor.PresentationEdtitor
Imports InfoStatPL = Infragistics.Win.UltraWinGrid

Imports System.Runtime.InteropServices
Imports System.Security

Imports SpreadsheetGear
Imports SpreadsheetGear.Windows.Forms

Partial Public Class frmGallery
    Inherits RTLForm

#Region "Private variable and constants"

#End Region

#Region "Private Methods"

    ''' <summary>
    ''' Discards every existing tile and lays out a fresh one for each presentation. Each tile's
    ''' image depends on the kind of entry: an .xls file, a video file or a book folder. Example
    ''' with tile width 150 and form width 700 and no explorer: the usable width is 680, so tiles go
    ''' at x = 20, 190, 360 and 530. The next x would be 700, and 700 + 150 &gt; 680, so the row
    ''' wraps back to 20.
    ''' </summary>
    Private Sub RefreshTileView()

        Dim LeftThumbnailStartPoint, TopThumbnailStartPoint As Integer ''VARIABLE TO STORE THE POSITION OF THE THUMBNAIL
        Dim ImageValue As String = String.Empty

        Dim LeftMargin As Integer = 0
        LeftThumbnailStartPoint = 20
        TopThumbnailStartPoint = 20
        Dim AddThumbNail As Integer = 0
        Dim ThumbnailWidth As Integer
        Dim ThumbHeight As Integer
        Dim ThumbWidth As Integer
        Dim VerticalThumbnailGap As Integer
        Dim TopLeftGap As Integer
        Dim TopMargin As Integer = 10

        Dim ImageValueString As String = String.Empty
        Dim ImageNotFound As String
        Dim ThumbnailViewerCounter As Integer = 0
        Dim ucThumbnailViewer As ThumbnailViewerControl
        Dim AllowedWindwoWidth As Integer

        ' Keeps a 20 px right margin and, when the folder explorer is shown, also subtracts its
        ' width so tiles never wrap underneath it.
        AllowedWindwoWidth = Me.Width - 20
        If (ShowGalleryFolderExplorer) Then
            AllowedWindwoWidth = Me.Width - rtlpnlTileExplorerParent.Width - 20
        End If

        ''Started to get the tile size from the application level setting
        ThumbHeight = goAdaptation.Presentation.GalleryTileSize.Height
        ThumbWidth = goAdaptation.Presentation.GalleryTileSize.Width

        ''Required gap between two thumbanail
        VerticalThumbnailGap = 20
        '' 10 PX GAP IS ALLOWED FROM TOP AND LEFT FOR EACH THUMBNAIL VIEWER
        TopLeftGap = 10

        ThumbnailWidth = 60

        ImageNotFound = "ImageNotFound" & Me.THUMBNAIL_EXTENSION

        ' '' START THE IMAGE AUGMENTED STRING WITH KEYWORD PICTURE
        ImageValueString = "pic"
        ' Records tiles as the current view so that RefreshView and the panel resize handler treat
        ' the tile panel as active.
        GalleryView = GalleryPresentationView.Tiles

        rtlPnlTiles.BringToFront()
        Me.RtlPnlTileBase.Visible = True
        Me.rtlPnlTiles.Visible = True
        Me.EnabledDisabledToolbar()
        Try
            ' The children are copied to an array first because disposing a control removes it
            ' from its parent's collection, which would change the collection while it is being
            ' enumerated.
            Dim tileControls(rtlPnlTiles.Controls.Count - 1) As Control
            rtlPnlTiles.Controls.CopyTo(tileControls, 0)
            For Each ctrl As Control In tileControls
                ' Every child except the one named pnlAdvanced is cast to ThumbnailViewerControl.
                ' Its handlers are detached and its image is cleared before disposal, so old tiles
                ' stop calling back into this form.
                If ctrl.Name.ToLower() <> "pnlAdvanced".ToLower() Then
                    RemoveHandler DirectCast(ctrl, ThumbnailViewerControl).ThumbnailViewer_ChkStateChanged, AddressOf ucThumbnailViewer_ChkChanged
                    RemoveHandler DirectCast(ctrl, ThumbnailViewerControl).ThumbnailViewer_Clicked, AddressOf ucThumbnailViewer_Click
                    DirectCast(ctrl, ThumbnailViewerControl).ClearImage()
                    DirectCast(ctrl, ThumbnailViewerControl).Dispose()
                End If
            Next
            Me.rtlPnlTiles.Controls.Clear()

            Dim objPresInfo As KeyValuePair(Of Integer, String)
            ' Creates one tile per collection entry, in the collection's enumeration order.
            For Each objPresInfo In GalleryPresentaions
                ucThumbnailViewer = New ThumbnailViewerControl()
                ' The Tag holds the presentation id as text, and the click handler converts it
                ' back to an Integer for the preview.
                ucThumbnailViewer.Name = ImageValueString & objPresInfo.Key.ToString()
                ucThumbnailViewer.Left = LeftThumbnailStartPoint
                ucThumbnailViewer.Top = TopThumbnailStartPoint
                ucThumbnailViewer.ThumbnailViewerSize = New Size(ThumbWidth, ThumbHeight)
                ucThumbnailViewer.Cursor = Cursors.Hand
                ucThumbnailViewer.Tag = objPresInfo.Key.ToString()

                AddHandler ucThumbnailViewer.ThumbnailViewer_ChkStateChanged, AddressOf ucThumbnailViewer_ChkChanged
                AddHandler ucThumbnailViewer.ThumbnailViewer_Clicked, AddressOf ucThumbnailViewer_Click

                Try
                    ImageValue = String.Empty
                    ' An existing .xls file uses the file of the same name with
                    ' THUMBNAIL_EXTENSION. Any other existing file is treated as a video and uses
                    ' its first frame. An existing folder counts only if IsDIBook accepts it, and
                    ' then uses its cover page. In every other case ImageValue stays empty.
                    If File.Exists(objPresInfo.Value) Then
                        If (String.Equals(Path.GetExtension(objPresInfo.Value), ".xls", StringComparison.OrdinalIgnoreCase)) Then
                            ImageValue = Path.ChangeExtension(objPresInfo.Value, THUMBNAIL_EXTENSION)
                        Else
                            ImageValue = GetDiVideoThumbnailImagePath(objPresInfo.Value)
                            ucThumbnailViewer.IsDIVideoThumbnail = True
                            ucThumbnailViewer.PresentaionPath = objPresInfo.Value
                        End If
                    Else
                        If Directory.Exists(objPresInfo.Value) AndAlso IsDIBook(objPresInfo.Value) Then
                            ImageValue = GetDiBookThumbnailImagePath(objPresInfo.Value)
                            ucThumbnailViewer.IsDIBookThumbnail = True
                        End If
                    End If

                    ' The file name without its extension becomes the caption. A failure while
                    ' finding or loading the image is caught here, so the tile is still added and
                    ' the loop goes on to the next entry.
                    ucThumbnailViewer.LoadThumbnailViewerControl(ImageValue, Path.GetFileNameWithoutExtension(objPresInfo.Value), False)
                Catch ex As Exception

                End Try

                Me.rtlPnlTiles.Controls.Add(CType(ucThumbnailViewer, Control))

                ' Restores the selection across rebuilds: a tile is shown selected when its path
                ' is in CheckedPresentations.
                If CheckedPresentations.Count > 0 And CheckedPresentations.Contains(objPresInfo.Value.ToString()) Then
                    ucThumbnailViewer.ThumbnailSelected = True
                End If

                ' Moves the cursor one tile width plus a 20 px gap to the right.
                LeftThumbnailStartPoint = LeftThumbnailStartPoint + ThumbWidth + VerticalThumbnailGap

                ''ACCUMLATE THE OFFSET
                If ((LeftThumbnailStartPoint + ThumbWidth) > AllowedWindwoWidth) Then
                    LeftThumbnailStartPoint = 20
                    TopThumbnailStartPoint = TopThumbnailStartPoint + ThumbHeight + TopMargin + TopLeftGap
                End If

                AddThumbNail = AddThumbNail + 1

                ' After every 5 tiles, pending window messages are processed so a long rebuild
                ' still repaints. Event handlers on this form can run inside this loop.
                If AddThumbNail >= 5 Then
                    Application.DoEvents()
                    AddThumbNail = 0
                End If

            Next

        Catch ex As Exception

        End Try
        rtlPnlTiles.Focus()

        ' Saves where the next tile would go, so a single new tile can later be added without
        ' rebuilding the whole grid.
        Me.NextThumbnailXAxis = LeftThumbnailStartPoint
        Me.NextThumbnailYAxis = TopThumbnailStartPoint

    End Sub

    ''' <summary>
    ''' Gives a new tile the same name, tag, size, cursor and event handlers that RefreshTileView
    ''' gives, and places it at the stored next position. It does not load an image, add the control
    ''' to the panel, or advance the position; ResetLocationForNextThumbnail advances the position.
    ''' </summary>
    Private Sub SetNewThumbnailViewer(ByRef ucThumbnailViewer As ThumbnailViewerControl, _
                                      ByVal presId As Integer, _
                                      ByVal presPath As String)
        Dim ImageValueString As String = "pic"
        ucThumbnailViewer.Name = ImageValueString & presId.ToString()
        ucThumbnailViewer.Left = Me.NextThumbnailXAxis
        ucThumbnailViewer.Top = Me.NextThumbnailYAxis
        ucThumbnailViewer.ThumbnailViewerSize = New Size(goAdaptation.Presentation.GalleryTileSize.Width, goAdaptation.Presentation.GalleryTileSize.Height)
        ucThumbnailViewer.Cursor = Cursors.Hand
        ucThumbnailViewer.Tag = presId.ToString()

        AddHandler ucThumbnailViewer.ThumbnailViewer_ChkStateChanged, AddressOf ucThumbnailViewer_ChkChanged
        AddHandler ucThumbnailViewer.ThumbnailViewer_Clicked, AddressOf ucThumbnailViewer_Click

    End Sub

    ''' <summary>
    ''' Moves the stored position past one tile with a 20 px gap and wraps the same way
    ''' RefreshTileView does. Example: with width 150, usable width 680 and X = 360, X becomes 530;
    ''' 680 is not greater than 680, so no wrap. From 530, X becomes 700, which wraps to X = 20 and
    ''' moves Y down by the height plus 20.
    ''' </summary>
    Private Sub ResetLocationForNextThumbnail()
        Dim TopLeftGap = 20
        Dim VerticalGap = 10
        Dim AllowedWindwoWidth As Integer = Me.Width - 20
        If (ShowGalleryFolderExplorer) Then
            AllowedWindwoWidth = Me.Width - rtlpnlTileExplorerParent.Width - 20
        End If
        NextThumbnailXAxis = NextThumbnailXAxis + goAdaptation.Presentation.GalleryTileSize.Width + TopLeftGap

        If (NextThumbnailXAxis + goAdaptation.Presentation.GalleryTileSize.Width) > AllowedWindwoWidth Then
            NextThumbnailXAxis = TopLeftGap
            NextThumbnailYAxis = NextThumbnailYAxis + goAdaptation.Presentation.GalleryTileSize.Height + VerticalGap + 10
        End If

    End Sub

    ''' <summary>
    ''' Joins the book folder with the cover page path that DIBookInfo reads from it. Returns an
    ''' empty string if the book cannot be read.
    ''' </summary>
    Private Function GetDiBookThumbnailImagePath(ByVal diBookPath As String) As String
        Dim diBook As DIBookInfo
        Dim thumbnailPath As String = String.Empty
        Try
            diBook = New DIBookInfo(diBookPath)
            thumbnailPath = Path.Combine(diBookPath, diBook.CoverPagePath)
        Catch ex As Exception

        End Try
        Return thumbnailPath
    End Function

    ''' <summary>
    ''' Treats a folder as a book only when it holds both a "pages" subfolder and a Default.html
    ''' file. Any exception while checking gives False.
    ''' </summary>
    Private Function IsDIBook(ByVal fldrPath As String) As Boolean
        Dim DefaultHtml As String
        Dim retValue As Boolean = False
        Dim SubFolderName As String
        SubFolderName = "pages"
        DefaultHtml = "Default.html"
        Try
            If (Directory.Exists(Path.Combine(fldrPath, SubFolderName)) _
                AndAlso File.Exists(Path.Combine(fldrPath, DefaultHtml))) Then
                retValue = True
            End If
        Catch ex As Exception
            retValue = False
        End Try
        IsDIBook = retValue
    End Function

    ''' <summary>
    ''' Returns the validity flag of a DIVideoSource built from the path, or False if building it
    ''' throws.
    ''' </summary>
    Private Function IsDIVideo(ByVal DiVideoPath As String) As Boolean
        Dim DiVideoEngine As DIVideoSource
        Try
            DiVideoEngine = New DIVideoSource(DiVideoPath)
            IsDIVideo = DiVideoEngine.ValiddiVideo
        Catch ex As Exception
            IsDIVideo = False
        End Try

    End Function

    ''' <summary>
    ''' Returns the path of the video's first frame as given by DIVideoSource, or an empty string if
    ''' the video cannot be opened.
    ''' </summary>
    Private Function GetDiVideoThumbnailImagePath(ByVal diVideoPath As String) As String
        Dim thumbnailPath As String = String.Empty
        Dim VideoFrameOriginalPath As New Object
        Dim DiVideoEngine As DIVideoSource
        VideoFrameOriginalPath = String.Empty
        Try
            DiVideoEngine = New DIVideoSource(diVideoPath)
            thumbnailPath = DiVideoEngine.GetFirstVideoFrame
        Catch ex As Exception

        End Try
        Return thumbnailPath
    End Function


    ''' <summary>
    ''' Only unchecking a tile makes GetCheckedPresentations recompute the checked set; checking a
    ''' tile leaves it to other code.
    ''' </summary>
    Private Sub ucThumbnailViewer_ChkChanged(ByVal state As Boolean)
        If state = False Then
            GetCheckedPresentations()
        End If
    End Sub
    Private Sub UnCheckSelectAllChkBox()

    End Sub
    ''' <summary>
    ''' Creates the preview control on the first click and reuses it afterwards. It passes the
    ''' tile's presentation id, taken from Tag, along with the tile's index among the panel's
    ''' children and the child count.
    ''' </summary>
    Private Sub ucThumbnailViewer_Click(ByVal sender As Object)
        Dim CurrentIndex As Integer = 0
        Dim noOfChilds As Integer = 0
        If IsNothing(GalleryObjPreviewCtrl) Then
            GalleryObjPreviewCtrl = New GalleryObjectPreviewControl(Me.GalleryDatabashPath, goAdaptation.Presentation.ThumbnailImageSize)
        End If
        GalleryObjPreviewCtrl.OwnerForm = Me
        noOfChilds = Me.rtlPnlTiles.Controls.Count
        CurrentIndex = Me.rtlPnlTiles.Controls.GetChildIndex(DirectCast(sender, ThumbnailViewerControl))
        GalleryObjPreviewCtrl.Show(Convert.ToInt32(DirectCast(sender, ThumbnailViewerControl).Tag), CurrentIndex, noOfChilds)
    End Sub

    ''' <summary>
    ''' Searches the collection for an exact, case-sensitive path match and returns the first
    ''' matching id. Returns 0 when nothing matches.
    ''' </summary>
    Public Function GetPresId(ByVal PresPath As String) As Integer
        Dim presId As Integer = 0
        For Each itm As KeyValuePair(Of Integer, String) In GalleryPresentaions
            If itm.Value = PresPath Then
                presId = itm.Key
                Exit For
            End If
        Next
        Return presId
    End Function

    ''' <summary>
    ''' Rebuilds only while the tile view is showing and ResizeTilePanel has been set. The flag is
    ''' cleared afterwards, so one request leads to one rebuild.
    ''' </summary>
    Private Sub rtlPnlTiles_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles rtlPnlTiles.Resize
        If Me.GalleryView = GalleryPresentationView.Tiles AndAlso Me.ResizeTilePanel Then
            RefreshTileView()
            Me.ResizeTilePanel = False
        End If
    End Sub

    ''' <summary>
    ''' Fills the list with one row per presentation: the file name, the last write time, an Open
    ''' link, and Edit and SaveAs links for workbooks. The row's Tag keeps the full path. The first
    ''' column takes half the list width.
    ''' </summary>
    Private Sub RefreshDetailsView()
        Me.rtlPnlDetails.Dock = DockStyle.Fill
        Me.rtlPnlDetails.BringToFront()
        Me.rtlPnlDetails.Visible = True

        lsvDetails.Dock = DockStyle.Fill
        lsvDetails.Columns(0).Width = Global.System.Convert.ToInt32(lsvDetails.Width / 2)
        lsvDetails.Items.Clear()

        Dim fileInfo As FileInfo
        Dim listViewItem As ListViewItem

        Try
            EnabledDisabledToolbar()
            For Each itm As KeyValuePair(Of Integer, String) In GalleryPresentaions

                listViewItem = New ListViewItem()
                ' Must be False, or the blue-on-white colors given to the link cells would be
                ' replaced by the row's style.
                listViewItem.UseItemStyleForSubItems = False
                listViewItem.Tag = itm.Value

                listViewItem.SubItems(0).Text = Path.GetFileName(itm.Value)

                If CheckedPresentations.Count > 0 And CheckedPresentations.Contains(itm.Value.ToString()) Then
                    listViewItem.Checked = True
                End If

                ' The date is shown as day-month-year with a 24-hour time, for example 05-03-2020
                ' 14:07.
                fileInfo = New FileInfo(itm.Value)
                listViewItem.SubItems.Add(New ListViewItem.ListViewSubItem(listViewItem, fileInfo.LastWriteTime.ToString("dd-MM-yyyy HH:mm")))
                listViewItem.SubItems.Add(New ListViewItem.ListViewSubItem(listViewItem, DILanguage.GetLanguageString("Open"), Color.Blue, Color.White, Me.Font))
                ' Trims the path and then compares it case-sensitively, so only paths that end in
                ' lowercase ".xls" get the Edit and SaveAs cells.
                If itm.Value.ToString().Trim().EndsWith(".xls") = True Then
                    listViewItem.SubItems.Add(New ListViewItem.ListViewSubItem(listViewItem, DILanguage.GetLanguageString("Edit"), Color.Blue, Color.White, Me.Font))
                    listViewItem.SubItems.Add(New ListViewItem.ListViewSubItem(listViewItem, DILanguage.GetLanguageString("SaveAs"), Color.Blue, Color.White, Me.Font))
                End If
                lsvDetails.Items.Add(listViewItem)
            Next

        Catch ex As Exception

        End Try
        ' Runs after the list is filled, even if filling it threw part way through.
        SetSearchResult()
    End Sub

    ''' <summary>
    ''' Calls the builder for the current view; any other view value does nothing.
    ''' </summary>
    Private Sub RefreshView()
        Select Case Me.GalleryView
            Case GalleryPresentationView.Classic
                RefreshClassicView()
            Case GalleryPresentationView.Details
                RefreshDetailsView()
            Case GalleryPresentationView.Tiles
                RefreshTileView()
        End Select
    End Sub
    ''' <summary>
    ''' Imports the files the user picks into the gallery folder, which is the last used gallery
    ''' location or gsFldrGall when that is empty. Workbooks (filter 1) are copied and registered.
    ''' XML presentations (filter 2) are rebuilt against a database that the user picks. The gallery
    ''' count and the search are refreshed at the end.
    ''' </summary>
    Private Sub ImportPresToDatabase()

        Dim presentaionPath As String = String.Empty
        Dim importedPresentaionPath As String = String.Empty
        Dim importGalleryFolder As String

        ShowOverWriteMessage = True
        importGalleryFolder = String.Empty

        importGalleryFolder = BALGallerySearch.GetLastUsedGalleryLocation()


        If (String.IsNullOrEmpty(importGalleryFolder)) Then
            importGalleryFolder = gsFldrGall
        End If

        With goFrmMain.OpenFileDialog1
            .Filter = "Microsoft Excel Files(*.xls)|*.xls| XML Files(*.xml)|*.xml"
            .FileName = ""
            .InitialDirectory = gsLastSavedPresentationLocation
            .Multiselect = True

            If .ShowDialog() = DialogResult.OK Then
                If .FileNames.Length > 0 Then
                    ' Remembers the folder of the first chosen file as the starting folder for the
                    ' next dialog.
                    gsLastSavedPresentationLocation = Path.GetDirectoryName(.FileNames(0))
                    Dim presTypeImport As Presentation.PresentationType
                    Dim oldCulture As System.Globalization.CultureInfo
                    oldCulture = Thread.CurrentThread.CurrentCulture
                    Try
                        ' Switches the thread to en-US for the whole import so that
                        ' culture-sensitive parsing and formatting use one fixed culture. The
                        ' Finally block restores the old culture even when an exception or Exit
                        ' Sub leaves this block.
                        Thread.CurrentThread.CurrentCulture = New CultureInfo("en-US")
                        Dim selectedPresToImport() As String = .FileNames()
                        Dim i As Integer = 0
                        Dim counter As Integer = 0

                        '' Add message to Progress control.
                        If selectedPresToImport.Length > 1 Then
                            ShowProgressBar()
                        End If

                        ' FilterIndex counts from 1, so 1 is the .xls filter and any other value
                        ' takes the XML route.
                        If .FilterIndex = 1 Then
                            For counter = 0 To selectedPresToImport.Length - 1
                                presentaionPath = selectedPresToImport(counter).ToString()
                                If Not IsNothing(ProgressControl) AndAlso ProgressControl.Visible = True Then
                                    i = i + 1
                                    ProgressControl.Row2.Text = DILanguage.GetLanguageString("IMPORT") & " " & i.ToString() & " \ " & selectedPresToImport.Length.ToString()
                                    ProgressControl.Row3.Text = Path.GetFileName(selectedPresToImport(counter).ToString())
                                    ' Progress counts files, including invalid ones. For example,
                                    ' the 3rd of 4 files gives CInt(0.75 * 100) = 75.
                                    ProgressControl.SetProgressBarValue(CInt((i / selectedPresToImport.Length) * 100))
                                    Application.DoEvents()
                                End If

                                If ValidPresentaionForImport(presentaionPath) Then
                                    presTypeImport = GetPresentaionType(presentaionPath)

                                    importedPresentaionPath = GetPresIntoGalleryFolder(presentaionPath, presTypeImport, importGalleryFolder, True)

                                    If Not String.IsNullOrEmpty(importedPresentaionPath) Then
                                        ' Appends a backslash to the source folder and compares it
                                        ' exactly with the gallery folder. A file that already
                                        ' sits in the gallery folder goes through
                                        ' CheckAndAddPresentaionToGalleryDB. Any other file is
                                        ' registered under the id that GetPresId finds for its new
                                        ' path, which is 0 if the path is not in
                                        ' GalleryPresentaions.
                                        If Path.GetDirectoryName(presentaionPath) & "\" = importGalleryFolder Then
                                            CheckAndAddPresentaionToGalleryDB(importedPresentaionPath, Me.GalleryDatabashPath, presTypeImport)
                                        Else
                                            AddPresentaionToGalleryDB(GetPresId(importedPresentaionPath), importedPresentaionPath, Me.GalleryDatabashPath)
                                        End If
                                    End If
                                End If
                                ' Cleared for each file, so a skipped file cannot reuse the
                                ' previous file's paths.
                                presentaionPath = String.Empty
                                importedPresentaionPath = String.Empty

                            Next
                        Else
                            ' XML route: the user picks a database in the browser dialog. A
                            ' visible progress control is hidden while that modal dialog is open
                            ' and shown again afterwards.
                            Dim TempDIConnection As DIConnection
                            Dim TempDIqueries As DIQueries
                            Dim frmDBBrowser As New frmDatabaseBrowser
                            frmDBBrowser.IsForGallery = True
                            If Not IsNothing(ProgressControl) AndAlso ProgressControl.Visible = True Then
                                ProgressControl.Visible = False
                                frmDBBrowser.ShowDialog()
                                ProgressControl.Visible = True
                            Else
                                frmDBBrowser.ShowDialog()
                            End If

                            ' If no connection was chosen, nothing is imported, but the progress
                            ' bar is still hidden and the search is run again.
                            If IsNothing(frmDBBrowser.SelectedConnectionDetails) Then

                            Else
                                TempDIConnection = New DIConnection(frmDBBrowser.SelectedConnectionDetails)
                                ' The queries use the dataset prefix and language from the user
                                ' preferences, not values taken from the chosen connection.
                                TempDIqueries = New DIQueries(goUserPreference.Database.SelectedDatasetPrefix, goUserPreference.Database.DatabaseLanguage)
                                For counter = 0 To selectedPresToImport.Length - 1
                                  ' Each file has its own Try, so a file that cannot be loaded or
                                  ' rebuilt shows TP_NotValid and the loop moves on to the next
                                  ' file.
                                  Try
                                    presentaionPath = selectedPresToImport(counter).ToString()
                                    If Not IsNothing(ProgressControl) AndAlso ProgressControl.Visible = True Then
                                        i = i + 1
                                        ProgressControl.Row2.Text = DILanguage.GetLanguageString("IMPORT") & " " & i.ToString() & " \ " & selectedPresToImport.Length.ToString()
                                        ProgressControl.Row3.Text = Path.GetFileName(selectedPresToImport(counter).ToString())
                                        ProgressControl.SetProgressBarValue(CInt((i / selectedPresToImport.Length) * 100))
                                        Application.DoEvents()
                                    End If
                                    presTypeImport = GetPresentaionType(presentaionPath)
                                    Dim xdoc As New XmlDocument
                                    ' With no resolver, loading does not fetch external DTDs or
                                    ' entities that the XML refers to.
                                    xdoc.XmlResolver = Nothing
                                    xdoc.Load(presentaionPath)

                                    Dim strPres As String = xdoc.OuterXml
                                    Dim strPresId As String = String.Empty

                                    Select Case presTypeImport
                                        Case Presentation.PresentationType.TablePresentation
                                            Dim Tp As TablePresentation

                                            'Load Table presentaiton
                                            Tp = TablePresentation.LoadFromSerializeText(strPres)

                                            'Save as presentaiton : Checking the prev user selection with curent.. in case of suppression
                                            If Not IsNothing(Tp) Then
                                                ' Keeps a copy of the selection before its NIds are
                                                ' remapped from GIds against the chosen database.
                                                ' When CompareIndicatorTimePeriodArea returns True,
                                                ' a message is shown and Exit Sub ends the whole
                                                ' import: the remaining files, hiding the progress
                                                ' bar and the search refresh are all skipped.
                                                Dim OriginalUserSelection As UserSelection
                                                OriginalUserSelection = Tp.UserPreference.UserSelection.Clone

                                                Tp.UserPreference.UserSelection.UpdateNIdsFromGIds(TempDIConnection, TempDIqueries)
                                                If UserSelection.CompareIndicatorTimePeriodArea(OriginalUserSelection, Tp.UserPreference.UserSelection) = True Then
                                                    MessageBoxControl.ShowMsg(DIMessage.SelectedIU_NotAvailable, Msg_IconType.messagebox_info, Msg_ButtonType.messagebox_ok, True)
                                                    Exit Sub
                                                End If

                                                ' Rebuilds the table against the chosen database and
                                                ' saves it into the gallery as an .xls file.
                                                CreateTablePresFormXML(TempDIConnection, TempDIqueries, Tp, presentaionPath, presTypeImport, importGalleryFolder)

                                            Else
                                                MessageBoxControl.ShowMsg(DIMessage.TP_NotValid, Msg_IconType.messagebox_info, Msg_ButtonType.messagebox_ok, True)
                                            End If

                                        ' Maps follow the same steps as tables: load, remap the
                                        ' selection, compare, then rebuild.
                                        Case Presentation.PresentationType.MapPresentation
                                            Dim mp As Map

                                            mp = Map.LoadFromSerializeText(strPres)

                                            If Not IsNothing(mp) Then

                                                Dim OriginalUserSelection As UserSelection
                                                OriginalUserSelection = mp.UserPreference.UserSelection.Clone

                                                mp.UserPreference.UserSelection.UpdateNIdsFromGIds(TempDIConnection, TempDIqueries)
                                                If UserSelection.CompareIndicatorTimePeriodArea(OriginalUserSelection, mp.UserPreference.UserSelection) = True Then
                                                    MessageBoxControl.ShowMsg(DIMessage.SelectedIU_NotAvailable, Msg_IconType.messagebox_info, Msg_ButtonType.messagebox_ok, True)
                                                    Exit Sub
                                                End If

                                                CreateMapPresFromXML(mp, TempDIConnection, TempDIqueries, presTypeImport, presentaionPath, importGalleryFolder)

                                            Else
                                                MessageBoxControl.ShowMsg(DIMessage.TP_NotValid, Msg_IconType.messagebox_info, Msg_ButtonType.messagebox_ok, True)
                                            End If

                                        ' A graph keeps its selection in its embedded table
                                        ' presentation, so that selection is the one cloned,
                                        ' remapped and compared.
                                        Case Presentation.PresentationType.GraphPresentation

                                            Dim gp As GraphPresentation

                                            gp = GraphPresentation.LoadFromSerializeText(strPres)
                                            'Checking for the PRev selection with the current one. if suppresssed
                                            If Not IsNothing(gp) Then
                                                Dim OriginalUserSelection As UserSelection
                                                OriginalUserSelection = gp.TablePresentation.UserPreference.UserSelection.Clone

                                                gp.TablePresentation.UserPreference.UserSelection.UpdateNIdsFromGIds(TempDIConnection, TempDIqueries)
                                                If UserSelection.CompareIndicatorTimePeriodArea(OriginalUserSelection, gp.TablePresentation.UserPreference.UserSelection) = True Then
                                                    MessageBoxControl.ShowMsg(DIMessage.SelectedIU_NotAvailable, Msg_IconType.messagebox_info, Msg_ButtonType.messagebox_ok, True)
                                                    Exit Sub
                                                End If

                                                CreateGraphPresFormXML(TempDIConnection, TempDIqueries, gp, presentaionPath, presTypeImport, importGalleryFolder)

                                            Else

                                                MessageBoxControl.ShowMsg(DIMessage.TP_NotValid, Msg_IconType.messagebox_info, Msg_ButtonType.messagebox_ok, True)
                                            End If

                                        ' Link presentations cannot be rebuilt from XML and are
                                        ' reported as not valid.
                                        Case Presentation.PresentationType.PresentationLinks

                                            MessageBoxControl.ShowMsg(DIMessage.TP_NotValid, Msg_IconType.messagebox_info, Msg_ButtonType.messagebox_ok, True)
                                    End Select
                                  Catch ex As Exception
                                    MessageBoxControl.ShowMsg(DIMessage.TP_NotValid, Msg_IconType.messagebox_info, Msg_ButtonType.messagebox_ok, True)
                                  End Try
                                Next
                            End If
                            frmDBBrowser.Dispose()
                            frmDBBrowser = Nothing
                        End If
                        ' Runs after either route unless an Exit Sub left the import early. The
                        ' gallery's presentation count is reread and the search is run again so
                        ' the current view shows the new entries.
                        HideTrueProgressBar()
                        Me.TotalPresentations = BALGallerySearch.GetPresentaionCount(Me.LastUsedGalleryId)
                        PerformSearch()
                    Catch ex As Exception

                    Finally
                        Thread.CurrentThread.CurrentCulture = oldCulture
                    End Try
                End If
            End If
        End With

    End Sub
    ''' <summary>
    ''' Prepares the loaded table with the connection, queries, language file and the Metadata\Mask
    ''' template folder. It then generates a saved presentation into the gallery folder, named after
    ''' the source file with .xls. The result is copied to that name only when the generated name
    ''' differs, and a thumbnail and database entry follow only if the copy succeeds.
    ''' </summary>
    Private Sub CreateTablePresFormXML(ByVal TempDIConnection As DIConnection, _
                                       ByVal TempDIqueries As DIQueries, _
                                       ByVal Tp As TablePresentation, _
                                       ByVal SelectedPresForImport As String, _
                                       ByVal PresType As Presentation.PresentationType, _
                                       ByVal ImportGalleryFolder As String)

        Dim imprtSucess As Boolean = False

        ' Exist the old dpf from galley folder

        Dim copiedDpf As String = Path.Combine(ImportGalleryFolder, Path.GetFileNameWithoutExtension(SelectedPresForImport) & ".xls")

        Tp.IntializeTablePresentation(TempDIConnection, TempDIqueries, gsLanguageFilePath, Path.Combine(gsFldrFileTemplates, "Metadata\Mask"))
        Tp.PresentationOutputType = PresentationOutputType.PRESENTATION_SAVED

        Dim generatedPresentation As String = Tp.GeneratePresentation(ImportGalleryFolder, Path.GetFileNameWithoutExtension(SelectedPresForImport) & ".xls")
        ' Example: for source C:\in\Pop.xml and gallery folder G:\gal, the target is
        ' G:\gal\Pop.xls. If the generator returns "Pop.xls", the paths are equal and nothing is
        ' copied; any other returned name is copied to the target.
        If Path.Combine(ImportGalleryFolder, generatedPresentation) = copiedDpf Then
            'Same file
            imprtSucess = True
        Else
            'Check if file exists with same name in database
            imprtSucess = CopyPresToGalleryFolder(Path.Combine(ImportGalleryFolder, generatedPresentation), copiedDpf)
        End If

        If imprtSucess Then
            ' The presentation is registered in the gallery database only after its thumbnail was
            ' created successfully.
            If CreateThumbnail(copiedDpf, PresType) Then
                CheckAndAddPresentaionToGalleryDB(copiedDpf, Me.GalleryDatabashPath, PresType)
            End If
        End If

    End Sub

#End Region

End Class
