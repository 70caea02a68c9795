' Runs the table presentation window, which can open as a resizable multi-step wizard or as a
' fixed 700x530 dialog for one format page. On load it builds, restores or opens a
' TablePresentation according to the wizard mode, gives it a style template and page settings, and
' then calls the initializers for the page in miPgNumber through LoadTableSteps.
' TablePresentation, TempTablePresentation and TempStyleTemplate are shared form state; the Temp
' fields are clones taken before the user edits anything. On close, frmTable1_Closing may ask to
' save and, in create mode, writes the workbook and serialized presentation to the cache folder.
' The FormClosing handler then shuts Excel and, in open or edit mode, deletes that cache.
Imports System
Imports System.IO
Imports System.Text
Imports System.Data
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.Xml

Imports SpreadsheetGear
Imports System.ComponentModel
Imports System.Windows.Forms

Imports GaltaRio.Lib
Imports GaltaRio.Lib.DI_LibBAL.UI
Imports GaltaRio.Lib.DI_LibBAL.UI.Presentations.Table
Imports GaltaRio.Lib.DI_LibBAL.UI.Presentations.Common
Imports GaltaRio.Lib.DI_LibDAL
Imports GaltaRio.Lib.DI_LibDAL.UserSelection
Imports GaltaRio.Lib.DI_LibBAL.Catalog.Metadata
Imports GaltaRio.Lib.DI_LibBAL.UI.Grid
Imports GaltaRio.Lib.DI_LibBAL.Utility
Imports GaltaRio.Lib.DI_LibBAL.Style
Imports GaltaRio.Lib.DI_LibBAL.WorkSpace
Imports GaltaRio.UC
Imports GaltaRio.UC.DI_UCMessageBoxControl
Imports GaltaRio.UC.DI_UCNavigationBarControl
Imports GaltaRio.UC.DI_UCToolbarControl

Partial Public Class frmTable1
  Inherits GaltaRio.UC.DI_UCRTLControl.RTLForm

