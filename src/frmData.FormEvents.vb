' Sets up the data view form and answers its events: it lays out the panels, applies language and
' right-to-left settings, loads the paging arrows, and reloads the grid when the shared user
' selection has changed. ActivateForm runs the layout, language and image steps in that order,
' then may call ChangeView. ChangeView calls GetData only while
' goUserPreference.UserSelection.UserSelectionChanged is True and clears that flag afterwards, so
' each toolbar action that needs new data sets the flag before calling ChangeView. The global
' goUserPreference.UserPreferenceChanged is reset to OnlyDataView on load and in ChangeView, and
' the Activated handler reads it to choose a full reload or a redisplay.
Imports System.IO
Imports GaltaRio.Lib.DI_LibSDMX
Imports GaltaRio.Lib.DI_LibBAL
Imports GaltaRio.Lib.DI_LibBAL.Connection
Imports GaltaRio.Lib.DI_LibBAL.UI.Presentations.Table
Imports GaltaRio.Lib.DI_LibBAL.Utility
Imports GaltaRio.Lib.DI_LibDAL.Connection
Imports GaltaRio.Lib.DI_LibDAL.Utility
Imports GaltaRio.Lib.DI_LibDAL
Imports GaltaRio.Lib.DI_LibBAL.UI

Imports Infragistics.Win.UltraWinGrid
Imports Infragistics.Win

Imports System.Xml

