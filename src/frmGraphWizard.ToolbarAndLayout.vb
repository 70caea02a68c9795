' Lays out and drives the graph wizard form: toolbar and status bar setup, button images, per-page
' panel layout, the page-setup control, and the Finish and Cancel handlers of the navigation bar.
' Throughout, _DbUserPreference.General.ShowExcel chooses between the Excel interop instance
' goExcel and the SpreadsheetGear workbook moSpreadsheet, and every spreadsheet save runs with the
' thread culture switched to en-US and restored in a Finally block. Finish validates the target
' folder and name for the wizard mode, builds the .xls path, and on page 3 saves the workbook. It
' then registers the file in the gallery database, writes a thumbnail, inserts the selection
' sheet, and reopens the saved file in Excel when Excel is shown.
#Region "Imports"

Imports System.Globalization

Imports Infragistics.Win.UltraWinGrid

Imports GaltaRio.Lib.DI_LibSDMX.Descriptor.DataStructure.Logical
Imports GaltaRio.Lib.DI_LibBAL.Connection
Imports GaltaRio.Lib.DI_LibBAL.UIControl
Imports GaltaRio.Lib.DI_LibDAL.Connection

Imports GaltaRio.Lib.DI_LibBAL.UI
Imports GaltaRio.Lib.DI_LibBAL.UI.Presentations


Imports System.IO


Imports GaltaRio.Lib.DI_LibBAL.Utility
Imports GaltaRio.Lib.DI_LibBAL.UI.Grid
Imports GaltaRio.Lib.DI_LibBAL.Resource
Imports System.Threading

Imports GaltaRio.Lib.DI_LibBAL.Ado_Net

Imports GaltaRio.Lib.DI_LibBAL
Imports GaltaRio.Lib.DI_LibBAL.UI.UserPreference

Imports GaltaRio.UC.DI_UCGridViewerControl.DI_UCGridViewerControl
Imports GaltaRio.UC.DI_UCDateFormatOptionControl
Imports GaltaRio.UC.DI_UCDINavigationBarControl
Imports GaltaRio.UC.DI_UCToolbarControl
Imports GaltaRio.UC.DI_UCMessageBoxControl
Imports GaltaRio.UC.DI_UCPresentationPageSetupControl
Imports GaltaRio.UC.DI_UCToolTipControl

Imports System.Web

Imports SpreadsheetGear

Imports Microsoft.Office.Interop

Imports GaltaRio.Lib.DI_LibBAL.Database
Imports GaltaRio.Lib.DI_LibBAL.UI.Presentations.Gallery.Search.DBBuild
#End Region

Partial Public Class frmGraphWizard
    Inherits UC.DI_UCRTLControl.RTLForm

