' Turns the settings dialog's control states into the shared goUserPreference object, saves them
' to Pref.xml, and pushes the changes to the main window and its open MDI children.
' ApplyChangedSettings drives the work in a fixed order. It first prunes the selected data-view
' columns (UpdateSelectedList), then copies control values into the preferences (SaveProperties),
' writes the file and reopens the language file. After that it notifies listeners and re-localizes
' this form, the main form and the home form. ApplyLanguageSettings sets every caption and tooltip
' from DILanguage, and setDataValueAlignImages reflects miData_Value_Alignment on the three
' alignment pictures.
Imports System.IO
Imports GaltaRio.Lib.DI_LibBAL
Imports GaltaRio.Lib.DI_LibDAL
Imports GaltaRio.Lib.DI_LibDAL.Queries
Imports GaltaRio.Lib.DI_LibBAL.UI
Imports GaltaRio.Lib.DI_LibBAL.Utility
Imports GaltaRio.Lib.DI_LibBAL.UI.UserPreference
Imports GaltaRio.Lib.DI_LibBAL.Connection
Imports GaltaRio.UC.Common
Imports System.Linq

Partial Public Class frmProperties
    Inherits GaltaRio.UC.DI_UCRTLControl.RTLForm


#Region " Private Sub Routines and Functions "

    ''' <summary>
    ''' Sets right-to-left layout and localized text for every tab, label, checkbox and tooltip. It
    ''' can run repeatedly, because ApplyChangedSettings calls it again after a new language file
    ''' has been opened.
    ''' </summary>
    Private Sub ApplyLanguageSettings()
        Try

            CommonUtility.ApplyFont(Me)
            ' Caches the current direction in the global gbRTL for other code that checks it.
            gbRTL = DILanguage.IsRTL()

            ' Mirroring and RightToLeft.Yes are only assigned in this branch, so a left-to-right
            ' language leaves these controls as they already are.
            If DILanguage.IsRTL Then
                Me.Tabs.Mirrored = True
                Me.pnlAvlGrad1.Mirrored = True
                Me.pnlAvlGrad2.Mirrored = True
                Me.pnlDataView.Mirrored = True
                Me.pnlDVAvl.Mirrored = True
                Me.pnlDVAvlTop.Mirrored = True
                Me.pnlDVSel.Mirrored = True
                Me.pnlDVSelTop.Mirrored = True
                Me.pnlS1SelGrad1.Mirrored = True
                Me.pnlS1SelGrad2.Mirrored = True
                Me.pnlTvwSelection.Mirrored = True
                Me.pnlGeneral.Mirrored = True
                Me.pnlLanguage.Mirrored = True
                Me.pnlDV.Mirrored = True
                Me.pnlMap.Mirrored = True
                Me.pnlSound.Mirrored = True

                Me.lstDVAvl.Mirrored = True
                Me.lstDVSel.Mirrored = True
                Me.spltSort.Mirrored = True

                chkAreaTree.RightToLeft = Windows.Forms.RightToLeft.Yes
                chkAutoSelectFilter.RightToLeft = Windows.Forms.RightToLeft.Yes
                chkPresentationSavePrompt.RightToLeft = Windows.Forms.RightToLeft.Yes
                chkCF.RightToLeft = Windows.Forms.RightToLeft.Yes
                chkClassicView.RightToLeft = Windows.Forms.RightToLeft.Yes
                chkConvention.RightToLeft = Windows.Forms.RightToLeft.Yes
                chkDVAltClr.RightToLeft = Windows.Forms.RightToLeft.Yes
                chkAllowRowFiltering.RightToLeft = Windows.Forms.RightToLeft.Yes
                chkGlobalColor.RightToLeft = Windows.Forms.RightToLeft.Yes
                chkRecSourceColor.RightToLeft = Windows.Forms.RightToLeft.Yes
                chkShowComments.RightToLeft = Windows.Forms.RightToLeft.Yes
                chkGoal.RightToLeft = Windows.Forms.RightToLeft.Yes
                chkInstitution.RightToLeft = Windows.Forms.RightToLeft.Yes
                chkSector.RightToLeft = Windows.Forms.RightToLeft.Yes
                chkShowIUS.RightToLeft = Windows.Forms.RightToLeft.Yes
                chkSource.RightToLeft = Windows.Forms.RightToLeft.Yes
                chkTheme.RightToLeft = Windows.Forms.RightToLeft.Yes
                chkIndicatorWithMissingData.RightToLeft = Windows.Forms.RightToLeft.Yes
                chkShowExcel.RightToLeft = Windows.Forms.RightToLeft.Yes

                cmbDatabaseLanguage.RightToLeft = Windows.Forms.RightToLeft.Yes
                cmbFontName.RightToLeft = Windows.Forms.RightToLeft.Yes
                nudFontSize.RightToLeft = Windows.Forms.RightToLeft.Yes
                cmbFontStyle.RightToLeft = Windows.Forms.RightToLeft.Yes
                cmbLanguages.RightToLeft = Windows.Forms.RightToLeft.Yes
                cmbSounds.RightToLeft = Windows.Forms.RightToLeft.Yes
                txtProductName.RightToLeft = Windows.Forms.RightToLeft.Yes
                txtProductPath.RightToLeft = Windows.Forms.RightToLeft.Yes
                nudPageSize.RightToLeft = Windows.Forms.RightToLeft.Yes
                nudTablePreviewLimit.RightToLeft = Windows.Forms.RightToLeft.Yes
                nudGraphPreviewLimit.RightToLeft = Windows.Forms.RightToLeft.Yes
            End If

            ' Reusing the same ToolTip and clearing it means a second call replaces the tips
            ' instead of stacking another ToolTip component on the same controls.
            If moToolTip Is Nothing Then
                moToolTip = New ToolTip
            Else
                moToolTip.RemoveAll()
            End If

            ' The window title is a fixed literal and is not looked up through DILanguage like the
            ' other captions.
            Me.Text = "di Settings"

            tbGeneral.Text = DILanguage.GetLanguageString("GENERAL")
            tbLanguage.Text = DILanguage.GetLanguageString("LANGUAGE")
            tbIndicator.Text = DILanguage.GetLanguageString("INDICATOR")
            tbDataView.Text = DILanguage.GetLanguageString("DATA")
            tbMap.Text = DILanguage.GetLanguageString("MAP")
            tbSound.Text = DILanguage.GetLanguageString("SOUND")
            lblProductPath.Text = DILanguage.GetLanguageString("PRODUCT_PATH")
            lblProductName.Text = DILanguage.GetLanguageString("PRODUCT_NAME")
            chkAutoSelectFilter.Text = DILanguage.GetLanguageString("AUTO-SELECT")
            chkPresentationSavePrompt.Text = DILanguage.GetLanguageString("PRESENTATION_SAVE_PROMPT")
            chkAreaTree.Text = DILanguage.GetLanguageString("AREA_TREE_BY_AREAID")


            lblColorGlobal.Text = DILanguage.GetLanguageString("GLOBALCOLOR")
            ' Places the color swatch 10 pixels after the checkbox using its current width; for
            ' example, Left 20 and Width 150 put the swatch at 180.
            lblGlobalColor.Left = chkGlobalColor.Left + chkGlobalColor.Width + 10
            lblColorRecSource.Text = DILanguage.GetLanguageString("RECOMMENDED_SOURCES")
            lblRecSourceColor.Left = chkRecSourceColor.Left + chkRecSourceColor.Width + 10
            chkShowComments.Text = DILanguage.GetLanguageString("NOTES_NOTES")
            chkClassicView.Text = DILanguage.GetLanguageString("CLASSIC_VIEW")

            lblLanguageName.Text = DILanguage.GetLanguageString("NAME")
            lblFontName.Text = DILanguage.GetLanguageString("FONT")
            lblFontStyle.Text = DILanguage.GetLanguageString("STYLE")
            lblFontSize.Text = DILanguage.GetLanguageString("SIZE")

            lblInterfaceLanguage.Text = DILanguage.GetLanguageString("INTERFACESTRING")
            lblDatabaseLanguage.Text = DILanguage.GetLanguageString("SRCLANGUAGE")

            Me.lblSelectIndicatorsBy.Text = DILanguage.GetLanguageString("SEL_INDICATORS_BY")
            Me.chkSector.Text = DILanguage.GetLanguageString("SECTOR")
            Me.chkGoal.Text = DILanguage.GetLanguageString("GOAL")
            Me.chkCF.Text = DILanguage.GetLanguageString("CF")
            Me.chkTheme.Text = DILanguage.GetLanguageString("THEME")
            Me.chkSource.Text = DILanguage.GetLanguageString("SOURCE")
            Me.chkInstitution.Text = DILanguage.GetLanguageString("INSTITUTION")
            Me.chkConvention.Text = DILanguage.GetLanguageString("CONVENTION")
            Me.chkShowIUS.Text = DILanguage.GetLanguageString("SHOW_IUS")
            Me.chkIndicatorWithMissingData.Text = DILanguage.GetLanguageString("SHOW_INDICATOR_WITH_MISSING_DATA")
            Me.chkShowExcel.Text = DILanguage.GetLanguageString("SHOW_EXCEL")

            lblColumnArrangement.Text = DILanguage.GetLanguageString("COLUMN_ARRANGEMENT")

            ' The column-list headers are filled through SetLabelPanel rather than by setting Text
            ' directly.
            SetLabelPanel(lblAvlHeader, "AVAILABLE", "")
            SetLabelPanel(lblDVSelHeader, "SELECTED", "")

            With moToolTip
                .SetToolTip(btnDVSelect, DILanguage.GetLanguageString("SELECTHIGHLIGHTED"))
                .SetToolTip(btnDVSelectAll, DILanguage.GetLanguageString("SELECTALL"))
                .SetToolTip(btnDVRemove, DILanguage.GetLanguageString("REMOVEHIGHLIGHTED"))
                .SetToolTip(btnDVUp, DILanguage.GetLanguageString("MOVEUP"))
                .SetToolTip(btnDvdown, DILanguage.GetLanguageString("MOVEDOWN"))
                .SetToolTip(btnApply, DILanguage.GetLanguageString("APPLY"))
                .SetToolTip(btnCancel, DILanguage.GetLanguageString("CANCEL"))
                .SetToolTip(btnOk, DILanguage.GetLanguageString("OK"))

                .SetToolTip(btnPlay, DILanguage.GetLanguageString("PLAY"))
                .SetToolTip(btnSmooth, DILanguage.GetLanguageString("SMOOTH"))
            End With

            lblColorDVAltClr.Text = DILanguage.GetLanguageString("DV_ALT_COLOR")
            lblDVAltClr.Left = chkDVAltClr.Left + chkDVAltClr.Width + 10
            chkAllowRowFiltering.Text = DILanguage.GetLanguageString("ALLOW_ROW_FILTERING")
            lblAlignment.Text = DILanguage.GetLanguageString("DATAVALUE")
            moToolTip.SetToolTip(picLeft, DILanguage.GetLanguageString("LEFT"))
            moToolTip.SetToolTip(picCenter, DILanguage.GetLanguageString("CENTER"))
            moToolTip.SetToolTip(picRight, DILanguage.GetLanguageString("RIGHT"))

            lblPageSize.Text = DILanguage.GetLanguageString("PAGE_SIZE")
            ' The page-size caption follows the spinner, at the spinner's Left plus Width plus 10
            ' pixels, as the color swatches do.
            lblPageSize.Left = nudPageSize.Left + nudPageSize.Width + 10
            lblTblPreviewLimit.Text = DILanguage.GetLanguageString("TABLE_PREVIEW_LIMIT")
            lblGrpPreviewLimit.Text = DILanguage.GetLanguageString("GRAPH_PREVIEW_LIMIT")
            lblTblPreviewLimit.Left = nudTablePreviewLimit.Left + nudTablePreviewLimit.Width + 10
            lblGrpPreviewLimit.Left = nudGraphPreviewLimit.Left + nudGraphPreviewLimit.Width + 10

            lblMapDefClrs.Text = DILanguage.GetLanguageString("DEF_MAP_CLRS")
            lblSound.Text = DILanguage.GetLanguageString("SOUND")
            moToolTip.SetToolTip(bntSoundsBrowse, DILanguage.GetLanguageString("BROWSE"))
            moToolTip.SetToolTip(btnBrowseLngFile, DILanguage.GetLanguageString("BROWSE"))
            moToolTip.SetToolTip(btnPlay, DILanguage.GetLanguageString("PLAY"))

        Catch ex As Exception
            ' Any failure stops the remaining captions from being set and is reported through
            ' ShowErrorMessage.
            ShowErrorMessage(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Removes metadata columns (Tag starting "MD") and classification columns (Tag starting "CLS")
    ''' from the selected list when TempDataview has no matching field or GIds string. It removes an
    ''' item by making it the only selected one and then calling lstsortSel_RemoveItems.
    ''' </summary>
    Private Sub UpdateSelectedList()

        Try

            Dim nLength As Integer = lstDVSel.Items.Count
            Dim bIsRemoved As Boolean = False

            Dim i As Integer = 0

            ' Clears every selection first, so the remove call only sees the item chosen in the
            ' loop below.
            For i = 0 To nLength - 1
                lstDVSel.Items(i).Selected = False
            Next

            i = 0

            ' A While loop is used because the list shrinks during the pass. Example with three
            ' items where item 1 is "MD_IND_x" and MetadataIndicatorField is empty: at i=0 the
            ' item is kept and i becomes 1. At i=1 the item is removed, nLength drops to 2 and i
            ' stays 1, so the former item 2 is checked next.
            While i < nLength
                ' Every Tag is converted with ToString, so an item with no Tag throws here and the
                ' empty Catch silently ends the pass for the rest of the list.
                If lstDVSel.Items(i).Tag.ToString().StartsWith("MD") Or _
                    lstDVSel.Items(i).Tag.ToString().StartsWith("CLS") Then
                    ' A Tag with an MD or CLS prefix that matches none of the specific
                    ' sub-prefixes below stays in the list; it is deselected again in the Else
                    ' branch.
                    lstDVSel.Items(i).Selected = True
                    If lstDVSel.Items(i).Tag.ToString().StartsWith("MD_IND_") AndAlso _
                               String.IsNullOrEmpty(TempDataview.MetadataIndicatorField) Then
                        Call lstsortSel_RemoveItems(Nothing, Nothing)
                        bIsRemoved = True
                    ElseIf lstDVSel.Items(i).Tag.ToString().StartsWith("MD_AREA_") AndAlso _
                               String.IsNullOrEmpty(TempDataview.MetadataAreaField) Then
                        Call lstsortSel_RemoveItems(Nothing, Nothing)
                        bIsRemoved = True
                    ElseIf lstDVSel.Items(i).Tag.ToString().StartsWith("MD_SRC_") AndAlso _
                               String.IsNullOrEmpty(TempDataview.MetadataSourceField) Then
                        Call lstsortSel_RemoveItems(Nothing, Nothing)
                        bIsRemoved = True
                    ElseIf lstDVSel.Items(i).Tag.ToString().StartsWith("CLS_SC_") AndAlso _
                              String.IsNullOrEmpty(TempDataview.ICSectorGIds) Then
                        Call lstsortSel_RemoveItems(Nothing, Nothing)
                        bIsRemoved = True
                    ElseIf lstDVSel.Items(i).Tag.ToString().StartsWith("CLS_SR_") AndAlso _
                              String.IsNullOrEmpty(TempDataview.ICSourceGIds) Then
                        Call lstsortSel_RemoveItems(Nothing, Nothing)
                        bIsRemoved = True
                    ElseIf lstDVSel.Items(i).Tag.ToString().StartsWith("CLS_TH_") AndAlso _
                              String.IsNullOrEmpty(TempDataview.ICThemeGIds) Then
                        Call lstsortSel_RemoveItems(Nothing, Nothing)
                        bIsRemoved = True
                    ElseIf lstDVSel.Items(i).Tag.ToString().StartsWith("CLS_GL_") AndAlso _
                              String.IsNullOrEmpty(TempDataview.ICGoalGIds) Then
                        Call lstsortSel_RemoveItems(Nothing, Nothing)
                        bIsRemoved = True
                    ElseIf lstDVSel.Items(i).Tag.ToString().StartsWith("CLS_IT_") AndAlso _
                              String.IsNullOrEmpty(TempDataview.ICInstitutionalGIds) Then
                        Call lstsortSel_RemoveItems(Nothing, Nothing)
                        bIsRemoved = True
                    ElseIf lstDVSel.Items(i).Tag.ToString().StartsWith("CLS_CN_") AndAlso _
                              String.IsNullOrEmpty(TempDataview.ICConventionGIds) Then
                        Call lstsortSel_RemoveItems(Nothing, Nothing)
                        bIsRemoved = True
                    End If
                End If

                ' After a removal the index is not advanced, because the next item has moved into
                ' slot i; only the remembered length is reduced.
                If bIsRemoved Then
                    bIsRemoved = False
                    nLength = nLength - 1
                Else
                    ' Kept items are deselected before moving on, so the list ends with nothing
                    ' selected.
                    lstDVSel.Items(i).Selected = False
                    i = i + 1
                End If

            End While

        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Runs the whole apply sequence. bUpdateSelf also re-localizes this dialog and disables Apply,
    ''' for callers that keep the dialog open.
    ''' </summary>
    Private Sub ApplyChangedSettings(ByVal bUpdateSelf As Boolean)
        UpdateSelectedList()

        ' The old ShowIUS value is compared here, before SaveProperties overwrites it, so the
        ' indicator window is only touched when the checkbox actually changed.
        If Not goUserPreference.UserSelection.ShowIUS = chkShowIUS.Checked Then
            Dim iChild As Integer
            For iChild = 0 To goFrmMain.MdiChildren.Length - 1
                ' Children are matched by form name, ignoring case, and only the first
                ' frmIndicator found is updated.
                If goFrmMain.MdiChildren(iChild).Name.ToLower = "frmindicator" Then
                    CType(goFrmMain.MdiChildren(iChild), frmIndicator).TreeSelectionControlIndicator.ShowIUSButton = chkShowIUS.Checked
                    Exit For
                End If
            Next
        End If

        ' Preferences are copied in memory, then written to Pref.xml in gsFldrSystem. The language
        ' file is reopened before any caption is refreshed, so the refresh below reads the strings
        ' of the newly chosen language.
        Call SaveProperties()
        goUserPreference.Save(System.IO.Path.Combine(gsFldrSystem, "Pref.xml"))
        DILanguage.Open(gsLanguageFilePath)

        Try
            ' The active child is held as Object and activate is called late-bound. With no active
            ' child the call throws after the notification has run, and the exception is
            ' discarded.
            Dim frmActive3 As Object = goFrmMain.ActiveMdiChild
            ' Listeners are told which preferences changed, based on the result of
            ' CompareTempUserPreference.
            goUserPreference.UserPreferenceAffected(CompareTempUserPreference)
            frmActive3.activate()
        Catch ex As Exception

        End Try

        If bUpdateSelf Then
            Call ApplyLanguageSettings()
            btnApply.Enabled = False
        End If

        ' Refills the data-view column lists after UpdateSelectedList may have removed entries.
        Call FillDataViewCols()

        ' The main form is refreshed with False, and then only the first open frmHome child is
        ' re-localized.
        goFrmMain.ApplyLanguageSettings(False)

        Dim iChild1 As Integer
        For iChild1 = 0 To goFrmMain.MdiChildren.Length - 1
            If goFrmMain.MdiChildren(iChild1).Name.ToLower = "frmhome" Then
                CType(goFrmMain.MdiChildren(iChild1), frmHome).ApplyLanguageSettings()
                Exit For
            End If
        Next

        ' At most one notice appears; mbAppRestart takes priority over mbRestartApp.
        If mbAppRestart = True Then
            UC.DI_UCMessageBoxControl.MessageBoxControl.ShowMsg(UC.DI_UCMessageBoxControl.DIMessage.MSG2020, UC.DI_UCMessageBoxControl.Msg_IconType.MSG_INFO, UC.DI_UCMessageBoxControl.Msg_ButtonType.MSG_BUTTON_OK)
        ElseIf mbRestartApp = True Then
            UC.DI_UCMessageBoxControl.MessageBoxControl.ShowCustomMsg(DILanguage.GetLanguageString("Restart_Application"), UC.DI_UCMessageBoxControl.Msg_IconType.MSG_INFO, UC.DI_UCMessageBoxControl.Msg_ButtonType.MSG_BUTTON_OK)
        End If
    End Sub

    ''' <summary>
    ''' Copies every control state into goUserPreference in memory; writing to disk is left to the
    ''' caller.
    ''' </summary>
    Private Sub SaveProperties()

        goUserPreference.General.ShowAutoSelectDialog = chkAutoSelectFilter.Checked
        goUserPreference.General.ShowPresentationSaveDialog = chkPresentationSavePrompt.Checked
        goUserPreference.General.SortAreaTreeByAreaId = chkAreaTree.Checked
        goUserPreference.General.ShowGlobalColor = chkGlobalColor.Checked
        ' Colors are stored as HTML strings. A named color gives its name, and a plain RGB color
        ' gives hex, so Color.FromArgb(255, 0, 0) is stored as "#FF0000".
        goUserPreference.General.GlobalColor = ColorTranslator.ToHtml(lblGlobalColor.BackColor)
        goUserPreference.General.ClassicView = chkClassicView.Checked
        goUserPreference.General.ShowRecommendedSourceColor = chkRecSourceColor.Checked
        goUserPreference.General.RecommendedSourceColor = ColorTranslator.ToHtml(lblRecSourceColor.BackColor)
        goUserPreference.General.ShowComments = chkShowComments.Checked

        goUserPreference.Language.FontName = cmbFontName.Text
        goUserPreference.Language.InterfaceLanguage = cmbLanguages.SelectedItem
        goUserPreference.Language.FontStyle = CType(cmbFontStyle.SelectedValue, FontStyle)
        goUserPreference.Language.FontSize = Convert.ToInt32(nudFontSize.Value)

        If cmbDatabaseLanguage.SelectedItem Is Nothing = False Then
            ' The selected value is stored with an underscore prefix, so a value X becomes "_X";
            ' with no selection an empty string is stored.
            goUserPreference.Database.DatabaseLanguage = "_" & cmbDatabaseLanguage.SelectedValue
        Else
            goUserPreference.Database.DatabaseLanguage = ""
        End If


        ' DefaultICType and SelectedICs are form fields cast to the preference enums here.
        goUserPreference.Indicator.DefaultICType = CType(DefaultICType, ICType)
        goUserPreference.Indicator.SelectedICType = CType(SelectedICs, GaltaRio.Lib.DI_LibBAL.UI.UserPreference.UserPreference.ICTypes)

        goUserPreference.UserSelection.ShowIUS = chkShowIUS.Checked
        ' The checkbox has the opposite meaning of the stored flag: checking "show indicators with
        ' missing data" stores ShowIndicatorWithData as False.
        goUserPreference.Indicator.ShowIndicatorWithData = Not chkIndicatorWithMissingData.Checked

        ' The whole DataView section is replaced with a clone of TempDataview. The DataView
        ' assignments below must come after this line, or the replacement would discard them.
        goUserPreference.DataView = CType(TempDataview.Clone, GaltaRio.Lib.DI_LibBAL.UI.UserPreference.UserPreference.DataviewPreference)

        goUserPreference.DataView.ShowDataviewAlternateColor = chkDVAltClr.Checked
        goUserPreference.DataView.AllowRowFiltering = chkAllowRowFiltering.Checked
        goUserPreference.DataView.DataviewAlternateColor = ColorTranslator.ToHtml(lblDVAltClr.BackColor)
        goUserPreference.DataView.DataValueAlignment = miData_Value_Alignment

        goUserPreference.General.PageSize = Convert.ToInt32(nudPageSize.Value)

        ' One spinner drives both the normal and the wizard table preview limits; the graph limits
        ' are paired in the same way.
        goUserPreference.DataView.TablePreviewLimit = Convert.ToInt32(nudTablePreviewLimit.Value)
        goUserPreference.DataView.DIWizardTablePreviewLimit = Convert.ToInt32(nudTablePreviewLimit.Value)
        goUserPreference.DataView.GraphPreviewLimit = Convert.ToInt32(nudGraphPreviewLimit.Value)
        goUserPreference.DataView.DIWizardGraphPreviewLimit = Convert.ToInt32(nudGraphPreviewLimit.Value)

        ' The list is cleared and rebuilt from the four color swatches, so each saved position
        ' matches swatch 1 to 4 in order.
        goUserPreference.Mapping.DefaultLegendColors.Clear()
        goUserPreference.Mapping.DefaultLegendColors.Add(ColorTranslator.ToHtml(lblMapClr1Fill.BackColor))
        goUserPreference.Mapping.DefaultLegendColors.Add(ColorTranslator.ToHtml(lblMapClr2Fill.BackColor))
        goUserPreference.Mapping.DefaultLegendColors.Add(ColorTranslator.ToHtml(lblMapClr3Fill.BackColor))
        goUserPreference.Mapping.DefaultLegendColors.Add(ColorTranslator.ToHtml(lblMapClr4Fill.BackColor))

        goUserPreference.General.ShowExcel = chkShowExcel.Checked

        ' Runs as the final step, after every preference field above has been assigned.
        Call SetCommonControlsProperties()

    End Sub

    ''' <summary>
    ''' Resets all three pictures to their unselected images, then highlights the one that matches
    ''' miData_Value_Alignment. Any other value leaves none highlighted.
    ''' </summary>
    Private Sub setDataValueAlignImages()
        picLeft.Image = My.Resources.WordLeftAlign
        picCenter.Image = My.Resources.WordCenterAlign
        picRight.Image = My.Resources.WordRightAlign

        If miData_Value_Alignment = Alignment.Left Then
            picLeft.Image = My.Resources.WordLeftAlignSel
        ElseIf miData_Value_Alignment = Alignment.Center Then
            picCenter.Image = My.Resources.WordCenterAlignSel
        ElseIf miData_Value_Alignment = Alignment.Right Then
            picRight.Image = My.Resources.WordRightAlignSel
        End If
    End Sub

#End Region


End Class
