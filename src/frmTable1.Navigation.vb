' Runs the seven-step table presentation wizard. Navigation bar events pick a step, and the
' step-change handler refreshes what the step being left produced. NavigateSteps then shows the
' panel for the new step and updates the shared step state: miPgNumber and the mbProcessedStep
' flags. Finish validates the target folder and file name, makes sure step 6 has been initialised,
' and saves the workbook under the en-US culture. Saving also registers the file in the gallery
' database when one exists, writes a thumbnail and inserts a selection sheet. Spreadsheet access
' is always wrapped in GetLock/ReleaseLock on moSpreadsheet.
Imports System.Runtime.InteropServices.Marshal
Imports System.IO
Imports System.Globalization
Imports System.Threading
Imports System.Runtime.InteropServices
Imports System.Xml
Imports Microsoft.VisualBasic
Imports GaltaRio.Lib.DI_LibBAL.Utility
Imports GaltaRio.Lib.DI_LibBAL.UI
Imports GaltaRio.Lib.DI_LibDAL.Connection
Imports GaltaRio.Lib.DI_LibDAL.Queries
Imports GaltaRio.Lib.DI_LibBAL.Structures
Imports GaltaRio.Lib.DI_LibBAL.Classes
Imports GaltaRio.Lib.DI_LibDAL.Structures
Imports GaltaRio.Lib.DI_LibDAL.UserExceptions
Imports GaltaRio.Lib.DI_LibBAL.ReportItems
Imports GaltaRio.Lib.DI_LibBAL.UI.Presentations
Imports System.Drawing.Imaging
Imports SpreadsheetGear
Imports SpreadsheetGear.Data.SqlClient
Imports GaltaRio.Lib.DI_LibBAL.UI.Presentations.Gallery.Search.DBBuild
Imports GaltaRio.UC
Imports GaltaRio.UC.DI_UCMessageBoxControl
Imports GaltaRio.Lib.DI_LibBAL.UI.Presentations.Table
Imports GaltaRio.Lib.DI_LibExcel

#Region "Table Presentation Form"

Partial Public Class frmTable1
    Inherits UC.DI_UCRTLControl.RTLForm

#Region "Declaration"