#Region "Load Toolbar"
    ''' <summary>
    ''' Type and BackColor are set before LoadToolBarControl so the control builds with them; the
    ''' background colour comes from an HTML-style colour string in the adaptation graphics
    ''' settings.
    ''' </summary>
    Private Sub LoadToolbar()
        DI5_ToolBar1.Type = ToolBarType.All

        DI5_ToolBar1.BackColor = System.Drawing.ColorTranslator.FromHtml(goAdaptation.Graphics.ToolbarBgColor)
        DI5_ToolBar1.LoadToolBarControl()

    End Sub
#End Region

    ''' <summary>
    ''' Resizes the embedded Excel window to pnlExcel only when Excel is shown and no custom size is
    ''' applied, pausing the UI thread 100 ms before and after the call, so each resize event blocks
    ''' for about 200 ms.
    ''' </summary>
    Private Sub pnlExcel_Resize(ByVal sender As Object, ByVal e As System.EventArgs)

        If (_DbUserPreference.General.ShowExcel AndAlso Not _ApplyCustomSize) = True Then
            Thread.Sleep(100)
            goExcel.SetAppSize(pnlExcel, False, True)
            Thread.Sleep(100)
        End If

    End Sub

    ''' <summary>
    ''' Copies page settings from GraphPresentation.TablePresentation into the page-setup control,
    ''' then calls LoadDIPresentationPageSetupControl last so the control rebuilds from the values
    ''' just assigned.
    ''' </summary>
    Private Sub LoadSavePageSettings()

        DiPresentationPageSetupControl1.FitToPage = GraphPresentation.TablePresentation.FitToPage
        ' Enum.Parse turns the stored page size into a DIPageSize member; a value that names no
        ' member throws ArgumentException.
        DiPresentationPageSetupControl1.PageSize = [Enum].Parse(GetType(UC.DI_UCPresentationPageSetupControl.DIPageSize), GraphPresentation.TablePresentation.PageSize)
        DiPresentationPageSetupControl1.FitToPage = GraphPresentation.TablePresentation.FitToPage

        ' Any orientation other than Portrait is shown as Landscape.
        If GraphPresentation.TablePresentation.Orientation = Presentations.Table.Orientation.Portrait Then
            DiPresentationPageSetupControl1.PageOrientation = UC.DI_UCPresentationPageSetupControl.Orientation.Portrait
        Else
            DiPresentationPageSetupControl1.PageOrientation = UC.DI_UCPresentationPageSetupControl.Orientation.Landscape
        End If

        DiPresentationPageSetupControl1.CustomSize = New System.Drawing.Size(GraphPresentation.TablePresentation.CustomWidth, GraphPresentation.TablePresentation.CustomHeight)

        DiPresentationPageSetupControl1.LoadDIPresentationPageSetupControl()

    End Sub

    ''' <summary>
    ''' Writes the current workbook to GRAPH_CACHE and serializes GraphPresentation to
    ''' SERIALIZE_GRAPH_CACHE, both in msFldrCache, under the en-US culture; the caller's culture is
    ''' saved first and restored in Finally.
    ''' </summary>
    Private Sub SaveExcelWorkbook()
        Dim oCultureInfo As CultureInfo = Thread.CurrentThread.CurrentCulture

        Try
            Thread.CurrentThread.CurrentCulture = New CultureInfo("en-US")

            If _DbUserPreference.General.ShowExcel = True Then
                ' With Excel shown but no active workbook, neither cache file is written.
                If IsNothing(goExcel.ExcelApp.ActiveWorkbook) = False Then
                    ' The old cache file is deleted before SaveAs; File.Delete does not throw when
                    ' the file is absent.
                    File.Delete(Path.Combine(Me.msFldrCache, GRAPH_CACHE))
                    goExcel.ExcelApp.ActiveWorkbook.SaveAs(Path.Combine(msFldrCache, GRAPH_CACHE))
                    Me.GraphPresentation.Save(Path.Combine(msFldrCache, SERIALIZE_GRAPH_CACHE))

                End If
            Else
                File.Delete(Path.Combine(Me.msFldrCache, GRAPH_CACHE))
                ' The SpreadsheetGear workbook is used only while the lock is held, and the
                ' Finally releases it even if SaveAs or serialization fails.
                Me.moSpreadsheet.GetLock()
                Try
                    ' FileFormat.Excel8 writes the Excel 97-2003 .xls format, matching the .xls
                    ' names used elsewhere in this form.
                    moSpreadsheet.ActiveWorkbook.SaveAs(Path.Combine(msFldrCache, GRAPH_CACHE), FileFormat.Excel8)
                    Me.GraphPresentation.Save(Path.Combine(msFldrCache, SERIALIZE_GRAPH_CACHE))
                Finally
                    Me.moSpreadsheet.ReleaseLock()
                End Try

            End If

        Catch ex As Exception

        Finally
            Thread.CurrentThread.CurrentCulture = oCultureInfo
        End Try

    End Sub