#Region "Form Events"

  Private Sub frmTable1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
    ' Language document used for the localized window captions and wizard step names; it is
    ' released once the navigation bar has been filled.
    Dim oDoc As XmlDocument

    Try
      oDoc = GetLanguageFile()
      ' The wait cursor is reset at the end of the method, and separately before each early Exit
      ' Sub, because those exits skip the final reset.
      Cursor = Cursors.WaitCursor

      ' Templates are loaded from and saved into this folder later (None.xml and
      ' TemplateFileName.xml), so it must exist first.
      If Not Directory.Exists(msTemplateFolder) Then
        Directory.CreateDirectory(msTemplateFolder)
      End If

      'Set customized tool bar
      LoadToolbar()

      'Set the control(s) and its properties
      If Not _ApplyCustomSize Then
        ' The full window takes the middle 80% of the primary screen with a 10% margin on each
        ' side. For 1920x1080 that gives 1536x864 at (192,108). The divisions produce Doubles,
        ' which are rounded on assignment, so 1366 wide gives 1366-273.2=1092.8, stored as 1093.
        Dim iWidth As Integer
        Dim iHeight As Integer
        Dim iXPos As Integer
        Dim iYPos As Integer

        'Setting Form Properties
        iWidth = Screen.PrimaryScreen.Bounds.Width - ((Screen.PrimaryScreen.Bounds.Width * 20) / 100)
        iHeight = Screen.PrimaryScreen.Bounds.Height - ((Screen.PrimaryScreen.Bounds.Height * 20) / 100)
        iXPos = (Screen.PrimaryScreen.Bounds.Width * 10) / 100
        iYPos = (Screen.PrimaryScreen.Bounds.Height * 10) / 100

        Size = New Drawing.Size(iWidth, iHeight)
        Location = New Drawing.Point(iXPos, iYPos)

        ' The full window offers only Close; OK, Cancel and Apply belong to the fixed-size dialog
        ' branch below.
        btnClose.Visible = True
        btnOk.Visible = False
        btnCancel.Visible = False
        btnApply.Visible = False
        MaximizeBox = True
        Text = [Global].GetLngStringValue(oDoc, "TABLE")

        xptbsRowsColumns.IsExpanded = False
        xptbsSort.IsExpanded = False
        xptbsFormat.IsExpanded = False
        xptbsPrint.IsExpanded = False
      ElseIf _ApplyCustomSize Then
        ' The dialog stays hidden while it is laid out and is shown later by the Show calls once
        ' the page is known.
        Hide()
        Size = New Drawing.Size(700, 530)
        StartPosition = FormStartPosition.CenterScreen
        btnClose.Visible = False
        btnOk.Visible = True
        btnCancel.Visible = True
        btnApply.Visible = True

        ' The caption depends on the page. Page 1 takes its text from DILanguage rather than oDoc,
        ' and page 4 or any other number keeps the existing caption.
        Select Case miPgNumber
          Case 1 : Text = DILanguage.GetLanguageString("ROWS_COLUMNS")
          Case 2 : Text = [Global].GetLngStringValue(oDoc, "THEME")
          Case 3 : Text = [Global].GetLngStringValue(oDoc, "COLUMN_ARRANGEMENT")
          Case 5 : Text = [Global].GetLngStringValue(oDoc, "FORMAT")
        End Select
        MaximizeBox = False
      End If

      InitializeStatusBar()
      Select Case _WizardMode
        Case DI_LibBAL.UI.Presentations.Presentation.WizardMode.CreateMode
          ' Create mode restores the serialized cache only when it opens on step 6 and the cache
          ' file exists. In every other case it builds the presentation through CreateTableWizard.
          If miPgNumber = 6 AndAlso File.Exists(Path.Combine(msFldrCache, SERIALIZE_TABLE_CACHE)) Then
            Try
              TablePresentation = TablePresentation.Load(Path.Combine(msFldrCache, SERIALIZE_TABLE_CACHE), _DbConnection, _DbQuery)
              ' Binds the deserialized presentation to the current connection, query, language
              ' file and data view before it is used.
              TablePresentation.IntializeTablePresentation(_DbConnection, _DbQuery, [Global].gsLanguageFilePath, _DbDataview)
              If File.Exists(Path.Combine(msTemplateFolder, TablePresentation.TemplateFileName & ".xml")) Then
                TablePresentation.TemplateStyle = StyleTemplate.LoadStyleTemplate(Path.Combine(msTemplateFolder, TablePresentation.TemplateFileName & ".xml"))
              End If

              ' The clones record the state before any editing and serve as the baseline for later
              ' comparisons.
              TempTablePresentation = CType(TablePresentation.Clone(), TablePresentation)
              TempStyleTemplate = CType(TablePresentation.TemplateStyle.Clone(), StyleTemplate)
              UploadFromCache()

              LoadSpreadsheetGear(_ExcelFileName)
              ApplySavedPrintSettings = True
              LoadSavePageSettings()

            Catch ex As Exception
              ' Clearing the field makes CreateTableWizard take its branch that constructs a new
              ' TablePresentation, so a broken cache falls back to a fresh build.
              TablePresentation = Nothing
              CreateTableWizard()
            End Try
          Else
            CreateTableWizard()
          End If

        Case DI_LibBAL.UI.Presentations.Presentation.WizardMode.OpenMode, DI_LibBAL.UI.Presentations.Presentation.WizardMode.EditMode
          ' The caption is the report file name without its extension, so a report named Sales.xml
          ' shows Sales.
          Text = Path.GetFileNameWithoutExtension(_ReportName)
          ' The save prompt in create mode checks IsFileSaved, while open and edit mode check
          ' IsFileSavedInEditMode instead.
          IsFileSaved = True

          TablePresentation = TablePresentation.Load(_ReportName)
          If IsNothing(TablePresentation) Then
            Cursor = Cursors.Default
            MessageBoxControl.ShowMsg(DIMessage.MSG_Presentationerror_LoadOpen, _
                                        Msg_IconType.INFORMATION, _
                                        Msg_ButtonType.OK, True)
            Me.Dispose()
            Me.Close()
            Exit Sub
          End If

          ' Takes a snapshot of the stored selection before UpdateNIdsFromGIds remaps its ids
          ' against the current database. The comparison below uses that snapshot, and a True
          ' result closes the form with the no-indicator message.
          Dim oUserSelection As UserSelection = CType(TablePresentation.UserPreference.UserSelection.Clone(), UserSelection)
          TablePresentation.UserPreference.UserSelection.UpdateNIdsFromGIds(_DbConnection, _DbQuery)
          TempTablePresentation = CType(TablePresentation.Clone(), TablePresentation)

          If File.Exists(Path.Combine(msTemplateFolder, TablePresentation.TemplateFileName & ".xml")) Then
            TablePresentation.TemplateStyle = StyleTemplate.LoadStyleTemplate(Path.Combine(msTemplateFolder, TablePresentation.TemplateFileName & ".xml"))
          End If
          TempStyleTemplate = CType(TablePresentation.TemplateStyle.Clone(), StyleTemplate)
          ApplySavedPrintSettings = True
          LoadSavePageSettings()
          If UserSelection.CompareIndicatorTimePeriodArea(oUserSelection, TablePresentation.UserPreference.UserSelection) Then
            Cursor = Cursors.Default
            MessageBoxControl.ShowMsg(DIMessage.MSG_NO_IND_SEL, _
                                       Msg_IconType.INFORMATION, _
                                       Msg_ButtonType.OK, True)
            Me.Dispose()
            Me.Close()
            Exit Sub
          End If

          ' ReportSelection clears the stored time periods, areas and filters and, when an area
          ' level is given, selects every area at that level. SavedSelection keeps the stored
          ' selection but drops the baseline clone. OpenSelection changes nothing.
          Select Case _ReportSelectionType
            Case SelectionReportType.ReportSelection
              TablePresentation.UserPreference.UserSelection.TimePeriodNIds = String.Empty
              TablePresentation.UserPreference.UserSelection.AreaNIds = String.Empty
              TablePresentation.UserPreference.UserSelection.DataViewFilters.Reset()
              If _ArealLevel > 0 Then
                Dim oData As IDataReader

                Dim strSlctAreaNIds As New StringBuilder

                ' Builds a comma-separated id list with no leading comma: the first id is appended
                ' bare and each later id gets a comma first, for example 12,15,40. If the query
                ' returns no rows, AreaNIds becomes an empty string.
                oData = _DbConnection.ExecuteReader(_DbQuery.Area.GetAreaByAreaLevel(_ArealLevel))
                Do While oData.Read()

                  If strSlctAreaNIds.Length > 0 Then
                    strSlctAreaNIds.Append(",")
                  End If
                  strSlctAreaNIds.Append(oData("Area_NId"))
                Loop
                oData.Close()
                TablePresentation.UserPreference.UserSelection.AreaNIds = strSlctAreaNIds.ToString()

              End If

            Case SelectionReportType.SavedSelection
              [Global].gbPresentationOpen = True
              TempTablePresentation = Nothing

            Case SelectionReportType.OpenSelection


          End Select

          ' In this path the presentation is initialized with the mask folder, whereas the create
          ' path passes the data view.
          If TablePresentation.IntializeTablePresentation(_DbConnection, _DbQuery, [Global].gsLanguageFilePath, msMaskFolder) = False Then
            Cursor = Cursors.Default
            MessageBoxControl.ShowMsg(DIMessage.MSG_errorOpenfileEdit, _
                                        Msg_IconType.ERR, _
                                        Msg_ButtonType.OK, True)
            Me.Dispose()
            Me.Close()
            Exit Sub
          End If

          ' A failed data-limit check closes the form here without showing a message of its own.
          If Not CheckTableDataLimits() Then
            Cursor = Cursors.Default
            Me.Dispose()
            Me.Close()
            Exit Sub
          End If

          'copy xls file to fldrchace
          Try
            If Not Directory.Exists(msFldrCache) Then
              Directory.CreateDirectory(msFldrCache)
            End If
            ' The workbook is expected beside the report with the same base name and is copied
            ' over any old cache copy. Any failure here is swallowed and also skips resetting
            ' gbPresentationOpen below. The workbook cached from an earlier table goes first, so
            ' that without one beside the report (a standard report has none) step 6 generates it.
            File.Delete(Path.Combine(msFldrCache, TableCache))
            File.Copy(Path.Combine(_PresentationPath, System.IO.Path.GetFileNameWithoutExtension(_ReportName) & ".xls"), Path.Combine(msFldrCache, TableCache), True)

            ' Writes the same SERIALIZE_TABLE_CACHE file that the create-mode restore on step 6
            ' reads and that FormClosing deletes in open and edit mode.
            TablePresentation.Save(Path.Combine(msFldrCache, SERIALIZE_TABLE_CACHE), False)
            [Global].gbPresentationOpen = False
          Catch ex As Exception

          End Try

      End Select
      ' Earlier branches, including CreateTableWizard when there are no records, may already have
      ' disposed the form, so the method stops before touching the presentation.
      If IsDisposed Then Exit Sub

      ' None.xml is written only once. If the presentation has no style yet, a default Table
      ' template is created first, using the ShowExcel preference.
      If Not File.Exists(Path.Combine(msTemplateFolder, "None.xml")) Then
        If IsNothing(TablePresentation.TemplateStyle) Then
          TablePresentation.TemplateStyle = New StyleTemplate(DI_LibBAL.UI.Presentations.Presentation.PresentationType.Table, _DbUserPreference.General.ShowExcel)
        End If
        TablePresentation.TemplateStyle.SaveStyleTemplate(Path.Combine(msTemplateFolder, "None.xml"), TablePresentation.TemplateStyle)
      End If

      Try
        ' Removes leftover table*.xls workbooks from the stock temp folder. A failure here, such
        ' as a missing folder, only resets the cursor and loading continues.
        Dim aoFiles() As FileInfo = New DirectoryInfo(gsFldrStock & "temp").GetFiles("table*.xls")
        Dim ofile As FileInfo

        For Each ofile In aoFiles
          ofile.Delete()
        Next

      Catch ex As Exception
        Cursor = Cursors.Default
      End Try

      'Call the page specific functions
      If Not IsNothing(TablePresentation) Then
        ApplyLanguageSettings()

        ' Step 6 and wizard mode are shown at this point; any other page is shown further down,
        ' after its navigation item has been selected.
        If miPgNumber = 6 Or _PresentationMode = TablePresentationMode.WizardMode Then
          Me.Show()
        End If


        ' Single-step mode uses the bottom button panel in place of the navigation bar, and wizard
        ' mode uses the reverse.
        If _PresentationMode = TablePresentationMode.SingleStepMode Then
          pnlNavigation.Visible = False
          pnlBottom.Visible = True
        Else
          pnlNavigation.Visible = True
          pnlBottom.Visible = False
        End If


        ' The array has seven rows of two columns: column 0 holds the step number as text and
        ' column 1 holds its localized caption, for the navigation bar.
        Dim arrFormNames(6, 1) As String '//increase the row number if new form is added
        arrFormNames(0, 0) = "1"
        arrFormNames(0, 1) = [Global].GetLngStringValue(oDoc, "tbl_step1")

        arrFormNames(1, 0) = "2"
        arrFormNames(1, 1) = [Global].GetLngStringValue(oDoc, "tbl_step2")

        arrFormNames(2, 0) = "3"
        arrFormNames(2, 1) = [Global].GetLngStringValue(oDoc, "tbl_step3")

        arrFormNames(3, 0) = "4"
        arrFormNames(3, 1) = [Global].GetLngStringValue(oDoc, "tbl_step4")

        arrFormNames(4, 0) = "5"
        arrFormNames(4, 1) = [Global].GetLngStringValue(oDoc, "tbl_step5")

        arrFormNames(5, 0) = "6"
        arrFormNames(5, 1) = [Global].GetLngStringValue(oDoc, "tbl_step6")

        arrFormNames(6, 0) = "7"
        arrFormNames(6, 1) = [Global].GetLngStringValue(oDoc, "tbl_step7")

        Me.Icon = goFrmMain.Icon

        PageFormatting()
        LoadImages()
        ScreenSettings()
        ' Wizard mode always lands on step 6, with Back enabled and Forward disabled, whatever
        ' page number was passed in.
        If miPgNumber = 6 Or _PresentationMode = TablePresentationMode.WizardMode Then
          miPgNumber = 6
          NvBar.diprop_SetForms = arrFormNames
          NvBar.diprop_SelectedItem = "6"
          NvBar.EnableButton(DI5_NavigationBar.ButtonType.Back)
          NvBar.DisableButton(DI5_NavigationBar.ButtonType.Forward)
        Else
          NvBar.diprop_SetForms = arrFormNames
          NvBar.diprop_SelectedItem = miPgNumber.ToString()
          Me.Show()
        End If

        ' Runs after the navigation bar is set, so the page initializers see the final miPgNumber.
        LoadTableSteps()

        oDoc = Nothing
      End If

    Catch ex As Exception
      ' After an error the message is shown, but the code below still runs. Only the explicit Exit
      ' Sub paths skip it.
      Cursor = Cursors.Default
      ShowErrorMessage(ex)
    End Try

    ApplyCheckedStatus()
    If _LaunchReportLayout Then
      ' Opens the report layout save at once by calling the link handler directly with Nothing
      ' arguments.
      lnlSaveReportLayout_LinkClicked(Nothing, Nothing)
    End If

    Cursor = Cursors.Default
  End Sub

  ''' <summary>
  ''' Step 6 and wizard mode first fill the left panel. Pages 1, 3 and 4 share the same three
  ''' initializers, while pages 2 and 5 have their own, and pages 6 and 7 have none here. The
  ''' handlers wired at the end keep column arrangement and sort order in step with presentation
  ''' changes. Any exception is ignored.
  ''' </summary>
  Private Sub LoadTableSteps()
    Try
      If Not IsNothing(TablePresentation) Then

        If miPgNumber = 6 Or _PresentationMode = TablePresentationMode.WizardMode Then
          LoadLeftPanel()
        End If

        Select Case miPgNumber
          Case 1
            IntiateStep1()
            InitiateStep3()
            InitiateStep4()

          Case 2
            InitiateStep2()

          Case 3
            IntiateStep1()
            InitiateStep3()
            InitiateStep4()

          Case 4
            IntiateStep1()
            InitiateStep3()
            InitiateStep4()

          Case 5
            InitiateStep5()
        End Select

        AddHandler TablePresentation.ChangeColumnArrangementEvent, AddressOf UpdateColumnArrangement
        AddHandler TablePresentation.Fields.ChangeSortEvent, AddressOf UpdateSortOrder
      End If

    Catch ex As Exception

    End Try
  End Sub

  ''' <summary>
  ''' In full-window mode an empty data view closes the form with a message and builds nothing.
  ''' Otherwise the presentation is created or reused. Its template file is loaded if present, or
  ''' the current style is written to it, so the file always exists afterwards.
  ''' </summary>
  Private Sub CreateTableWizard()


    If Not _ApplyCustomSize AndAlso _DbDataview.PresentationRecordCount = 0 Then
      MessageBoxControl.ShowMsg(DIMessage.MSG_NO_IND_SEL, _
                                  Msg_IconType.INFORMATION, _
                                  Msg_ButtonType.OK, True)
      Me.Dispose()
      Me.Close()
    Else
      If IsNothing(TablePresentation) Then
        TablePresentation = New TablePresentation(_DbDataview, _DbConnection, _DbQuery, _DbUserPreference, LanguageFile)
        If File.Exists(Path.Combine(msTemplateFolder, TablePresentation.TemplateFileName & ".xml")) Then
          TablePresentation.TemplateStyle = StyleTemplate.LoadStyleTemplate(Path.Combine(msTemplateFolder, TablePresentation.TemplateFileName & ".xml"))
        Else
          TablePresentation.TemplateStyle.SaveStyleTemplate(Path.Combine(msTemplateFolder, TablePresentation.TemplateFileName & ".xml"), TablePresentation.TemplateStyle)
        End If
        ' The baseline clone is taken before _ShowDenominator is applied, so TempStyleTemplate
        ' keeps the denominator setting from the template file.
        TempStyleTemplate = CType(TablePresentation.TemplateStyle.Clone(), StyleTemplate)
        TablePresentation.TemplateStyle.Denominator.Show = _ShowDenominator

      Else
        If File.Exists(Path.Combine(msTemplateFolder, TablePresentation.TemplateFileName & ".xml")) Then
          TablePresentation.TemplateStyle = StyleTemplate.LoadStyleTemplate(Path.Combine(msTemplateFolder, TablePresentation.TemplateFileName & ".xml"))
        Else
          TablePresentation.TemplateStyle.SaveStyleTemplate(Path.Combine(msTemplateFolder, TablePresentation.TemplateFileName & ".xml"), TablePresentation.TemplateStyle)
        End If
        TempStyleTemplate = CType(TablePresentation.TemplateStyle.Clone(), StyleTemplate)

        [Global].gbPresentationOpen = True
        ' A workbook already generated in the temp Table folder means the presentation is being
        ' resumed. A baseline clone is kept and a flag is set so the workbook is loaded only the
        ' first time.
        If File.Exists(Path.Combine(Path.Combine(msFldrTemp, "Table"), _ExcelFileName)) Then
          TempTablePresentation = CType(TablePresentation.Clone(), TablePresentation)
          LoadExcelAtfirstTimeOnly = True

        End If
      End If


      ' If the data limits fail, the method exits without setting metadata or IC information.
      If Not CheckTableDataLimits() Then
        Exit Sub
      End If

      ' Runs only when the record count is strictly above the preview limit: with a limit of 500,
      ' 800 records set the info but 500 do not. The limit comes from goUserPreference, while the
      ' field values come from _DbUserPreference.
      If Not IsNothing(_DbDataview) AndAlso (_DbDataview.RecordCount > goUserPreference.DataView.TablePreviewLimit) Then
        TablePresentation.SetMetadataInfo(_DbUserPreference.DataView.MetadataIndicatorField, _DbUserPreference.DataView.MetadataAreaField, _DbUserPreference.DataView.MetadataSourceField)
        TablePresentation.SetICInfo(_DbUserPreference.DataView.ICFields)
      End If
    End If
  End Sub

  ''' <summary>
  ''' This runs after frmTable1_Closing and does nothing when e.Cancel was set there, so a Cancel
  ''' answer leaves Excel and the edit/open cache files in place.
  ''' </summary>
  Private Sub frmTable1_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
    ' Excel may already have been closed by frmTable1_Closing; the check on goExcel and ExcelApp
    ' is repeated here before closing it.
    Try
      If e.Cancel Then Exit Sub
      'Close the excel application on closing
      If Not IsNothing(goExcel) AndAlso Not IsNothing(goExcel.ExcelApp) Then
        goExcel.CloseWorkbook()
        goExcel.CloseExcelApplication(goFrmMain.pnlExcelParent.Handle.ToInt32)
      End If
      ' Open and edit mode remove both cache files, so a later create-mode session on step 6 does
      ' not find this report's cache and builds fresh. Create mode keeps its cache.
      If _WizardMode = DI_LibBAL.UI.Presentations.Presentation.WizardMode.EditMode Or _WizardMode = DI_LibBAL.UI.Presentations.Presentation.WizardMode.OpenMode Then

        If File.Exists(Path.Combine(msFldrCache, SERIALIZE_TABLE_CACHE)) Then
          File.Delete(Path.Combine(msFldrCache, SERIALIZE_TABLE_CACHE))
        End If
        If File.Exists(Path.Combine(msFldrCache, TableCache)) Then
          File.Delete(Path.Combine(msFldrCache, TableCache))
        End If
      End If
      ' The global flag is cleared on every close that is not cancelled, even if Excel shutdown or
      ' file deletion failed.
      [Global].gbPresentationOpen = False

    Catch ex As Exception

    End Try
  End Sub

  ''' <summary>
  ''' Re-lays out the pages on every resize, including the size assignments made during Load.
  ''' </summary>
  Private Sub frmTable1_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
    PageFormatting()

  End Sub

  ''' <summary>
  ''' On page 7 the whole save and cache block is skipped. The fixed-size dialog never stores page
  ''' setup and never prompts.
  ''' </summary>
  Private Sub frmTable1_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.Closing

    Dim option_closing As Msg_Buttons


    Try
      If miPgNumber <> 7 Then

        If Not _ApplyCustomSize Then
          SetPageSetupInLibrary()
        End If
        If Not _ApplyCustomSize AndAlso goUserPreference.General.ShowPresentationSaveDialog Then

          ' OK is the default, so when no prompt is needed the close is treated as not cancelled,
          ' and create mode still writes its cache below.
          option_closing = Msg_Buttons.OK
          If _WizardMode = DI_LibBAL.UI.Presentations.Presentation.WizardMode.CreateMode AndAlso Not IsFileSaved Then
            option_closing = MessageBoxControl.ShowMsg(DIMessage.MSG_frmSaveonClose, _
                                                         Msg_IconType.WARNING, _
                                                         Msg_ButtonType.YESNO_CANCEL, True)
          ElseIf (_WizardMode = DI_LibBAL.UI.Presentations.Presentation.WizardMode.EditMode Or _WizardMode = DI_LibBAL.UI.Presentations.Presentation.WizardMode.OpenMode) AndAlso Not IsFileSavedInEditMode Then
            option_closing = MessageBoxControl.ShowMsg(DIMessage.MSG_frmSaveonClose, _
                                                         Msg_IconType.WARNING, _
                                                         Msg_ButtonType.YESNO_CANCEL, True)
          End If

          If option_closing = Msg_Buttons.YES Then
            ' Before saving, a Yes answer switches the navigation bar to step 6, where the save
            ' link operates.
            If miPgNumber <> 6 Then
              NvBar.diprop_SelectedItem = 6
            End If
            lnlSave_LinkClicked(Nothing, Nothing)

          End If
          ' On Yes or No in create mode, the generated workbook and the serialized presentation
          ' are copied into the cache pair that Load restores on step 6. Copy or save failures are
          ' ignored.
          If _WizardMode = DI_LibBAL.UI.Presentations.Presentation.WizardMode.CreateMode AndAlso option_closing <> Msg_Buttons.CANCEL Then
            Try

              File.Copy(Path.Combine(gsFldrStock, "Temp\Table\" & _ExcelFileName), Path.Combine(msFldrCache, TableCache), True)

              TablePresentation.Save(Path.Combine(msFldrCache, SERIALIZE_TABLE_CACHE), False)
            Catch ex As Exception

            End Try
          End If

          ' Setting Cancel keeps the form open; the FormClosing handler sees the same flag and
          ' does nothing.
          If option_closing = Msg_Buttons.CANCEL Then
            e.Cancel = True
          End If
        End If

      End If
    Catch ex As Exception

    End Try
    ' This runs outside the Try, so Excel is closed whatever the answer was unless closing is
    ' cancelled; the custom-size dialog never closes it.
    If Not _ApplyCustomSize AndAlso Not e.Cancel Then
      If Not IsNothing(goExcel) AndAlso Not IsNothing(goExcel.ExcelApp) Then
        goExcel.CloseWorkbook()
        goExcel.CloseExcelApplication(goFrmMain.pnlExcelParent.Handle.ToInt32)
        [Global].gbPresentationOpen = False
      End If
    End If
  End Sub

#End Region


#Region " Private Methods "

  ''' <summary>
  ''' Sets the toolbar type and the background colour from an HTML colour string (for example
  ''' #FFFFFF gives white) before loading the control. Language settings are applied last.
  ''' </summary>
  Private Sub LoadToolbar()
    With DI5_ToolBar1
      .Type = ToolBarType.Presentation
      .BackColor = ColorTranslator.FromHtml(goAdaptation.Graphics.ToolbarBgColor)
      .LoadToolBarControl()
      .ApplyLanguageSettings()
    End With
  End Sub


  ''' <summary>
  ''' Copies the presentation's page settings into the page setup control and then loads it.
  ''' PageSize is stored as an enum name, and Enum.Parse throws if no member matches. Any
  ''' orientation other than Portrait maps to Landscape.
  ''' </summary>
  Private Sub LoadSavePageSettings()
    DiPresentationPageSetupControl1.FitToPage = TablePresentation.FitToPage

    DiPresentationPageSetupControl1.PageSize = DirectCast([Enum].Parse(GetType(UC.DI_UCPresentationPageSetupControl.DIPageSize), TablePresentation.PageSize), UC.DI_UCPresentationPageSetupControl.DIPageSize)
    DiPresentationPageSetupControl1.FitToPage = TablePresentation.FitToPage
    If TablePresentation.Orientation = DI_LibBAL.UI.Presentations.Table.Orientation.Portrait Then
      DiPresentationPageSetupControl1.PageOrientation = UC.DI_UCPresentationPageSetupControl.Orientation.Portrait
    Else
      DiPresentationPageSetupControl1.PageOrientation = UC.DI_UCPresentationPageSetupControl.Orientation.Landscape
    End If
    DiPresentationPageSetupControl1.CustomSize = New Size(TablePresentation.CustomWidth, TablePresentation.CustomHeight)
    DiPresentationPageSetupControl1.LoadDIPresentationPageSetupControl()

  End Sub

  ''' <summary>
  ''' Page 1 disables both Back and Forward. Every other page enables Back. Page 7 disables Close
  ''' and enables Forward. Pages 2 to 6 leave Forward as it was.
  ''' </summary>
  Private Sub EnableDisbleNavigationButtons()
    NvBar.EnableButton(DI5_NavigationBar.ButtonType.Close)
    If miPgNumber = 1 Then
      NvBar.DisableButton(DI5_NavigationBar.ButtonType.Back)
      NvBar.DisableButton(DI5_NavigationBar.ButtonType.Forward)
    Else
      NvBar.EnableButton(DI5_NavigationBar.ButtonType.Back)
    End If
    If miPgNumber = 7 Then
      NvBar.DisableButton(DI5_NavigationBar.ButtonType.Close)
      NvBar.EnableButton(DI5_NavigationBar.ButtonType.Forward)
    End If
  End Sub

#End Region

#Region "Public Methods "

  ''' <summary>
  ''' Shows the bar and sets its range; its current Value is left unchanged.
  ''' </summary>
  Public Sub SetLocalProgressbar(ByVal oPrgBar As ProgressBar, ByVal iMinVal As Integer, ByVal iMaxVal As Integer)
    With oPrgBar
      .Visible = True
      .Minimum = iMinVal
      .Maximum = iMaxVal
    End With
  End Sub
#End Region


  ''' <summary>
  ''' Mirrors each step 5 format panel for right-to-left layout according to the global gbRTL flag.
  ''' </summary>
  Private Sub ApplyLanguageSettingsOfStep5()
    tcFormats.Mirrored = gbRTL
    pnlFormatTop.Mirrored = gbRTL
    PnlTemplate.Mirrored = gbRTL
    lstTemplate.Mirrored = gbRTL
    pnlTitle.Mirrored = gbRTL
    pnlSubTitle.Mirrored = gbRTL
    pnlRowHdr.Mirrored = gbRTL
    pnlColHdr.Mirrored = gbRTL
    pnlContent.Mirrored = gbRTL
    pnlAggregate.Mirrored = gbRTL
    pnlLegend.Mirrored = gbRTL
    pnlGAgg.Mirrored = gbRTL
    pnlGrpHdr.Mirrored = gbRTL
    pnlFootnotes.Mirrored = gbRTL
    pnlNotes.Mirrored = gbRTL
    pnlDenominator.Mirrored = gbRTL
    pnlAreaLevel.Mirrored = gbRTL
    pnlFormatMain.Mirrored = gbRTL
  End Sub
End Class