#Region "Wizard Info"
    ''' <summary>
    ''' Chooses how Finish builds the save path. Launch and Edit check the folder and name the user
    ''' typed, while CustomEditingMode saves beside the edited report and raises
    ''' RefreshEditedPresentation after saving.
    ''' </summary>
    Public Property WizardMode() As GaltaRio.Lib.DI_LibBAL.UI.Presentations.Presentation.WizardMode
        Get
            Return Me._WizardMode
        End Get
        Set(ByVal value As GaltaRio.Lib.DI_LibBAL.UI.Presentations.Presentation.WizardMode)
            Me._WizardMode = value
        End Set
    End Property
    ''' <summary>
    ''' Appended to the wizard caption when set. In CustomEditingMode it also gives the base name of
    ''' the saved .xls file.
    ''' </summary>
    Public WriteOnly Property ReportName() As String
        Set(ByVal value As String)
            Me._ReportName = value
        End Set
    End Property
    Public WriteOnly Property ReportSelectionType() As SelectionReportType
        Set(ByVal value As SelectionReportType)
            Me._ReportSelectionType = value
        End Set
    End Property
    Public WriteOnly Property ArealLevel() As Integer

        Set(ByVal value As Integer)
            Me._ArealLevel = value
        End Set
    End Property
    Public WriteOnly Property ShowDenominator() As String
        Set(ByVal value As String)
            Me._ShowDenominator = value
        End Set
    End Property
    Public Property PresentationMode() As TablePresentationMode
        Get
            Return Me._PresentationMode
        End Get
        Set(ByVal value As TablePresentationMode)
            Me._PresentationMode = value
        End Set
    End Property
    ''' <summary>
    ''' When True, the step-change handler leaves the form caption untouched.
    ''' </summary>
    Public Property ApplyCustomSize() As Boolean
        Get
            Return Me._ApplyCustomSize
        End Get
        Set(ByVal value As Boolean)
            Me._ApplyCustomSize = value
        End Set
    End Property
    ''' <summary>
    ''' Save folder used only in CustomEditingMode; it is not checked for length or existence before
    ''' saving.
    ''' </summary>
    Public Property PresentationPath() As String
        Get
            Return Me._PresentationPath
        End Get
        Set(ByVal value As String)
            Me._PresentationPath = value
        End Set
    End Property
    Public WriteOnly Property DbConnection() As DIConnection
        Set(ByVal value As DIConnection)
            Me._DbConnection = value
        End Set
    End Property
    Public WriteOnly Property DbQuery() As DIQueries
        Set(ByVal value As DIQueries)
            Me._DbQuery = value
        End Set
    End Property
    ''' <summary>
    ''' Read without a null check for the database language (step 7 file name) and General.ShowExcel
    ''' (step 6 capture and thumbnail route), so it must be set before the wizard reaches step 6.
    ''' </summary>
    Public WriteOnly Property DbUserPreference() As UserPreference.UserPreference
        Set(ByVal value As UserPreference.UserPreference)
            Me._DbUserPreference = value
        End Set
    End Property
    Public WriteOnly Property DbDataview() As DataViewPage.DIDataView
        Set(ByVal value As DataViewPage.DIDataView)
            Me._DbDataview = value
        End Set
    End Property
    Public WriteOnly Property LaunchReportLayout() As Boolean
        Set(ByVal value As Boolean)
            Me._LaunchReportLayout = value
        End Set
    End Property
    Public Property ExcelFileName() As String
        Get
            Return Me._ExcelFileName
        End Get
        Set(ByVal value As String)
            Me._ExcelFileName = value
        End Set
    End Property
    Public WriteOnly Property ShowAreaLevelFormat() As Boolean
        Set(ByVal value As Boolean)
            Me._ShowAreaLevelFormat = value
        End Set
    End Property
    Public WriteOnly Property ReportInfo() As TableReportInfo
        Set(ByVal value As TableReportInfo)
            Me._ReportInfo = value
        End Set
    End Property
#End Region

#End Region

#Region "Page Navigator functions "

    ''' <summary>
    ''' Model the wizard edits. Its row fields gate leaving step 1, and its Title and Subtitle seed
    ''' the suggested file name.
    ''' </summary>
    Public WithEvents TablePresentation As TablePresentation

#Region "Form Next Event"

    ''' <summary>
    ''' If the edited presentation no longer equals the TempTablePresentation snapshot, step 6 is
    ''' initialised again before the dialog closes with Cancel.
    ''' </summary>
    Public Sub DI5_NavigationBar1_DINav_Cancel_Clicked() Handles NvBar.DINav_Cancel_Clicked
        If TablePresentation.Equals(TempTablePresentation) = False Then
            IntializeStep6()
        End If
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