#Region "Check Axis Content"
    ''' <summary>
    ''' Joins the Tag of every list item with commas and treats any non-empty result as content; for
    ''' example, tags 5 and 9 give "5,9" and True. An empty list, or one whose tags are all empty,
    ''' shows the SELECT_X_AXIS message and returns False.
    ''' </summary>
    Private Function CheckAxisContent(ByVal lstRows As ListView) As Boolean
        Dim sRowIds As String = ""

        For Each lstRowItem As ListViewItem In lstRows.Items
            If sRowIds.Length > 0 Then
                sRowIds += ","
            End If
            sRowIds &= lstRowItem.Tag
        Next

        If sRowIds.Length > 0 Then
            Return True
        Else
            MessageBoxControl.ShowCustomMsg(DILanguage.GetLanguageString("SELECT_X_AXIS"), Msg_IconType.Information, Msg_ButtonType.OK, True)
            Return False
        End If

    End Function
#End Region

#Region "Status Bar"
    Private Sub InitializeStatusBar()
        Dim dummyPanel As New StatusBarPanel
        dummyPanel.AutoSize = StatusBarPanelAutoSize.Spring

        Dim sbpText As New StatusBarPanel

        sbpText.Alignment = HorizontalAlignment.Center
        ' The Double product is converted to the Integer Width; a 1005-pixel form gives 603.
        sbpText.Width = Me.Width * 0.6

    End Sub

#End Region

#Region "Progressbar"
    ''' <summary>
    ''' ProgressBar keeps Minimum at or below Maximum by moving the other bound, so setting Minimum
    ''' before Maximum ends with the requested pair whenever iMinVal is at most iMaxVal; negative
    ''' values throw ArgumentOutOfRangeException.
    ''' </summary>
    Public Sub SetLocalProgressbar(ByVal oPrgBar As ProgressBar, ByVal iMinVal As Integer, ByVal iMaxVal As Integer)
        With oPrgBar
            .Visible = True
            .Minimum = iMinVal
            .Maximum = iMaxVal
        End With
    End Sub


#End Region

#Region "Screen Settings"
    Private Sub ScreenSettings()
        ' The available, columns and rows headers get AVAILABLE, YAXIS and XAXIS, so the columns
        ' list is the Y-axis side and the rows list the X-axis side.
        SetLabelPanel(lblAvlHeader, "AVAILABLE", "")
        SetLabelPanel(lblColsHeader, "YAXIS", "")
        SetLabelPanel(lblRowsHeader, "XAXIS", "")

        SetSplitters(Me)

        ' Each of the four panel groups (available, columns, rows, preview) gets the same three
        ' effects: a background on its top strip and two bottom lines.
        SetControlGradientEffect(pnlS1AvlTop, GRAD_EffectFor.BACKGROUND, Nothing)
        SetControlGradientEffect(pnlAvlGrad1, GRAD_EffectFor.BOTTOM_LINE1, Nothing)
        SetControlGradientEffect(pnlAvlGrad2, GRAD_EffectFor.BOTTOM_LINE2, Nothing)
        SetControlGradientEffect(pnlS1ColsTop, GRAD_EffectFor.BACKGROUND, Nothing)
        SetControlGradientEffect(pnlS1ColsGrad1, GRAD_EffectFor.BOTTOM_LINE1, Nothing)
        SetControlGradientEffect(pnlS1ColsGrad2, GRAD_EffectFor.BOTTOM_LINE2, Nothing)


        SetControlGradientEffect(pnlS1RowsTop, GRAD_EffectFor.BACKGROUND, Nothing)
        SetControlGradientEffect(pnlS1RowsGrad1, GRAD_EffectFor.BOTTOM_LINE1, Nothing)
        SetControlGradientEffect(pnlS1RowsGrad2, GRAD_EffectFor.BOTTOM_LINE2, Nothing)

        SetControlGradientEffect(pnlS1PreviewTop, GRAD_EffectFor.BACKGROUND, Nothing)
        SetControlGradientEffect(pnlS1PrviewGrad1, GRAD_EffectFor.BOTTOM_LINE1, Nothing)
        SetControlGradientEffect(pnlS1PreviewGrad2, GRAD_EffectFor.BOTTOM_LINE2, Nothing)
    End Sub
#End Region

#Region "Set Images"
    Private Sub LoadImages()

        ' Each remove button loads its own Image from file, so the 180-degree RotateFlip below,
        ' which changes the image in place, applies exactly once per button.
        btnColRemove.Image = System.Drawing.Image.FromFile(gsFldrCommonImages & "clear_highlighted.png")
        btnColRemoveAll.Image = System.Drawing.Image.FromFile(gsFldrCommonImages & "clear_all.png")
        ' The sort buttons reuse entries 11 and 12 of the main form's 16x16 image list for up and
        ' down.
        btncolsortup.Image = goFrmMain.imgLst_16x16.Images.Item(11)
        btnColSortDown.Image = goFrmMain.imgLst_16x16.Images.Item(12)

        btnRowRemove.Image = System.Drawing.Image.FromFile(gsFldrCommonImages & "clear_highlighted.png")
        btnRowRemoveAll.Image = System.Drawing.Image.FromFile(gsFldrCommonImages & "clear_all.png")
        btnRowSortUp.Image = goFrmMain.imgLst_16x16.Images.Item(11)
        btnRowSortDown.Image = goFrmMain.imgLst_16x16.Images.Item(12)

        ' In right-to-left layout only the remove images are rotated; the sort arrows stay as they
        ' are.
        If gbRTL Then
            btnColRemove.Image.RotateFlip(RotateFlipType.Rotate180FlipNone)
            btnColRemoveAll.Image.RotateFlip(RotateFlipType.Rotate180FlipNone)

            btnRowRemove.Image.RotateFlip(RotateFlipType.Rotate180FlipNone)
            btnRowRemoveAll.Image.RotateFlip(RotateFlipType.Rotate180FlipNone)
        End If

    End Sub
