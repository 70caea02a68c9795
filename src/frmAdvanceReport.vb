' Runs a three-step wizard that builds a new report workbook, or edits one, from saved
' presentation files. Step 1 lists the .xls presentations in the gallery folder with check boxes
' and previews the selected one. Depending on user preference, the preview appears in a hosted
' Excel window or in a SpreadsheetGear view, and checked paths collect in
' SelectedPresentationPath. Step 2 shows thumbnails of the checked presentations; double-clicking
' one asks for a size, renders the presentation to an image in a temp folder and stacks it as a
' picture in the preview workbook, naming the shape after the presentation path. Step 3 takes a
' name and saves the preview workbook to the reports folder as .xls. In edit mode the report is
' loaded first and its shape names refill SelectedPresentationPath before the list is built, so
' those items start checked.
Imports System.Globalization
Imports System.Threading.Thread
Imports GaltaRio.Lib.DI_LibBAL.UI.Presentations
Imports GaltaRio.Lib.DI_LibBAL.UI.Presentations.Graph
Imports GaltaRio.Lib.DI_LibBAL.UI.Presentations.Map
Imports GaltaRio.Lib.DI_LibBAL.UI.Presentations.Table
Imports GaltaRio.Lib.DI_LibBAL.Utility
Imports GaltaRio.Lib.DI_LibExcel
Imports GaltaRio.UC
Imports GaltaRio.UC.DI_UCMessageBoxControl

Public Class frmAdvanceReport

#Region "Declarations"

    ''' <summary>
    ''' Holds the visible page, 1 to 3. Next and Back move it by one, and the Enter shortcut in the
    ''' name box saves only while it is 3.
    ''' </summary>
    Private CurrentPageNumber As Integer
    ''' <summary>
    ''' Full paths of the checked presentations, in the order they were checked. The thumbnail page
    ''' builds one picture for each entry that has a .jpg beside it, and edit mode seeds the list
    ''' from shape names.
    ''' </summary>
    Private SelectedPresentationPath As New List(Of String) ' will store entire path

    ''' <summary>
    ''' Size of each thumbnail while all fit in one row, and the cell width used to work out how
    ''' many fit across the preview panel.
    ''' </summary>
    Private DefaultThumbnailSize As New Size(75, 75) ' will show default thumbnail size

    Enum ReportWizardType
        NewReport = 0
        EditReport = 1
    End Enum

    'Property to get and set wizard type
    Private _WizardType As ReportWizardType
    ''' <summary>
    ''' Must be set before the form loads: Load reads it to decide whether to open _ReportName, and
    ''' page 3 and Finish both branch on it.
    ''' </summary>
    Public Property WizardType() As ReportWizardType
        Get
            Return _WizardType
        End Get

        Set(ByVal value As ReportWizardType)
            _WizardType = value

        End Set
    End Property

    'property to set from dyn grid
    Private _ReportName As String
    ''' <summary>
    ''' Path of the report workbook to edit; Load opens it and shows its file name, without
    ''' extension, in the name box.
    ''' </summary>
    Public Property ReportName() As String
        Get
            Return _ReportName
        End Get
        Set(ByVal value As String)
            _ReportName = value
        End Set
    End Property
    ''' <summary>
    ''' Gate for the list view's check and selection handlers; nothing here sets it to True, so
    ''' those handlers also run while FillListview fills the list.
    ''' </summary>
    Private WaitTillListLoad As Boolean
    Private NewFileName As String 'Save the file path

    ''' <summary>
    ''' Built when the form is constructed, so gsFldrStock must already hold its value by then. The
    ''' Copy methods write each rendered picture here before placing it.
    ''' </summary>
    Private msFldrTemp As String = IO.Path.Combine(gsFldrStock, "Temp") 'Folder for temporary images
    Private EditFileName As String
    Private SupressLoadPresentation As Boolean
    Private Const THUMBNAIL_EXTENSION As String = ".jpg"

    'Stores Image Contains pageNumber, ImageWidth, ImageHeight delimited with ":"
    Private ImageInfo() As String
    Private ReportImageIndex As Integer
    Private ReportImageName As String

    Private PageNumber As Integer

    ''' <summary>
    ''' Both are chosen in the size dialog on double-click. FormThumbnailSize bounds table and graph
    ''' images, and MapThumbnailSize is passed to the map renderer; both stay empty until the first
    ''' OK.
    ''' </summary>
    Private FormThumbnailSize, MapThumbnailSize As Size

    Private oImageInfo As frmPresentationImageSize

#End Region