Partial Public Class frmData
    Inherits UC.DI_UCRTLControl.RTLForm

    ''' <summary>
    ''' Rebuilds the form's appearance while layout is suspended and a wait cursor shows. When
    ''' bChangeData is False only the visual steps run and the grid data is left as it is.
    ''' </summary>
    Public Sub ActivateForm(Optional ByVal bChangeData As Boolean = True)

        Me.SuspendLayout()
        Me.Cursor = Cursors.WaitCursor
        Me.SetPageLayout()
        Me.ApplyLanguageSettings()
        Me.LoadImages()

        Me.dgdata.ContextMenu = Me.mnuDatagrid
        Me.SetAutoFilterMenu()

        ' Same height rule as SetPageLayout: with the big toolbar the top panel is 45 plus the
        ' classification panel height (e.g. 45 + 30 = 75), otherwise a fixed 54.
        If goAdaptation.General.BigToolbar Then
            Me.pnlTop.Height = 45 + Me.pnlClassification.Height
        Else
            Me.pnlTop.Height = 54
        End If
        Me.InitializePreviewControls()

        If bChangeData = True Then
            ' Existing data view filters decide the action: NewDataPreserveFilter keeps them for
            ' the new data, and NewData is used when there are none.
            If goUserPreference.UserSelection.DataViewFilters.FilterExists = True Then
                Me.ChangeView(GetDataAction.NewDataPreserveFilter)
            Else
                Me.ChangeView(GetDataAction.NewData)
            End If
        End If ' bChangeForm

        Me.Cursor = Cursors.Default
        Me.ResumeLayout()


    End Sub

    ''' <summary>
    ''' Runs once when the form is first loaded, before the first Activated event.
    ''' </summary>
    Private Sub frmData_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.SplitContainer3.Panel2.Controls.Add(Me.GraphPreviewControl)

        ' Setting the flag to OnlyDataView means the following Activated event matches neither
        ' ForceRefresh nor OnlySelections, so it does not reload data just after loading.
        If goUserPreference.UserPreferenceChanged <> GaltaRio.Lib.DI_LibBAL.UI.UserPreference.UserPreference.AffectedDataview.OnlyDataView Then goUserPreference.UserPreferenceChanged = GaltaRio.Lib.DI_LibBAL.UI.UserPreference.UserPreference.AffectedDataview.OnlyDataView

        ' In holdstate, preserve filters
        If gbDIWizardMode = False Then
            goUserPreference.UserSelection.DataViewFilters.Reset()
        End If

        'To apply sidebar presentation option first time if available
        If gbSidebarSpecialMode = True Then
            ' The sidebar presentation is applied only when the path is non-empty, the file exists
            ' and the type is not TimePeriod. If any step fails, the animator is hidden and an
            ' invalid start file message is shown, and loading carries on.
            If gsSidebarPresentationFilePath.Length > 0 AndAlso _
            File.Exists(gsSidebarPresentationFilePath) AndAlso _
            gsSidebarPresentationType <> Presentations.Presentation.PresentationType.TimePeriod Then
                Try
                    goWaitControl.ShowWaitAnimator()

                    UpdateGlobalVariables(gsSidebarPresentationFilePath)
                    UpdateForms()

                    goWaitControl.HideWaitAnimator()
                Catch
                    goWaitControl.HideWaitAnimator()
                    UC.DI_UCMessageBoxControl.MessageBoxControl.ShowMsg(GaltaRio.UC.DI_UCMessageBoxControl.DIMessage.INVALID_START_FILE, GaltaRio.UC.DI_UCMessageBoxControl.Msg_IconType.DIExclamation, GaltaRio.UC.DI_UCMessageBoxControl.Msg_ButtonType.DIOk)
                End Try
            End If
        End If


        ' The comments pane is collapsed for the Comments data type. Otherwise it opens at a
        ' splitter distance of 508 only when the preference asks for comments. Errors from the
        ' splitter are ignored.
        Try
            If geDXType = DxType.Comments Then
                Me.SplitContainerData.Panel2Collapsed = True
            ElseIf goUserPreference.General.ShowComments Then
                Me.SplitContainerData.SplitterDistance = 508
                Me.SplitContainerData.Panel2Collapsed = False
            Else
                Me.SplitContainerData.Panel2Collapsed = True
            End If
        Catch ex As Exception
        End Try

        ' With the preview on, the data/preview splitter is restored from the stored preview
        ' height.
        If goUserPreference.DataView.ShowPreview = False Then
            Me.pnlPreview.Visible = False
        Else
            Me.mbFormLoaded = True
            Me.SplitContainerDataAndPreview.SplitterDistance = goUserPreference.DataView.PreviewHeight
        End If

        Me.dgdata.Dock = DockStyle.Fill
        Me.dgdata.Visible = True
        Me.pnlDataViewAdvance.Visible = False

        ' Remembered so that the BIGSize toolbar action can put the splitter back after collapsing
        ' it to 0.
        Me.DataSplitterDistance = Me.SplitContainerDataAndPreview.SplitterDistance

        SetToolBar(Me.DI5_ToolBar1, GaltaRio.Lib.DI_LibBAL.Controls.TopPanelBAL.ButtonType.DataView)

        Me.mbFormLoaded = True
    End Sub

    ''' <summary>
    ''' ForceRefresh causes a full GetData reload. OnlySelections only redisplays the table already
    ''' held in goDIDataView, with no new query. Either way the flag goes back to OnlyDataView, so
    ''' the next activation does nothing extra.
    ''' </summary>
    Private Sub frmData_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated
        If goUserPreference.UserPreferenceChanged = GaltaRio.Lib.DI_LibBAL.UI.UserPreference.UserPreference.AffectedDataview.ForceRefresh Then

            goUserPreference.UserPreferenceChanged = GaltaRio.Lib.DI_LibBAL.UI.UserPreference.UserPreference.AffectedDataview.OnlyDataView
            GetData(GetDataAction.None)

        ElseIf goUserPreference.UserPreferenceChanged = GaltaRio.Lib.DI_LibBAL.UI.UserPreference.UserPreference.AffectedDataview.OnlySelections Then

            goUserPreference.UserPreferenceChanged = GaltaRio.Lib.DI_LibBAL.UI.UserPreference.UserPreference.AffectedDataview.OnlyDataView
            ' The main table may not exist yet, so redisplay is skipped in that case.
            If Not IsNothing(goDIDataView.MainDataTable) Then
                ShowData(goDIDataView.MainDataTable.DefaultView)
            End If
        End If

        'This code is added to hide grouping of column bar. 
        'Bug-1933 After opening the left hand page (frmClassification.vb) 
        'and choosing presentation option and then open back the Data.vb, 
        'the Groupby column bar is now shown. This is harmless though, just ugly.
        dgdata.DisplayLayout.GroupByBox.Hidden = True
    End Sub

    ''' <summary>
    ''' Sizes the top panel, whitens the grid and paints the gradient backgrounds and splitters.
    ''' </summary>
    Private Sub SetPageLayout()
        If goAdaptation.General.BigToolbar Then
            Me.pnlTop.Height = 45 + Me.pnlClassification.Height
        Else
            Me.pnlTop.Height = 54
        End If
        Me.dgdata.BackColor = System.Drawing.Color.White

        Call SetControlGradientEffect(Me.pnlTop, GRAD_EffectFor.BACKGROUND)
        Call SetControlGradientEffect(Me.pnlToolBarBottom, GRAD_EffectFor.BOTTOM_LINE1)
        Call SetSplitters(Me)
    End Sub

    ''' <summary>
    ''' Applies localized strings, fonts and mirroring. The data panel is hidden while its children
    ''' change. The Finally block always makes it visible and brings it to the front, even when an
    ''' exception is swallowed by the empty Catch.
    ''' </summary>
    Private Sub ApplyLanguageSettings()
        Dim oXML As XmlDocument = GetLanguageFile()

        UC.Common.CommonUtility.ApplyFont(Me)

        Try
            Me.pnlDataview.Visible = False

            Me.pnlDataview.Mirrored = gbRTL
            Me.pnlClassification.Mirrored = gbRTL
            Me.pnlTop.Mirrored = gbRTL
            Me.pnlMain.Mirrored = gbRTL
            Me.pnlPageStatus.Mirrored = gbRTL
            Me.pnlPaging.Mirrored = gbRTL
            Me.pnlDIWizardNavigation.Mirrored = gbRTL
            Me.pnlPage.Mirrored = gbRTL

            ' The grid, page combo and record count label get their RightToLeft setting here,
            ' while the panels above are handled through Mirrored.
            If gbRTL Then
                dgdata.RightToLeft = RightToLeft.Yes
                cmbPages.RightToLeft = RightToLeft.Yes
                lblRecordCount.RightToLeft = RightToLeft.Yes
            Else
                dgdata.RightToLeft = RightToLeft.No
                cmbPages.RightToLeft = RightToLeft.No
                lblRecordCount.RightToLeft = RightToLeft.No
            End If

            ' A Static local in an instance method is kept per form instance, so repeated calls
            ' reuse one ToolTip object and only replace the texts.
            Static oToolTip As New ToolTip

            With oToolTip
                .SetToolTip(imgFirst, GetLngStringValue(oXML, "FIRST"))
                .SetToolTip(imgPrevious, GetLngStringValue(oXML, "PREVIOUS"))
                .SetToolTip(imgNext, GetLngStringValue(oXML, "NEXT"))
                .SetToolTip(imgLast, GetLngStringValue(oXML, "LAST"))
                ' Both pivoting buttons share the same PIVOTING tooltip text.
                .SetToolTip(btnAntiClockwiseAdvPivoting, GetLngStringValue(oXML, "PIVOTING"))
                .SetToolTip(btnClockwiseAdvPivoting, GetLngStringValue(oXML, "PIVOTING"))
                .SetToolTip(btnAdvViewRowCol, GetLngStringValue(oXML, "ROWS_COLUMNS"))
            End With

            With DI5_ToolBar1
                .ApplyLanguageSettings()
            End With

            Me.mnuExpandSubgroup.Text = GetLngStringValue(oXML, "EXPANDSUBGROUP")
            Me.mnuAutoFilter.Text = GetLngStringValue(oXML, "ALLOW_ROW_FILTERING")
            Me.mnuInfo.Text = GetLngStringValue(oXML, "INFORMATION")
            Me.mnuDenominator.Text = GetLngStringValue(oXML, "DENOMINATOR")
            Me.mnuFormatDVGrid.Text = GetLngStringValue(oXML, "FORMAT")
            Me.mnuPrint.Text = GetLngStringValue(oXML, "PRINT")

            Me.Text = GetLngStringValue(oXML, "DATA")
            Me.lblsepView.Text = "     "

            ' Change group by box prompt
            Me.dgdata.DisplayLayout.GroupByBox.Prompt = DILanguage.GetLanguageString("DATAGRID_GROUPBOX_PROMPT")

            If Not IsNothing(goDIDataView) Then
                ' The count is shown as the localized SELECTED word followed by the record count
                ' in parentheses. It is skipped while no data view object exists.
                Me.lblRecordCount.Text = DILanguage.GetLanguageString("SELECTED") & " (" & goDIDataView.RecordCount & ")"
            End If

            ' The comments control gets the application and button font settings copied in before
            ' its own language pass, which needs them.
            Me.CommentsControl1.di_prp_giAppFontSize = CInt(goUserPreference.Language.FontSize)
            Me.CommentsControl1.di_prp_giAppFontStyle = CInt(goUserPreference.Language.FontStyle)
            Me.CommentsControl1.di_prp_giButtonFontSize = goAdaptation.CommandButtons.CommandButtonStyle.FontSize
            Me.CommentsControl1.di_prp_giButtonFontStyle = goAdaptation.CommandButtons.CommandButtonStyle.FontStyle
            Me.CommentsControl1.di_prp_gsAppFontName = goUserPreference.Language.FontName
            Me.CommentsControl1.di_prp_gsButtonFont = goUserPreference.Language.FontName
            Me.CommentsControl1.ApplyLanguageSettings()

        Catch ex As Exception
        Finally
            Me.pnlDataview.Visible = True
            Me.pnlDataview.BringToFront()
        End Try

        oXML = Nothing
    End Sub

    ''' <summary>
    ''' Loads the four paging arrows from the common images folder. The previous images are captured
    ''' first and disposed only after the new ones are assigned, so the picture boxes never hold a
    ''' disposed image. Image.FromFile throws if a file is missing, and that exception is not caught
    ''' here.
    ''' </summary>
    Private Sub LoadImages()
        Dim oOldImages() As System.Drawing.Image = {Me.imgFirst.Image, Me.imgLast.Image, Me.imgNext.Image, Me.imgPrevious.Image}
        Me.imgFirst.Image = System.Drawing.Image.FromFile(gsFldrCommonImages & "arrow_first.gif")
        Me.imgLast.Image = System.Drawing.Image.FromFile(gsFldrCommonImages & "arrow_last.gif")
        Me.imgNext.Image = System.Drawing.Image.FromFile(gsFldrCommonImages & "arrow_next.gif")
        Me.imgPrevious.Image = System.Drawing.Image.FromFile(gsFldrCommonImages & "arrow_prev.gif")
        For Each oOldImage As System.Drawing.Image In oOldImages
            If oOldImage IsNot Nothing Then oOldImage.Dispose()
        Next

        ' In right-to-left mode each arrow is rotated 180 degrees so that first, previous, next
        ' and last point the mirrored way.
        If gbRTL = True Then
            Me.imgFirst.Image.RotateFlip(RotateFlipType.Rotate180FlipNone)
            Me.imgLast.Image.RotateFlip(RotateFlipType.Rotate180FlipNone)
            Me.imgNext.Image.RotateFlip(RotateFlipType.Rotate180FlipNone)
            Me.imgPrevious.Image.RotateFlip(RotateFlipType.Rotate180FlipNone)
        End If
    End Sub


