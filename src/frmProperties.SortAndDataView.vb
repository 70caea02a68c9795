' Runs the data view and user preference pages of the properties form. Fields move between the
' available list (lstDVAvl) and the selected list (lstDVSel), and each move is mirrored in
' TempDataview.Fields by shifting the field object between its Columns and Rows collections.
' Selected fields can be reordered in both places at once. The preference handlers pick colors,
' sound files and fonts, store choices in goUserPreference or form fields, and mostly end by
' calling EnableDisableApplyButton. mbFormLoaded stops handlers that fire while controls are still
' being filled from marking the page as changed.
Imports System.Drawing.Text
Imports System.IO
Imports GaltaRio.Lib.DI_LibBAL.UI.Presentations.Common
Imports GaltaRio.Lib.DI_LibBAL.UI.Presentations.Table
Imports GaltaRio.Lib.DI_LibBAL.UI.Presentations
Imports GaltaRio.Lib.DI_LibBAL.Connection
Imports GaltaRio.Lib.DI_LibDAL.Connection
Imports GaltaRio.Lib.DI_LibDAL
Imports GaltaRio.Lib.DI_LibBAL.UI
Imports GaltaRio.Lib.DI_LibBAL.UI.UserPreference.UserPreference
Imports GaltaRio.Lib.DI_LibBAL.Utility

Partial Public Class frmProperties
    Inherits GaltaRio.UC.DI_UCRTLControl.RTLForm

#Region "Property Page 6 Variables"
#End Region

#Region "Property Page 6 Methods And Functions"

