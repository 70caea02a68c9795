' Sets up and drives a five-step map wizard on the map form, along with a popup mode that edits a
' single theme. PageFormatting prepares the controls once. The navigation bar's selection-changed
' handler is where steps switch: it hides every step panel, shows the chosen one, and sets the
' Previous, Next and Finish buttons. Next and Previous only change the bar's selected item to the
' new step number. Finish checks the gallery folder and file name, generates the presentation
' workbook into the stock Temp folder under en-US culture when msExcelPath does not point at an
' existing file, and saves it at step 5. The theme handlers rebuild the theme combo from
' mo_Map.Themes after each change and switch off the time-period display.
Option Strict Off
Option Explicit On

Imports GaltaRio.Lib.DI_LibBAL.Utility
Imports GaltaRio.Lib.DI_LibBAL.UI.Presentations.Map
Imports GaltaRio.Lib.DI_LibBAL.UI.Presentations.Presentation
Imports GaltaRio.Lib.DI_LibBAL.UI.GisMapping
Imports GaltaRio.UC.DI_UCMessageBoxControl

Partial Public Class frmMap
    Inherits UC.DI_UCRTLControl.RTLForm

#Region " Page Formatting "
    ''' <summary>
    ''' One-time control setup. It fills the style lists and the symbol grid, lays out panels, and
    ''' then branches on PopupMode. Popup mode hides the wizard chrome; otherwise the page setup is
    ''' tied to the map picture's size.
    ''' </summary>
    Private Sub PageFormatting()

        DI5_NavBar.DisableButton(UC.DI_UCNavigationBarControl.DI5_NavigationBar.ButtonType.cmdFinish)
        xptbsPrint.IsExpanded = False
        xptbsInsets.IsExpanded = False
        xptbsFormat.IsExpanded = False

        cboFillStyle.Items.Clear()
        Dim i As Integer
        ' This gives 53 fill style entries (0 to 52) and, below, 4 marker style entries (0 to 3).
        For i = 0 To 52
            cboFillStyle.Items.Add(i)
        Next
        cboFillStyle.ItemHeight = 12

        cboMarkerStyle.Items.Clear()
        For i = 0 To 3
            cboMarkerStyle.Items.Add(i)
        Next
        cboMarkerStyle.ItemHeight = 12

        With dgvColorLegend
            ' Both style combos become children of the color legend grid and start hidden.
            .Controls.Add(cboFillStyle)
            .Controls.Add(cboMarkerStyle)
        End With

        cboFillStyle.Visible = False

        cboMarkerStyle.Visible = False

        Dim ff As FontFamily

        nudDotSize.Minimum = 1
        nudDotSize.Maximum = 20
        nudDotSize.TextAlign = HorizontalAlignment.Center

        Dim ffams() As FontFamily
        ' The font families come from the map picture's graphics context. Each name is copied into
        ' the combo before its family object is disposed.
        ffams = FontFamily.GetFamilies(picMap.CreateGraphics)

        For i = 0 To ffams.Length - 1
            ff = ffams(i)
            cboCustomFont.Items.Add(ff.Name)
            ff.Dispose()
        Next

        Dim col As Integer
        Dim row As Integer
        Dim btn As Integer

        Dim gridTextBoxColumn1 As DataGridViewTextBoxColumn = New DataGridViewTextBoxColumn()
        Dim gridTableRow As DataGridViewRow = New DataGridViewRow()
        '-- for marker custom symbol
        dgDotCustomSymbol.ForeColor = Color.Black

        dgDotCustomSymbol.Rows.Clear()
        dgDotCustomSymbol.Columns.Clear()

        ' Each of the 16 columns takes a sixteenth of the grid width less one pixel. For example,
        ' a width of 320 gives 320 / 16 - 1 = 19.
        gridTextBoxColumn1.Width = dgDotCustomSymbol.Width / 16 - 1
        For i = 0 To 15
            dgDotCustomSymbol.Columns.Add(gridTextBoxColumn1.Clone())
        Next
        For i = 0 To 13
            dgDotCustomSymbol.Rows.Add(gridTableRow.Clone())
        Next

        ' The 14 by 16 cells hold 224 consecutive character codes, from 32 up to 255. Chr maps
        ' codes above 127 through the current ANSI code page.
        btn = 32
        For row = 0 To 13
            For col = 0 To 15
                dgDotCustomSymbol.Rows(row).Cells(col).Value = Chr(btn)
                dgDotCustomSymbol.Rows(row).Cells(col).Style.SelectionBackColor = Color.Blue
                dgDotCustomSymbol.Rows(row).Cells(col).Style.SelectionForeColor = Color.White
                btn += 1
            Next
        Next

        ff.Dispose()


        tbChartWidth.Value = 8
        tbChartSize.Value = 13

        ' The group-by combo holds the enum member names, not their numeric values.
        cmbStep1ChartGroupBy.Items.Add(System.Enum.GetName(GetType(ChartSeriesType), ChartSeriesType.cht_Series_Times))
        cmbStep1ChartGroupBy.Items.Add(System.Enum.GetName(GetType(ChartSeriesType), ChartSeriesType.cht_Series_Areas))

        rtlListStep1TimeSeries.CheckBoxes = True

        ' These place the leader color label, style combo and size box left to right after the
        ' checkbox, with gaps of 10, 2 and 2 pixels.
        lblLeaderColor.Left = chkLeaderLine.Right + 10
        cboLeaderStyle.Left = lblLeaderColor.Right + 2
        nudLeaderSize.Left = cboLeaderStyle.Right + 2

        ' The subtitle, disclaimer and legend option panels share the title panel's location, so
        ' only one of them is meant to be seen at a time.
        pnlStep2SubTitle.Location = pnlStep2Title.Location
        pnlStep2Disclaimer.Location = pnlStep2Title.Location

        pnlStep2Disclaimer.Width = pnlStep2Title.Width
        pnlStep2SubTitle.Width = pnlStep2Title.Width

        pnlStep2LegendOptions.Location = pnlStep2Title.Location

        Me.WindowState = FormWindowState.Normal
        pnlStep1ColorSetting.Width = Me.Width

        lblDrag.Width = 0
        lblDrag.Height = 0
        lblDrag.Visible = False
        picMap.Controls.Add(lblDrag)
        picShowLeftPanel.Top = pnlLegendRight.Height / 2

        xptbsWizard.AutoScroll = False
        xptbsIndicators.AutoScroll = False
        xptbsThemeLegend.AutoScroll = False
        xptbsFormat.AutoScroll = False
        xptbsPrint.AutoScroll = False
        xptbsLayers.AutoScroll = False
        xptbsInsets.AutoScroll = False

        Splitter2.MinSize = 100
        Splitter4.MinSize = 100

        If [Global].IsDILiteSetup Then lnlMoveToSidebar.Enabled = False


        ' In popup mode the navigation bar is hidden and new themes cannot be added. At step 1 the
        ' main form's active theme is copied over unless it is -1, which means none.
        If PopupMode = True Then
            pnlBottomClose.Visible = False
            pnlBottomPopup.Visible = True
            DI5_NavBar.Visible = False
            btnThemeNew.Enabled = False
            ' The popup edits one theme and shows no map: the task-box pane and the map tools
            ' stay hidden so the settings get the dialog's whole width.
            pnlLegend.Visible = False
            pnlToolBar.Visible = False
            If mi_CurrentStep = 1 Then
                If Not MainfrmMap.mi_ActiveTheme = -1 Then
                    mi_ActiveTheme = MainfrmMap.mi_ActiveTheme
                End If
            End If
        Else
            pnlBottomPopup.Visible = False
            pnlBottomClose.Visible = True
            DI5_NavBar.Visible = False

            ' The custom page size follows the map picture, and the setting is then pushed into
            ' the library.
            DiPresentationPageSetupControl1.PageSize = UC.DI_UCPresentationPageSetupControl.DIPageSize.diCustom
            DiPresentationPageSetupControl1.CustomSize = picMap.Size
            DiPresentationPageSetupControl1.LoadDIPresentationPageSetupControl()
            SetPageSetupInLibrary()
        End If

        SetMapFormTitle()
    End Sub
#End Region

#Region " Clear Temp Folder "
    ''' <summary>
    ''' Deletes every file directly inside the stock Temp folder and leaves subfolders alone. The
    ''' path is built by plain concatenation, so gsFldrStock must end with a separator. A file that
    ''' cannot be deleted is skipped and the loop goes on.
    ''' </summary>
    Private Sub ClearTempFolder()
        For Each iFileName As String In System.IO.Directory.GetFiles(gsFldrStock & "Temp")
            Try
                System.IO.File.Delete(iFileName)
            Catch ex As Exception
            End Try
        Next
    End Sub