#Region " Get Data "

    ''' <summary>
    ''' Does its real work only when UserSelectionChanged is True. Otherwise it just brings the data
    ''' panel forward and checks the data view toolbar button. Action is passed straight to GetData.
    ''' </summary>
    Public Sub ChangeView(Optional ByVal Action As GetDataAction = GetDataAction.None)
        'Create appropriate filters for new presentation
        Dim bProcessing As Boolean

        If goUserPreference.UserPreferenceChanged <> GaltaRio.Lib.DI_LibBAL.UI.UserPreference.UserPreference.AffectedDataview.OnlyDataView Then goUserPreference.UserPreferenceChanged = GaltaRio.Lib.DI_LibBAL.UI.UserPreference.UserPreference.AffectedDataview.OnlyDataView
        Me.pnlDataview.BringToFront()
        Me.pnlDataview.SuspendLayout()

        If goUserPreference.UserSelection.UserSelectionChanged = True Then
            ' mbProcessing is raised while the page combo is cleared, marking the change as
            ' internal. The search string is emptied so the new data is not narrowed by an old
            ' search.
            mbProcessing = True
            Me.cmbPages.SelectedIndex = -1
            mbProcessing = False
            gsSearchString = ""


            Me.GetData(Action)

            ' Focus because earlier we were setting focus on datagrid with Preview
            Me.dgdata.Focus()

            ' The Comments data type loads every comment (AllOption). Otherwise comments load only
            ' for the first row, and only when the preference is on.
            If geDXType = DxType.Comments Then
                Me.CommentsControl1.LoadCommentsControl(goDIConnection, goDIQueries, UC.DI_UCCommentsControl.Mode.AllOption)
            ElseIf goUserPreference.General.ShowComments = True Then
                Me.CommentsControl1.LoadCommentsControl(goDIConnection, goDIQueries, UC.DI_UCCommentsControl.Mode.FirstRow)
            End If

            ' The previous mbProcessing value is saved and restored around selecting the first
            ' page, so a caller's flag state is kept. With no pages the selection is left at -1.
            bProcessing = Me.mbProcessing
            If cmbPages.Items.Count > 0 Then
                Me.mbProcessing = True
                cmbPages.SelectedIndex = 0
            End If
            Me.mbProcessing = bProcessing

            ' Clearing the flag makes further ChangeView calls do nothing until some action sets
            ' it again.
            goUserPreference.UserSelection.UserSelectionChanged = False

            Me.dgdata.Visible = False

            ' Clearing TablePresentation after the toggle forces the advanced view to be rebuilt
            ' from the new data the next time AdvancedView is pressed.
            Me.ToggleSimpleAdvanceViewForData()
            TablePresentation = Nothing
        End If

        Me.pnlDataview.ResumeLayout()

        Me.DI5_ToolBar1.Buttons(UC.DI_UCToolbarControl.ButtonTypes.dataView).Checked = True
    End Sub