#Region "Form Finish Event"

    Public Sub DI5_NavigationBar1_DINav_Finish_Clicked() Handles NvBar.DINav_Finish_Clicked
        Me.Cursor = Cursors.WaitCursor
        Dim IsPresentationSaved As Boolean
        Dim FileLocation As String = String.Empty
        Dim FilePath As String = String.Empty
        IsPresentationSaved = False
        Try
            ' The typed location is remembered before validation, so it is kept even when Finish
            ' is rejected below.
            gsLastSavedPresentationLocation = txtGalleryLocation.Text
            Select Case Me._WizardMode

                Case Presentation.WizardMode.Launch, Presentation.WizardMode.Edit

                    ' Each failed check resets the cursor, shows a message, focuses the offending
                    ' box and returns with the form still open.
                    If txtGalleryLocation.Text.Trim.Length <= 0 Then
                        Me.Cursor = Cursors.Default
                        MessageBoxControl.ShowMsg(DIMessage.errmsg_PresentationToolsErrorMessage, Msg_IconType.Err, Msg_ButtonType.OK, True)
                        txtGalleryLocation.Focus()
                        Exit Sub
                    End If
                    If Directory.Exists(txtGalleryLocation.Text.Trim) = False Then
                        Me.Cursor = Cursors.Default
                        MessageBoxControl.ShowMsg(DIMessage.errmsg_PresentationToolsErrorMessage, Msg_IconType.Err, Msg_ButtonType.OK, True)
                        txtGalleryLocation.Focus()
                        txtGalleryLocation.SelectAll()
                        Exit Sub
                    End If
                    If txtFileName.Text.Trim.Length <= 0 Then
                        Me.Cursor = Cursors.Default
                        MessageBoxControl.ShowMsg(DIMessage.errmsg_PresentationToolsModifyPresentationNameErrorMessage, Msg_IconType.Err, Msg_ButtonType.OK, True)
                        txtFileName.Focus()
                        Exit Sub
                    End If
                    ' Folder length plus trimmed name length may not exceed 215. For example, a
                    ' 200-character folder with a 20-character name gives 220 and is rejected.
                    If (txtGalleryLocation.Text.Length + txtFileName.Text.Trim.Length) > 215 Then
                        Me.Cursor = Cursors.Default
                        MessageBoxControl.ShowMsg(DIMessage.errmsg_PresentationToolsErrorMessage, Msg_IconType.Warning, Msg_ButtonType.OK, True)
                        txtFileName.Focus()
                        Exit Sub
                    End If
                    FileLocation = txtGalleryLocation.Text
                    ' Drops one trailing separator, so "C:\Gallery\" becomes "C:\Gallery" before
                    ' Path.Combine.
                    If FileLocation.Substring(FileLocation.Length - 1, 1) = "\" Or FileLocation.Substring(FileLocation.Length - 1, 1) = "/" Then
                        FileLocation = Mid(FileLocation, 1, FileLocation.Length - 1)
                    End If

                    ' The name is passed through GetValidFileName and TableSuffix is added. The
                    ' same composed name is looked up in lstFiles to highlight the clashing entry,
                    ' and IndexOf gives -1 when it is not listed.
                    FilePath = Path.Combine(FileLocation, GaltaRio.Lib.DI_LibBAL.Utility.DICommon.GetValidFileName(txtFileName.Text.Trim) & TableSuffix)

                    If File.Exists(FilePath) Then
                        Me.Cursor = Cursors.Default
                        lstFiles.SelectedIndex = lstFiles.Items.IndexOf(DICommon.GetValidFileName(txtFileName.Text.Trim) & TableSuffix)
                        MessageBoxControl.ShowMsg(DIMessage.errmsg_PresentationToolsFileExistsErrorMessage, Msg_IconType.Err, Msg_ButtonType.OK)
                        lstFiles.Focus()
                        Exit Sub
                    End If

                ' No validation or existence check in this mode. The path is PresentationPath plus
                ' ReportName with its extension replaced, so "Report.xml" becomes "Report.xls".
                Case Presentation.WizardMode.CustomEditingMode
                    FileLocation = _PresentationPath
                    FilePath = Path.Combine(FileLocation, Path.GetFileNameWithoutExtension(_ReportName) & ".xls")

            End Select

            ' Saving happens only when the wizard is on step 7. From any other step the form still
            ' closes with OK.
            If miPgNumber = 7 Then

                Dim applicationThread As Thread = Thread.CurrentThread
                ' The culture is captured here so that the Finally below restores it, even when
                ' the inner Catch exits the sub.
                Dim originalCultureInfo As CultureInfo = applicationThread.CurrentCulture


                Try
                    If Directory.Exists(FileLocation) = False Then
                        Directory.CreateDirectory(FileLocation)
                    End If

                    Try
                        ' Step 6 builds the table that is saved, so it runs here if it was not
                        ' processed. The flag keeps it from running twice.
                        If mbProcessedStep6 = False Then
                            IntializeStep6()
                            mbProcessedStep6 = True
                        End If
                        ' en-US is set during the save so numbers and dates are written the same
                        ' way whatever the user's culture is.
                        applicationThread.CurrentCulture = New CultureInfo("en-US")
                        SaveTablePresentation(FilePath, False, True)
                        IsPresentationSaved = True
                    Catch ex As Exception
                        Me.Cursor = Cursors.Default

                        MessageBoxControl.ShowMsg(DIMessage.errmsg_PresentationToolsErrorMessage, Msg_IconType.Err, Msg_ButtonType.OK, True)
                        Me.txtFileName.SelectAll()
                        Me.txtFileName.Focus()
                        Exit Sub
                    End Try
                Finally
                    applicationThread.CurrentCulture = originalCultureInfo
                End Try

            End If
            'Insert selection sheet
            If IsPresentationSaved = True Then

                ' The selection sheet is added only after a successful save, using the same file
                ' path.
                Presentation.InsertSelectionSheet(TablePresentation, FilePath, Presentation.PresentationType.Table)

            End If
            Me.Close()
            Me.DialogResult = System.Windows.Forms.DialogResult.OK
            Me.Cursor = Cursors.Default

        Catch ex As Exception
            ' Any other failure is reported through ShowErrorMessage and the form stays open.
            Me.Cursor = Cursors.Default
            ShowErrorMessage(ex)
        End Try

    End Sub

