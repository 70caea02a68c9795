Imports System.IO
Imports GaltaRio.Lib.DI_LibBAL.UI.Presentations.Gallery.Search
Imports GaltaRio.UC.Common
Imports GaltaRio.UC.DI_UCToolbarControl

Namespace GaltaRio.UC.DI_UCGalleryObjectPreviewControl

    ''' <summary>
    ''' Shows a gallery presentation in a preview window beside the gallery, with back/next and a
    ''' toolbar of actions on it.
    ''' </summary>
    Public Class GalleryObjectPreviewControl

        ''' <summary>
        ''' Shows one gallery presentation, looked up by NId in the gallery catalogue, in a lazily
        ''' built modeless tool window: its thumbnail, name, type, folder, keywords and position in
        ''' the gallery. The control does no navigation or action itself. Back and next raise
        ''' BackNextClicked with the current index, and the toolbar raises ToolbarBtnClicked with
        ''' the presentation path, leaving the host to act. Show stores msPresentationPath,
        ''' miPresentationNId, miIndex and miCount, which the click handlers read. It rebuilds the
        ''' window whenever the old one was closed, since closing disposes it.
        ''' </summary>
        Public Event BackNextClicked(ByVal ControlIndex As Int32, ByVal Forward As Boolean)
        ''' <summary>
        ''' PresPath is a workbook path for tables, graphs and maps, and the stored name itself for
        ''' books and videos.
        ''' </summary>
        Public Event ToolbarBtnClicked(ByVal PresPath As String, ByVal BtnType As ButtonTypes)

        ''' <summary>The preview toolbar's buttons, in order.</summary>
        Private Shared ReadOnly ToolbarButtons() As ButtonTypes = {ButtonTypes.Present, ButtonTypes.Edit, ButtonTypes.SearchReplicate, ButtonTypes.SaveAs, ButtonTypes.DeletePresentation, ButtonTypes.MovePresentaion, ButtonTypes.PublishPresentaion, ButtonTypes.KeywordManager, ButtonTypes.GenerateDataView}
        ''' <summary>
        ''' Parallel to ToolbarButtons by index, so both arrays must keep the same length and order;
        ''' the language key is the enum name in upper case, e.g. SaveAs gives "SAVEAS".
        ''' </summary>
        Private Shared ReadOnly ToolbarTexts() As String = {"Present", "Edit", "Replicate", "Save As", "Delete", "Move to Sidebar", "Publish", "Keywords", "Data View"}

        Private ReadOnly msGalleryDatabasePath As String
        Private ReadOnly moThumbnailSize As Size
        ''' <summary>
        ''' Nothing until the first Show and again after ClosePreviewForm; Show also rebuilds it
        ''' once disposed.
        ''' </summary>
        Private moPreviewForm As Form
        Private tsActions As ToolStrip
        Private picPreview As PictureBox
        Private lblName As Label
        Private lblDetails As Label
        Private lblPosition As Label
        Private btnBack As Button
        Private btnNext As Button
        Private msPresentationPath As String = String.Empty
        ''' <summary>
        ''' Last item shown, reused by Action_Click to refresh the window and by back/next to report
        ''' the index.
        ''' </summary>
        Private miPresentationNId As Integer
        Private miIndex As Integer
        Private miCount As Integer

        ''' <summary>The window that owns the preview window.</summary>
        Public OwnerForm As Form

        ''' <summary>
        ''' Only stores settings; no window exists until Show.
        ''' </summary>
        Public Sub New(ByVal galleryDatabasePath As String, ByVal thumbnailSize As Size)
            msGalleryDatabasePath = galleryDatabasePath
            moThumbnailSize = thumbnailSize
        End Sub

        ''' <summary>Shows the presentation presentationNId, item index of count in the gallery.</summary>
        Public Sub Show(ByVal presentationNId As Integer, ByVal index As Integer, ByVal count As Integer)
            Dim sFolder As String = String.Empty, sName As String = String.Empty, sType As String = String.Empty, sKeywords As String = String.Empty
            Using oCatalogue As New GalleryCatalogue(msGalleryDatabasePath)
                Dim dtItem As DataTable = oCatalogue.Table({"GalleryFolder", "Pres_Name", "Pres_Type", "UserKeywords"}, {GetType(String), GetType(String), GetType(String), GetType(String)},
                    "SELECT g.GalleryFolder, p.Pres_Name, p.Pres_Type, p.UserKeywords FROM Presentation p INNER JOIN Gallery g ON g.GalleryFolderNId = p.GalleryFolderNId WHERE p.Pres_NId = @p0", presentationNId)
                ' An unknown NId, or one whose folder has no Gallery row (the join is inner),
                ' returns leaving window and fields unchanged.
                If dtItem.Rows.Count = 0 Then Exit Sub
                sFolder = CStr(dtItem.Rows(0)(0))
                sName = CStr(dtItem.Rows(0)(1))
                sType = CStr(dtItem.Rows(0)(2))
                sKeywords = CStr(dtItem.Rows(0)(3))
            End Using
            ' Books and videos use Pres_Name itself as their path; other types are workbooks named
            ' after Pres_Name in their gallery folder, e.g. folder "G" and name "Pop" give
            ' "G\Pop.xls".
            If sType = GalleryCatalogue.TYPE_BOOK OrElse sType = GalleryCatalogue.TYPE_VIDEO Then
                msPresentationPath = sName
            Else
                msPresentationPath = Path.Combine(sFolder, sName & ".xls")
            End If
            miPresentationNId = presentationNId
            miIndex = index
            miCount = count

            ' A closed window was disposed with all its controls, so the whole form is rebuilt.
            If moPreviewForm Is Nothing OrElse moPreviewForm.IsDisposed Then CreatePreviewForm()
            ' The previous bitmap is disposed before it is replaced so its GDI handle is freed
            ' rather than left to the finalizer.
            If picPreview.Image IsNot Nothing Then picPreview.Image.Dispose()
            picPreview.Image = Nothing
            ' The thumbnail sits beside the item with a .jpg extension, e.g. "G\Pop.xls" gives
            ' "G\Pop.jpg"; a book folder uses its cover page instead.
            Dim sThumbnail As String = Path.ChangeExtension(msPresentationPath, ".jpg")
            If sType = GalleryCatalogue.TYPE_BOOK AndAlso Directory.Exists(msPresentationPath) Then sThumbnail = Path.Combine(msPresentationPath, New Search.DIBookInfo(msPresentationPath).CoverPagePath)
            If File.Exists(sThumbnail) Then
                ' Reading the bytes first keeps the .jpg file unlocked, and copying into a new
                ' Bitmap is needed because Image.FromStream needs its stream for the image's
                ' lifetime.
                Using oStream As New MemoryStream(File.ReadAllBytes(sThumbnail))
                    picPreview.Image = New Bitmap(Image.FromStream(oStream))
                End Using
            End If
            lblName.Text = Path.GetFileNameWithoutExtension(msPresentationPath)
            lblDetails.Text = TypeText(sType) & "   " & sFolder & Environment.NewLine &
                CommonUtility.LanguageText("KEYWORDS", "Keywords") & ": " & sKeywords
            ' The zero-based index is shown one-based, e.g. index 0 of 12 gives "1 / 12" with back
            ' disabled; at index 11 next is disabled.
            lblPosition.Text = (index + 1).ToString() & " / " & count.ToString()
            btnBack.Enabled = index > 0
            btnNext.Enabled = index < count - 1
            ' Workbooks enable every action; any other path leaves only Present, Delete, Publish
            ' and Keywords enabled.
            Dim bWorkbook As Boolean = msPresentationPath.EndsWith(".xls")
            For Each oItem As ToolStripItem In tsActions.Items
                Dim eButton As ButtonTypes = CType(oItem.Tag, ButtonTypes)
                oItem.Enabled = bWorkbook OrElse eButton = ButtonTypes.Present OrElse eButton = ButtonTypes.DeletePresentation OrElse eButton = ButtonTypes.PublishPresentaion OrElse eButton = ButtonTypes.KeywordManager
            Next
            ' Owner and position are set only when the window is hidden, centred on OwnerForm, so
            ' a window the user moved stays where it is across later Shows.
            If Not moPreviewForm.Visible Then
                If OwnerForm IsNot Nothing Then
                    moPreviewForm.Owner = OwnerForm
                    moPreviewForm.Location = New Point(OwnerForm.Left + (OwnerForm.Width - moPreviewForm.Width) \ 2, OwnerForm.Top + (OwnerForm.Height - moPreviewForm.Height) \ 2)
                End If
                moPreviewForm.Show()
            End If
            moPreviewForm.BringToFront()
        End Sub

        Public Sub Hide()
            If moPreviewForm IsNot Nothing AndAlso Not moPreviewForm.IsDisposed Then moPreviewForm.Hide()
        End Sub

        ''' <summary>
        ''' Closing a modeless form disposes it; clearing the field makes the next Show build a new
        ''' one.
        ''' </summary>
        Public Sub ClosePreviewForm()
            If moPreviewForm IsNot Nothing AndAlso Not moPreviewForm.IsDisposed Then moPreviewForm.Close()
            moPreviewForm = Nothing
        End Sub

        ''' <summary>
        ''' Does nothing before the window exists, as CreatePreviewForm reads the language texts
        ''' itself; it assumes the toolbar items are still in ToolbarButtons order.
        ''' </summary>
        Public Sub ApplyLanguageSettings()
            If moPreviewForm IsNot Nothing AndAlso Not moPreviewForm.IsDisposed Then
                moPreviewForm.RightToLeft = If(GaltaRio.Lib.DI_LibBAL.Utility.DILanguage.IsRTL, System.Windows.Forms.RightToLeft.Yes, System.Windows.Forms.RightToLeft.No)
                For i As Integer = 0 To ToolbarButtons.Length - 1
                    tsActions.Items(i).Text = CommonUtility.LanguageText(ToolbarButtons(i).ToString().ToUpperInvariant(), ToolbarTexts(i))
                Next
            End If
        End Sub

        ''' <summary>
        ''' Books, videos and unknown letters give empty text, so the details line then starts with
        ''' spaces and the folder.
        ''' </summary>
        Private Shared Function TypeText(ByVal typeLetter As String) As String
            Select Case typeLetter
                Case GalleryCatalogue.TYPE_TABLE : Return CommonUtility.LanguageText("TABLE", "Table")
                Case GalleryCatalogue.TYPE_GRAPH : Return CommonUtility.LanguageText("GRAPH", "Graph")
                Case GalleryCatalogue.TYPE_MAP : Return CommonUtility.LanguageText("MAP", "Map")
                Case Else : Return String.Empty
            End Select
        End Function

        ''' <summary>The preview window: toolbar, picture, name and details, back and next.</summary>
        Private Sub CreatePreviewForm()
            moPreviewForm = New Form
            moPreviewForm.FormBorderStyle = FormBorderStyle.SizableToolWindow
            moPreviewForm.ShowInTaskbar = False
            moPreviewForm.StartPosition = FormStartPosition.Manual
            moPreviewForm.Text = CommonUtility.LanguageText("PREVIEW", "Preview")
            ' At least 560 wide; e.g. 120 x 90 thumbnails give 560 x 400, since 360 is below the
            ' minimum and 270 + 130 = 400.
            moPreviewForm.ClientSize = New Size(Math.Max(moThumbnailSize.Width * 3, 560), moThumbnailSize.Height * 3 + 130)
            moPreviewForm.BackColor = Color.White

            tsActions = New ToolStrip
            tsActions.GripStyle = ToolStripGripStyle.Hidden
            tsActions.RenderMode = ToolStripRenderMode.System
            tsActions.LayoutStyle = ToolStripLayoutStyle.Flow
            For i As Integer = 0 To ToolbarButtons.Length - 1
                Dim oItem As New ToolStripButton(CommonUtility.LanguageText(ToolbarButtons(i).ToString().ToUpperInvariant(), ToolbarTexts(i)))
                ' The Tag holds the action, read back by Action_Click and by the enabling loop in
                ' Show.
                oItem.Tag = ToolbarButtons(i)
                AddHandler oItem.Click, AddressOf Action_Click
                tsActions.Items.Add(oItem)
            Next

            picPreview = New PictureBox
            picPreview.Dock = DockStyle.Fill
            picPreview.SizeMode = PictureBoxSizeMode.Zoom

            lblName = New Label
            lblName.Dock = DockStyle.Top
            lblName.Height = 22
            lblName.TextAlign = ContentAlignment.MiddleCenter

            Dim pnlBottom As New Panel
            pnlBottom.Dock = DockStyle.Bottom
            pnlBottom.Height = 64
            lblDetails = New Label
            lblDetails.Dock = DockStyle.Fill
            lblDetails.TextAlign = ContentAlignment.MiddleLeft
            btnBack = New Button
            btnBack.Text = "<"
            btnBack.Width = 40
            btnBack.Dock = DockStyle.Left
            btnNext = New Button
            btnNext.Text = ">"
            btnNext.Width = 40
            btnNext.Dock = DockStyle.Right
            lblPosition = New Label
            lblPosition.Dock = DockStyle.Right
            lblPosition.Width = 60
            lblPosition.TextAlign = ContentAlignment.MiddleCenter
            AddHandler btnBack.Click, AddressOf Back_Click
            AddHandler btnNext.Click, AddressOf Next_Click
            pnlBottom.Controls.Add(lblDetails)
            pnlBottom.Controls.Add(lblPosition)
            pnlBottom.Controls.Add(btnBack)
            pnlBottom.Controls.Add(btnNext)

            ' WinForms docks the last-added control first, so the toolbar takes the top edge, then
            ' the bottom panel, then the name under the toolbar, and the picture, added first,
            ' fills what is left; the bottom panel follows the same rule.
            moPreviewForm.Controls.Add(picPreview)
            moPreviewForm.Controls.Add(lblName)
            moPreviewForm.Controls.Add(pnlBottom)
            moPreviewForm.Controls.Add(tsActions)
            ' Bold is derived from the font ApplyFont set, so it must come after it.
            CommonUtility.ApplyFont(moPreviewForm)
            lblName.Font = New Font(lblName.Font, FontStyle.Bold)
        End Sub

        ''' <summary>Hands the action to the gallery; a preview still shown afterwards shows the presentation again (e.g. its new keywords).</summary>
        Private Sub Action_Click(ByVal sender As Object, ByVal e As EventArgs)
            ' Handlers run synchronously, so the refresh after them re-reads the catalogue and
            ' shows e.g. new keywords; if a handler hid the window nothing is reshown, and a
            ' deleted presentation makes Show return at the row check.
            RaiseEvent ToolbarBtnClicked(msPresentationPath, CType(CType(sender, ToolStripItem).Tag, ButtonTypes))
            If moPreviewForm IsNot Nothing AndAlso Not moPreviewForm.IsDisposed AndAlso moPreviewForm.Visible Then Show(miPresentationNId, miIndex, miCount)
        End Sub

        Private Sub Back_Click(ByVal sender As Object, ByVal e As EventArgs)
            ' Only the current index is reported; the host decides which item to show next.
            RaiseEvent BackNextClicked(miIndex, False)
        End Sub

        Private Sub Next_Click(ByVal sender As Object, ByVal e As EventArgs)
            RaiseEvent BackNextClicked(miIndex, True)
        End Sub

    End Class

End Namespace