#End Region

#Region "Page Formatting"
    ''' <summary>
    ''' Arranges the controls of the wizard page given by miPgNumber; page 2 needs no layout and
    ''' other numbers change nothing.
    ''' </summary>
    Private Sub PageFormatting()
        Select Case miPgNumber
            Case 1
                pnlNavigation.Height = NvBar.Height
                ' The height left in pnlStep1 after pnlSettings is split evenly; with 500 and 100
                ' each half gets 200.
                pnlS1AvlCol.Height = (pnlStep1.Height - pnlSettings.Height) * 0.5
                pnlS1RowPrvw.Height = (pnlStep1.Height - pnlSettings.Height) * 0.5

                pnlAvl.Width = pnlS1AvlCol.Width * 0.5
                pnlRows.Width = pnlS1AvlCol.Width * 0.5

                ' Buttons are placed leftwards from the sort separator in 25-pixel steps; a
                ' separator at 300 puts Remove All at 275 and Remove at 250.
                btnColRemoveAll.Left = lblColSortSep.Left - 25
                btnColRemove.Left = btnColRemoveAll.Left - 25

                btnRowRemoveAll.Left = lblRowsSortSep.Left - 25
                btnRowRemove.Left = btnRowRemoveAll.Left - 25


            Case 2

            Case 3
                ' AndAlso stops before goExcel is used when it is Nothing.
                If (_DbUserPreference.General.ShowExcel AndAlso Not IsNothing(goExcel) AndAlso Not _ApplyCustomSize) = True Then
                    goExcel.SetAppSize(pnlExcel, False, True)
                End If
            Case 4
                ' Page 4 stacks label, box, label, box and list at left 15 with 6-pixel gaps; a
                ' label at top 10 with height 13 puts its text box at 29. Boxes take the page
                ' width minus 50, and Browse sits 6 pixels right of the location box.
                lblGalleryLocation.Left = 15
                lblGalleryLocation.Top = 10
                txtGalleryLocation.Left = 15
                txtGalleryLocation.Top = lblGalleryLocation.Top + lblGalleryLocation.Height + 6
                txtGalleryLocation.Width = pnlStep4.Width - 50
                btnBrowse.Left = txtGalleryLocation.Left + txtGalleryLocation.Width + 6

                lblPresentationName.Left = 15
                lblPresentationName.Top = txtGalleryLocation.Top + txtGalleryLocation.Height + 6
                txtFileName.Left = 15
                txtFileName.Top = lblPresentationName.Top + lblPresentationName.Height + 6
                txtFileName.Width = pnlStep4.Width - 50

                lstFiles.Left = 15
                lstFiles.Top = txtFileName.Top + txtFileName.Height + 6
                lstFiles.Width = pnlStep4.Width - 50

        End Select

    End Sub
#End Region