#Region "DataView"

    '' Use : Used to Remove Item from selected listview to append in to Available listview  
    Private Sub lstsortSel_RemoveItems(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lstDVSel.DoubleClick, btnDVRemove.Click
        '' Variable Declaration
        Dim MaxItem As Integer = lstDVAvl.Items.Count
        Dim strFieldCode As String = String.Empty
        Dim Item As ListViewItem
        Dim nLstItem As ListViewItem

        ' MaxItem starts at the number of available items, so each item appended to lstDVAvl lands
        ' at index MaxItem; adding one per moved item keeps it pointing at the newest entry, which
        ' the tag rewrite below depends on.
        For Each Item In lstDVSel.SelectedItems
            '' To remove Item from selected listview to append in to Available listview 
            nLstItem = lstDVAvl.Items.Add(Item.Text)
            nLstItem.Tag = Item.Tag

            '' Check Break OjAllection is Selected Indicator/...code is to  remove selected indicator ... basically TAG value 
            '' first then remove other content...
            If Item.Tag.ToString.Contains(",") Then
                ' A comma in the tag marks a combined key, so only a leading portion is kept: the
                ' text ahead of the first comma, less the one character just before it, and that
                ' result is used as the lookup code for Fields.All.
                strFieldCode = Item.Tag.ToString.Substring(0, Item.Tag.ToString.IndexOf(",") - 1) '' Fields.AllCollection code contains index value 
                '' which is treat as secondary key cant read such field directly 
            Else
                strFieldCode = CStr(Item.Tag)
            End If

            ' Replaces the tag copied above with the cut code, so an item sent back to the
            ' available list carries a plain key that lstAvl_AddItems can pass straight to
            ' Fields.All.
            lstDVAvl.Items(MaxItem).Tag = strFieldCode

            ' The field object is looked up through All and moved from Rows to Columns, the
            ' reverse of the add path, so TempDataview keeps the same split as the two list views.
            TempDataview.Fields.Columns.Add(TempDataview.Fields.All(strFieldCode))
            TempDataview.Fields.Rows.Remove(TempDataview.Fields.All(strFieldCode))

            ' When a classification or metadata field leaves the view, the matching saved
            ' selection on TempDataview is cleared; any other code leaves these properties as they
            ' are.
            Select Case strFieldCode
                Case "CLS_SR_"
                    TempDataview.ICSourceGIds = String.Empty
                Case "CLS_GL_"
                    TempDataview.ICGoalGIds = String.Empty
                Case "CLS_TH_"
                    TempDataview.ICThemeGIds = String.Empty
                Case "CLS_SC_"
                    TempDataview.ICSectorGIds = String.Empty
                Case "CLS_IT_"
                    TempDataview.ICInstitutionalGIds = String.Empty
                Case "CLS_CN_"
                    TempDataview.ICConventionGIds = String.Empty
                Case "MD_IND_"
                    TempDataview.MetadataIndicatorField = String.Empty
                Case "MD_AREA_"
                    TempDataview.MetadataAreaField = String.Empty
                Case "MD_SRC_"
                    TempDataview.MetadataSourceField = String.Empty
            End Select

            ' For CLS codes, ICFields is rebuilt without the entries that start with the code,
            ' ignoring case; for example "CLS_SR_a,CLS_GL_b" with code "CLS_SR_" becomes
            ' "CLS_GL_b". A comma is written only between kept entries, so the result never starts
            ' with one.
            If strFieldCode.ToString.ToLower.StartsWith("CLS".ToLower) Then
                Dim arr As String() = TempDataview.ICFields.Split(",")

                TempDataview.ICFields = String.Empty
                For i As Integer = 0 To arr.Length - 1
                    If arr(i).ToLower.StartsWith(strFieldCode.ToString.ToLower) = False Then
                        If String.IsNullOrEmpty(TempDataview.ICFields) = False Then
                            TempDataview.ICFields &= ","
                        End If
                        TempDataview.ICFields &= arr(i)
                    End If
                Next
            End If

            '' Once item transfer from selected listview to available listview the selected listview item will remove 
            '' Using Remove() Method
            Item.Remove()
            MaxItem += 1
        Next
        ' The data view string is rebuilt once, after every selected item has been moved.
        UpdateDataViewString()

        nLstItem = Nothing
        Item = Nothing
    End Sub
    ''' <summary>
    ''' A KeyState of 1 means only the left mouse button is down, which shows the copy cursor; any
    ''' other key state shows move. Data that isn't text still gets All. These effects only set the
    ''' cursor, because the drop handler never reads the dragged data.
    ''' </summary>
    Private Sub lstDVSel_DragEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles lstDVSel.DragEnter
        If e.Data.GetDataPresent(DataFormats.Text) Then

            If e.KeyState = 1 Then
                e.Effect = DragDropEffects.Copy
            Else
                e.Effect = DragDropEffects.Move
            End If

        Else
            e.Effect = DragDropEffects.All
        End If
    End Sub
    Private Sub lstsortSel_DragDrop(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles lstDVSel.DragDrop
        ' The drop ignores the dragged data and moves whatever is currently selected in lstDVAvl.
        ' A Nothing sender also skips the select-all branch.
        lstAvl_AddItems(Nothing, Nothing)
    End Sub
    ''' <summary>
    ''' Add selected dataview field to selected paned
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub lstAvl_AddItems(ByVal sender As System.Object, ByVal e As System.EventArgs) _
                                                                    Handles lstDVAvl.DoubleClick, _
                                                                            btnDVSelect.Click, _
                                                                            btnDVSelectAll.Click

        Dim MaxItem As Integer
        Dim Item As ListViewItem, slstItem As ListViewItem

        ' Only the Select All button marks every available item as selected, matched by control
        ' name without regard to case; double-click and the Select button move just the current
        ' selection.
        If Not sender Is Nothing Then
            If TypeOf sender Is GaltaRio.UC.DI_UCXPControl.DI5_HoverGradientButton Then
                If CType(sender, GaltaRio.UC.DI_UCXPControl.DI5_HoverGradientButton).Name.ToLower = btnDVSelectAll.Name.ToLower Then
                    For Each Item In lstDVAvl.Items
                        '' To select Listview Item before Adding to another listview 
                        Item.Selected = True
                    Next
                End If
            End If
        End If

        ' Same indexing as in removal: MaxItem tracks where each new item lands in lstDVSel.
        MaxItem = lstDVSel.Items.Count

        '' To add Item from one listview to another
        For Each Item In lstDVAvl.SelectedItems
            slstItem = lstDVSel.Items.Add(Item.Text)
            slstItem.Tag = Item.Tag

            lstDVSel.Items(MaxItem).Tag = Item.Tag

            ' The field goes from Columns to Rows. The tag is used as the key with no comma
            ' trimming, so available items must already hold a plain code.
            TempDataview.Fields.Rows.Add(TempDataview.Fields.All(Item.Tag))
            TempDataview.Fields.Columns.Remove(TempDataview.Fields.All(Item.Tag))

            ' Fields whose tags begin with MD or CLS get image 2 and all others image 1. This test
            ' is case sensitive, unlike the CLS check used in removal.
            If slstItem.Tag.ToString.StartsWith("MD") Or slstItem.Tag.ToString.StartsWith("CLS") Then
                slstItem.ImageIndex = 2
            Else
                slstItem.ImageIndex = 1
            End If

            Item.Remove()
            MaxItem += 1
        Next

        ' Adding refreshes only the Apply button; it does not rebuild the data view string as
        ' removal and move down do.
        EnableDisableApplyButton()

        slstItem = Nothing
        Item = Nothing
    End Sub
    Private Sub lstDVAvl_ItemDrag(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ItemDragEventArgs) Handles lstDVAvl.ItemDrag
        '' DoDragDrop performed when drag & drop concept is used to transfer filed from first listview to other listview 
        lstDVAvl.DoDragDrop(lstDVAvl.SelectedItems, DragDropEffects.All)
    End Sub
    Private Sub btnDVUp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDVUp.Click
        Dim Item As ListViewItem, Index As Integer, cntr As Integer

        For Each Item In lstDVSel.SelectedItems
            Index = lstDVSel.Items.IndexOf(Item)

            ' The first row can't move up. Otherwise a clone is inserted one place higher and the
            ' original, now pushed to Index + 1, is removed. For A,B,C with B at 1: insert gives
            ' B',A,B,C and removal gives B',A,C. The clone is left selected.
            If Index > 0 Then
                lstDVSel.Items.Insert(Index - 1, CType(lstDVSel.Items.Item(Index).Clone, System.Windows.Forms.ListViewItem)).Selected = True
                lstDVSel.Items.RemoveAt(Index + 1)

                ' Rows.MoveUp gets the old index and the row found through the original item's
                ' tag, which is still valid after that item leaves the list.
                TempDataview.Fields.Rows.MoveUp(Index, TempDataview.Fields.Rows.Item(Item.Tag))
            End If
        Next

        Item = Nothing
        Index = Nothing : cntr = Nothing

        EnableDisableApplyButton()
    End Sub
    Private Sub btnDVDown_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDvdown.Click
        Dim Item As ListViewItem, Index As Integer, cntr As Integer

        For Each Item In lstDVSel.SelectedItems
            Index = lstDVSel.Items.IndexOf(Item)

            ' The last row can't move down. Otherwise the clone is inserted at Index + 2, past the
            ' next item, and then the original at Index is removed. For A,B,C with A at 0:
            ' A,B,A',C and then B,A',C.
            If Index < lstDVSel.Items.Count - 1 Then
                lstDVSel.Items.Insert(Index + 2, CType(lstDVSel.Items.Item(Index).Clone, System.Windows.Forms.ListViewItem)).Selected = True
                lstDVSel.Items.RemoveAt(Index)

                TempDataview.Fields.Rows.MoveDown(Index, TempDataview.Fields.Rows.Item(Item.Tag))
            End If
        Next

        ' Unlike move up, move down rebuilds the data view string before refreshing the Apply
        ' button.
        UpdateDataViewString()
        Item = Nothing
        Index = Nothing
        cntr = Nothing
        EnableDisableApplyButton()
    End Sub
    ''' <summary>
    ''' Both checkboxes are read when settings are applied, so here they only refresh the Apply
    ''' button.
    ''' </summary>
    Private Sub chkDVAltClr_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkDVAltClr.CheckedChanged, chkAllowRowFiltering.CheckedChanged
        EnableDisableApplyButton()
    End Sub
    Private Sub lblDVAltClr_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblDVAltClr.Click
        Browse_Apply_Color(lblDVAltClr)
    End Sub
    Private Sub picLeft_Click(ByVal sender As Object, ByVal e As EventArgs) Handles picLeft.Click
        ' The chosen alignment is kept in miData_Value_Alignment, and setDataValueAlignImages
        ' redraws the three pictures to show it.
        miData_Value_Alignment = Alignment.Left
        setDataValueAlignImages()
        EnableDisableApplyButton()
    End Sub
    Private Sub picCenter_Click(ByVal sender As Object, ByVal e As EventArgs) Handles picCenter.Click
        miData_Value_Alignment = Alignment.Center
        setDataValueAlignImages()
        EnableDisableApplyButton()
    End Sub
    Private Sub picRight_Click(ByVal sender As Object, ByVal e As EventArgs) Handles picRight.Click
        miData_Value_Alignment = Alignment.Right
        setDataValueAlignImages()
        EnableDisableApplyButton()
    End Sub
    Private Sub nudGraphPreviewLimit_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles nudGraphPreviewLimit.KeyUp
        ' KeyUp pulls typed values back to Maximum before the control's own validation runs; the
        ' two handlers below do the same.
        If nudGraphPreviewLimit.Value > nudGraphPreviewLimit.Maximum Then nudGraphPreviewLimit.Value = nudGraphPreviewLimit.Maximum
    End Sub
    Private Sub nudPageSize_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles nudPageSize.KeyUp
        If nudPageSize.Value > nudPageSize.Maximum Then nudPageSize.Value = nudPageSize.Maximum
    End Sub
    Private Sub nudTablePreviewLimit_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles nudTablePreviewLimit.KeyUp
        If nudTablePreviewLimit.Value > nudTablePreviewLimit.Maximum Then nudTablePreviewLimit.Value = nudTablePreviewLimit.Maximum
    End Sub
    Private Sub nudPageSize_ValueChanged(ByVal sender As Object, ByVal e As EventArgs) Handles nudPageSize.ValueChanged, nudGraphPreviewLimit.ValueChanged, nudTablePreviewLimit.ValueChanged
        ' ValueChanged also fires while the form fills these controls, so until mbFormLoaded is
        ' set the Apply button is left alone.
        If mbFormLoaded = False Then
            Exit Sub
        End If
        EnableDisableApplyButton()
    End Sub
#End Region

#Region "User Preference"
    Private Sub MapColors(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblMapClr4Fill.Click, lblMapClr3Fill.Click, lblMapClr2Fill.Click, lblMapClr1Fill.Click
        ' Sender is late bound and matched by control name, so each swatch label opens the color
        ' dialog for itself.
        Select Case sender.name
            Case Me.lblMapClr1Fill.Name
                Browse_Apply_Color(lblMapClr1Fill)
            Case Me.lblMapClr2Fill.Name
                Browse_Apply_Color(lblMapClr2Fill)
            Case Me.lblMapClr3Fill.Name
                Browse_Apply_Color(lblMapClr3Fill)
            Case Me.lblMapClr4Fill.Name
                Browse_Apply_Color(lblMapClr4Fill)
        End Select
    End Sub
    Private Sub btnSmooth_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSmooth.Click
        ' BuildRangeColor returns HTML color strings built from the first and fourth swatches,
        ' asked for four steps. Entries 0 to 3 are written back to the four labels in order, so at
        ' least four entries must come back.
        Dim colors As String() = BuildRangeColor(lblMapClr1Fill.BackColor, lblMapClr4Fill.BackColor, 4)
        lblMapClr1Fill.BackColor = ColorTranslator.FromHtml(colors(0))
        lblMapClr2Fill.BackColor = ColorTranslator.FromHtml(colors(1))
        lblMapClr3Fill.BackColor = ColorTranslator.FromHtml(colors(2))
        lblMapClr4Fill.BackColor = ColorTranslator.FromHtml(colors(3))
        colors = Nothing
    End Sub
    Private Sub bntSoundsBrowse_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bntSoundsBrowse.Click
        Dim dlgB As New OpenFileDialog
        dlgB.Filter = "Sounds (*.wav)|*.wav"
        dlgB.ShowDialog()
        ' A cancelled dialog leaves FileName empty, so nothing is copied or listed.
        If dlgB.FileName.Length > 0 Then
            '' Copy Selected File to sounds folder with its same name 
            '' If Same File Exists Then Override it 
            '' This File is overrides because there may some change in file with same name 
            Try
                ' The copy overwrites a file with the same name in the sounds folder. A failed
                ' copy is only written to debug output, and the name is still added to the combo
                ' below.
                File.Copy(dlgB.FileName, gsFldrSounds & Path.GetFileName(dlgB.FileName), True)
            Catch ex As Exception
                Debug.Print(ex.Message)
            End Try
            '' Add File Name to Combobox 
            cmbSounds.SelectedIndex = cmbSounds.Items.Add(Path.GetFileName(dlgB.FileName))
        End If
        dlgB = Nothing
    End Sub
    Private Sub cmbSounds_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbSounds.SelectedIndexChanged
        If mbFormLoaded = False Then Exit Sub

        goUserPreference.Sound.SoundFile = cmbSounds.Text
        ' Any tag other than "PLAYING" counts as stopped, so btnPlay_Click takes its play branch
        ' and the newly chosen sound starts.
        btnPlay.Tag = "STOPED"
        btnPlay_Click(Nothing, Nothing)
        EnableDisableApplyButton()
    End Sub

    Private Sub btnPlay_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPlay.Click
        Dim img As Drawing.Bitmap
        ' The tag holds the play state. Stopping also saves Mute = True, and playing clears Mute
        ' before PlaySelSound runs. The button shows the matching image from the main form.
        If btnPlay.Tag = "PLAYING" Then
            StopMusic()
            btnPlay.Tag = "STOPPED"
            btnPlay.Image = goFrmMain.picMuteSound.Image
            goUserPreference.Sound.Mute = True
            img = CType(goFrmMain.picMuteSound.Image, System.Drawing.Bitmap)
        Else
            goUserPreference.Sound.Mute = False
            PlaySelSound()
            btnPlay.Tag = "PLAYING"
            btnPlay.Image = goFrmMain.picPlaySound.Image
            img = CType(goFrmMain.picPlaySound.Image, System.Drawing.Bitmap)
        End If
    End Sub

#End Region

#Region "Common to UC Interface Design"
    ''' <summary>
    ''' Gives the header panels of both lists a gradient background and two bottom lines, and lines
    ''' up the product labels with their text boxes.
    ''' </summary>
    Private Sub SetPageLayout()
        'Page 6 UI Customization
        SetControlGradientEffect(pnlDVAvlTop, GRAD_EffectFor.BACKGROUND, Nothing)
        SetControlGradientEffect(pnlAvlGrad1, GRAD_EffectFor.BOTTOM_LINE1, Nothing)
        SetControlGradientEffect(pnlAvlGrad2, GRAD_EffectFor.BOTTOM_LINE2, Nothing)
        SetControlGradientEffect(pnlDVSelTop, GRAD_EffectFor.BACKGROUND, Nothing)
        SetControlGradientEffect(pnlS1SelGrad1, GRAD_EffectFor.BOTTOM_LINE1, Nothing)
        SetControlGradientEffect(pnlS1SelGrad2, GRAD_EffectFor.BOTTOM_LINE2, Nothing)
        lblProductName.Left = txtProductName.Left
        lblProductPath.Left = txtProductPath.Left
    End Sub

    Private Sub Browse_Apply_Color(ByRef oLbl As System.Windows.Forms.Label)
        ' The dialog opens on the label's current color, and only OK changes it. The Apply button
        ' is refreshed even when the dialog is cancelled.
        With ColorDialog
            .Color = oLbl.BackColor
            If .ShowDialog = Windows.Forms.DialogResult.OK Then
                oLbl.BackColor = .Color
            End If
        End With
        EnableDisableApplyButton()
    End Sub
    Private Sub LoadFontSettings()
        Dim objFontCollection As System.Drawing.Text.InstalledFontCollection
        objFontCollection = New System.Drawing.Text.InstalledFontCollection()

        For i As Integer = 0 To objFontCollection.Families.Length - 1
            cmbFontName.Items.Add(objFontCollection.Families(i).Name)
        Next

        'Fill Font Style Combo
        Dim dt As New DataTable
        dt.Columns.Add("StyleName")
        dt.Columns.Add("StyleID")
        ' The style list comes from the saved preference font, not from the name shown in
        ' cmbFontName. Each StyleID matches the numeric value of its FontStyle flag (0, 1, 2, 4,
        ' 8), and StyleName stores the enum's name as text.
        Dim oFont As New FontFamily(goUserPreference.Language.FontName)

        If oFont.IsStyleAvailable(FontStyle.Regular) Then dt.Rows.Add(FontStyle.Regular, 0)
        If oFont.IsStyleAvailable(FontStyle.Bold) Then dt.Rows.Add(FontStyle.Bold, 1)
        If oFont.IsStyleAvailable(FontStyle.Italic) Then dt.Rows.Add(FontStyle.Italic, 2)
        If oFont.IsStyleAvailable(FontStyle.Underline) Then dt.Rows.Add(FontStyle.Underline, 4)
        If oFont.IsStyleAvailable(FontStyle.Strikeout) Then dt.Rows.Add(FontStyle.Strikeout, 8)
        oFont.Dispose()

        With cmbFontStyle
            .ValueMember = "StyleID"
            .DisplayMember = "StyleName"
            .DataSource = dt
        End With
        dt = Nothing

        'Populate font size
        nudFontSize.Minimum = 6
        ' The saved font size must lie between 6 and 40, or setting nudFontSize.Value below
        ' throws.
        nudFontSize.Maximum = 40

        ' A saved font that isn't installed is still added to the list, so assigning Text can show
        ' it.
        If Not cmbFontName.Items.Contains(goUserPreference.Language.FontName) Then cmbFontName.Items.Add(goUserPreference.Language.FontName)
        cmbFontName.Text = goUserPreference.Language.FontName
        ' This matches because the StyleName rows hold the FontStyle names as text.
        cmbFontStyle.Text = goUserPreference.Language.FontStyle.ToString

        nudFontSize.Value = goUserPreference.Language.FontSize
    End Sub
    Private Sub LoadImages()
        'Applies to Page 6
        btnDVSelectAll.Image = Image.FromFile(gsFldrCommonImages & "select_all.png")
        btnDVSelect.Image = Image.FromFile(gsFldrCommonImages & "select_highlighted.png")
        btnDVRemove.Image = Image.FromFile(gsFldrCommonImages & "clear_highlighted.png")
        ' The up and down arrows come from positions 11 and 12 of the main form's 16x16 image
        ' list; the other three images are read from the common images folder.
        btnDVUp.Image = goFrmMain.imgLst_16x16.Images(11)
        btnDvdown.Image = goFrmMain.imgLst_16x16.Images(12)
        ' For right-to-left layouts the three directional images are rotated 180 degrees in place,
        ' so their arrows point the other way.
        If gbRTL = True Then

            btnDVSelectAll.Image.RotateFlip(RotateFlipType.Rotate180FlipNone)

            btnDVSelect.Image.RotateFlip(RotateFlipType.Rotate180FlipNone)

            btnDVRemove.Image.RotateFlip(RotateFlipType.Rotate180FlipNone)
        End If
    End Sub
    Private Sub FillDBLanguages()
        Dim dt As DataTable
        cmbDatabaseLanguage.Items.Clear()
        ' Languages are loaded only when a connection with a database name is chosen; without one
        ' the combo is disabled and left empty.
        If IsNothing(goUserPreference.Database.SelectedConnectionDetail) = False AndAlso String.IsNullOrEmpty(goUserPreference.Database.SelectedConnectionDetail.DbName) = False Then
            dt = goDIConnection.DILanguages(goDIConnection.DIDataSetDefault)
            cmbDatabaseLanguage.DisplayMember = "Language_Name"
            cmbDatabaseLanguage.ValueMember = "Language_Code"
            cmbDatabaseLanguage.DataSource = dt
            If Not String.IsNullOrEmpty(goUserPreference.Database.DatabaseLanguage) Then
                ' The first character of the saved language is dropped before it is matched
                ' against Language_Code.
                cmbDatabaseLanguage.SelectedValue = CStr(goUserPreference.Database.DatabaseLanguage.Substring(1))
            Else
                ' With no saved language the second entry is picked, which needs at least two
                ' language rows.
                cmbDatabaseLanguage.SelectedIndex = 1
            End If
        Else
            cmbDatabaseLanguage.Enabled = False
        End If
    End Sub

    Private Sub LoadAvlLanguages()
        cmbLanguages.Items.Clear()
        ' Each XML file in the language folder becomes one entry, shown by its file name without
        ' the extension.
        For Each sFile As String In System.IO.Directory.GetFiles(gsFldrLng, "*.xml")
            cmbLanguages.Items.Add(System.IO.Path.GetFileNameWithoutExtension(sFile))
        Next
    End Sub
#End Region

#End Region

End Class