#End Region

#Region " Set Form Title "
    ''' <summary>
    ''' In popup mode only step 1 sets a title. Otherwise the presentation name comes from
    ''' _ReportName first, then PresentationSavedFileName, with the extension dropped, so "...\Rates
    ''' - Map.xls" gives "Rates - Map".
    ''' </summary>
    Private Sub SetMapFormTitle()
        If PopupMode = True Then
            If mi_CurrentStep = 1 Then Me.Text = DILanguage.GetLanguageString("THEME")
            Exit Sub
        End If

        Dim _PresentationFile As String = String.Empty

        If Not PopupMode Then
            If Not String.IsNullOrEmpty(_ReportName) Then
                _PresentationFile = System.IO.Path.GetFileNameWithoutExtension(_ReportName)
            ElseIf PresentationSavedFileName.Length > 0 Then
                _PresentationFile = System.IO.Path.GetFileNameWithoutExtension(PresentationSavedFileName)
            End If
        End If

        ' PageFormatting hides the navigation bar in both modes, so after setup this branch gives
        ' "MAP" or the file name. The step form would read, for example, "Map Wizard - Step 3 of 5
        ' - Rates - Map".
        If Me.DI5_NavBar.Visible = False Then
            Me.Text = DILanguage.GetLanguageString("MAP")

            If Not String.IsNullOrEmpty(_PresentationFile) Then Me.Text = _PresentationFile
        Else
            Me.Text = DILanguage.GetLanguageString("MAPWIZARD") & " - " & DILanguage.GetLanguageString("STEP") & " " & mi_CurrentStep & " " & DILanguage.GetLanguageString("OF") & " 5"

            If Not String.IsNullOrEmpty(_PresentationFile) Then Me.Text = Me.Text & " - " & _PresentationFile
        End If
    End Sub
#End Region

#Region " Set panel visibility "
    ''' <summary>
    ''' Hides all five step panels, the legend load/save/reset buttons and the coordinates label.
    ''' The caller then shows the one panel it wants.
    ''' </summary>
    Private Sub SetPanelVisible(ByVal pnlIndex As Integer)
        pnlStep1.Visible = False
        pnlStep2.Visible = False
        pnlStep3.Visible = False
        pnlStep4.Visible = False
        pnlStep5.Visible = False
        btnLoadLegend.Visible = False
        btnSaveLegend.Visible = False
        btnResetLegend.Visible = False
        lblCoords.Visible = False
    End Sub
#End Region

#Region " Navigation Bar Events "

    ''' <summary>
    ''' sFormName must be a number from 1 to 5, because CInt throws on anything else. Until
    ''' mb_FormLoad is set, only the step and the title are updated.
    ''' </summary>
    Private Sub DI5_NavBar_DINav_FormSelection_Changed(ByVal sFormName As String) Handles DI5_NavBar.DINav_FormSelection_Changed
        mi_CurrentStep = CInt(sFormName)

        If Not (PopupMode) Then
            SetMapFormTitle()
        End If

        If mb_FormLoad Then
            Dim iSavedTheme As Integer
            Me.SuspendLayout()
            mi_CurrentStep = CInt(sFormName)
            ' This must run before SetPanelVisible. A step 2 panel that is still visible means
            ' step 2 is being left, so the font preferences for the current template style are
            ' saved then.
            If pnlStep2.Visible = True Then SavePref(mo_Map.TemplateStyleName)
            SetPanelVisible(mi_CurrentStep)
            If mi_CurrentStep = 1 Then
                DI5_NavBar.DisableButton(UC.DI_UCNavigationBarControl.DI5_NavigationBar.ButtonType.cmdPrevious)
            Else
                DI5_NavBar.EnableButton(UC.DI_UCNavigationBarControl.DI5_NavigationBar.ButtonType.cmdPrevious)
            End If

            If mi_CurrentStep = 5 Then
                DI5_NavBar.EnableButton(UC.DI_UCNavigationBarControl.DI5_NavigationBar.ButtonType.cmdFinish)
                DI5_NavBar.DisableButton(UC.DI_UCNavigationBarControl.DI5_NavigationBar.ButtonType.cmdNext)
            Else
                DI5_NavBar.DisableButton(UC.DI_UCNavigationBarControl.DI5_NavigationBar.ButtonType.cmdFinish)
                DI5_NavBar.EnableButton(UC.DI_UCNavigationBarControl.DI5_NavigationBar.ButtonType.cmdNext)
            End If
            ' Going back to steps 1 to 3 clears the workbook path. Finish then finds no file and
            ' generates a new workbook that reflects the edits.
            If mi_CurrentStep < 4 Then
                msExcelPath = ""
            End If
            Select Case mi_CurrentStep
                Case 1                    'Theme Manager
                    Me.pnlStep1.Visible = True
                    Dim iSelIndex As Integer
                    iSelIndex = cboTheme.SelectedIndex
                    ' A stored active theme (index above -1) is reselected; a popup has the main form's.
                    If PopupMode = True Then
                        iSavedTheme = IIf(mi_ActiveTheme > -1, 1, 0)
                    Else
                        iSavedTheme = IIf(mi_ActiveTheme > -1, 1, 0)
                    End If
                    If iSavedTheme = 1 Then iSelIndex = mi_ActiveTheme
                    Me.pnlStep1.Visible = True
                    UpdateThemeCombo()

                    ' Clamps the selection. With 3 themes, a saved index of 5 becomes 0 and -1
                    ' becomes 0. With no themes, nothing is selected.
                    If iSelIndex = -1 And cboTheme.Items.Count > 0 Then iSelIndex = 0

                    If cboTheme.Items.Count > iSelIndex Then
                        cboTheme.SelectedIndex = iSelIndex
                    ElseIf (cboTheme.Items.Count - 1) < iSelIndex Then
                        cboTheme.SelectedIndex = 0
                    End If

                    pnlStep1.BringToFront()
                    Exit Select
                Case 2
                    'Theme Legend Editor
                    pnlStep2.Visible = True
                    pnlStep2.BringToFront()
                    If Not String.IsNullOrEmpty(mo_Map.TemplateStyleName) Then
                        cmbFontTemplate.SelectedIndex = cmbFontTemplate.Items.IndexOf(mo_Map.TemplateStyleName)
                    End If
                    ' Assumes the font item list has at least one entry.
                    lvFontItem.Items(0).Selected = True
                    Exit Select
                Case 3                    'SetThemeLegend
                    lblDrag.Visible = False
                    lblDrag.Text = ""

                    lblDrag.Width = 0
                    lblDrag.Height = 0
                    lblCoords.Visible = True
                    pnlStep3.Visible = True
                    pnlStep3.BringToFront()
                    SetThemeLegend()
                    Exit Select
                Case 4                    'InitializeStep4
                    pnlStep4.BringToFront()
                    pnlStep4.Visible = True
                    ' IntializeStep4 runs under en-US culture. The Finally block restores the
                    ' thread's original culture even if the call throws.
                    Dim GaltaRioThread As System.Threading.Thread, OrigCulture As System.Globalization.CultureInfo
                    GaltaRioThread = System.Threading.Thread.CurrentThread
                    OrigCulture = GaltaRioThread.CurrentCulture
                    Try
                        GaltaRioThread.CurrentCulture = New System.Globalization.CultureInfo("en-US")
                        IntializeStep4()
                    Finally
                        GaltaRioThread.CurrentCulture = OrigCulture
                    End Try
                    Exit Select
                Case 5                    'NavMode_Step_5
                    pnlStep5.Visible = True
                    pnlStep5.BringToFront()
                    Select Case Me._WizardMode
                        Case WizardMode.NewPresentation, WizardMode.OpenPresentation
                            ' The last saved location is preferred. Otherwise GetDirectoryName is
                            ' applied to the gallery setting: "C:\Gallery\" gives "C:\Gallery",
                            ' while a path without a trailing separator gives its parent.
                            If Not String.IsNullOrEmpty(gsLastSavedPresentationLocation) Then
                                msGalleryPath = gsLastSavedPresentationLocation
                            Else
                                msGalleryPath = System.IO.Path.GetDirectoryName(gsFldrGall)
                            End If
                            If Not System.IO.Directory.Exists([Global].gsFldrGall) Then
                                System.IO.Directory.CreateDirectory([Global].gsFldrGall)
                            End If
                            txtGallery.Text = msGalleryPath
                            txtGallery.Enabled = True
                            ' A default name is taken from the active theme, or from the map
                            ' title, only for an English database. Other languages get "Map". A
                            ' name the user already typed is kept.
                            If _DbUserPreference.Database.DatabaseLanguage.ToLower() = "_en" Then
                                Dim curTheme As Theme = mo_Map.Themes.GetActiveTheme()

                                If Not IsNothing(curTheme) Then
                                    If txtPresentation.Text.Trim.Length <= 0 Then txtPresentation.Text = DICommon.GetValidFileName(curTheme.Name)
                                Else
                                    If txtPresentation.Text.Trim.Length <= 0 Then txtPresentation.Text = DICommon.GetValidFileName(mo_Map.Title)
                                End If
                            Else
                                If txtPresentation.Text.Trim.Length <= 0 Then txtPresentation.Text = "Map"
                            End If

                            txtPresentation.Enabled = True
                            txtPresentation.Focus()
                            LoadGalleryFiles(msGalleryPath)
                        ' Save As, and Edit of a saved map (the gallery's Edit sets EditMap),
                        ' write to _PresentationPath and _ReportName in Finish, so the folder and
                        ' name inputs are cleared and locked.
                        Case WizardMode.SaveAs, WizardMode.EditMap
                            txtGallery.Text = ""
                            txtGallery.Enabled = False
                            btnGallery.Enabled = False
                            txtPresentation.Text = ""
                            txtPresentation.Enabled = False
                            LoadGalleryFiles(msGalleryPath)
                    End Select
                    Exit Select
            End Select
            ' On any step except 4, an open workbook in the global Excel object is closed.
            If mi_CurrentStep <> 4 Then
                If Not IsNothing([Global].goExcel) AndAlso Not IsNothing([Global].goExcel.ExcelApp) Then
                    [Global].goExcel.CloseWorkbook()
                End If
            End If
            Me.ResumeLayout()
        End If
    End Sub

    Private Sub DI5_NavBar_DINav_Cancel_Clicked() Handles DI5_NavBar.DINav_Cancel_Clicked
        mb_Paint = False
        Me.Close()
    End Sub

    ''' <summary>
    ''' The New and Open modes require an existing folder and a non-blank name, and refuse to
    ''' overwrite a file that already exists. The Save As and Edit modes build the target from
    ''' _PresentationPath and _ReportName.
    ''' </summary>
    Private Sub DI5_NavBar_DINav_Finish_Clicked() Handles DI5_NavBar.DINav_Finish_Clicked
        Dim sPath As String = String.Empty
        Dim sFname As String = String.Empty

        ' The last saved location is stored before validation, so it is kept even when a check
        ' below exits.
        gsLastSavedPresentationLocation = txtGallery.Text

        Select Case Me._WizardMode
            Case WizardMode.NewPresentation, WizardMode.OpenPresentation
                If txtGallery.Text.Trim.Length <= 0 Then
                    MessageBoxControl.ShowMsg(DIMessage._1080, UC.DI_UCMessageBoxControl.Msg_IconType.diWarning, UC.DI_UCMessageBoxControl.Msg_ButtonType.diOKOnly, True)
                    txtGallery.Focus()
                    Exit Sub
                End If
                If Not System.IO.Directory.Exists(txtGallery.Text.Trim) Then
                    MessageBoxControl.ShowMsg(DIMessage._1080, UC.DI_UCMessageBoxControl.Msg_IconType.diWarning, UC.DI_UCMessageBoxControl.Msg_ButtonType.diOKOnly, True)
                    txtGallery.Focus()
                    txtGallery.SelectAll()
                    Exit Sub
                End If
                If txtPresentation.Text.Trim.Length <= 0 Then
                    MessageBoxControl.ShowMsg(DIMessage._1079, UC.DI_UCMessageBoxControl.Msg_IconType.diWarning, UC.DI_UCMessageBoxControl.Msg_ButtonType.diOKOnly, True)
                    txtPresentation.Focus()
                    Exit Sub
                End If
                sPath = txtGallery.Text
                ' A single trailing slash or backslash is trimmed. For example, "C:\Maps\" with
                ' the name "Rates" gives "C:\Maps\Rates - Map.xls".
                If sPath.Substring(sPath.Length - 1, 1) = "\" Or _
                sPath.Substring(sPath.Length - 1, 1) = "/" Then
                    sPath = Mid(sPath, 1, sPath.Length - 1)
                End If
                sFname = sPath & "\" & DICommon.GetValidFileName(txtPresentation.Text.Trim) & " - Map.xls"
                gsLastSavedPresentationLocation = sPath
                ' When the target already exists, its gallery entry is selected, a warning is
                ' shown and nothing is saved.
                If System.IO.File.Exists(sFname) Then
                    lstGallery.SelectedIndex = lstGallery.Items.IndexOf(DICommon.GetValidFileName(txtPresentation.Text.Trim) & " - Map")
                    MessageBoxControl.ShowMsg(DIMessage._1058, UC.DI_UCMessageBoxControl.Msg_IconType.diWarning, UC.DI_UCMessageBoxControl.Msg_ButtonType.diOKOnly)
                    lstGallery.Focus()
                    Exit Sub
                End If
            Case WizardMode.SaveAs, WizardMode.EditMap
                sPath = _PresentationPath
                sFname = System.IO.Path.Combine(sPath, System.IO.Path.GetFileNameWithoutExtension(_ReportName) & ".xls")
        End Select

        [Global].goWaitControl.ShowWaitAnimator()

        ' The workbook is generated only when msExcelPath is not an existing file. This happens
        ' after an earlier step cleared it or on the first Finish, and it runs under en-US culture
        ' with the original culture restored afterwards.
        If Not System.IO.File.Exists(msExcelPath) Then
            Dim GaltaRioThread As System.Threading.Thread, OrigCulture As System.Globalization.CultureInfo
            GaltaRioThread = System.Threading.Thread.CurrentThread
            OrigCulture = GaltaRioThread.CurrentCulture
            Try
                GaltaRioThread.CurrentCulture = New System.Globalization.CultureInfo("en-US")

                msExcelPath = mo_Map.GeneratePresentation(gsFldrStock & "Temp")
            Finally
                GaltaRioThread.CurrentCulture = OrigCulture
            End Try
        End If

        ' Saving happens only from step 5. A path that is too long hides the wait animator and
        ' returns focus to the name box. Other exceptions are not caught here.
        If mi_CurrentStep = 5 Then
            Try
                SavePresentation(msExcelPath, sFname)

                Me.Close()
                Me.DialogResult = Windows.Forms.DialogResult.OK
            Catch iE As System.IO.PathTooLongException
                [Global].goWaitControl.HideWaitAnimator()
                MessageBoxControl.ShowMsg(DIMessage._1080, UC.DI_UCMessageBoxControl.Msg_IconType.diWarning, UC.DI_UCMessageBoxControl.Msg_ButtonType.diOKOnly, True)
                txtPresentation.SelectAll()
                txtPresentation.Focus()
            End Try

            [Global].goWaitControl.HideWaitAnimator()

        End If
    End Sub

    ''' <summary>
    ''' Keeps the step within 1 to 5. The new number is handed to the bar as text, which matches the
    ''' CInt parse in the selection handler.
    ''' </summary>
    Private Sub DI5_NavBar_DINav_Next_Clicked() Handles DI5_NavBar.DINav_Next_Clicked
        If mi_CurrentStep < 5 Then
            mi_CurrentStep += 1
            DI5_NavBar.diprop_SelectedItem = CStr(mi_CurrentStep)
        End If
    End Sub

    Private Sub DI5_NavBar_DINav_Previous_Clicked() Handles DI5_NavBar.DINav_Previous_Clicked
        If mi_CurrentStep > 1 Then
            mi_CurrentStep -= 1
            DI5_NavBar.diprop_SelectedItem = CStr(mi_CurrentStep)
        End If
    End Sub

    Private Sub btnClose_Clicked(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnClose.Click
        mb_Paint = False
        Me.Close()
    End Sub

#End Region

#Region " Theme Control Event "

    ''' <summary>
    ''' Rebuilds the combo in theme order, so combo indices match the indices of mo_Map.Themes.
    ''' Editing needs at least one theme, and deleting needs at least two, so the last theme cannot
    ''' be removed.
    ''' </summary>
    Private Sub UpdateThemeCombo()
        Dim t As Theme
        cboTheme.Items.Clear()
        For Each t In mo_Map.Themes
            cboTheme.Items.Add(t.Name)
        Next

        btnThemeEdit.Enabled = True
        btnThemeDelete.Enabled = True

        If cboTheme.Items.Count = 0 Then
            btnThemeEdit.Enabled = False
        End If

        If cboTheme.Items.Count < 2 Then
            btnThemeDelete.Enabled = False
        End If

    End Sub

    Private Sub btnThemeNew_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnThemeNew.Click
        Call AddNewTheme()
    End Sub

    ''' <summary>
    ''' The theme dialog edits the selected index in mo_Map directly. Afterwards the combo is
    ''' rebuilt and the dialog's ModifiedThemeIndex is selected. The time-period display and its
    ''' toolbar toggle are turned off, and the dialog is disposed in every case.
    ''' </summary>
    Private Sub btnThemeEdit_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnThemeEdit.Click
        Dim f As frmMapTheme
        Dim iThemeIndex As Integer
        iThemeIndex = cboTheme.SelectedIndex
        f = New frmMapTheme(iThemeIndex, mo_Map)
        Try
            f.ShowDialog()
            UpdateThemeCombo()
            cboTheme.SelectedIndex = f.ModifiedThemeIndex
            If mo_Map.ShowTimePeriods = True Then
                tcTimePeriod.Visible = False
                DI5_ToolBar1.Buttons(UC.DI_UCToolbarControl.ButtonTypes.diSeriesManager).Checked = False
                mo_Map.ShowTimePeriods = False

            End If


        Catch ex As Exception
            ShowErrorMessage(ex)
        Finally
            f.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' After a removal, the last DefaultLevel theme found is made visible if no DefaultLevel theme
    ''' is visible. For example, with [DefaultLevel hidden, other, DefaultLevel hidden], index 2 is
    ''' shown. The combo and legend are then refreshed and the first theme is selected.
    ''' </summary>
    Private Sub btnThemeRemove_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnThemeDelete.Click
        mo_Map.Themes.Remove(cboTheme.SelectedIndex)

        Dim iThemeIndex As Integer = -1
        Dim bVisible As Boolean = False
        Dim i As Integer

        For i = 0 To mo_Map.Themes.Count - 1
            If mo_Map.Themes(i).Type = ThemeType.DefaultLevel Then
                iThemeIndex = i
                If mo_Map.Themes(i).Visible Then
                    bVisible = True
                End If
            End If
        Next i

        If iThemeIndex <> -1 And Not bVisible Then
            mo_Map.Themes(iThemeIndex).Visible = True
        End If

        UpdateThemeCombo()
        SetThemeLegend()
        If cboTheme.Items.Count > 0 Then cboTheme.SelectedIndex = 0
        If mo_Map.ShowTimePeriods = True Then
            tcTimePeriod.Visible = False
            DI5_ToolBar1.Buttons(UC.DI_UCToolbarControl.ButtonTypes.diSeriesManager).Checked = False
            mo_Map.ShowTimePeriods = False

        End If
    End Sub

#End Region

End Class