#End Region

#Region "Form Radio/Combo/Checkbox item changed Event"

    ''' <summary>
    ''' Raised for every step change, including those set by Next and Previous. miPgNumber still
    ''' holds the step being left until NavigateSteps runs near the end.
    ''' </summary>
    Private Sub DI5_NavigationBar1_DINav_FormSelection_Changed(ByVal sFormName As String) Handles NvBar.DINav_FormSelection_Changed

        ' Leaving step 5 stores its template values once, then clears the flag that NavigateSteps
        ' set on entry.
        If mbProcessedStep5 = True Then
            SaveTemplateValue()
            mbProcessedStep5 = False
        End If

        Call EnableStepsPanel()
        ' Leaving step 1 without any row field forces the selection back to "1". mbProcessing is
        ' True during that assignment, so if it re-enters this handler, that call takes the Else
        ' branch instead of checking again.
        If mbProcessing = False AndAlso miPgNumber = 1 AndAlso Not CheckAxisContent(lstRows) Then
            If mbProcessing = False Then
                mbProcessing = True
                NvBar.diprop_SelectedItem = "1"
            End If
            mbProcessing = False
        Else
            Me.Cursor = Cursors.WaitCursor

            Me.SuspendLayout()

            If Not _ApplyCustomSize = True Then
                Dim _languageDoc As XmlDocument = GetLanguageFile()
                If _PresentationMode = TablePresentationMode.WizardMode Then
                    If String.IsNullOrEmpty(_ReportName) Then
                        ' The caption is built from localised strings, for example "Table Wizard -
                        ' Step 3 of 7 - Sales". The step total is fixed at 7.
                        Me.Text = GetLngStringValue(_languageDoc, "TABLEWIZARD") & " - " & GetLngStringValue(_languageDoc, "STEP") & " " & sFormName & " " & GetLngStringValue(_languageDoc, "OF") & " 7"
                    Else
                        Me.Text = GetLngStringValue(_languageDoc, "TABLEWIZARD") & " - " & GetLngStringValue(_languageDoc, "STEP") & " " & sFormName & " " & GetLngStringValue(_languageDoc, "OF") & " 7 - " & Path.GetFileNameWithoutExtension(_ReportName)
                    End If
                Else
                    If String.IsNullOrEmpty(_ReportName) Then
                        Me.Text = GetLngStringValue(_languageDoc, "TABLE")
                    End If

                End If
                _languageDoc = Nothing
            End If

            ' CInt fails on a non-numeric step name; this code only ever passes "1" to "7".
            If CInt(sFormName) = 1 Then
                NvBar.DisableButton(DI_UCNavigationBarControl.DI5_NavigationBar.ButtonType.PreviousButton)
            Else
                NvBar.EnableButton(DI_UCNavigationBarControl.DI5_NavigationBar.ButtonType.PreviousButton)
            End If

            ' These branches refresh output of the step being left. Step 2 rebuilds the theme
            ' legends. Steps 1, 3 and 4 resync selected nodes (wizard mode only), the aggregate
            ' field and sorting.
            If miPgNumber = "2" Then
                pnlThemeLegends.Controls.Clear()
                AddThemes()
            ElseIf miPgNumber = "1" Or miPgNumber = "4" Or miPgNumber = "3" Then
                If PresentationMode = TablePresentationMode.WizardMode Then
                    TablePresentation.SelectedNodes = trvIC.SelectedNodesInfo
                End If
                AddAggreagateField()
                SetTopOnSort()
                FillSort()

            End If


            ' Suggests a file name on the last step. An "_en" database gives GetValidFileName of
            ' Title plus Subtitle followed by " - Table", e.g. "Population Urban - Table". With
            ' only a title it gives "Population - Table", otherwise "Table". Other languages
            ' always get "Table".
            If CInt(sFormName) = 7 Then
                SetFocusonTableSheet()

                If _DbUserPreference.Database.DatabaseLanguage.ToLower = "_en" Then
                    If String.IsNullOrEmpty(TablePresentation.Title) = False AndAlso String.IsNullOrEmpty(TablePresentation.Subtitle) = False Then
                        txtFileName.Text = DICommon.GetValidFileName(TablePresentation.Title & " " & TablePresentation.Subtitle) & " - Table"
                    ElseIf String.IsNullOrEmpty(TablePresentation.Title) = False Then
                        txtFileName.Text = DICommon.GetValidFileName(TablePresentation.Title) & " - Table"

                    Else
                        txtFileName.Text = "Table"

                    End If


                Else
                    txtFileName.Text = "Table"
                End If

                ' On step 7 only View Report is offered; on every other step only Next is.
                NvBar.EnableButton(DI_UCNavigationBarControl.DI5_NavigationBar.ButtonType.ViewReportButton)
                NvBar.DisableButton(DI_UCNavigationBarControl.DI5_NavigationBar.ButtonType.NextButton)
            Else
                NvBar.DisableButton(DI_UCNavigationBarControl.DI5_NavigationBar.ButtonType.ViewReportButton)
                NvBar.EnableButton(DI_UCNavigationBarControl.DI5_NavigationBar.ButtonType.NextButton)

            End If

            ' Once step 1 has been processed, steps 2 and 3 are marked unprocessed so they redo
            ' their work with the current fields. Otherwise the list view is formatted here.
            If mbProcessedStep1 = True Then
                mbProcessedStep2 = False
                If mbProcessedStep3 = True Then
                    mbProcessedStep3 = False
                End If
            Else

                Call FormatListView()

            End If

            Call NavigateSteps(sFormName)

            Call EnableDisbleNavigationButtons()

            Me.ResumeLayout()

            Me.Cursor = Cursors.Default
        End If

    End Sub
