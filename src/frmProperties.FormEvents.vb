' Loads the stored user preferences into the properties dialog's controls, keeps the Apply button
' in step with edits, and writes the changes back through ApplyChangedSettings when Apply or OK is
' pressed. On load the form takes two clones: TempDataview, a working copy of the data view
' preferences that the field picker edits, and CompareTempUserPreference, a snapshot of every
' preference that is taken again after each Apply. ActivateCheckedEvent and mbFormLoaded keep the
' indicator and font handlers quiet while the controls are being filled. The indicator check boxes
' and default radio buttons are bound together through a bit mask and the ICType values kept in
' each radio button's Tag.
#Region "Namespace"

Imports System
Imports System.IO
Imports System.Xml
Imports System.Data
Imports System.Data.OleDb
Imports System.Drawing
Imports System.Drawing.Color
Imports System.Drawing.Imaging
Imports System.Windows.Forms
Imports System.ComponentModel

Imports GaltaRio.UC.DI_UCRTLControl
Imports GaltaRio.UC.DI_UCMessageBoxControl
Imports GaltaRio.Lib.DI_LibBAL.Utility
Imports GaltaRio.Lib.DI_LibBAL.UI.UserPreference
Imports GaltaRio.Lib.DI_LibDAL
Imports GaltaRio.Lib.DI_LibDAL.Connection
Imports GaltaRio.Lib.DI_LibDAL.Queries
Imports GaltaRio.DI_UserInterface.frmPropertiesDataField


#End Region

Partial Public Class frmProperties
    Inherits RTLForm