#Region "Navigation Button Events"

    ''' <summary>
    ''' Closing runs FormClosing, which shuts any hosted Excel workbook.
    ''' </summary>
    Private Sub DI5_NavigationBar1_DINav_Cancel_Clicked() Handles DI5_NavigationBar1.DINav_Cancel_Clicked
        Me.Close()
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
    End Sub

    ''' <summary>
    ''' Finish saves the preview workbook, not the presentation shown in the preview views. The name
    ''' is trimmed and .xls is added, and Excel8 writes the Excel 97-2003 binary format that matches
    ''' that extension.
    ''' </summary>
    Private Sub DI5_NavigationBar1_DINav_Finish_Clicked() Handles DI5_NavigationBar1.DINav_Finish_Clicked
        Try
            If Not String.IsNullOrEmpty(txtReportName.Text.Trim()) Then
                Dim FullFileName As String
                Select Case _WizardType
                    Case ReportWizardType.NewReport
                        ' A new report never overwrites a file: an existing name in the reports
                        ' folder brings a message and the form stays open.
                        If Not IO.File.Exists(IO.Path.Combine(gsFldrReports, txtReportName.Text.Trim() & ".xls")) Then
                            FullFileName = IO.Path.Combine(gsFldrReports, txtReportName.Text.Trim() & ".xls")
                            ' The lock is released in Finally, so a throwing SaveAs does not leave
                            ' the workbook view locked.
                            Me.moPreviewSpreadsheet.GetLock()
                            Try
                                Me.moPreviewSpreadsheet.ActiveWorkbook.SaveAs(FullFileName, SpreadsheetGear.FileFormat.Excel8)
                            Finally
                                Me.moPreviewSpreadsheet.ReleaseLock()
                            End Try
                            Me.Close()
                        Else
                            MessageBoxControl.ShowMsg(DIMessage.MSG0195_Report_Exists, Msg_IconType.exclamation, Msg_ButtonType.OK)
                        End If

                    Case ReportWizardType.EditReport
                        ' When the text equals EditFileName, ignoring case, the form closes
                        ' without calling SaveAs. Otherwise the workbook is saved under the new
                        ' trimmed name and the old file is left where it is.
                        If String.Compare(EditFileName, txtReportName.Text, True) = 0 Then
                            Me.Close()
                        Else
                            FullFileName = IO.Path.Combine(gsFldrReports, txtReportName.Text.Trim() & ".xls")
                            Me.moPreviewSpreadsheet.GetLock()
                            Try
                                Me.moPreviewSpreadsheet.ActiveWorkbook.SaveAs(FullFileName, SpreadsheetGear.FileFormat.Excel8)
                            Finally
                                Me.moPreviewSpreadsheet.ReleaseLock()
                            End Try
                            Me.Close()
                        End If

                End Select
            Else
                MessageBoxControl.ShowMsg(DIMessage.MSG0213_ReportName_Blank, Msg_IconType.exclamation, Msg_ButtonType.OK)
            End If
        Catch ex As Exception
            ' A failed save is shown and the form stays open, so the report can be saved again.
            ShowErrorMessage(ex)
        End Try
    End Sub

    ''' <summary>
    ''' sFormName is the page key set in ApplyLanguageSettings ("1" to "3") and is parsed with CInt.
    ''' Each branch sets the four buttons, the title and the status text, and shows exactly one of
    ''' the three step panels.
    ''' </summary>
    Private Sub DI5_NavigationBar1_DINav_FormSelection_Changed(ByVal sFormName As String) Handles DI5_NavigationBar1.DINav_FormSelection_Changed
        CurrentPageNumber = CInt(sFormName)

        If CurrentPageNumber = 1 Then
            DI5_NavigationBar1.EnableButton(DI_UCNavigationBarControl.DI5_NavigationBar.ButtonType.Back)
            DI5_NavigationBar1.EnableButton(DI_UCNavigationBarControl.DI5_NavigationBar.ButtonType.Next)
            DI5_NavigationBar1.DisableButton(DI_UCNavigationBarControl.DI5_NavigationBar.ButtonType.Finish)
            DI5_NavigationBar1.DisableButton(DI_UCNavigationBarControl.DI5_NavigationBar.ButtonType.Goto)
            Me.Text = DILanguage.GetLanguageString("REPORT") & " - " & DILanguage.GetLanguageString("STEP") & " " & sFormName & " " & DILanguage.GetLanguageString("OF") & " 3"
            Me.lblStatus.Text = DILanguage.GetLanguageString("DYNAMIC_REPORT_STEP1")

            Me.pnlStep1.Visible = True
            Me.pnlStep2.Visible = False
            Me.pnlStep3.Visible = False
            ' In Excel mode CopyExcelObjects closes the open workbook after adding a picture, so
            ' coming back to page 1 reopens the preview of the selected item.
            If Me.lvwPresentations.SelectedItems.Count > 0 Then LoadPresentation(Me.lvwPresentations.SelectedItems(0).Tag.ToString)
        ElseIf CurrentPageNumber = 2 Then
            DI5_NavigationBar1.EnableButton(DI_UCNavigationBarControl.DI5_NavigationBar.ButtonType.Back)
            DI5_NavigationBar1.EnableButton(DI_UCNavigationBarControl.DI5_NavigationBar.ButtonType.Next)
            DI5_NavigationBar1.EnableButton(DI_UCNavigationBarControl.DI5_NavigationBar.ButtonType.Finish)
            DI5_NavigationBar1.DisableButton(DI_UCNavigationBarControl.DI5_NavigationBar.ButtonType.Goto)
            Me.Text = DILanguage.GetLanguageString("REPORT") & " - " & DILanguage.GetLanguageString("STEP") & " " & sFormName & " " & DILanguage.GetLanguageString("OF") & " 3"
            Me.lblStatus.Text = DILanguage.GetLanguageString("DYNAMIC_REPORT_STEP2")
            Me.pnlStep1.Visible = False
            Me.pnlStep2.Visible = True
            Me.pnlStep3.Visible = False

            ' Thumbnails are rebuilt from SelectedPresentationPath on each visit, so checks
            ' changed on page 1 show up here.
            LoadThubmnail()

        ElseIf CurrentPageNumber = 3 Then
            ' In edit mode the name box is locked, so the name stays as Load set it.
            If _WizardType = ReportWizardType.EditReport Then
                txtReportName.Enabled = False
            End If
            DI5_NavigationBar1.EnableButton(DI_UCNavigationBarControl.DI5_NavigationBar.ButtonType.Back)
            DI5_NavigationBar1.DisableButton(DI_UCNavigationBarControl.DI5_NavigationBar.ButtonType.Next)
            DI5_NavigationBar1.EnableButton(DI_UCNavigationBarControl.DI5_NavigationBar.ButtonType.Finish)
            DI5_NavigationBar1.EnableButton(DI_UCNavigationBarControl.DI5_NavigationBar.ButtonType.Goto)
            Me.Text = DILanguage.GetLanguageString("REPORT") & " - " & DILanguage.GetLanguageString("STEP") & " " & sFormName & " " & DILanguage.GetLanguageString("OF") & " 3"
            Me.lblStatus.Text = DILanguage.GetLanguageString("DYNAMIC_REPORT_STEP3")

            Me.pnlStep1.Visible = False
            Me.pnlStep2.Visible = False
            Me.pnlStep3.Visible = True

            ' The save folder is fixed; the list filled below shows the report names already in
            ' it.
            txtPath.Text = gsFldrReports
            txtPath.ReadOnly = True

            FillReportList()
            txtReportName.Focus()
        End If
    End Sub

    Private Sub DI5_NavigationBar1_DINav_Next_Clicked() Handles DI5_NavigationBar1.DINav_Next_Clicked
        ' No panel, button or title is changed here; those follow from the FormSelection_Changed
        ' handler.
        CurrentPageNumber += 1
        DI5_NavigationBar1.diprop_SelectedItem = CurrentPageNumber

    End Sub

    Private Sub DI5_NavigationBar1_DINav_Previous_Clicked() Handles DI5_NavigationBar1.DINav_Previous_Clicked
        CurrentPageNumber -= 1
        DI5_NavigationBar1.diprop_SelectedItem = CurrentPageNumber

    End Sub

    'Saves the report on hitting enter key
    Private Sub txtReportName_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtReportName.KeyDown
        ' Enter acts as Finish only on page 3, where the name box is visible.
        If e.KeyCode = Keys.Enter AndAlso CurrentPageNumber = 3 Then Me.DI5_NavigationBar1_DINav_Finish_Clicked()

    End Sub

#End Region

#Region "Form Level Events"
    ''' <summary>
    ''' The hosted Excel instance is tied to the main form's pnlExcelParent handle; closing the
    ''' wizard shuts its workbook and the application.
    ''' </summary>
    Private Sub frmReportWizard_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        'To close application
        If Not (IsNothing(goExcel)) AndAlso Not (IsNothing(goExcel.ExcelApp)) Then
            goExcel.CloseWorkbook()
            goExcel.CloseExcelApplication(goFrmMain.pnlExcelParent.Handle)
        End If

    End Sub

    Private Sub frmReportWizard_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.Cursor = Cursors.WaitCursor


        If IO.File.Exists(IO.Path.Combine(gsFldrCommonImages, "AutoSelect.png")) Then
            Me.picIcon.Image = Image.FromFile(IO.Path.Combine(gsFldrCommonImages, "AutoSelect.png"))
        End If

        Dim newWidth As Integer
        Dim newHeight As Integer
        Dim iLeft As Integer
        Dim iRight As Integer

        ' Example: a 1920x1080 screen gives a 1536x864 form placed at (192, 108), which leaves a
        ' 10% margin on each side. iRight holds the vertical offset.
        newWidth = CInt((Screen.PrimaryScreen.Bounds.Width) - ((Screen.PrimaryScreen.Bounds.Width * 20) / 100))
        newHeight = CInt((Screen.PrimaryScreen.Bounds.Height) - ((Screen.PrimaryScreen.Bounds.Height * 20) / 100))
        iLeft = CInt((Screen.PrimaryScreen.Bounds.Width * 10) / 100)
        iRight = CInt((Screen.PrimaryScreen.Bounds.Height * 10) / 100)

        Me.Size = New Size(newWidth, newHeight)
        Me.Location = New System.Drawing.Point(iLeft, iRight)


        ' With the Excel preference on, the preview comes from the hosted Excel window, so the
        ' SpreadsheetGear preview view is hidden.
        If goUserPreference.General.ShowExcel Then Me.moSpreadsheet.Visible = False

        ' Order matters here. The report must be loaded and its shape names read into
        ' SelectedPresentationPath before FillListview, which checks the items whose paths are
        ' already in that list.
        If _WizardType = ReportWizardType.EditReport Then
            Me.txtReportName.Text = IO.Path.GetFileNameWithoutExtension(_ReportName)
            LoadSpreadsheetGear(Me.moPreviewSpreadsheet, _ReportName)
            FillPresentationPath()
        End If

        ' Presentations are read from the gallery folder; ApplyLanguageSettings then selects page
        ' 1 on the navigation bar.
        FillListview(gsFldrGall)
        ApplyLanguageSettings()


        Me.Cursor = Cursors.Default

    End Sub

    Private Sub ApplyLanguageSettings()
        ' Negation followed by Math.Abs turns -1 or 1 into 1 and leaves 0 as 0, matching
        ' RightToLeft.Yes and RightToLeft.No for the controls below.
        Dim Rtl As Integer = Math.Abs(-gbRTL)

        Me.pnlMain.BackColor = Color.AliceBlue
        Me.Mirrored = GaltaRio.Lib.DI_LibBAL.Utility.DILanguage.IsRTL
        Me.pnlMain.Mirrored = GaltaRio.Lib.DI_LibBAL.Utility.DILanguage.IsRTL
        Me.pnlTop.Mirrored = GaltaRio.Lib.DI_LibBAL.Utility.DILanguage.IsRTL
        Me.pnlStep2.Mirrored = GaltaRio.Lib.DI_LibBAL.Utility.DILanguage.IsRTL
        Me.pnlStep1.Mirrored = GaltaRio.Lib.DI_LibBAL.Utility.DILanguage.IsRTL
        Me.pnlStep3.Mirrored = GaltaRio.Lib.DI_LibBAL.Utility.DILanguage.IsRTL
        Me.pnlBottom.Mirrored = GaltaRio.Lib.DI_LibBAL.Utility.DILanguage.IsRTL

        Me.lvwPresentations.RightToLeft = Rtl
        Me.pnlBottom.RightToLeft = Rtl
        Me.pnlMain.RightToLeft = Rtl
        Me.pnlPreview.RightToLeft = Rtl
        Me.pnlReport.RightToLeft = Rtl
        Me.pnlStep1.RightToLeft = Rtl
        Me.pnlStep2.RightToLeft = Rtl
        Me.pnlStep3.RightToLeft = Rtl
        Me.pnlTop.RightToLeft = Rtl
        Me.grpHeader.RightToLeft = Rtl

        ' Each row is a page. Column 0 is the key that the FormSelection_Changed handler parses
        ' with CInt, so it must stay numeric; column 1 is the caption.
        Dim sSetForms(2, 1) As String
        sSetForms(0, 0) = "1"
        sSetForms(0, 1) = DILanguage.GetLanguageString("DYNAMIC_REPORT_STEP1")
        sSetForms(1, 0) = "2"
        sSetForms(1, 1) = DILanguage.GetLanguageString("DYNAMIC_REPORT_STEP2")
        sSetForms(2, 0) = "3"
        sSetForms(2, 1) = DILanguage.GetLanguageString("DYNAMIC_REPORT_STEP3")

        DI5_NavigationBar1.diprop_SetForms = sSetForms
        DI5_NavigationBar1.diprop_SelectedItem = "1"
        lblReport.Text = DILanguage.GetLanguageString("REPORT_NAME")
        lblReportLocation.Text = DILanguage.GetLanguageString("REPORT_LOCATION")

        GaltaRio.UC.Common.CommonUtility.ApplyFont(Me)

    End Sub

#End Region

#Region "File List View Event And Function"
    ''' <summary>
    ''' Lists .xls files one folder level below sPath, then the files directly in it; deeper folders
    ''' are not searched. Each item shows the file name and keeps the full path in Tag, which the
    ''' check, selection and thumbnail code read. A missing folder leaves the list as it was.
    ''' </summary>
    Private Sub FillListview(ByVal sPath As String)
        If Not IO.Directory.Exists(sPath) Then Exit Sub
        'Initialization 
        Dim X As Integer = 0
        lvwPresentations.Columns.Clear()
        ' The single unnamed column fills the list width; the Resize handler keeps it in step
        ' later.
        lvwPresentations.Columns.Add("", lvwPresentations.Size.Width - 5)

        lvwPresentations.Items.Clear()

        Try
            Dim dSubDirInfo As IO.DirectoryInfo
            ' Populate all xls Files 
            For Each dSubDirInfo In New IO.DirectoryInfo(sPath).GetDirectories
                Dim cSubFileInfo() As IO.FileInfo = dSubDirInfo.GetFiles("*.xls")
                If cSubFileInfo.Length > 0 Then
                    For Each Fileinfo As IO.FileInfo In cSubFileInfo
                        lvwPresentations.Items.Add(IO.Path.GetFileName(Fileinfo.FullName)).Tag = Fileinfo.FullName
                        ' Items(X) must be the item just added, so X advances once per added item
                        ' across both loops. Files from subfolders come first, then top-level
                        ' files.
                        If SelectedPresentationPath.IndexOf(Fileinfo.FullName) >= 0 Then lvwPresentations.Items(X).Checked = True
                        X += 1
                    Next
                End If

            Next
            Dim cFileInfo() As IO.FileInfo = New IO.DirectoryInfo(sPath).GetFiles("*.xls")

            For Each Fileinfo As IO.FileInfo In cFileInfo
                lvwPresentations.Items.Add(IO.Path.GetFileName(Fileinfo.FullName)).Tag = Fileinfo.FullName
                ' Checking an item here raises ItemChecked, whose IndexOf guard keeps the path
                ' from being added twice.
                If SelectedPresentationPath.IndexOf(Fileinfo.FullName) >= 0 Then lvwPresentations.Items(X).Checked = True
                X += 1
            Next

            WaitTillListLoad = False

            ' Each Selected assignment can raise SelectedIndexChanged, which loads a preview
            ' whenever exactly one item is selected. The sequence ends with only item 0 selected,
            ' so the first file is the one previewed.
            If lvwPresentations.Items.Count > 0 Then
                lvwPresentations.Items(0).Selected = True
                If DILanguage.IsRTL AndAlso lvwPresentations.Items.Count > 1 Then
                    lvwPresentations.Items(0).Selected = False
                    lvwPresentations.Items(1).Selected = True
                    lvwPresentations.Items(1).Selected = False
                End If
                lvwPresentations.Items(0).Selected = True
            End If
        Catch ex As Exception
            ShowErrorMessage(ex)
        End Try

    End Sub

    Private Sub lvwPresentations_ColumnClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ColumnClickEventArgs) Handles lvwPresentations.ColumnClick
        ApplyColumnSort(sender, e.Column)
    End Sub

    ''' <summary>
    ''' Keeps SelectedPresentationPath in step with the check boxes by full path. The comparison is
    ''' case-sensitive; a path already listed is not added again, and an absent one is not removed.
    ''' </summary>
    Private Sub lvwPresentations_ItemChecked(ByVal sender As Object, ByVal e As System.Windows.Forms.ItemCheckedEventArgs) Handles lvwPresentations.ItemChecked
        If Not WaitTillListLoad Then
            If e.Item.Checked AndAlso SelectedPresentationPath.IndexOf(e.Item.Tag.ToString) = -1 Then
                SelectedPresentationPath.Add(e.Item.Tag.ToString)
            ElseIf Not e.Item.Checked AndAlso SelectedPresentationPath.IndexOf(e.Item.Tag.ToString) >= 0 Then
                SelectedPresentationPath.Remove(e.Item.Tag.ToString)
            End If
        End If
    End Sub

    Private Sub lvwPresentations_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles lvwPresentations.Resize
        ' The width is 6 pixels narrower than the control, one pixel less than the width set in
        ' FillListview.
        If Me.lvwPresentations.Columns.Count > 0 Then Me.lvwPresentations.Columns(0).Width = lvwPresentations.Width - 6
    End Sub

    ''' <summary>
    ''' A preview loads only when exactly one item is selected, so multiple selections and the empty
    ''' moment during a change keep the current preview. Any open Excel workbook is closed before
    ''' the new one loads.
    ''' </summary>
    Private Sub lvwPresentations_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lvwPresentations.SelectedIndexChanged
        If Not WaitTillListLoad Then
            If Me.lvwPresentations.SelectedItems.Count = 1 Then
                If Not (IsNothing(goExcel)) AndAlso Not (IsNothing(goExcel.ExcelApp)) Then goExcel.CloseWorkbook()
                If Me.lvwPresentations.SelectedItems.Count > 0 Then LoadPresentation(Me.lvwPresentations.SelectedItems(0).Tag.ToString)
            End If

        End If
    End Sub

#End Region

#Region "Report List view event code "
    ''' <summary>
    ''' Shows the .xls names already in the reports folder, without paths, so the user can see which
    ''' names Finish would refuse for a new report.
    ''' </summary>
    Private Sub FillReportList()
        Me.lstFileName.Items.Clear()


        For Each filename As String In IO.Directory.GetFiles(gsFldrReports, "*.xls")
            Me.lstFileName.Items.Add(IO.Path.GetFileName(filename))
        Next
    End Sub

#End Region

#Region "Excel related functions "
    ''' <summary>
    ''' Loading runs under the en-US culture, and Finally restores the caller's culture on every
    ''' path, including Exit Sub. Exceptions are dropped without a message. The preference picks
    ''' either the hosted Excel window or the SpreadsheetGear view.
    ''' </summary>
    Private Sub LoadPresentation(ByVal filename As String)
        Dim thisCulture As CultureInfo = CurrentThread.CurrentCulture
        Try
            CurrentThread.CurrentCulture = New CultureInfo("en-US")

            If goUserPreference.General.ShowExcel Then
                LoadExcel(filename)
            Else
                LoadSpreadsheetGear(Me.moSpreadsheet, filename)
            End If
            Exit Sub
        Catch ex As Exception
        Finally
            CurrentThread.CurrentCulture = thisCulture
        End Try
    End Sub

    ' Opens the Excel workbook
    Private Sub LoadExcel(ByVal filename As String)
        ' Excel is hidden while the workbook is swapped, and shown again only after its window has
        ' been reparented into pnlExcel and sized.
        Try

            If (goExcel.ExcelApp.Visible = True) Then goExcel.ExcelApp.Visible = False

            If Not IsNothing(goExcel) AndAlso Not IsNothing(goExcel.ExcelApp) AndAlso goExcel.ExcelApp.Workbooks.Count > 0 Then
                goExcel.CloseWorkbook()
            End If
            ' Failures while opening or placing the workbook are caught here and not shown; the
            ' outer catch reports failures from the steps before it.
            Try

                goExcel.SetExcelToForeground()

                Dim oWB As Object = goExcel.ExcelApp.Workbooks.Open(filename)

                goExcel.SetParent(Me.pnlExcel.Handle.ToInt32)

                goExcel.SetAppSize(Me.pnlExcel)

                If Me.pnlExcel.Visible = False Then Me.pnlExcel.Visible = True

                If goExcel.ExcelApp.Visible = False Then goExcel.ExcelApp.Visible = True

                ' The window is sized a second time after it becomes visible.
                goExcel.SetAppSize(Me.pnlExcel)

            Catch ex As Exception
            End Try

        Catch ex As Exception
            ShowErrorMessage(ex)
        End Try
    End Sub


    ''' <summary>
    ''' Under the view's lock, the previous workbook is closed before the new one replaces it.
    ''' DisplayShapes makes the pictures and charts in the file visible.
    ''' </summary>
    Private Sub LoadSpreadsheetGear(ByVal spreadsheet As SpreadsheetGear.Windows.Forms.WorkbookView, ByVal filename As String)
        spreadsheet.GetLock()
        If Not IsNothing(spreadsheet.ActiveWorkbook) Then spreadsheet.ActiveWorkbook.Close()
        spreadsheet.Visible = True
        spreadsheet.ActiveWorkbook = SpreadsheetGear.Factory.GetWorkbook(filename)
        spreadsheet.ActiveWorkbook.DisplayDrawingObjects = SpreadsheetGear.DisplayDrawingObjects.DisplayShapes
        spreadsheet.ReleaseLock()
    End Sub

    Private Sub FillPresentationPath()

        moPreviewSpreadsheet.GetLock()

        ' Every shape on the active sheet is read as a presentation path. Only shapes named by
        ' AddImagesToSpreadsheet give real paths, which FillListview compares with the files.
        For Each oShape As SpreadsheetGear.Shapes.IShape In moPreviewSpreadsheet.ActiveWorksheet.Shapes
            SelectedPresentationPath.Add(oShape.Name)
        Next

        moPreviewSpreadsheet.ReleaseLock()

    End Sub

    ''' <summary>
    ''' Copies the used area of the first sheet, from A1 to the last row and column holding a value,
    ''' so SaveClipBoardImage can read the picture. Find with "*" searching backwards from A1 wraps
    ''' to the last filled cell: by rows it gives the row (LastCell), by columns the column
    ''' (FirstCell). Example: values in A1:D10 give 10 and 4, so A1:D10 is copied. On a sheet with
    ''' no values Find returns Nothing, reading .Row throws, and the catch shows the error.
    ''' </summary>
    Private Sub SelectAllOnSheet()
        Dim FirstCell, LastCell As String
        Try

            'Selecting First Sheet from the Workbook
            goExcel.ExcelApp.Worksheets(1).Select()

            'This code returns last non empty row from sheet
            LastCell = goExcel.ExcelApp.ActiveWorkbook.ActiveSheet.Cells.Find(What:="*", After:=goExcel.ExcelApp.ActiveWorkbook.ActiveSheet.Range("A1"), LookIn:=Excel.XlFindLookIn.xlValues, LookAt:=Excel.XlLookAt.xlPart, SearchOrder:=Excel.XlSearchOrder.xlByRows, SearchDirection:=Excel.XlSearchDirection.xlPrevious).Row
            'This code returns last non empty column from sheet


            FirstCell = goExcel.ExcelApp.ActiveWorkbook.ActiveSheet.Cells.Find(What:="*", After:=goExcel.ExcelApp.ActiveWorkbook.ActiveSheet.Range("A1"), LookIn:=Excel.XlFindLookIn.xlValues, LookAt:=Excel.XlLookAt.xlPart, SearchOrder:=Excel.XlSearchOrder.xlByColumns, SearchDirection:=Excel.XlSearchDirection.xlPrevious).Column


            'sel.copy any chart present in sheet.
            goExcel.ExcelApp.ActiveSheet.Range(goExcel.ExcelApp.ActiveSheet.Cells(1, 1), goExcel.ExcelApp.ActiveSheet.Cells(Convert.ToInt32(LastCell), Convert.ToInt32(FirstCell))).Select()
            goExcel.ExcelApp.Selection.Copy()

        Catch ex As Exception
            ShowErrorMessage(ex)
            Return

        End Try

    End Sub

    ''' <summary>
    ''' Saves image into Temp drive
    ''' </summary>
    ''' <param name="PresentationPathWName">Source presentation path</param>
    ''' <remarks></remarks>
    Private Sub CopyExcelObjects(ByVal PresentationPathWName As String)

        Dim ImageSavePath As String

        Dim oThumbnailSize As Size

        ' The image file takes the presentation's base name plus .jpg in msFldrTemp, so adding the
        ' same presentation again overwrites it.
        ImageSavePath = IO.Path.Combine(msFldrTemp, IO.Path.GetFileNameWithoutExtension(PresentationPathWName) & THUMBNAIL_EXTENSION)

        oThumbnailSize = New Size(FormThumbnailSize.Width, FormThumbnailSize.Height)

        Dim oImage As Image
        Dim PType As GaltaRio.Lib.DI_LibExcel.clsExcel.PresentationType
        Dim ImageSize As Size

        ' Any open workbook, including the page 1 preview, is closed so the presentation opens as
        ' the active workbook that the later calls act on.
        If Not IsNothing(goExcel) AndAlso Not IsNothing(goExcel.ExcelApp) Then goExcel.CloseWorkbook()

        goExcel.ExcelApp.workbooks.Open(PresentationPathWName)


        'This loop finds the presentation type of the presentation 
        'and calls populatedata functions of corresponding type

        PType = Presentation.GetPresentationType(PresentationPathWName)

        If PType = clsExcel.PresentationType.Table Then

            ' Table: the used range is copied, the clipboard bitmap is saved, and its size is
            ' scaled to fit inside FormThumbnailSize.
            SelectAllOnSheet()
            ImageSize = SaveClipBoardImage(ImageSavePath)
            oThumbnailSize = GetProponateSize(ImageSize, oThumbnailSize)

            AddImagesToSpreadsheet(PresentationPathWName, ImageSavePath, oThumbnailSize)

        ElseIf PType = clsExcel.PresentationType.Graph Then

            Try

                ' When no chart is active but the sheet has chart objects, the first one is
                ' activated so ActiveChart is set. A graph file with no chart adds nothing.
                If goExcel.ExcelApp.ActiveChart Is Nothing And goExcel.ExcelApp.ActiveSheet.chartobjects.count > 0 Then

                    goExcel.ExcelApp.ActiveSheet.chartObjects(1).activate()
                End If

                goExcel.ExcelApp.Sheets(1).Select()


                If Not IsNothing(goExcel.ExcelApp.ActiveChart) Then

                    ' Counts graph pictures as they are placed.
                    ReportImageIndex += 1

                    goExcel.ExcelApp.ActiveChart.ChartArea.Select()

                    oImage = clsExcel.GetExcelGraphImage(goExcel, PresentationPathWName)
                    oImage.Save(ImageSavePath)

                    oThumbnailSize = GetProponateSize(New Size(oImage.Width, oImage.Height), oThumbnailSize)

                    AddImagesToSpreadsheet(PresentationPathWName, ImageSavePath, New Size(oThumbnailSize.Width, oThumbnailSize.Height))

                End If
            Catch ex As Exception
                goExcel.CloseWorkbook()
                ShowErrorMessage(ex)
                Exit Sub
            End Try


        ElseIf PType = clsExcel.PresentationType.Map Then

            Try


                ' Map: the renderer gets MapThumbnailSize and the temp folder, while the placed
                ' picture uses FormThumbnailSize unscaled; the two are equal after the size
                ' dialog.
                GaltaRio.Lib.DI_LibBAL.UI.Presentations.Map.Map.GetCompositeMapImage(PresentationPathWName, IO.Path.Combine(gsFldrStock, "Temp"), "jpg", True, True, MapThumbnailSize.Width, MapThumbnailSize.Height).Save(ImageSavePath)
                AddImagesToSpreadsheet(PresentationPathWName, ImageSavePath, oThumbnailSize)

            Catch ex As Exception
                goExcel.CloseWorkbook()
                ShowErrorMessage(ex)
            End Try

        End If
        goExcel.CloseWorkbook()
    End Sub

    ''' <summary>
    ''' Saves image into Temp drive
    ''' </summary>
    ''' <param name="PresentationPathWName">Source presentation path</param>
    ''' <remarks></remarks>
    Private Sub CopySpreadsheetGearObjects(ByVal PresentationPathWName As String)
        ' Same flow as CopyExcelObjects, but without Excel: the presentation library renders the
        ' file instead of an open workbook and the clipboard.
        Dim ImageSavePath As String
        Dim oThumbnailSize As Size
        Dim oImage As System.Drawing.Image

        ImageSavePath = IO.Path.Combine(msFldrTemp, IO.Path.GetFileNameWithoutExtension(PresentationPathWName) & THUMBNAIL_EXTENSION)

        oThumbnailSize = New Size(FormThumbnailSize.Width, FormThumbnailSize.Height)

        Select Case Presentation.GetPresentationType(PresentationPathWName)

            Case Presentation.PresentationType.Table
                ' The table image is built at the thumbnail size and placed at the size the
                ' returned image actually has.
                oImage = TablePresentation.GetTableImage(PresentationPathWName, oThumbnailSize)
                oImage.Save(ImageSavePath)
                AddImagesToSpreadsheet(PresentationPathWName, ImageSavePath, oImage.Size)

            Case Presentation.PresentationType.Graph

                Try
                    Dim oGraphPresentation As New GraphPresentation()
                    oGraphPresentation.Width = oThumbnailSize.Width
                    oGraphPresentation.Height = oThumbnailSize.Height
                    oGraphPresentation.GenerateGraphImage(PresentationPathWName).Save(ImageSavePath)
                    ' Width and Height are read back after generation, so the placed size follows
                    ' whatever the graph object holds then.
                    oThumbnailSize = New Size(oGraphPresentation.Width, oGraphPresentation.Height)
                    AddImagesToSpreadsheet(PresentationPathWName, ImageSavePath, New Size(oThumbnailSize.Width, oThumbnailSize.Height))

                Catch ex As Exception
                    ShowErrorMessage(ex)
                    Exit Sub
                End Try

            Case Presentation.PresentationType.Map
                Try
                    GaltaRio.Lib.DI_LibBAL.UI.Presentations.Map.Map.GetCompositeMapImage(PresentationPathWName, IO.Path.Combine(gsFldrStock, "Temp"), "jpg", True, True, MapThumbnailSize.Width, MapThumbnailSize.Height).Save(ImageSavePath)
                    AddImagesToSpreadsheet(PresentationPathWName, ImageSavePath, oThumbnailSize)
                Catch ex As Exception
                    ShowErrorMessage(ex)
                End Try

        End Select

    End Sub

    ''' <summary>
    ''' Fits an image's aspect ratio into requiredSize: wide images keep the required width, and all
    ''' others keep the required height. A square 150x150 image in a 200x150 box gives ratio 1 and a
    ''' 150x150 result.
    ''' </summary>
    Private Function GetProponateSize(ByVal presentationImageSize As Size, ByVal requiredSize As Size) As Size
        Dim oNewSize As New Size(requiredSize.Width, requiredSize.Height)
        Try

            ' Example: a 400x200 image with a required 200x150 box gives ratio 2 and a 200x100
            ' result. A 100x200 image gives ratio 0.5 and a 75x150 result. If the calculation
            ' throws, for instance on a zero-sized image, requiredSize is returned unchanged.
            Dim aspectRatio As Single = CSng(presentationImageSize.Width / presentationImageSize.Height)

            If aspectRatio > 1 Then
                oNewSize.Height = CInt((requiredSize.Width / aspectRatio))
            Else
                oNewSize.Width = CInt((requiredSize.Height * aspectRatio))
            End If

        Catch ex As Exception

        End Try

        Return oNewSize
    End Function


    ''' <summary>
    ''' Places the picture 50 points from the left and below the earlier pictures, then names the
    ''' new shape after the presentation path. FillPresentationPath reads these names back when the
    ''' report is edited.
    ''' </summary>
    Private Sub AddImagesToSpreadsheet(ByVal presentationPathWName As String, ByVal ImagePath As String, ByVal ImageSize As Size)
        Dim sBottomRightOfImage As String = String.Empty

        Me.moPreviewSpreadsheet.GetLock()

        Me.moPreviewSpreadsheet.ActiveWorksheet.Shapes.AddPicture(ImagePath, 50, GetImageLocation(), ImageSize.Width, ImageSize.Height)

        ' The loop starts at the last shape and exits after one pass, so only the shape just added
        ' is touched.
        For iG As Integer = Me.moPreviewSpreadsheet.ActiveWorksheet.Shapes.Count - 1 To 0 Step -1
            Me.moPreviewSpreadsheet.ActiveWorksheet.Shapes(iG).Name = presentationPathWName
            sBottomRightOfImage = Me.moPreviewSpreadsheet.ActiveWorksheet.Shapes(iG).BottomRightCell.Address
            Exit For
        Next iG

        ' Selecting the cell under the picture's bottom-right corner moves the active cell, which
        ' GetImageLocation compares on the next call.
        Me.moPreviewSpreadsheet.ActiveWorksheet.Cells(sBottomRightOfImage).Select()
        Me.moPreviewSpreadsheet.ReleaseLock()
    End Sub

    ''' <summary>
    ''' Saves the clipboard bitmap to the file and returns its pixel size. With no bitmap on the
    ''' clipboard nothing is saved, and an empty Size (0 x 0) comes back.
    ''' </summary>
    Private Function SaveClipBoardImage(ByVal ImageFilePath As String) As Size
        Dim iData As System.Windows.Forms.IDataObject
        iData = System.Windows.Forms.Clipboard.GetDataObject()
        If iData.GetDataPresent(System.Windows.Forms.DataFormats.Bitmap) Then
            Dim Img As Bitmap
            Img = Windows.Forms.Clipboard.GetDataObject().GetData(System.Windows.Forms.DataFormats.Bitmap.ToString, True)
            Img.Save(ImageFilePath)

            Return New Size(Img.Width, Img.Height)

        End If
    End Function

    ''' <summary>
    ''' returns the top left position for adding an image
    ''' </summary>
    Private Function GetImageLocation() As Double

        ' Starts at 50 points; each shape moves it to that shape's bottom plus 50, so the last
        ' shape in the collection decides. Example: a last shape with top 50 and height 120 gives
        ' 220.
        Dim CurTop As Double = 50

        Try

            Dim CurBottomRightCell As String = String.Empty

            For Each CurShape As SpreadsheetGear.Shapes.IShape In Me.moPreviewSpreadsheet.ActiveWorksheet.Shapes
                CurTop = CurShape.Top + CurShape.Height + 50
                CurBottomRightCell = CurShape.BottomRightCell.Address
            Next CurShape

            'get the last column if active cell is at greater than  column in which last image is placed then change position 
            'of new image to new row.

            If Convert.ToInt32(Me.moPreviewSpreadsheet.ActiveCell.Address.Substring(3, Me.moPreviewSpreadsheet.ActiveCell.Address.Length - 3)) > Convert.ToInt32(CurBottomRightCell.Substring(3, CurBottomRightCell.Length - 3)) Then
                ' Row numbers come from the addresses by dropping the first three characters, so
                ' "$C$40" gives 40. With no shapes, the empty address makes Substring throw and
                ' the catch keeps CurTop. When the active cell lies below the last picture, the
                ' top moves down to row times row height if that is lower: row 40 with 15-point
                ' rows gives 600.
                Dim EnteriesHieght As Double
                EnteriesHieght = Me.moPreviewSpreadsheet.ActiveCell.Row * Me.moPreviewSpreadsheet.ActiveCell.RowHeight
                If CurTop < EnteriesHieght Then CurTop = EnteriesHieght
            End If


        Catch ex As Exception
            'Do nothing
        End Try

        Return CurTop
    End Function
