' Keeps the properties form's Data View column lists and its Apply button in step with the saved
' user preferences. FillDataViewCols fills the available and selected list views from
' goUserPreference.DataView, tagging each item with its FieldID. UpdateDataViewString expands
' compound metadata and classification tags on selected items into comma lists held in
' TempDataview. It then calls EnableDisableApplyButton, which compares every saved preference with
' the form's controls and TempDataview. A single difference enables Apply, and some differences
' also raise the restart flags that other code reads.
Imports System.Resources

Imports GaltaRio.Lib.DI_LibBAL.UI.UserPreference
Imports GaltaRio.Lib.DI_LibBAL.UI.Presentations

Imports GaltaRio.Lib.DI_LibDAL.Connection
Imports GaltaRio.Lib.DI_LibDAL.Structure
Imports GaltaRio.Lib.DI_LibDAL.Utility


Partial Public Class frmProperties
    Inherits UC.DI_UCRTLControl.RTLForm

#Region "Variable Declarations"

    'Indicates Appllication has to be restarted
    'Indicates Appllication has to be restarted
    'Tag for ListView Item
    'Sound Track for Welcome Sound
    'Mute mode for playing Sound of Welcome.

#End Region

#Region "Controls"

#End Region

#Region "Helper Functions And Subroutines"

    ''' <summary>
    ''' Rebuilds the Apply state from scratch on every call, so Apply ends up enabled only while at
    ''' least one control differs from goUserPreference. Changing a value and then changing it back
    ''' disables Apply again.
    ''' </summary>
    Private Sub EnableDisableApplyButton()

        ' Control events can fire while the form is still being populated, and mbFormLoaded makes
        ' those calls do nothing, so the flags keep their previous values.
        If mbFormLoaded = False Then
            Return
        End If

        ' Both restart flags are cleared here and set again below only by the checks that still
        ' differ. Classic view and the font settings set mbRestartApp, while interface and
        ' database language set mbAppRestart.
        mbAppRestart = False
        mbRestartApp = False
        btnApply.Enabled = False

        If goUserPreference.General.ShowAutoSelectDialog <> chkAutoSelectFilter.Checked Then
            btnApply.Enabled = True
        End If

        If goUserPreference.General.ShowPresentationSaveDialog <> chkPresentationSavePrompt.Checked Then
            btnApply.Enabled = True
        End If

        If goUserPreference.General.SortAreaTreeByAreaId <> chkAreaTree.Checked Then
            btnApply.Enabled = True
        End If

        If goUserPreference.General.ShowGlobalColor <> chkGlobalColor.Checked Then
            btnApply.Enabled = True
        End If

        ' The stored colour is an HTML colour string, so the label colour is converted with ToHtml
        ' before the two strings are compared.
        If goUserPreference.General.GlobalColor <> System.Drawing.ColorTranslator.ToHtml(lblGlobalColor.BackColor) Then
            btnApply.Enabled = True
        End If

        If goUserPreference.General.ShowRecommendedSourceColor <> chkRecSourceColor.Checked Then
            btnApply.Enabled = True
        End If

        If goUserPreference.General.RecommendedSourceColor <> System.Drawing.ColorTranslator.ToHtml(lblRecSourceColor.BackColor) Then
            btnApply.Enabled = True
        End If

        If goUserPreference.General.ShowComments <> chkShowComments.Checked Then
            btnApply.Enabled = True
        End If

        If goUserPreference.General.ShowExcel <> chkShowExcel.Checked Then
            btnApply.Enabled = True
        End If

        If goUserPreference.General.ClassicView <> chkClassicView.Checked Then
            mbRestartApp = True
            btnApply.Enabled = True
        End If

        If goUserPreference.Language.InterfaceLanguage <> cmbLanguages.Text Then
            mbAppRestart = True
            btnApply.Enabled = True
        End If

        If goUserPreference.Language.FontName <> cmbFontName.Text Then
            mbRestartApp = True
            btnApply.Enabled = True
        End If

        If goUserPreference.Language.FontSize <> Convert.ToInt32(nudFontSize.Value) Then
            mbRestartApp = True
            btnApply.Enabled = True
        End If

        If goUserPreference.Language.FontStyle <> CInt(cmbFontStyle.SelectedValue) Then
            mbRestartApp = True
            btnApply.Enabled = True
        End If

        ' The stored database language carries a leading underscore before the combo's selected
        ' value. For example, a stored "_en" matches a selected value of "en".
        If goUserPreference.Database.DatabaseLanguage <> ("_" & cmbDatabaseLanguage.SelectedValue) Then
            mbAppRestart = True
            btnApply.Enabled = True
        End If

        ' DefaultICType and SelectedICs are form-level values set elsewhere on the form, not read
        ' from a control here.
        If goUserPreference.Indicator.DefaultICType <> DefaultICType Then
            btnApply.Enabled = True
        End If

        If goUserPreference.Indicator.SelectedICType <> SelectedICs Then
            btnApply.Enabled = True
        End If

        If goUserPreference.UserSelection.ShowIUS <> chkShowIUS.Checked Then
            btnApply.Enabled = True
        End If

        If goUserPreference.Indicator.ShowIndicatorWithData = chkIndicatorWithMissingData.Checked Then
            btnApply.Enabled = True
        End If

        ' Compares the saved and pending field lists position by position up to the longer list's
        ' length. A different FieldID at any position, meaning a reorder or a replacement, enables
        ' Apply and stops the scan.
        For liLoop As Integer = 0 To Math.Max(goUserPreference.DataView.Fields.Rows.Count - 1, TempDataview.Fields.Rows.Count - 1)
            If Not IsNothing(goUserPreference.DataView.Fields.Rows(liLoop)) And Not IsNothing(TempDataview.Fields.Rows(liLoop)) Then
                If goUserPreference.DataView.Fields.Rows(liLoop).FieldID <> TempDataview.Fields.Rows(liLoop).FieldID Then
                    btnApply.Enabled = True
                    Exit For
                End If
            Else
                ' Reached when the entry at this position is Nothing on either side, which is
                ' treated as a change.
                btnApply.Enabled = True
                Exit For
            End If
        Next

        ' The metadata field lists are compared case-insensitively, so "MD_IND_x" and "md_ind_x"
        ' count as equal.
        If goUserPreference.DataView.MetadataIndicatorField.ToLower <> TempDataview.MetadataIndicatorField.ToLower Or _
           goUserPreference.DataView.MetadataAreaField.ToLower <> TempDataview.MetadataAreaField.ToLower Or _
           goUserPreference.DataView.MetadataSourceField.ToLower <> TempDataview.MetadataSourceField.ToLower Then
            btnApply.Enabled = True
        End If

        If (goUserPreference.DataView.ICSourceGIds.ToLower <> TempDataview.ICSourceGIds.ToLower Or _
            goUserPreference.DataView.ICGoalGIds.ToLower <> TempDataview.ICGoalGIds.ToLower Or _
            goUserPreference.DataView.ICInstitutionalGIds.ToLower <> TempDataview.ICInstitutionalGIds.ToLower Or _
            goUserPreference.DataView.ICThemeGIds.ToLower <> TempDataview.ICThemeGIds.ToLower Or _
            goUserPreference.DataView.ICSectorGIds.ToLower <> TempDataview.ICSectorGIds.ToLower Or _
            goUserPreference.DataView.ICConventionGIds.ToLower <> TempDataview.ICConventionGIds.ToLower) Then
            btnApply.Enabled = True
        End If

        If chkDVAltClr.Checked <> goUserPreference.DataView.ShowDataviewAlternateColor Or _
            goUserPreference.DataView.DataviewAlternateColor <> System.Drawing.ColorTranslator.ToHtml(lblDVAltClr.BackColor) Then
            btnApply.Enabled = True
        End If

        If chkAllowRowFiltering.Checked <> goUserPreference.DataView.AllowRowFiltering Then
            btnApply.Enabled = True
        End If

        If goUserPreference.DataView.DataValueAlignment <> miData_Value_Alignment Then
            btnApply.Enabled = True
        End If

        If goUserPreference.General.PageSize <> Convert.ToInt32(nudPageSize.Value) Then
            btnApply.Enabled = True
        End If
        If goUserPreference.DataView.TablePreviewLimit <> Convert.ToInt32(nudTablePreviewLimit.Value) Then
            btnApply.Enabled = True
        End If

        If goUserPreference.DataView.GraphPreviewLimit <> Convert.ToInt32(nudGraphPreviewLimit.Value) Then
            btnApply.Enabled = True
        End If

        ' Legend colours are parsed from their stored HTML strings and compared as OLE integers.
        ' Two different HTML spellings of the same colour therefore count as unchanged.
        If System.Drawing.ColorTranslator.ToOle(System.Drawing.ColorTranslator.FromHtml(goUserPreference.Mapping.DefaultLegendColors(0))) <> System.Drawing.ColorTranslator.ToOle(lblMapClr1Fill.BackColor) Then
            btnApply.Enabled = True
        End If

        If System.Drawing.ColorTranslator.ToOle(System.Drawing.ColorTranslator.FromHtml(goUserPreference.Mapping.DefaultLegendColors(1))) <> System.Drawing.ColorTranslator.ToOle(lblMapClr2Fill.BackColor) Then
            btnApply.Enabled = True
        End If

        If System.Drawing.ColorTranslator.ToOle(System.Drawing.ColorTranslator.FromHtml(goUserPreference.Mapping.DefaultLegendColors(2))) <> System.Drawing.ColorTranslator.ToOle(lblMapClr3Fill.BackColor) Then
            btnApply.Enabled = True
        End If

        If System.Drawing.ColorTranslator.ToOle(System.Drawing.ColorTranslator.FromHtml(goUserPreference.Mapping.DefaultLegendColors(3))) <> System.Drawing.ColorTranslator.ToOle(lblMapClr4Fill.BackColor) Then
            btnApply.Enabled = True
        End If

        ' mbSoundMute and SoundTrack hold the form's pending sound choices, which are compared
        ' with the saved sound settings.
        If goUserPreference.Sound.Mute <> mbSoundMute Then
            btnApply.Enabled = True
        End If

        If goUserPreference.Sound.SoundFile <> SoundTrack Then
            btnApply.Enabled = True
        End If

    End Sub

    ''' <summary>
    ''' Turns compound tags on selected items into the comma-separated field lists kept in
    ''' TempDataview, then refreshes the Apply state.
    ''' </summary>
    Private Sub UpdateDataViewString()

        Dim lsDVCols() As String
        Dim liLoop As Integer
        Dim lsDynamicCol() As String
        Dim liMDInd As Integer
        Dim liMDArea As Integer
        Dim liMDSRC As Integer
        Dim liGIDS As Integer

        msDataViewCols = ""

        For Each lvlsi As ListViewItem In lstDVSel.Items
            ' A tag of the form "MD_IND_a,b" becomes "MD_IND_a,MD_IND_b" in
            ' MetadataIndicatorField. A bare prefix with nothing after it is skipped by the length
            ' check.
            If lvlsi.Tag.ToString.StartsWith("MD_IND_") Then
                If lvlsi.Tag.ToString.Length > 7 Then
                    msDataViewCols = String.Empty
                    lsDynamicCol = lvlsi.Tag.ToString.Substring(7).Split(","c)
                    For liMDInd = 0 To lsDynamicCol.Length - 1
                        If msDataViewCols.Length > 0 Then
                            msDataViewCols &= ","
                        End If
                        msDataViewCols &= ("MD_IND_" & lsDynamicCol(liMDInd))
                    Next liMDInd
                    TempDataview.MetadataIndicatorField = msDataViewCols
                    ' The tag written back is the first selected item's, not necessarily lvlsi's,
                    ' so a selection must exist in lstDVSel when an expandable tag is found.
                    lstDVSel.SelectedItems(0).Tag = FieldTag
                End If
            ElseIf lvlsi.Tag.ToString.StartsWith("MD_AREA_") Then
                If lvlsi.Tag.ToString.Length > 8 Then
                    msDataViewCols = String.Empty
                    lsDynamicCol = lvlsi.Tag.ToString.Substring(8).Split(","c)
                    For liMDArea = 0 To lsDynamicCol.Length - 1
                        If msDataViewCols.Length > 0 Then
                            msDataViewCols &= ","
                        End If
                        msDataViewCols &= ("MD_AREA_" & lsDynamicCol(liMDArea))
                    Next liMDArea
                    TempDataview.MetadataAreaField = msDataViewCols
                    lstDVSel.SelectedItems(0).Tag = FieldTag
                End If
            ElseIf lvlsi.Tag.ToString.StartsWith("MD_SRC_") Then
                If lvlsi.Tag.ToString.Length > 7 Then
                    msDataViewCols = String.Empty
                    lsDynamicCol = lvlsi.Tag.ToString.Substring(7).Split(","c)
                    For liMDSRC = 0 To lsDynamicCol.Length - 1
                        If msDataViewCols.Length > 0 Then
                            msDataViewCols &= ","
                        End If
                        msDataViewCols &= ("MD_SRC_" & lsDynamicCol(liMDSRC))
                    Next liMDSRC
                    TempDataview.MetadataSourceField = msDataViewCols
                    lstDVSel.SelectedItems(0).Tag = FieldTag
                End If
            ElseIf lvlsi.Tag.ToString.StartsWith("CLS_") Then
                If lvlsi.Tag.ToString.Length > 7 Then
                    msDataViewCols = String.Empty
                    ' Removes every existing ICFields entry of the same group, so that
                    ' re-selecting the group replaces its ids instead of adding duplicates.
                    lsDVCols = TempDataview.ICFields.Split(","c)
                    TempDataview.ICFields = String.Empty
                    For liLoop = 0 To lsDVCols.Length - 1
                        If Not lsDVCols(liLoop).StartsWith(lvlsi.Tag.ToString.Substring(0, 6)) Then
                            If Not String.IsNullOrEmpty(TempDataview.ICFields) Then
                                TempDataview.ICFields &= ","
                            End If
                            TempDataview.ICFields &= lsDVCols(liLoop)
                        End If
                    Next

                    ' Builds the new entries for the group, here "CLS_SC_g1,CLS_SC_g2", appended
                    ' after the other groups' remaining entries.
                    lsDynamicCol = lvlsi.Tag.ToString.Substring(7).Split(","c)
                    For liGIDS = 0 To lsDynamicCol.Length - 1
                        If lsDynamicCol.Length > liGIDS Then
                            If msDataViewCols.Length > 0 Then
                                msDataViewCols &= ","
                            End If

                            msDataViewCols &= (lvlsi.Tag.ToString.Substring(0, 7) & lsDynamicCol(liGIDS))
                        End If
                    Next liGIDS

                    If Not String.IsNullOrEmpty(TempDataview.ICFields) Then
                        TempDataview.ICFields &= ","
                    End If
                    TempDataview.ICFields &= msDataViewCols

                    lstDVSel.SelectedItems(0).Tag = FieldTag
                    ' Cleared so that the next classification tag starts with an empty list.
                    msDataViewCols = String.Empty
                End If

            End If
        Next

        ' Runs after every tag is rebuilt, so the Apply check compares against the updated
        ' TempDataview.
        EnableDisableApplyButton()
    End Sub

    ''' <summary>
    ''' Fills lstDVAvl with the fields still available and lstDVSel with the fields currently shown,
    ''' both from goUserPreference.DataView.
    ''' </summary>
    Private Sub FillDataViewCols()

        Dim loItem As Common.TableGraph.Field

        Dim loNew As ListViewItem
        With lstDVAvl
            .Items.Clear()
            .View = View.Details
            .Columns.Clear()
            ' A single headerless column, 5 pixels narrower than the list, holds the caption.
            .Columns.Add("", lstDVAvl.Width - 5)
            .HeaderStyle = Windows.Forms.ColumnHeaderStyle.None
            .ShowItemToolTips = True
        End With

        With lstDVSel
            .Items.Clear()
            .View = View.Details
            .Columns.Clear()
            .Columns.Add("", lstDVSel.Width - 5)
            .HeaderStyle = Windows.Forms.ColumnHeaderStyle.None
            .ShowItemToolTips = True
        End With

        'Not to fill behind the scenes fields while creating menu Performance issue
        goUserPreference.DataView.UpdateAvailableList()
        For Each loItem In goUserPreference.DataView.Fields.Columns
            ' The FieldID goes into the Tag because UpdateDataViewString and the prefix checks
            ' below work from the tag rather than from the caption.
            lstDVAvl.Items.Add(loItem.Caption).Tag = loItem.FieldID
        Next loItem

        Dim liLoop As Integer = 0
        For Each loField As Common.TableGraph.Field In goUserPreference.DataView.Fields.Rows

            loNew = lstDVSel.Items.Add(loField.Caption)
            loNew.Tag = loField.FieldID
            ' Because lstDVSel was cleared above, liLoop equals the index of the item just added,
            ' so this line sets the same item's tag as loNew.
            lstDVSel.Items(liLoop).Tag = loField.FieldID
            ' Classification and metadata fields get image 2 and all other fields get image 1,
            ' which marks them apart in the selected list.
            If (loField.FieldID.StartsWith("CLS") Or loField.FieldID.StartsWith("MD")) Then
                loNew.ImageIndex = 2
            Else
                loNew.ImageIndex = 1
            End If
            liLoop = liLoop + 1
        Next

    End Sub

#End Region
End Class