#Region "Subs"


    Private Sub frmProperties_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Working copy of the data view preferences. GetExtendedField writes the selected
        ' classification GIds into it, so the live preference object stays untouched until the
        ' settings are applied.
        TempDataview = CType(goUserPreference.DataView.Clone(), UserPreference.DataviewPreference)
        ' Snapshot of the whole preference object as it was when the dialog opened. Apply takes
        ' this snapshot again so later edits start from the applied state.
        CompareTempUserPreference = CType(goUserPreference.Clone(), UserPreference)

        ' Captions, images and layout are set before any values are loaded, so the controls exist
        ' in their final form when they are filled below.
        ApplyLanguageSettings()
        LoadImages()
        SetPageLayout()

        ' The product path and name are for display only, so both boxes are made read-only.
        txtProductPath.Text = gsFldrAdaptation
        txtProductPath.ReadOnly = True

        ' In the reduced setup, the word " Lite " goes between the application name and its
        ' version.
        If IsDILiteSetup = True Then
            txtProductName.Text = goAdaptation.ApplicationLevel.ApplicationName & " Lite " & goAdaptation.ApplicationLevel.ApplicationVersion
            txtProductName.ReadOnly = True
        Else
            txtProductName.Text = goAdaptation.ApplicationLevel.ApplicationName & " " & goAdaptation.ApplicationLevel.ApplicationVersion
            txtProductName.ReadOnly = True
        End If


        ' Setting Checked raises CheckedChanged, which runs EnableDisableApplyButton. Apply is
        ' disabled again at the end of this method, so it starts out disabled.
        chkAutoSelectFilter.Checked = goUserPreference.General.ShowAutoSelectDialog
        chkPresentationSavePrompt.Checked = goUserPreference.General.ShowPresentationSaveDialog
        chkAreaTree.Checked = goUserPreference.General.SortAreaTreeByAreaId
        ' ColorTranslator.FromHtml accepts "#RRGGBB" strings or named colours, so the stored
        ' colour strings must be in one of those forms.
        lblGlobalColor.BackColor = ColorTranslator.FromHtml(goUserPreference.General.GlobalColor)
        chkGlobalColor.Checked = goUserPreference.General.ShowGlobalColor
        lblRecSourceColor.BackColor = ColorTranslator.FromHtml(goUserPreference.General.RecommendedSourceColor)
        chkRecSourceColor.Checked = goUserPreference.General.ShowRecommendedSourceColor

        ' The option keeps its stored value, but it cannot be changed when the office application
        ' check finds no "excel" installation.
        chkShowExcel.Checked = goUserPreference.General.ShowExcel
        If DICommon.IsOfficeApplicationExist("excel") = False Then
            chkShowExcel.Enabled = False
        End If

        chkShowComments.Visible = True
        chkShowComments.Checked = goUserPreference.General.ShowComments

        Dim bNotClassicView As Boolean = False
        ' Without the homepage images folder, the classic view option is hidden whatever the
        ' adaptation allows.
        If System.IO.Directory.Exists(gsFldrAdaptaionImages & "homepage") = False Then
            bNotClassicView = True
        End If

        If (goAdaptation.General.ClassicViewAvailable = True) And (bNotClassicView = False) Then
            chkClassicView.Checked = goUserPreference.General.ClassicView
        Else
            chkClassicView.Visible = False
        End If

        ' Languages and fonts are listed before the stored interface language is picked from the
        ' list. FindStringExact returns -1 when the file name (without its extension) is not
        ' listed, and that leaves nothing selected.
        LoadAvlLanguages()
        LoadFontSettings()
        cmbLanguages.SelectedIndex = cmbLanguages.FindStringExact(Path.GetFileNameWithoutExtension(goUserPreference.Language.InterfaceLanguage))
        FillDBLanguages()                          'Database Languages 

        ' Indicator 

        msTrees = goUserPreference.Indicator.SelectedICType

        ' Turns off IndicatorTabChange so the SelectedICs mask is not rebuilt while each box is
        ' being restored.
        ActivateCheckedEvent = False
        ' Each check box reads one bit of the mask: Sector 1, Goal 2, Country Focus 4, Theme 8,
        ' Source 16, Institution 32, Convention 64. For example, 13 = 1 + 4 + 8 checks Sector,
        ' Country Focus and Theme.
        chkSector.Checked = IIf((goUserPreference.Indicator.SelectedICType And 1) = 1, True, False)
        chkGoal.Checked = IIf((goUserPreference.Indicator.SelectedICType And 2) = 2, True, False)
        chkCF.Checked = IIf((goUserPreference.Indicator.SelectedICType And 4) = 4, True, False)
        chkTheme.Checked = IIf((goUserPreference.Indicator.SelectedICType And 8) = 8, True, False)
        chkSource.Checked = IIf((goUserPreference.Indicator.SelectedICType And 16) = 16, True, False)
        chkInstitution.Checked = IIf((goUserPreference.Indicator.SelectedICType And 32) = 32, True, False)
        chkConvention.Checked = IIf((goUserPreference.Indicator.SelectedICType And 64) = 64, True, False)
        ActivateCheckedEvent = True

        ' SelectedICs and DefaultICType begin with the stored values. The indicator handlers below
        ' change them as the user edits.
        SelectedICs = goUserPreference.Indicator.SelectedICType
        DefaultICType = goUserPreference.Indicator.DefaultICType
        ' Sector is disabled, so its box stays as loaded and cannot be cleared by the user.
        chkSector.Enabled = False

        ' opt_CheckedChanged reads the ICType back from the Tag of whichever radio button raised
        ' the event.
        optSector.Tag = ICType.Sector
        optGoal.Tag = ICType.Goal
        optCF.Tag = ICType.Country_Focus
        optTheme.Tag = ICType.Theme
        optSource.Tag = ICType.Source
        optInstitution.Tag = ICType.Institution
        optConvention.Tag = ICType.Convention

        ' A stored default that matches no case leaves every radio button unchecked.
        Select Case goUserPreference.Indicator.DefaultICType
            Case ICType.Sector
                optSector.Checked = True
            Case ICType.Goal
                optGoal.Checked = True
            Case ICType.Country_Focus
                optCF.Checked = True
            Case ICType.Theme
                optTheme.Checked = True
            Case ICType.Source
                optSource.Checked = True
            Case ICType.Institution
                optInstitution.Checked = True
            Case ICType.Convention
                optConvention.Checked = True
        End Select

        chkShowIUS.Checked = goUserPreference.UserSelection.ShowIUS
        ' The box is worded the other way round from the preference, so it shows the inverse of
        ' ShowIndicatorWithData.
        chkIndicatorWithMissingData.Checked = Not goUserPreference.Indicator.ShowIndicatorWithData

        ' DataView 

        miData_Value_Alignment = goUserPreference.DataView.DataValueAlignment
        ' The alignment value must be stored in miData_Value_Alignment before
        ' setDataValueAlignImages draws the alignment buttons from it.
        setDataValueAlignImages()

        FillDataViewCols()


        chkDVAltClr.Checked = goUserPreference.DataView.ShowDataviewAlternateColor
        chkAllowRowFiltering.Checked = goUserPreference.DataView.AllowRowFiltering
        lblDVAltClr.BackColor = ColorTranslator.FromHtml(goUserPreference.DataView.DataviewAlternateColor)
        nudPageSize.Value = goUserPreference.General.PageSize
        ' Values greater than the NumericUpDown maximum are clamped to it, because assigning an
        ' out-of-range Value raises ArgumentOutOfRangeException.
        If goUserPreference.DataView.TablePreviewLimit > nudTablePreviewLimit.Maximum Then
            nudTablePreviewLimit.Value = nudTablePreviewLimit.Maximum
        Else
            nudTablePreviewLimit.Value = goUserPreference.DataView.TablePreviewLimit
        End If

        If goUserPreference.DataView.GraphPreviewLimit > nudGraphPreviewLimit.Maximum Then
            nudGraphPreviewLimit.Value = nudGraphPreviewLimit.Maximum
        Else
            nudGraphPreviewLimit.Value = goUserPreference.DataView.GraphPreviewLimit
        End If


        ' Mapping Tab 
        lblMapClr1Fill.BackColor = ColorTranslator.FromHtml(goUserPreference.Mapping.DefaultLegendColors(0))
        ' The four map legend swatches take entries 0 to 3 of DefaultLegendColors, so that list
        ' must hold at least four colours.
        lblMapClr2Fill.BackColor = ColorTranslator.FromHtml(goUserPreference.Mapping.DefaultLegendColors(1))
        lblMapClr3Fill.BackColor = ColorTranslator.FromHtml(goUserPreference.Mapping.DefaultLegendColors(2))
        lblMapClr4Fill.BackColor = ColorTranslator.FromHtml(goUserPreference.Mapping.DefaultLegendColors(3))

        'Sounds Tab
        If goUserPreference.Sound.Mute = True Then
            ' The Tag records the play state ("STOPPED" or "PLAYING") and the button shows the
            ' matching image taken from the main form.
            btnPlay.Tag = "STOPPED"
            btnPlay.Image = goFrmMain.picMuteSound.Image
        Else
            btnPlay.Tag = "PLAYING"
            btnPlay.Image = goFrmMain.picPlaySound.Image
        End If

        ' Only the .wav files directly in the sounds folder are listed. If the folder is missing,
        ' the list stays empty.
        If System.IO.Directory.Exists(gsFldrSounds) Then
            Dim oDirInfo As New DirectoryInfo(gsFldrSounds)
            Dim oFileInfo As FileInfo
            Dim aFiles As FileInfo() = oDirInfo.GetFiles("*.wav")

            For Each oFileInfo In aFiles
                Me.cmbSounds.Items.Add(Path.GetFileName(oFileInfo.Name))
            Next

            ' The stored sound file name is shown as text, even when no listed file matches it.
            If Not String.IsNullOrEmpty(goUserPreference.Sound.SoundFile) Then
                cmbSounds.Text = goUserPreference.Sound.SoundFile
            End If

            oFileInfo = Nothing
            oDirInfo = Nothing
        End If

        ' Apply starts disabled once all controls hold the stored values. mbFormLoaded lets
        ' FontSettingChanged start validating from here on.
        btnApply.Enabled = False
        mbFormLoaded = True
        FadeInForm(Me)
    End Sub

    ''' <summary>
    ''' Escape closes the form from either the form or the tab control without applying anything.
    ''' The sound restore that Cancel performs is also skipped.
    ''' </summary>
    Private Sub frmProperties_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyUp, Tabs.KeyUp
        If e.KeyCode = Keys.Escape Then
            Me.Close()
        End If
    End Sub

    ''' <summary>
    ''' An enabled Apply button marks pending changes, so OK applies only in that case before fading
    ''' out and closing.
    ''' </summary>
    Private Sub btnOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOk.Click
        If btnApply.Enabled = True Then
            ApplyChangedSettings(False)
        End If
        FadeOutForm(Me)
        Me.Close()
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Dim btnSoundImage As Bitmap

        ' Restores the sound track and mute state held in SoundTrack and mbSoundMute, undoing any
        ' sound choices made in the dialog.
        goUserPreference.Sound.SoundFile = SoundTrack
        cmbSounds.Text = SoundTrack
        If mbSoundMute = False Then 'earlier it was not mute so play the sound again
            goUserPreference.Sound.Mute = mbSoundMute
            PlaySelSound()
            btnPlay.Tag = "PLAYING"
            btnPlay.Image = goFrmMain.picPlaySound.Image
            btnSoundImage = goFrmMain.picPlaySound.Image
        Else
            StopMusic()
            goUserPreference.Sound.Mute = mbSoundMute
            btnPlay.Tag = "STOPPED"
            btnPlay.Image = goFrmMain.picPlaySound.Image
            btnSoundImage = goFrmMain.picMuteSound.Image
        End If
        FadeOutForm(Me)
        Me.Close()
    End Sub

    Private Sub btnApply_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnApply.Click
        ApplyChangedSettings(True)
        btnApply.Enabled = False
        ' A fresh snapshot is taken after applying, so comparisons for the Apply button now start
        ' from the applied values.
        CompareTempUserPreference = CType(goUserPreference.Clone(), UserPreference)
    End Sub

    ''' <summary>
    ''' Both colour labels share one handler. The clicked label is passed on so the chosen colour
    ''' lands on that label.
    ''' </summary>
    Private Sub BrowseColors(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblGlobalColor.Click, lblRecSourceColor.Click
        Browse_Apply_Color(CType(sender, Label))
    End Sub

    ''' <summary>
    ''' Every general-tab check box only re-evaluates the Apply button, and the value itself is read
    ''' when settings are applied.
    ''' </summary>
    Private Sub chkAutoSelectFilter_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkAutoSelectFilter.CheckedChanged, chkAreaTree.CheckedChanged, chkGlobalColor.CheckedChanged, chkRecSourceColor.CheckedChanged, chkShowComments.CheckedChanged, chkClassicView.CheckedChanged, chkPresentationSavePrompt.CheckedChanged
        EnableDisableApplyButton()
    End Sub

    Private Sub chkShowExcel_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkShowExcel.CheckedChanged
        EnableDisableApplyButton()
    End Sub

    Private Sub cmbLanguages_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbLanguages.SelectedIndexChanged, cmbDatabaseLanguage.SelectedIndexChanged
        EnableDisableApplyButton()
    End Sub

    Private Sub FontSettingChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbFontName.SelectedIndexChanged, cmbFontStyle.SelectedIndexChanged, nudFontSize.ValueChanged
        ' Changes made while the font controls are filled during load are ignored.
        If Not mbFormLoaded Then
            Exit Sub
        End If
        Try
            ' Building a Font tests the chosen name, size and style together. The Font constructor
            ' throws on an invalid combination, and the test font is disposed right away.
            Dim oFont As New Font(cmbFontName.Text, CType(nudFontSize.Value, System.Single), CType(cmbFontStyle.SelectedValue, FontStyle))
            oFont.Dispose()
        Catch ex As Exception
            MessageBoxControl.ShowMsg(DIMessage.MsgInvalidFontSetting, Msg_IconType.DIInformationIcon, Msg_ButtonType.DIOkOnly, True)
            ' On failure the controls are reset to the stored font settings. These assignments
            ' raise this handler again, now with the valid stored values.
            cmbFontName.Text = goUserPreference.Language.FontName
            nudFontSize.Value = goUserPreference.Language.FontSize
            cmbFontStyle.SelectedValue = CInt(goUserPreference.Language.FontStyle)
            Exit Sub
        End Try
        EnableDisableApplyButton()
    End Sub

    ''' <summary>
    ''' Copies a chosen XML language file into the language folder and selects it in the list. The
    ''' file must first pass DILanguage.IsValidLanguageFile.
    ''' </summary>
    Private Sub btnBrowseLngFile_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnBrowseLngFile.Click
        Dim ofdBrowseLngFile As New OpenFileDialog
        ofdBrowseLngFile.InitialDirectory = gsFldrLng
        ofdBrowseLngFile.Filter = "XML Files(*.xml)|*.xml"
        ofdBrowseLngFile.ShowDialog()
        ' The result of ShowDialog is ignored, and an empty FileName after Cancel is what skips
        ' the rest.
        If ofdBrowseLngFile.FileName.Length > 0 Then
            If DILanguage.IsValidLanguageFile(ofdBrowseLngFile.FileName) Then
                ' The file names are compared only by their part without folder, so a file with
                ' the same name from any folder counts as already present and needs the user's
                ' consent to overwrite it.
                If File.Exists(Path.Combine(gsFldrLng, Path.GetFileName(ofdBrowseLngFile.FileName))) Then
                    If MessageBoxControl.ShowMsg(DIMessage.MsgFileAlreadyExist, Msg_IconType.DIQuestionIcon, Msg_ButtonType.DIYesNo, True) = Msg_Buttons.DIYes Then
                        ' The copy is skipped when the chosen file is already the one in the
                        ' language folder (compared ignoring case), since copying a file onto
                        ' itself would fail.
                        If String.Compare(ofdBrowseLngFile.FileName, gsFldrLng & Path.GetFileName(ofdBrowseLngFile.FileName), True) <> 0 Then
                            Try
                                ' The target's attributes are reset to Normal first, because
                                ' File.Copy with overwrite fails on a read-only target. The name
                                ' is already listed, so it is only selected.
                                File.SetAttributes(Path.Combine(gsFldrLng, Path.GetFileName(ofdBrowseLngFile.FileName)), FileAttributes.Normal)
                                File.Copy(ofdBrowseLngFile.FileName, Path.Combine(gsFldrLng, Path.GetFileName(ofdBrowseLngFile.FileName)), True)
                                cmbLanguages.Text = Path.GetFileNameWithoutExtension(ofdBrowseLngFile.FileName)
                            Catch ex As Exception
                                MessageBoxControl.ShowMsg(DIMessage.MsgLngFileNotCopied, Msg_IconType.DIInformationIcon, Msg_ButtonType.DIOkOnly, True)
                            End Try
                        End If
                    End If
                Else
                    Try
                        ' No overwrite flag is needed, since the target was just found
                        ' missing. The name is listed only when the copy succeeds.
                        File.Copy(ofdBrowseLngFile.FileName, Path.Combine(gsFldrLng, Path.GetFileName(ofdBrowseLngFile.FileName)))
                        cmbLanguages.Items.Add(Path.GetFileNameWithoutExtension(ofdBrowseLngFile.FileName))
                        cmbLanguages.Text = Path.GetFileNameWithoutExtension(ofdBrowseLngFile.FileName)
                    Catch ex As Exception
                        MessageBoxControl.ShowMsg(DIMessage.MsgLngFileNotCopied, Msg_IconType.DIInformationIcon, Msg_ButtonType.DIOkOnly, True)
                    End Try
                End If
            Else
                MessageBoxControl.ShowMsg(DIMessage.MsgInvldLngFile, Msg_IconType.DIInformationIcon, Msg_ButtonType.DIOkOnly, True)
            End If
        End If
        ofdBrowseLngFile = Nothing
    End Sub

    ''' <summary>
    ''' Rebuilds the SelectedICs bit mask from the check boxes each time one changes. It runs only
    ''' while ActivateCheckedEvent is true.
    ''' </summary>
    Private Sub IndicatorTabChange(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkSector.CheckedChanged, chkGoal.CheckedChanged, chkCF.CheckedChanged, chkTheme.CheckedChanged, chkSource.CheckedChanged, chkInstitution.CheckedChanged, chkConvention.CheckedChanged
        If ActivateCheckedEvent Then
            Try
                ' Each checked box adds its bit. For example, with Sector, Goal and Theme checked
                ' the mask becomes 1, then 1 + 2 = 3, then 3 + 8 = 11.
                If chkSector.Checked Then SelectedICs = 1

                If chkGoal.Checked Then
                    If SelectedICs > 0 Then
                        SelectedICs = SelectedICs + 2
                    Else
                        SelectedICs = 2
                    End If
                End If

                If chkCF.Checked Then
                    If SelectedICs > 0 Then
                        SelectedICs = SelectedICs + 4
                    Else
                        SelectedICs = 4
                    End If
                End If

                If chkTheme.Checked Then
                    If SelectedICs > 0 Then
                        SelectedICs = SelectedICs + 8
                    Else
                        SelectedICs = 8
                    End If
                End If

                If chkSource.Checked Then
                    If SelectedICs > 0 Then
                        SelectedICs = SelectedICs + 16
                    Else
                        SelectedICs = 16
                    End If
                End If

                If chkInstitution.Checked Then
                    If SelectedICs > 0 Then
                        SelectedICs = SelectedICs + 32
                    Else
                        SelectedICs = 32
                    End If
                End If

                If chkConvention.Checked Then
                    If SelectedICs > 0 Then
                        SelectedICs = SelectedICs + 64
                    Else
                        SelectedICs = 64
                    End If
                End If

                ' If the type chosen as default has just been unchecked, the default falls back to
                ' Sector. Setting optSector raises opt_CheckedChanged, which updates
                ' DefaultICType.
                If (chkGoal.Checked = False And optGoal.Checked = True Or chkCF.Checked = False And optCF.Checked = True Or chkTheme.Checked = False And optTheme.Checked = True Or _
                    chkSource.Checked = False And optSource.Checked = True Or chkInstitution.Checked = False And optInstitution.Checked = True Or chkConvention.Checked = False And optConvention.Checked = True) Then
                    optSector.Checked = True
                End If
                EnableDisableApplyButton()
            Catch ex As Exception
                ShowErrorMessage(ex)
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Runs for the radio button losing its check as well as for the one gaining it, and
    ''' DefaultICType takes the Tag of whichever raised the event.
    ''' </summary>
    Private Sub opt_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles optSector.CheckedChanged, optGoal.CheckedChanged, optCF.CheckedChanged, optTheme.CheckedChanged, optSource.CheckedChanged, optInstitution.CheckedChanged, optConvention.CheckedChanged
        DefaultICType = CType(CType(sender, RadioButton).Tag, ICType)

        ' The checked default type has its check box checked too. That raises IndicatorTabChange,
        ' which adds the type's bit to SelectedICs.
        If optGoal.Checked = True And chkGoal.Checked = False Then
            chkGoal.Checked = True
        ElseIf optCF.Checked = True And chkCF.Checked = False Then
            chkCF.Checked = True
        ElseIf optTheme.Checked = True And chkTheme.Checked = False Then
            chkTheme.Checked = True
        ElseIf optSource.Checked = True And chkSource.Checked = False Then
            chkSource.Checked = True
        ElseIf optInstitution.Checked = True And chkInstitution.Checked = False Then
            chkInstitution.Checked = True
        ElseIf optConvention.Checked = True And chkConvention.Checked = False Then
            chkConvention.Checked = True
        End If

        EnableDisableApplyButton()

    End Sub

    Private Sub chkShowIUS_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkShowIUS.CheckedChanged
        EnableDisableApplyButton()
    End Sub

    Private Sub chkIndicatorWithData_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkIndicatorWithMissingData.CheckedChanged
        EnableDisableApplyButton()
    End Sub

    ''' <summary>
    ''' The column width follows the list width after the splitter moves.
    ''' </summary>
    Private Sub spltSort_SplitterMoved(ByVal sender As Object, ByVal e As System.Windows.Forms.SplitterEventArgs) Handles spltSort.SplitterMoved
        ' set the column width so that the scrolbar disappears 

        lstDVAvl.Columns(0).Width = lstDVAvl.Width - 5
        lstDVSel.Columns(0).Width = lstDVSel.Width - 5
    End Sub

    ''' <summary>
    ''' Shows a hand cursor over the first 20 pixels of rows whose Tag starts with "MD_" or "CLS_".
    ''' Those are the rows whose field list can be edited by clicking there.
    ''' </summary>
    Private Sub lstDVSel_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lstDVSel.MouseMove
        Me.lstDVSel.Cursor = Cursors.Default

        Dim lsvWhatsThis As ListView
        Dim lvWhatsThisItem As ListViewItem
        If e.X < 20 Then
            lsvWhatsThis = CType(sender, ListView)
            lvWhatsThisItem = lsvWhatsThis.GetItemAt(e.X, e.Y)
            lsvWhatsThis = Nothing

            If Not IsNothing(lvWhatsThisItem) Then
                If lvWhatsThisItem.Tag.ToString.StartsWith("MD_") Or lvWhatsThisItem.Tag.ToString.StartsWith("CLS_") Then
                    Me.lstDVSel.Cursor = Cursors.Hand
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' A release within the first 20 pixels of the selected row opens the field picker for that
    ''' row's field type.
    ''' </summary>
    Private Sub lstDVSel_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lstDVSel.MouseUp
        Dim sFieldId As String
        If e.X < 20 And Me.lstDVSel.SelectedItems.Count > 0 Then
            sFieldId = ""

            ' The field ids follow the prefix and an underscore. "MD_IND_3,5" has the 7-character
            ' prefix "MD_IND_", so Substring(7) gives "3,5". With no ids after the prefix,
            ' sFieldId stays "".
            If Me.lstDVSel.SelectedItems(0).Tag.ToString.StartsWith("MD_IND") Then
                If Me.lstDVSel.SelectedItems(0).Tag.ToString.Length > 7 Then sFieldId = Me.lstDVSel.SelectedItems(0).Tag.ToString.Substring(7)
                GetExtendedField(sFieldId, "MD_IND", FieldType.MD_IND)
            ElseIf Me.lstDVSel.SelectedItems(0).Tag.ToString.StartsWith("MD_AREA") Then
                ' "MD_AREA_" is 8 characters long, so the ids start at index 8.
                If Me.lstDVSel.SelectedItems(0).Tag.ToString.Length > 8 Then sFieldId = Me.lstDVSel.SelectedItems(0).Tag.ToString.Substring(8)
                GetExtendedField(sFieldId, "MD_AREA", FieldType.MD_AREA)
            ElseIf Me.lstDVSel.SelectedItems(0).Tag.ToString.StartsWith("MD_SRC") Then
                If Me.lstDVSel.SelectedItems(0).Tag.ToString.Length > 7 Then sFieldId = Me.lstDVSel.SelectedItems(0).Tag.ToString.Substring(7)
                GetExtendedField(sFieldId, "MD_SRC", FieldType.MD_SRC)
            ElseIf Not String.IsNullOrEmpty(goUserPreference.Database.SelectedDatasetName) AndAlso Me.lstDVSel.SelectedItems(0).Tag.ToString.StartsWith("CLS_SC") Then
                If Me.lstDVSel.SelectedItems(0).Tag.ToString.Length > 7 Then sFieldId = Me.lstDVSel.SelectedItems(0).Tag.ToString.Substring(7)
                GetExtendedField(sFieldId, "CLS_SC", FieldType.CLS_SC)
            ElseIf Not String.IsNullOrEmpty(goUserPreference.Database.SelectedDatasetName) AndAlso Me.lstDVSel.SelectedItems(0).Tag.ToString.StartsWith("CLS_GL") Then
                If Me.lstDVSel.SelectedItems(0).Tag.ToString.Length > 7 Then sFieldId = Me.lstDVSel.SelectedItems(0).Tag.ToString.Substring(7)
                GetExtendedField(sFieldId, "CLS_GL", FieldType.CLS_GL)
            ElseIf Not String.IsNullOrEmpty(goUserPreference.Database.SelectedDatasetName) AndAlso Me.lstDVSel.SelectedItems(0).Tag.ToString.StartsWith("CLS_IT") Then
                If Me.lstDVSel.SelectedItems(0).Tag.ToString.Length > 7 Then sFieldId = Me.lstDVSel.SelectedItems(0).Tag.ToString.Substring(7)
                GetExtendedField(sFieldId, "CLS_IT", FieldType.CLS_IT)
            ElseIf Not String.IsNullOrEmpty(goUserPreference.Database.SelectedDatasetName) AndAlso Me.lstDVSel.SelectedItems(0).Tag.ToString.StartsWith("CLS_TH") Then
                If Me.lstDVSel.SelectedItems(0).Tag.ToString.Length > 7 Then sFieldId = Me.lstDVSel.SelectedItems(0).Tag.ToString.Substring(7)
                GetExtendedField(sFieldId, "CLS_TH", FieldType.CLS_TH)
            ElseIf Not String.IsNullOrEmpty(goUserPreference.Database.SelectedDatasetName) AndAlso Me.lstDVSel.SelectedItems(0).Tag.ToString.StartsWith("CLS_SR") Then
                If Me.lstDVSel.SelectedItems(0).Tag.ToString.Length > 7 Then sFieldId = Me.lstDVSel.SelectedItems(0).Tag.ToString.Substring(7)
                GetExtendedField(sFieldId, "CLS_SR", FieldType.CLS_SR)
            ElseIf Not String.IsNullOrEmpty(goUserPreference.Database.SelectedDatasetName) AndAlso Me.lstDVSel.SelectedItems(0).Tag.ToString.StartsWith("CLS_CN") Then
                If Me.lstDVSel.SelectedItems(0).Tag.ToString.Length > 7 Then sFieldId = Me.lstDVSel.SelectedItems(0).Tag.ToString.Substring(7)
                GetExtendedField(sFieldId, "CLS_CN", FieldType.CLS_CN)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Opens frmPropertiesDataField for one metadata or classification field, writes the chosen ids
    ''' back into the list item's Tag, and keeps the chosen GIds in TempDataview.
    ''' </summary>
    Private Sub GetExtendedField(ByVal sSelectedFieldIds As String, ByVal sFieldType As String, ByVal eFieldType As FieldType)
        Dim sSelectedMDIndicator As String = ""
        Dim frmDatafield As frmPropertiesDataField

        ' Classification types list the indicator classification fields and pass their stored
        ' GIds. Metadata types replace the field list with the matching metadata fields and pass
        ' no GIds.
        msDataViewCols = goUserPreference.DataView.ICFields

        Select Case eFieldType
            Case FieldType.CLS_SC
                sSelectedMDIndicator = goUserPreference.DataView.ICSectorGIds

            Case FieldType.CLS_GL
                sSelectedMDIndicator = goUserPreference.DataView.ICGoalGIds

            Case FieldType.CLS_IT
                sSelectedMDIndicator = goUserPreference.DataView.ICInstitutionalGIds

            Case FieldType.CLS_TH
                sSelectedMDIndicator = goUserPreference.DataView.ICThemeGIds

            Case FieldType.CLS_SR
                sSelectedMDIndicator = goUserPreference.DataView.ICSourceGIds

            Case FieldType.CLS_CN
                sSelectedMDIndicator = goUserPreference.DataView.ICConventionGIds

            Case FieldType.MD_IND
                msDataViewCols = goUserPreference.DataView.MetadataIndicatorField

            Case FieldType.MD_AREA
                msDataViewCols = goUserPreference.DataView.MetadataAreaField

            Case FieldType.MD_SRC
                msDataViewCols = goUserPreference.DataView.MetadataSourceField
            Case Else
                sSelectedMDIndicator = ""
        End Select

        ' The dialog is modal, so its SelectedFieldIds and SelectedGIDs are read only after the
        ' user closes it.
        frmDatafield = New frmPropertiesDataField(msDataViewCols, sSelectedFieldIds, eFieldType, sSelectedMDIndicator)
        frmDatafield.ShowDialog()
        If String.IsNullOrEmpty(frmDatafield.SelectedFieldIds) = False Then
            ' The old Tag is kept in FieldTag, and the new Tag is the prefix, an underscore and
            ' the ids. For example, "CLS_SC" with "4,9" becomes "CLS_SC_4,9".
            FieldTag = CType(lstDVSel.SelectedItems(0).Tag, String)
            lstDVSel.SelectedItems(0).Tag = sFieldType & "_" & frmDatafield.SelectedFieldIds
        Else
            ' An empty selection removes the field from the selected list.
            lstsortSel_RemoveItems(Nothing, Nothing)
        End If
        ' GIds are stored only for classification types, and only in the working copy
        ' TempDataview.
        Select Case eFieldType
            Case FieldType.CLS_SC
                TempDataview.ICSectorGIds = frmDatafield.SelectedGIDs
            Case FieldType.CLS_GL
                TempDataview.ICGoalGIds = frmDatafield.SelectedGIDs
            Case FieldType.CLS_IT
                TempDataview.ICInstitutionalGIds = frmDatafield.SelectedGIDs
            Case FieldType.CLS_TH
                TempDataview.ICThemeGIds = frmDatafield.SelectedGIDs
            Case FieldType.CLS_SR
                TempDataview.ICSourceGIds = frmDatafield.SelectedGIDs
            Case FieldType.CLS_CN
                TempDataview.ICConventionGIds = frmDatafield.SelectedGIDs
        End Select
        frmDatafield.Dispose()
        ' The dialog is disposed before UpdateDataViewString rebuilds the data view column string
        ' from the updated list.
        UpdateDataViewString()
    End Sub

#End Region ' Subs ' 

End Class 'frmProperties 