#End Region
    ''' <summary>
    ''' One paint handler draws the gradient bars for all four split containers, using the sender as
    ''' the target.
    ''' </summary>
    Private Sub SplitContainer1_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles _
        SplitContainerData.Paint, _
        SplitContainerDataAndPreview.Paint, SplitContainer2.Paint, SplitContainer3.Paint
        Call SetControlGradientEffect(CType(sender, System.Windows.Forms.Control), GRAD_EffectFor.BARS, e)
    End Sub

    ''' <summary>
    ''' Dispatches toolbar buttons. The Sort, MostRecentData and Filter actions set
    ''' UserSelectionChanged before calling ChangeView, because ChangeView ignores them otherwise.
    ''' </summary>
    Friend Sub DI5_ToolBar1_ButtonClicked(ByVal ButtonType As UC.DI_UCToolbarControl.ButtonTypes) Handles DI5_ToolBar1.ButtonClicked
        Select Case ButtonType
            Case UC.DI_UCToolbarControl.ButtonTypes.dataIndicator
                ShowOpenDatabase()
            Case UC.DI_UCToolbarControl.ButtonTypes.Print
                Me.PrintDataView()
            Case UC.DI_UCToolbarControl.ButtonTypes.Export
                ' With an empty grid there is nothing to export, so the options dialog is not
                ' shown.
                If Me.dgdata.Rows.Count = 0 Then Exit Sub
                Dim frmExportOptions As New frmExportOptions
                Dim ofileName As String
                Try
                frmExportOptions.HideControls()
                frmExportOptions.EnableDataOption = True
                frmExportOptions.ShowDialog()
                If frmExportOptions.IsCanceled = False Then
                    Me.Cursor = Cursors.WaitCursor
                    ' File formats export the grid's view through ExportDataValue, MDB copies the
                    ' database to a chosen file, and SDMX uses its own export view.
                    Select Case frmExportOptions.GetExportOption
                        Case ExportData.DIExportType.XLS, ExportData.DIExportType.CSV, _
                        ExportData.DIExportType.PDF, ExportData.DIExportType.HTML, _
                        ExportData.DIExportType.XML, ExportData.DIExportType.DES
                            ExportData.ExportDataValue(Me.GetDataViewForExport, frmExportOptions.GetExportOption)
                        Case ExportData.DIExportType.MDB
                            ' The save dialog starts in the lite adaptation folder for lite
                            ' setups, otherwise in the last browsed database folder, falling back
                            ' to the data folder when none is remembered.
                            With goFrmMain.SaveFileDialog1
                                If IsDILiteSetup = True Then
                                    .InitialDirectory = gsFldrLiteAdaptation
                                Else
                                    If String.IsNullOrEmpty(gsFldrLastBrowsedDatabase) = True Then
                                        .InitialDirectory = gsFldrData
                                    Else
                                        .InitialDirectory = gsFldrLastBrowsedDatabase
                                    End If
                                End If

                                .FileName = ""
                                .OverwritePrompt = True
                                .CheckPathExists = True
                                .AddExtension = True
                                .Filter = "Microsoft Access(*.mdb)|*.mdb"
                                .ShowDialog()
                                ofileName = .FileName
                            End With
                            ' An empty name means the dialog was cancelled. Otherwise the chosen
                            ' folder is remembered for the next export before the database is
                            ' written.
                            If ofileName.Length > 0 Then
                                Me.Refresh()
                                Me.Cursor = Cursors.WaitCursor
                                gsFldrLastBrowsedDatabase = System.IO.Path.GetDirectoryName(ofileName)
                                ExportData.ExportDatabase(goDIConnection, goDIQueries, False, ofileName)
                                Me.Cursor = Cursors.Default
                            End If
                        Case ExportData.DIExportType.SDMX
                            ExportData.ExportDataValue(Me.GetDataViewForSDMXExport, ExportData.DIExportType.SDMX)
                    End Select
                    Me.Cursor = Cursors.Default
                End If
                Finally
                    ' The options form is disposed in Finally, so it is released even if an export
                    ' throws.
                    frmExportOptions.Dispose()
                End Try
            Case UC.DI_UCToolbarControl.ButtonTypes.Information
                Me.ShowInformation() 'To show the information of datagrid
            Case UC.DI_UCToolbarControl.ButtonTypes.AdvancedView
                ToggleSimpleAdvanceViewForData()

                ' The advanced view is built only when the panel became visible and no
                ' TablePresentation exists. Once built, toggling back reuses it until ChangeView
                ' clears it.
                If pnlDataViewAdvance.Visible = True Then
                    If IsNothing(TablePresentation) = True Then
                        Dim oWaitControl As New UC.DI_UCWaitControl.WaitControl

                        oWaitControl.ShowWaitAnimator()

                        Call SetTablePresentationObject()
                        Call GenerateAdvanceView()

                        Call LoadSpreadsheetGear(ExcelFileName)

                        oWaitControl.HideWaitAnimator()
                    End If
                End If
                ' The button's checked state follows the panel's actual visibility after the
                ' toggle.
                DI5_ToolBar1.Buttons(UC.DI_UCToolbarControl.ButtonTypes.AdvancedView).Checked = pnlDataViewAdvance.Visible
            Case UC.DI_UCToolbarControl.ButtonTypes.Sort
                Dim frm As New frmDataSort
                frm.ShowDialog()
                ' The data is reloaded with the Sort action only when the sort dialog reports a
                ' change.
                If frm.ChangeRequired = True Then
                    goUserPreference.UserSelection.UserSelectionChanged = True
                    ChangeView(GetDataAction.Sort)
                End If
                frm.Dispose()
                frm = Nothing
            Case UC.DI_UCToolbarControl.ButtonTypes.MostRecentData
                ' The filter takes the button's new checked state. gbResetFilter is set
                ' afterwards, so the next Filter click reinitializes the filter dialog to match
                ' the new data.
                goUserPreference.UserSelection.DataViewFilters.MostRecentData = DI5_ToolBar1.Buttons(UC.DI_UCToolbarControl.ButtonTypes.MostRecentData).Checked
                goUserPreference.UserSelection.UserSelectionChanged = True
                gbResetPivotColumn = True
                ChangeView(GetDataAction.Filter)
                gbResetFilter = True
            Case UC.DI_UCToolbarControl.ButtonTypes.Filter
                Try
                    ' The filter dialog opens only after the full data view has been generated.
                    ' gbResetFilter is used once and then cleared, so the dialog keeps its state
                    ' between clicks until something sets it again. Exceptions are swallowed.
                    If mbFullDataViewGenerated = True Then
                        Call goDataFilter.ActivateForm()
                        If gbResetFilter = True Then
                            goDataFilter.IntializeFilter()
                        End If
                        gbResetFilter = False
                        goDataFilter.ShowDialog()
                        If goDataFilter.ChangeRequired = True Then
                            goUserPreference.UserSelection.UserSelectionChanged = True
                            gbResetPivotColumn = True
                            ChangeView(GetDataAction.Filter)
                        End If
                    End If
                Catch ex As Exception
                    ' dbAccess is not in proper state...
                End Try
            Case UC.DI_UCToolbarControl.ButtonTypes.Calculates
                If Me.dgdata.Rows.Count > 0 Then
                    ' The thread culture is switched to en-US while the calculation dialog is
                    ' open. The original culture is handed to the form and restored in Finally,
                    ' even if the dialog throws.
                    Dim oCurrentThread As System.Threading.Thread = System.Threading.Thread.CurrentThread
                    Dim oCurrentCulture As System.Globalization.CultureInfo = oCurrentThread.CurrentCulture
                    Try
                        oCurrentThread.CurrentCulture = New System.Globalization.CultureInfo("en-US")
                        Dim frm As New frmCalculates
                        frm.OriginalCulture = oCurrentCulture
                        frm.ShowDialog()
                        frm.Dispose()
                    Finally
                        oCurrentThread.CurrentCulture = oCurrentCulture
                    End Try
                End If
            Case UC.DI_UCToolbarControl.ButtonTypes.Statistics
                If Me.dgdata.Rows.Count > 0 Then
                    Dim frm As New frmStatics
                    frm.ShowDialog()
                    frm.Dispose()
                End If

            Case UC.DI_UCToolbarControl.ButtonTypes.NewSearch
                NewSearch()
                goFrmMain.ShowRequiredPage("frmIndicator")
            ' Toggles full-size grid mode. A splitter distance of 0 means the grid is already
            ' enlarged, so the panels come back and the distance saved at load is restored.
            ' Otherwise the top panels are hidden and the advanced view button is disabled.
            Case UC.DI_UCToolbarControl.ButtonTypes.BIGSize
                ' MesureResizeDataGrid is off during the toggle and turned back on at the end.
                Me.MesureResizeDataGrid = False
                If Me.SplitContainerDataAndPreview.SplitterDistance = 0 Then
                    Me.pnlClassification.Visible = True
                    Me.SplitContainerDataAndPreview.Panel1.Show()
                    Me.pnlPreviewSlider.Visible = True
                    Me.SplitContainerDataAndPreview.IsSplitterFixed = False
                    Me.SplitContainerDataAndPreview.SplitterDistance = Me.DataSplitterDistance
                    Me.DI5_ToolBar1.Buttons(UC.DI_UCToolbarControl.ButtonTypes.dataView).Checked = True
                    Me.DI5_ToolBar1.Buttons(UC.DI_UCToolbarControl.ButtonTypes.AdvancedView).Enabled = True
                Else
                    Me.pnlClassification.Visible = False
                    Me.SplitContainerDataAndPreview.Panel1.Hide()
                    Me.pnlPreviewSlider.Visible = False
                    Me.SplitContainerDataAndPreview.IsSplitterFixed = True
                    ' Panel1MinSize must drop to 0 first, because a SplitterDistance below the
                    ' minimum panel size raises an exception.
                    Me.SplitContainerDataAndPreview.Panel1MinSize = 0
                    Me.SplitContainerDataAndPreview.SplitterDistance = 0
                    Me.DI5_ToolBar1.Buttons(UC.DI_UCToolbarControl.ButtonTypes.AdvancedView).Enabled = False
                End If
                Me.MesureResizeDataGrid = True
        End Select
    End Sub


End Class