#End Region

#End Region

#Region "Table Presentation "
    ''' <summary>
    ''' Makes ThumbnailImage from a screen grab of the step 6 grid. The size of the first sheet's
    ''' used range is read under the spreadsheet lock, capped to pnlStep6, and trimmed by 15x10. For
    ''' example, a 900x400 range in a 700x500 panel captures 685x390 at (pnlLeft.Width + 10, 60).
    ''' </summary>
    Private Sub CaptureTableImage()
        Dim oCapturedImage As Image
        Dim oScreenCap As ScreenCapture
        Dim intCanvasWidth, intCanvasHeight As Integer
        intCanvasWidth = 0
        intCanvasHeight = 0
        oScreenCap = New ScreenCapture

        moSpreadsheet.GetLock()
        Dim book As IWorkbook = moSpreadsheet.ActiveWorkbook
        Dim sheet1 As IWorksheet = book.Worksheets(0)
        Dim rng As IRange = sheet1.UsedRange
        intCanvasWidth = rng.Width
        intCanvasHeight = rng.Height

        ' The lock is released before capturing because only the range size is needed from the
        ' workbook.
        moSpreadsheet.ReleaseLock()

        If intCanvasWidth > pnlStep6.Size.Width Then
            intCanvasWidth = pnlStep6.Size.Width
        End If
        If intCanvasHeight > pnlStep6.Size.Height Then
            intCanvasHeight = pnlStep6.Size.Height
        End If


        oCapturedImage = oScreenCap.CaptureRegion(Me.Handle, New Size(intCanvasWidth - 15, intCanvasHeight - 10), New Point(pnlLeft.Width + 10, 60))
        ' The full grab is shrunk to the adaptation's thumbnail size and then disposed; only the
        ' thumbnail is kept.
        ThumbnailImage = oCapturedImage.GetThumbnailImage(goAdaptation.Presentation.ThumbnailImageSize.Width, goAdaptation.Presentation.ThumbnailImageSize.Height, Nothing, CType(0, System.IntPtr))
        oCapturedImage.Dispose()


    End Sub

#End Region

#Region "Page Up/Down Button Event"

    Private Sub DI5_NavigationBar1_DINav_Next_Clicked() Handles NvBar.DINav_Next_Clicked
        ' Changing the selected item raises DINav_FormSelection_Changed, which does the actual
        ' step switch.
        NvBar.diprop_SelectedItem = miPgNumber + 1
    End Sub

    Private Sub DI5_NavigationBar1_DINav_Previous_Clicked() Handles NvBar.DINav_Previous_Clicked

        ' Clearing the step 7 flag makes NavigateSteps run InitiateStep7 again when the user
        ' returns to step 7.
        mbProcessedStep7 = False
        NvBar.diprop_SelectedItem = miPgNumber - 1
    End Sub

#End Region

#Region "Private Functions/Subroutines"

    'sets focus on the screen according to the selected page/step number 
    Private Sub NavigateSteps(ByVal sFormName As String)
        ' Each case sets miPgNumber, applies PageFormatting and brings its panel to the front.
        ' Steps 1 to 5 clear mbProcessedStep6 so Finish re-initialises step 6. Only step 6 shows
        ' the left panel and splitter.
        Select Case sFormName

            Case "1"
                If pnlLeft.Visible = True Then
                    pnlLeft.Visible = False
                    RtlSplitter1.Visible = False
                End If
                miPgNumber = 1
                mbProcessedStep6 = False
                pnlStep1.BringToFront()
                PageFormatting()

                If Not mbProcessedStep1 Then
                    FormatListView()
                End If


            Case "2"

                If pnlLeft.Visible = True Then
                    pnlLeft.Visible = False
                    RtlSplitter1.Visible = False
                End If

                miPgNumber = 2
                mbProcessedStep6 = False
                pnlStep2.BringToFront()

                pnlStep2.SuspendLayout()
                PageFormatting()


                pnlStep2.ResumeLayout()


            Case "3"
                If pnlLeft.Visible = True Then
                    pnlLeft.Visible = False
                    RtlSplitter1.Visible = False
                End If

                miPgNumber = 3
                mbProcessedStep6 = False
                pnlStep3.BringToFront()
                PageFormatting()


            Case "4"
                If pnlLeft.Visible = True Then
                    pnlLeft.Visible = False
                    RtlSplitter1.Visible = False
                End If
                miPgNumber = 4
                mbProcessedStep6 = False
                pnlStep4.BringToFront()
                PageFormatting()

            Case "5"
                If pnlLeft.Visible = True Then
                    pnlLeft.Visible = False
                    RtlSplitter1.Visible = False
                End If
                miPgNumber = 5
                mbProcessedStep6 = False
                PageFormatting()

                pnlStep5.BringToFront()
                ' Marks step 5 as visited so the next step change calls SaveTemplateValue.
                mbProcessedStep5 = True

            Case "6"
                ' Step 6 shows the left panel and rebuilds aggregate and sort settings before
                ' IntializeStep6 renders the table.
                pnlLeft.Visible = True
                RtlSplitter1.Visible = True
                AddAggreagateField()
                SetTopOnSort()
                mbProcessedStep6 = True
                miPgNumber = 6
                PageFormatting()

                pnlStep6.BringToFront()

                IntializeStep6()
                ' Without Excel, the form is repainted first so the screen capture sees the
                ' rendered grid; that capture later feeds CreateThumbnail.
                If miPgNumber = 6 AndAlso _DbUserPreference.General.ShowExcel = False Then
                    Me.Refresh()
                    CaptureTableImage()
                End If
            Case "7"
                If pnlLeft.Visible = True Then
                    pnlLeft.Visible = False
                    RtlSplitter1.Visible = False
                End If

                miPgNumber = 7
                PageFormatting()
                pnlStep7.BringToFront()
                ' Step 7 is initialised once and is redone only after Previous clears the flag.
                If Not mbProcessedStep7 Then
                    InitiateStep7()
                End If
        End Select
    End Sub

    ''' <summary>
    ''' Saves through Excel automation when SavinExcelFormat is set, otherwise through
    ''' SpreadsheetGear as Excel8 (.xls 97-2003) under its lock. It then registers the file in the
    ''' gallery, writes a thumbnail and, in CustomEditingMode, raises RefreshEditedPresentation.
    ''' </summary>
    Private Sub SaveTablePresentation(ByVal PresentationPath As String, ByVal SavinExcelFormat As Boolean, ByVal closeWorkbook As Boolean)
        Dim lngGalleryID As Integer = -1

        If SavinExcelFormat Then
            'Save Presentation
            goExcel.ExcelApp.ActiveWorkbook.SaveAs(PresentationPath)
            'Saving presentation
            If closeWorkbook Then
                goExcel.ExcelApp.ActiveWorkbook.Close(True)
                goExcel.CloseWorkbook()
            End If


        Else
            'Save Presentation
            moSpreadsheet.GetLock()
            Try
                moSpreadsheet.ActiveWorkbook.SaveAs(PresentationPath, FileFormat.Excel8)
                'Saving presentation
                If closeWorkbook Then
                    moSpreadsheet.ActiveWorkbook.Close()
                End If
            Finally
                moSpreadsheet.ReleaseLock()
            End Try
        End If

        ' lngGalleryID stays -1 when GalleryPresentation.mdb is absent from the system folder, and
        ' that -1 is what the event then carries.
        If System.IO.File.Exists(System.IO.Path.Combine(gsFldrSystem, "GalleryPresentation.mdb")) = True Then

            Dim objGallery As GaltaRio.Lib.DI_LibBAL.UI.Presentations.Gallery.Search.DBBuild.GalleryDBBuild = New GaltaRio.Lib.DI_LibBAL.UI.Presentations.Gallery.Search.DBBuild.GalleryDBBuild(System.IO.Path.Combine(gsFldrSystem, "GalleryPresentation.mdb"))
            lngGalleryID = objGallery.AddPresentationToGalleryDatabase(Presentation.PresentationType.Table, String.Empty, String.Empty, Me.TablePresentation.PresentationData.ToTable, PresentationPath)
        End If


        Try

            ' The thumbnail sits beside the presentation with the same base name and
            ' Thumbnail_Extenstion. Any failure is ignored so the save still counts as done.
            CreateThumbnail(PresentationPath, Path.Combine(Path.GetDirectoryName(PresentationPath), Path.GetFileNameWithoutExtension(PresentationPath) & Thumbnail_Extenstion), Imaging.ImageFormat.Jpeg, goAdaptation.Presentation.ThumbnailImageSize)

        Catch ex As Exception
        End Try

        If WizardMode = Presentation.WizardMode.CustomEditingMode Then
            'Send the event only when editing an existing presentation.
            RaiseEvent RefreshEditedPresentation(lngGalleryID, PresentationPath)
        End If


    End Sub

    'Sets focus on Table sheet
    Private Sub SetFocusonTableSheet()
        ' Makes the first sheet active and saves the workbook. Every exception is swallowed, so
        ' callers carry on when no workbook is open.
        Try
            moSpreadsheet.GetLock()
            Try
                moSpreadsheet.ActiveWorkbook.Worksheets(0).Select()
                moSpreadsheet.ActiveWorkbook.Save()
            Finally
                moSpreadsheet.ReleaseLock()
            End Try
        Catch ex As Exception

        End Try
    End Sub


    ''' <summary>
    ''' With ShowExcel on, clsExcel renders the image from the saved file and any existing image
    ''' file is replaced. Otherwise an image is written only if step 6 left a captured
    ''' ThumbnailImage. Both routes run under en-US, ignore errors and restore the caller's culture.
    ''' </summary>
    Private Sub CreateThumbnail(ByVal presentationFilenameWithPath As String, ByVal imageFilePath As String, ByVal imageFormat As Imaging.ImageFormat, ByVal thumbnailSize As Size)
        SetFocusonTableSheet()
        If _DbUserPreference.General.ShowExcel Then

            Dim currentCultureInfo As CultureInfo = Thread.CurrentThread.CurrentCulture

            Try
                System.Threading.Thread.CurrentThread.CurrentCulture = New CultureInfo("en-US")
                ThumbnailImage = clsExcel.GetPresentationImage(presentationFilenameWithPath, clsExcel.PresentationType.Table, imageFormat, thumbnailSize)
                If Not IsNothing(ThumbnailImage) Then
                    If System.IO.File.Exists(imageFilePath) = True Then
                        System.IO.File.Delete(imageFilePath)
                    End If
                    ThumbnailImage.Save(imageFilePath)
                End If
            Catch ex As Exception

            Finally
                System.Threading.Thread.CurrentThread.CurrentCulture = currentCultureInfo
            End Try

        ElseIf IsNothing(ThumbnailImage) = False Then

            Dim currentCultureInfo As CultureInfo = Thread.CurrentThread.CurrentCulture

            Try
                System.Threading.Thread.CurrentThread.CurrentCulture = New CultureInfo("en-US")
                TablePresentation.SaveTableImage(presentationFilenameWithPath, imageFilePath, thumbnailSize)
            Catch ex As Exception

            Finally
                System.Threading.Thread.CurrentThread.CurrentCulture = currentCultureInfo
            End Try

        End If



    End Sub

    ''' <summary>
    ''' Returns True when TablePresentation has at least one row field. Otherwise it shows the
    ''' no-row error and returns False, which sends the wizard back to step 1.
    ''' </summary>
    Private Function CheckAxisContent(ByVal lstRows As System.Windows.Forms.ListView) As Boolean
        If TablePresentation.Fields.Rows.Count > 0 Then
            Return True
        Else
            MessageBoxControl.ShowMsg(DIMessage.errmsg_PresentationToolsNoRowErrorMessage, Msg_IconType.Err, Msg_ButtonType.OK, True)
            Return False
        End If

    End Function

    'Enables all the controls in step panels
    Private Sub EnableStepsPanel()
        ' Runs at the start of every step change, so panels disabled elsewhere are enabled again
        ' before the new step appears.
        pnlAreaLevel.Enabled = True
        pnlStep1.Enabled = True
        pnlStep2.Enabled = True
        pnlStep3.Enabled = True
        pnlStep4.Enabled = True
        pnlStep6.Enabled = True
        pnlStep7.Enabled = True
        pnlLeft.Enabled = True


    End Sub

#End Region

#End Region

End Class

#End Region