#Region "Navigation Control Click Events"


    Private Sub DI5_NavigationBar1_DINav_Cancel_Clicked() Handles NvBar.DINav_Cancel_Clicked

        ' DialogResult is set before Close so the caller of ShowDialog receives Cancel.
        Me.DialogResult = DialogResult.Cancel
        Me.Close()

    End Sub

    ''' <summary>
    ''' Every early exit below hides the wait animator before showing its message, since the
    ''' animator is shown here unconditionally.
    ''' </summary>
    Private Sub DI5_NavigationBar1_DINav_Finish_Clicked() Handles NvBar.DINav_Finish_Clicked


        goWaitControl.ShowWaitAnimator()


        Dim dummyBool As Boolean
        Dim sFolderPath As String = String.Empty
        Dim sPresentationFullPath As String = String.Empty
        Dim iReturnValue As Integer = -1

        SetFocusOnGraphSeet()


        ' Reads the global goUserPreference and requires Normal mode, while the save steps below
        ' read _DbUserPreference; AndAlso keeps goExcel.ExcelApp from being touched when goExcel
        ' is Nothing.
        Dim bIsExcelExists As Boolean = (IsNothing(goExcel) = False AndAlso Not IsNothing(goExcel.ExcelApp.ActiveWorkbook) = True AndAlso goUserPreference.General.ShowExcel = True AndAlso _WizardMode = Presentation.WizardMode.Normal)

        ' Save the user settings 
        If bIsExcelExists = True Then
            Me._DbUserPreference.Chart.ChartType = goExcel.ExcelApp.ActiveChart.ChartType
        End If


        Try
            ' The location is recorded before validation, so even a rejected folder is remembered.
            gsLastSavedPresentationLocation = txtGalleryLocation.Text
            Select Case _WizardMode
                Case Presentation.WizardMode.Normal, Presentation.WizardMode.Temporary
                    ' Checks run in order: empty location, missing folder, empty name, then
                    ' combined length; each one focuses the offending field and leaves the
                    ' handler.
                    If txtGalleryLocation.Text.Trim.Length <= 0 Then
                        goWaitControl.HideWaitAnimator()
                        MessageBoxControl.ShowMsg(DIMessage.MsgNum.E0013, Msg_IconType.Information, Msg_ButtonType.OK, True)
                        txtGalleryLocation.Focus()

                        Exit Sub
                    End If
                    If Directory.Exists(txtGalleryLocation.Text.Trim) = False Then
                        goWaitControl.HideWaitAnimator()
                        MessageBoxControl.ShowMsg(DIMessage.MsgNum.E0013, Msg_IconType.Information, Msg_ButtonType.OK, True)
                        txtGalleryLocation.Focus()
                        txtGalleryLocation.SelectAll()
                        Exit Sub
                    End If
                    If txtFileName.Text.Trim.Length <= 0 Then
                        goWaitControl.HideWaitAnimator()
                        MessageBoxControl.ShowMsg(DIMessage.MsgNum.E0012, Msg_IconType.Information, Msg_ButtonType.OK, True)
                        txtFileName.Focus()
                        Exit Sub
                    End If
                    ' The untrimmed location length is added to the trimmed name length; a
                    ' 200-character folder with a 16-character name (216) is rejected.
                    If txtGalleryLocation.Text.Length + txtFileName.Text.Trim.Length > 215 Then
                        goWaitControl.HideWaitAnimator()
                        MessageBoxControl.ShowMsg(DIMessage.MsgNum.E0013, Msg_IconType.Exclamation, Msg_ButtonType.OK, True)
                        txtFileName.Focus()
                        Exit Sub
                    End If

                    sFolderPath = txtGalleryLocation.Text

                    ' If the name plus .xls is not classified as a graph presentation, the name is
                    ' made file-safe and " - Graph.xls" is appended, so "Sales" becomes "Sales -
                    ' Graph.xls"; otherwise the name is used untrimmed with ".xls".
                    If Presentation.GetPresentationType(txtFileName.Text & ".xls") <> Presentation.PresentationType.GraphPresentation Then
                        sPresentationFullPath = Path.Combine(sFolderPath, DICommon.GetValidFileName(txtFileName.Text.Trim) & " - Graph.xls")
                    Else
                        sPresentationFullPath = Path.Combine(sFolderPath, txtFileName.Text & ".xls")
                    End If

                    ' In wizard presentation mode an existing file is never overwritten; the
                    ' matching list entry is selected, and IndexOf returns -1 when it is not
                    ' listed, which clears the selection.
                    If _PresentationMode = GraphPresentationMode.WizardMode AndAlso File.Exists(sPresentationFullPath) = True Then
                        goWaitControl.HideWaitAnimator()
                        lstFiles.SelectedIndex = lstFiles.Items.IndexOf(DICommon.GetValidFileName(txtFileName.Text.Trim) & " - Graph")
                        MessageBoxControl.ShowMsg(DIMessage.MsgNum.E0003, Msg_IconType.Information, Msg_ButtonType.OK)
                        lstFiles.Focus()
                        Exit Sub
                    End If


                Case Presentation.WizardMode.Edit
                    sFolderPath = _PresentationPath
                    ' Save reuses the base name of _ReportName in _PresentationPath; any other
                    ' save mode applies the same naming rule as a new presentation.
                    If FileSaveMode = SaveMode.Save Then
                        sPresentationFullPath = Path.Combine(_PresentationPath, Path.GetFileNameWithoutExtension(Me._ReportName) & ".xls")
                    Else

                        If Presentation.GetPresentationType(txtFileName.Text & ".xls") <> Presentation.PresentationType.GraphPresentation Then
                            sPresentationFullPath = Path.Combine(sFolderPath, DICommon.GetValidFileName(txtFileName.Text.Trim) & " - Graph.xls")
                        Else
                            sPresentationFullPath = Path.Combine(sFolderPath, txtFileName.Text & ".xls")
                        End If

                        ' Path.Combine returns its second argument when that argument is rooted,
                        ' so this leaves an already absolute path unchanged.
                        sPresentationFullPath = Path.Combine(sFolderPath, sPresentationFullPath)

                    End If
            End Select

            ' Only page 3 writes the file; from any other page dummyBool stays False and the
            ' post-save block below is skipped.
            If miPgNumber = 3 Then


                ' The flag makes sure InitiateStep3 runs at most once before saving.
                If mbProcessedStep3 = False Then
                    Call InitiateStep3()
                    mbProcessedStep3 = True
                End If

                Dim oCurrThread As Threading.Thread = Thread.CurrentThread


                Dim dAspectRatio As Single = 1
                Dim oCultureInfo As CultureInfo = oCurrThread.CurrentCulture


                Try
                    oCurrThread.CurrentCulture = New CultureInfo("en-US")

                    If String.IsNullOrEmpty(sFolderPath) = False AndAlso Directory.Exists(sFolderPath) = False Then
                        Directory.CreateDirectory(sFolderPath)
                    End If

                    Try

                        Dim bSaved As Boolean = False
                        Try
                            Dim oExcelChart As Excel.Chart

                            If _DbUserPreference.General.ShowExcel = True Then

                                ' The first chart's type is stored and its aspect ratio taken; a
                                ' 480 by 320 chart area gives 1.5, and with no chart the ratio
                                ' stays 1.
                                If goExcel.ExcelApp.ActiveWorkbook.Charts.Count > 0 Then
                                    oExcelChart = goExcel.ExcelApp.ActiveWorkbook.Charts.Item(1)
                                    With oExcelChart
                                        GraphPresentation.TablePresentation.ChartType = .ChartType

                                        dAspectRatio = (.ChartArea.Width / .ChartArea.Height)

                                    End With
                                End If

                                ' IsFileSaved is raised before SaveAs and lowered again only if
                                ' the failure happens before the file is written.
                                IsFileSaved = True
                                Try
                                    ' Alerts are turned off so SaveAs over an existing file does
                                    ' not prompt; a failure to set this is ignored.
                                    goExcel.ExcelApp.DisplayAlerts = False
                                Catch ex As Exception

                                End Try

                                goExcel.ExcelApp.ActiveWorkbook.SaveAs(sPresentationFullPath)
                                bSaved = True
                                ' The workbook is closed after saving, which leaves Excel with no
                                ' open workbooks so the block below reopens the saved file.
                                goExcel.ExcelApp.ActiveWorkbook.Close(True)
                            Else
                                moSpreadsheet.GetLock()
                                Try
                                    IsFileSaved = True
                                    moSpreadsheet.ActiveWorkbook.SaveAs(sPresentationFullPath, FileFormat.Excel8)
                                    bSaved = True
                                Finally
                                    moSpreadsheet.ReleaseLock()
                                End Try
                            End If
                        Catch ex As Exception
                            ' A failure after the file is written, such as in Close, is swallowed;
                            ' an earlier one is rethrown to the outer handler, which shows E0013.
                            If bSaved = False Then
                                IsFileSaved = False
                                Throw
                            End If
                        End Try
                        ' dummyBool records that the file was written and gates the
                        ' selection-sheet and reopen step.
                        dummyBool = True
                        ' Registration runs only when GalleryPresentation.mdb exists in the system
                        ' folder; otherwise iReturnValue stays -1 and is still passed to
                        ' RefreshEditedPresentation.
                        If File.Exists(Path.Combine(gsFldrSystem, "GalleryPresentation.mdb")) = True Then
                            Dim oGalleryDBBuild As New GalleryDBBuild(Path.Combine(gsFldrSystem, "GalleryPresentation.mdb"))

                            iReturnValue = oGalleryDBBuild.AddPresentationToGalleryDatabase(Presentation.PresentationType.GraphPresentation, "", "", GraphPresentation.TablePresentation.PresentationData.ToTable, sPresentationFullPath)
                        End If
                        Try
                            ' The thumbnail is a JPEG beside the presentation with the same base
                            ' name and Thumbnail_Extension, sized from the stored aspect ratio;
                            ' failures here do not stop the save.
                            CreateThumbnail(sPresentationFullPath, Path.Combine(Path.GetDirectoryName(sPresentationFullPath), Path.GetFileNameWithoutExtension(sPresentationFullPath) & Thumbnail_Extension), System.Drawing.Imaging.ImageFormat.Jpeg, dAspectRatio, goAdaptation.Presentation.ThumbnailImageSize)
                        Catch ex As Exception

                        End Try

                        If WizardMode = Presentation.WizardMode.Edit Then
                            RaiseEvent RefreshEditedPresentation(iReturnValue, sPresentationFullPath)
                        End If

                    Catch ex As Exception
                        goWaitControl.HideWaitAnimator()
                        MessageBoxControl.ShowMsg(DIMessage.MsgNum.E0013, Msg_IconType.Information, Msg_ButtonType.OK, True)
                        txtFileName.SelectAll()
                        txtFileName.Focus()
                    End Try
                Finally
                    oCurrThread.CurrentCulture = oCultureInfo
                End Try
            End If


            ' After saving, the selection's GIds are refreshed from NIds and the selection sheet
            ' is inserted into the saved file, both under the en-US culture restored in Finally.
            If dummyBool Then
                Dim oCurrCulture As CultureInfo = Thread.CurrentThread.CurrentCulture
                Thread.CurrentThread.CurrentCulture = New CultureInfo("en-US")
                Try
                GraphPresentation.TablePresentation.UserPreference.UserSelection.UpdateGIdsFromNIds(_DbConnection, _DbQuery)
                Presentation.InsertSelectionSheet(GraphPresentation, sPresentationFullPath, Presentation.PresentationType.GraphPresentation)
                If _DbUserPreference.General.ShowExcel = True Then

                    If goExcel.ExcelApp.Workbooks.Count = 0 Then
                        If IsNothing(goExcel) = False AndAlso IsNothing(goExcel.ExcelApp) = False Then

                            goExcel.CloseWorkbook()

                        End If

                        ' The file is reopened late-bound, so chart access below resolves at run
                        ' time.
                        Dim workbook As Object = goExcel.ExcelApp.Workbooks.Open(sPresentationFullPath)

                        ' selecting function sets the chart id in the chart sheet.
                        SetFocusOnGraphSeet()
                        goExcel.ExcelApp.ActiveWorkbook.Save()

                        If workbook.Charts.Count > 0 Then
                            workbook.Charts.Select()
                        End If
                        ' In Normal mode the workbook is saved a second time after its chart
                        ' sheets are selected.
                        If _WizardMode = Presentation.WizardMode.Normal Then
                            goExcel.ExcelApp.ActiveWorkbook.Save()
                        End If

                    End If
                End If
                Finally
                    Thread.CurrentThread.CurrentCulture = oCurrCulture
                End Try
            End If

            ' Only wizard presentation mode closes the form with OK; in other modes the form stays
            ' open after saving.
            If _PresentationMode = frmGraphWizard.GraphPresentationMode.WizardMode Then
                Me.Close()
                Me.DialogResult = DialogResult.OK
            End If

            goWaitControl.HideWaitAnimator()
        Catch ex As Exception
            ' Any exception not handled above hides the animator and is reported through
            ' ShowErrorMessage.
            goWaitControl.HideWaitAnimator()
            ShowErrorMessage(ex)
        End Try


    End Sub


#End Region


End Class