#End Region

#Region "Dynamic Thumbnail"

    ''' <summary>
    ''' Returns bitmap from existing thumbnail if present
    ''' Returns blank bitmap if thumbnail does not exist
    ''' </summary>
    Private Function GetPresentationThumbnail(ByVal thumbnailPath As String) As System.Drawing.Image
        ''If thumbnail exists the returns image 
        ''else returns a blank bitmap

        Dim oImage As Image = New Bitmap(75, 75)
        Dim iBorderWidth As Integer = 0
        Dim p As Pen = Nothing
        Dim g As Graphics = Nothing
        Try

            ' A missing file or a read failure returns the blank 75x75 bitmap, and errors go to
            ' the console only.
            If IO.File.Exists(thumbnailPath) Then

                Dim oStream As New IO.FileStream(thumbnailPath, IO.FileMode.Open)
                oImage = New Bitmap(oStream)
                oStream.Close()
            End If
        Catch ex As Exception
            Console.Write(ex.Message)

        End Try


        Return oImage

    End Function
    ''' <summary>
    ''' For each checked presentation, looks for a .jpg with the same base name in the
    ''' presentation's own folder; entries without one get no picture box. Each box shows the
    ''' thumbnail as a stretched background with imglst's first image over it, and ResetImageSize
    ''' then lays them all out.
    ''' </summary>
    Private Sub LoadThubmnail()
        Dim ImagePath As String = String.Empty
        Dim F As Integer = 0
        pnlPreview.Controls.Clear()
        'attach thumbnail

        For Each filepath As String In Me.SelectedPresentationPath
            ImagePath = IO.Path.Combine(IO.Path.GetDirectoryName(filepath), IO.Path.GetFileNameWithoutExtension(filepath) & THUMBNAIL_EXTENSION)
            Dim pbx As New PictureBox()

            AddHandler pbx.DoubleClick, AddressOf picThumbnail_DoubleClick

            If IO.File.Exists(ImagePath) Then

                pbx.BackgroundImage = DrawBorderAroundThumbnail(GetPresentationThumbnail(ImagePath))
                pbx.BackgroundImageLayout = ImageLayout.Stretch
                pbx.Image = imglst.Images(0)
                ' Tag holds the presentation path.
                pbx.Tag = filepath
                pbx.Size = New Point(DefaultThumbnailSize)
                Me.pnlPreview.Controls.Add(pbx)

            End If

        Next
        If Me.pnlPreview.Controls.Count > 0 Then Call ResetImageSize(True)

    End Sub

    Private Sub picThumbnail_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs)
        ' The dialog opens with the picture's size; the chosen size is used for the picture placed
        ' in the report sheet.
        oImageInfo = New frmPresentationImageSize
        ' The late-bound sender.Tag holds the presentation path, and MapPresentation is set from
        ' that path's presentation type.
        oImageInfo.MapPresentation = (Presentation.GetPresentationType(sender.Tag) = Presentation.PresentationType.Map)
        oImageInfo.PresentationImageSize = CType(sender, PictureBox).BackgroundImage.Size
        If oImageInfo.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
            FormThumbnailSize = oImageInfo.PresentationImageSize
            ' Both size fields get the same value: the copy methods use one for table and graph
            ' images and the other for map rendering.
            MapThumbnailSize = oImageInfo.PresentationImageSize
            ' As in LoadPresentation, the Excel preference picks the route: through the hosted
            ' Excel instance or through the presentation library.
            If goUserPreference.General.ShowExcel Then CopyExcelObjects(sender.Tag) Else CopySpreadsheetGearObjects(sender.Tag)
        End If
        oImageInfo.Dispose()
    End Sub

    ''' <summary>
    ''' Draws on the given image itself and returns the same object, so the caller's bitmap is
    ''' changed. Light grey (225,225,225) and white rectangles go on the right edge, then one along
    ''' the bottom. For a 75x75 image they are (74,1,1,74) twice and, once iBorderWidth drops to 0,
    ''' (0,75,73,0).
    ''' </summary>
    Private Function DrawBorderAroundThumbnail(ByVal thumnailImage As System.Drawing.Image) As Image
        Dim FinalImage As System.Drawing.Image = thumnailImage
        Dim iBorderWidth As Integer = 0
        Dim p As Pen = Nothing
        Dim g As Graphics = Nothing

        Try
            iBorderWidth = 1

            p = New System.Drawing.Pen(Color.FromArgb(225, 225, 225), iBorderWidth)
            g = System.Drawing.Graphics.FromImage(FinalImage)
            g.DrawRectangle(p, New Rectangle(FinalImage.Width - iBorderWidth, iBorderWidth, iBorderWidth, FinalImage.Height - iBorderWidth))

            g.DrawRectangle(System.Drawing.Pens.White, New Rectangle(FinalImage.Width - 1, 1, 1, FinalImage.Height - 1))
            iBorderWidth -= 1

            g.DrawRectangle(p, New Rectangle(iBorderWidth, FinalImage.Height - iBorderWidth, FinalImage.Width - iBorderWidth - 2, iBorderWidth))

            g.Dispose()
            p.Dispose()
        Catch ex As Exception
            Console.Write(ex.Message)

        End Try

        Return FinalImage
    End Function

    ''' <summary>
    ''' Lays the picture boxes out in rows inside pnlPreview. With one row they keep
    ''' DefaultThumbnailSize; with more rows, columns are added and the boxes shrink to fit.
    ''' Example: a 300x200 panel with 10 boxes gives 4 columns and 3 rows, then 4 + (4 - 2) = 6
    ''' columns and 2 rows, so each box is 47 wide and 96 high.
    ''' </summary>
    Private Sub ResetImageSize(ByVal AddCase As Boolean)
        Dim iG As Integer
        Dim K As Integer
        Dim iCol As Integer = 1
        Dim iRow As Integer = 0
        Dim iPageSize As Integer = 0

        Dim newSize As System.Drawing.Size = DefaultThumbnailSize

        ' Math.Ceiling returns a Double, and the assignment to Integer relies on implicit
        ' conversion.
        iPageSize = Math.Ceiling(Me.pnlPreview.Width / DefaultThumbnailSize.Width)
        iRow = Math.Ceiling(Me.pnlPreview.Controls.Count / iPageSize)
        If iRow > 1 Then

            iPageSize = CInt(iPageSize + (iPageSize - (Math.Ceiling(iPageSize / iRow))))

            iRow = CInt(Math.Ceiling(Me.pnlPreview.Controls.Count / iPageSize))

            newSize.Height = (Me.pnlPreview.Height / iRow) - (iRow * 2)
            newSize.Width = ((Me.pnlPreview.Width) - (iPageSize * 3)) / iPageSize
        End If
        '
        K = Me.pnlPreview.Controls.Count
        Dim I As Integer = 0
        Dim iprev As Integer = 1
        Dim Y As Integer = 10

        iCol = 1
        For iG = 0 To Me.pnlPreview.Controls.Count - 1
            Me.pnlPreview.Controls(iG).Size = newSize

            If iG = 0 Or I = 0 Then
                If iG = 0 Then
                    Me.pnlPreview.Controls(iG).Location = New Point(10, Y)
                ElseIf I = 0 Then
                    Me.pnlPreview.Controls(iG).Location = New Point(10, newSize.Height + Y)
                End If
            Else
                Me.pnlPreview.Controls(iG).Location = New Point(((newSize.Width) + 3) * I + 10, ((iCol - 1) * newSize.Height) + Y)
            End If


            I = I + 1

            iCol = Convert.ToInt32(Math.Ceiling(CDec(iG / iPageSize)))
            If iCol = 0 Then
                iprev = 1
                iCol = 1
            End If

            If Not (iprev = iCol) Then
                I = 0
                Y = 15
                iprev = iCol
            End If

        Next

    End Sub
#End Region

#Region "Splitter Event"
    Private Sub spltReport_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles spltReport.Paint
        ' The splitter is painted with the shared gradient style used for bars.
        SetControlGradientEffect(sender, GRAD_EffectFor.BARS, e)
    End Sub

#End Region

    ''' <summary>
    ''' Keeps the hosted Excel window matched to the panel; the two 100 ms sleeps block the UI
    ''' thread for 200 ms on each resize event.
    ''' </summary>
    Private Sub pnlExcel_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles pnlExcel.Resize
        If Not (IsNothing(goExcel)) AndAlso Not (IsNothing(goExcel.ExcelApp)) Then
            Threading.Thread.Sleep(100)
            goExcel.SetAppSize(Me.pnlExcel)
            Threading.Thread.Sleep(100)
        End If
    End Sub

End Class
