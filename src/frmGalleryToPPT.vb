' Exports the gallery files passed to the form into a PowerPoint presentation that runs inside the
' form's panels. On load, ShowPPT asks for a NEW or existing presentation. CopyPres then opens
' each selected .xls file in the hosted Excel, copies a chart, a used range or pictures, and
' InsertSlide_PasteClipboard pastes each copy onto a slide. moPPT, mPptPresentation and
' MapShapeCount carry the PowerPoint state between these calls. ShowPresentation is a separate
' path that shows one file in Excel or SpreadsheetGear, depending on the user preference.
Imports GaltaRio.Lib.DI_LibBAL.UI.Presentations
Imports GaltaRio.UC.DI_UCMessageBoxControl
Public Class frmGalleryToPPT

   
    Dim Filename As String = String.Empty
    ''' <summary>
    ''' Set only by the constructor that takes a list; CopyPres reads each entry's ToString as a
    ''' file path.
    ''' </summary>
    Dim SelectedPresentations As ArrayList
    Dim GalleryFolderPath As String = String.Empty
    ''' <summary>
    ''' Created anew on each successful pass through ShowPPT and closed in FormClosing.
    ''' </summary>
    Dim moPPT As clsPowerPoint
    ''' <summary>
    ''' Typed as Object, so PowerPoint members such as Slides and SaveAs are resolved at run time.
    ''' </summary>
    Dim mPptPresentation As Object
    Dim msCurrentFileName As String = String.Empty
    ''' <summary>
    ''' Set to True only on the NEW branch of ShowPPT.
    ''' </summary>
    Dim ShowNewPPT As Boolean = False
    Dim ClosePage As Boolean = False
    Dim MapShapeCount As Integer = 0
    ''' <summary>
    ''' Loads the file, then hides the text control, puts the file name in the header label and sets
    ''' the caption to the localized "GALLERY" text plus the file's folder. Errors are reported
    ''' here, and the cursor is always restored.
    ''' </summary>
    Public Sub ShowPresentation(ByVal sFileName As String)
        Try
            Me.Cursor = Cursors.WaitCursor

            msCurrentFileName = sFileName
            LoadPresentation(msCurrentFileName)

            txtWordControl.Visible = False

            SetLabelPanel(lblPanExlHeader, "", IO.Path.GetFileName(sFileName))

            Me.Text = GetLngStringValue(GetLanguageFile, "GALLERY") & " - " & IO.Path.GetDirectoryName(sFileName)

        Catch ex As Exception
            ShowErrorMessage(ex)
        Finally
            Cursor = Cursors.Default
        End Try
    End Sub

    Private Sub LoadPresentation(ByVal filename As String)
        ' The culture is forced to en-US only while the file loads. Finally always restores it,
        ' and load errors are passed on to the caller.
        Dim currentCulture As System.Globalization.CultureInfo = System.Threading.Thread.CurrentThread.CurrentCulture
        System.Threading.Thread.CurrentThread.CurrentCulture = New System.Globalization.CultureInfo("en-US")

        Try
            ' The preference chooses between automating Excel and loading the file into the
            ' SpreadsheetGear control.
            If goUserPreference.General.ShowExcel() Then
                LoadExcel(filename)
            Else
                LoadSpreadsheetGear(filename)
            End If
        Catch ex As Exception
            Throw
        Finally
            System.Threading.Thread.CurrentThread.CurrentCulture = currentCulture
        End Try
    End Sub

    ''' <summary>
    ''' Closes the current workbook, opens the new one and places the Excel window inside pnlExlApp.
    ''' A failure to open shows the "unable to open" message instead of the exception text; other
    ''' errors go to ShowErrorMessage.
    ''' </summary>
    Private Sub LoadExcel(ByVal filename As String)
        Try
            Dim visible As Boolean = goExcel.ExcelApp.Visible
            ' Hides Excel while its workbook is swapped.
            If visible = True Then goExcel.ExcelApp.Visible = False
            If Not IsNothing(goExcel) AndAlso Not IsNothing(goExcel.ExcelApp) Then goExcel.CloseWorkbook()
            Dim objWorkBook As Object
            Try
                goExcel.SetExcelToForeground()
                objWorkBook = goExcel.ExcelApp.Workbooks.Open(filename)
                ' Re-parents the Excel window into the panel by its window handle.
                goExcel.SetParent(Me.pnlExlApp.Handle.ToInt32())
                goExcel.SetAppSize(Me.pnlExlApp, False, True)
                goExcel.SetAppSize(Me.pnlExlApp, True, False)
            Catch ex As Exception
                MessageBoxControl.ShowMsg(DIMessage.msgUnableToOpenCurrentDocument, Msg_IconType.msg_Error, Msg_ButtonType.msg_btnOK)
            End Try
        Catch ex As Exception
            ShowErrorMessage(ex)
        End Try
    End Sub

    ''' <summary>
    ''' The control's lock is held for the whole swap and released even when loading fails. Load
    ''' errors are not caught here, so they reach LoadPresentation and its caller.
    ''' </summary>
    Private Sub LoadSpreadsheetGear(ByVal filename As String)
        moSpreadSheet.GetLock()
        Try
            If Not IsNothing(moSpreadSheet.ActiveWorkbook) Then
                moSpreadSheet.ActiveWorkbook.Close()
            End If
            moSpreadSheet.Visible = True
            ' The old workbook is closed before the new one is assigned, so only one workbook is
            ' active in the control.
            moSpreadSheet.ActiveWorkbook = SpreadsheetGear.Factory.GetWorkbook(filename)
            ' Hides drawing objects such as charts and pictures in the loaded workbook.
            moSpreadSheet.ActiveWorkbook.DisplayDrawingObjects = SpreadsheetGear.DisplayDrawingObjects.None
        Finally
            moSpreadSheet.ReleaseLock()
        End Try
    End Sub

    ''' <summary>
    ''' The Excel panel is always hidden; the PPT panel fills the form only when it is shown.
    ''' </summary>
    Private Sub ShowHidePPTPanel(ByVal bMode As Boolean)
        'Show/Hide PPT(Excel)
        Me.pnlExcel.Visible = False
        If bMode = True Then
            Me.pnlPPT.Dock = DockStyle.Fill
        End If
        Me.pnlPPT.Visible = bMode
        Me.pnlPPT.BringToFront()
    End Sub

    ''' <summary>
    ''' Returns False when the option dialog returns an empty option, or when any PowerPoint step
    ''' throws; the error is reported first. On success, moPPT and mPptPresentation point at the
    ''' PowerPoint instance and presentation that later pastes use.
    ''' </summary>
    Private Function ShowPPT() As Boolean
        Try
            Try
                Dim sFilename As String
                Dim sOption As String
                Dim ofrmOption As New frmGalleryPPTOption
                ofrmOption.ShowDialog()
                ' Disposes the dialog before returning on cancel as well.
                If ofrmOption.sOptionSel.Length = 0 Then ofrmOption.Dispose() : Return False
                sFilename = ofrmOption.sFileName
                sOption = ofrmOption.sOptionSel
                ofrmOption.Dispose()
                ofrmOption = Nothing
                moPPT = New clsPowerPoint(True)
                moPPT.LoadPowerPoint()
                If (sOption = "NEW") Then
                    mPptPresentation = moPPT.PowerPointApp.Presentations.Add()
                    ' NEW saves the empty presentation to the chosen path at once, so the file
                    ' exists before any slide is added.
                    mPptPresentation.SaveAs(sFilename, PowerPoint.PpSaveAsFileType.ppSaveAsPresentation)

                    ShowNewPPT = True
                    ResizePPTApp()
                Else
                    Me.pnlPPT.Visible = True
                    Me.pnlPPTApp.Visible = True
                    ResizePPTApp()
                    ' Any option other than NEW opens the chosen file in a window, with PowerPoint
                    ' made visible first.
                    moPPT.PowerPointApp.Visible = Microsoft.Office.Core.MsoTriState.msoTrue
                    mPptPresentation = moPPT.PowerPointApp.Presentations.Open(sFilename, WithWindow:=Microsoft.Office.Core.MsoTriState.msoTrue)
                End If

                Return True
            Catch ex As Exception
                ShowPPT = False
                ShowErrorMessage(ex)
            End Try
        Finally

        End Try
    End Function

    ''' <summary>
    ''' Decides which presentation later slides go to. If presentations exist but PowerPoint is
    ''' hidden, PowerPoint is restarted through ShowPPT (showing the dialog again) and a slide is
    ''' appended. If PowerPoint is visible, the active presentation is used. If none is open, a new
    ''' one is added. Exceptions are swallowed.
    ''' </summary>
    Private Sub CreateNewPresentation()
        Try
            If (moPPT.PowerPointApp.Presentations.Count > 0) Then
                If moPPT.PowerPointApp.Visible = Microsoft.Office.Core.MsoTriState.msoFalse Then
                    moPPT.Close()
                    If Not ShowPPT() Then Return
                    ' Layout 12 is the PowerPoint blank layout, appended after the last slide.
                    mPptPresentation.Slides.Add(mPptPresentation.Slides.Count + 1, 12)
                Else
                    mPptPresentation = moPPT.PowerPointApp.ActivePresentation
                End If
            Else
                mPptPresentation = moPPT.PowerPointApp.Presentations.Add()
            End If
        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' Closes any open workbook first. Then, for each selected path ending in ".xls", it loads the
    ''' file under en-US, copies content by presentation type, pastes it and closes the workbook
    ''' before the next file.
    ''' </summary>
    Private Sub CopyPres()
        Dim sCurrentPresentation As String = String.Empty
      
        Dim i As Integer = 0
        Try
            If Not IsNothing(goExcel) AndAlso Not IsNothing(goExcel.ExcelApp) Then goExcel.CloseWorkbook()
            For i = 0 To SelectedPresentations.Count - 1
                sCurrentPresentation = SelectedPresentations(i).ToString

                ' The test ignores case, so "A.XLS" is processed, but "a.xlsx" does not end with
                ' ".xls" and is skipped.
                If sCurrentPresentation.ToLower.EndsWith(".xls") Then
                    If (Len(Trim(sCurrentPresentation)) > 0) Then
                        ' Uses the same en-US culture swap as LoadPresentation, but always calls
                        ' LoadExcel, whatever the user preference.
                        Dim currentCulture As System.Globalization.CultureInfo = System.Threading.Thread.CurrentThread.CurrentCulture
                        System.Threading.Thread.CurrentThread.CurrentCulture = New System.Globalization.CultureInfo("en-US")
                        Try
                            LoadExcel(sCurrentPresentation)
                        Finally
                            System.Threading.Thread.CurrentThread.CurrentCulture = currentCulture
                        End Try

                        Select Case Presentation.GetPresentationType(sCurrentPresentation)
                            Case Presentation.PresentationType.Chart
                                Try
                                    ' When no chart is active but the sheet holds embedded charts,
                                    ' the first embedded chart is activated so its chart area can
                                    ' be copied.
                                    If goExcel.ExcelApp.ActiveChart Is Nothing And goExcel.ExcelApp.ActiveSheet.chartobjects.count > 0 Then
                                        goExcel.ExcelApp.ActiveSheet.chartObjects(1).activate()
                                    End If
                                    If Not ((goExcel.ExcelApp.ActiveChart) Is Nothing) Then
                                        goExcel.ExcelApp.ActiveChart.ChartArea.Select()
                                        goExcel.ExcelApp.ActiveChart.ChartArea.Copy()
                                        InsertSlide_PasteClipboard(Presentation.PresentationType.Chart, True)
                                    End If
                                Catch ex As Exception
                                    ShowErrorMessage(ex)
                                    ' A chart error leaves CopyPres entirely, so the remaining
                                    ' selected files are not processed.
                                    Return
                                End Try
                            Case Presentation.PresentationType.Map
                                SelectAllOnSheet()
                                InsertSlide_PasteClipboard(Presentation.PresentationType.Map, True)
                            Case Presentation.PresentationType.Pix
                                Try
                                    ' Pictures are looked up by the names "Picture 1" up to
                                    ' "Picture n", where n is the sheet's shape count. With 3
                                    ' shapes, all three go onto one new slide. Only the first
                                    ' paste adds a slide, so InsertSlide_PasteClipboard can
                                    ' position up to four pictures on it. A missing name throws,
                                    ' and the file's remaining pictures are skipped.
                                    Dim nCount As Integer = goExcel.ExcelApp.ActiveSheet.Shapes.count
                                    Dim nCounter As Integer
                                    For nCounter = 1 To nCount
                                        goExcel.ExcelApp.ActiveSheet.Shapes("Picture " & nCounter).Select()
                                        goExcel.ExcelApp.Selection.Copy()
                                        If (nCounter = 1) Then
                                            InsertSlide_PasteClipboard(Presentation.PresentationType.Pix, True)
                                        Else
                                            InsertSlide_PasteClipboard(Presentation.PresentationType.Pix, False)
                                        End If
                                    Next
                                Catch ex As Exception
                                    ShowErrorMessage(ex)
                                End Try
                            Case Presentation.PresentationType.Table
                                Try
                                    SelectAllOnSheet()
                                    InsertSlide_PasteClipboard(Presentation.PresentationType.Table, True)
                                Catch ex As Exception
                                    ShowErrorMessage(ex)
                                End Try
                        End Select
                        ' Closes each workbook before the next file is loaded.
                        If Not IsNothing(goExcel) AndAlso Not IsNothing(goExcel.ExcelApp) Then goExcel.CloseWorkbook()
                    End If
                End If
            Next
        Catch ex As Exception
            ShowErrorMessage(ex)
        End Try

    End Sub


    ''' <summary>
    ''' Makes sure a presentation is ready to take the clipboard. If PowerPoint is hidden, it is
    ''' closed and ShowPPT runs again; if the dialog is cancelled, nothing is pasted. If PowerPoint
    ''' is visible, the active presentation is used, or one is created. When bNewSlide is True, a
    ''' blank slide is appended before the paste.
    ''' </summary>
    Private Sub InsertSlide_PasteClipboard(ByVal presentationType As Presentation.PresentationType, Optional ByVal bNewSlide As Boolean = True)
        Try
            If moPPT.PowerPointApp.Visible = Microsoft.Office.Core.MsoTriState.msoFalse Then
                moPPT.Close()
                If Not ShowPPT() Then Return
            Else
                If moPPT.PowerPointApp.Presentations.Count > 0 Then
                    mPptPresentation = moPPT.PowerPointApp.ActivePresentation
                Else
                    CreateNewPresentation()
                End If
            End If
            If bNewSlide Then mPptPresentation.Slides.Add(mPptPresentation.Slides.Count + 1, 12)

            ' Goes to the last slide, so the paste lands on the slide just added or, when no slide
            ' was added, on the current last slide.
            moPPT.PowerPointApp.ActiveWindow.View.GotoSlide(mPptPresentation.Slides.Count)
            moPPT.PowerPointApp.ActiveWindow.View.Paste()
            If (presentationType = Presentation.PresentationType.Pix) Then
                If bNewSlide Then MapShapeCount = 0
                MapShapeCount = MapShapeCount + 1
                ' MapShapeCount counts the picture pastes on the current slide and is reset by a
                ' new slide or a non-picture paste. Paste 1 goes to (3,
                ' 10), paste 2 stays where it landed, paste 3 goes to (3, 420) and paste 4 to (3,
                ' 530). Later pastes are not moved.
                Select Case MapShapeCount - 1
                    Case 0
                        moPPT.PowerPointApp.ActiveWindow.Selection.ShapeRange.Left = 3
                        moPPT.PowerPointApp.ActiveWindow.Selection.ShapeRange.Top = 10.0#
                    Case 1
                    Case 2
                        moPPT.PowerPointApp.ActiveWindow.Selection.ShapeRange.Left = 3.0#
                        moPPT.PowerPointApp.ActiveWindow.Selection.ShapeRange.Top = 420.0#
                    Case 3
                        moPPT.PowerPointApp.ActiveWindow.Selection.ShapeRange.Left = 3.0#
                        moPPT.PowerPointApp.ActiveWindow.Selection.ShapeRange.Top = 530.0#
                End Select
            Else
                MapShapeCount = 0
            End If

            ' PowerPoint is made visible after every paste, including the restart path.
            moPPT.PowerPointApp.Visible = Microsoft.Office.Core.MsoTriState.msoTrue

            ' Replaces the clipboard with an empty data object, so the content just pasted is not
            ' left there for the next paste.
            Clipboard.SetDataObject(New DataObject(""))
        Catch ex As Exception
            ShowErrorMessage(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Copies the used block of the first worksheet to the clipboard for the caller to paste.
    ''' </summary>
    Private Sub SelectAllOnSheet()
        Dim sRange As String
        Try
            Dim strArr() As String
            'select all cells in active  sheet
            goExcel.ExcelApp.Worksheets(1).Select()
            ' Find "*" searching backwards by columns gives the last used column, and searching
            ' backwards by rows gives the last used row. For example, "$D$12" splits on "$" into "", "D"
            ' and "12", so the range becomes A1:$D$12. On an empty sheet Find returns Nothing, so
            ' the error message shows and nothing is copied.
            sRange = goExcel.ExcelApp.ActiveSheet.Cells.Find(What:="*", SearchDirection:=Excel.XlSearchDirection.xlPrevious, Searchorder:=Excel.XlSearchOrder.xlByColumns).Rows.Address
            strArr = Split(sRange, "$")

            Dim colLetterStart, colLetterEnd As String

            colLetterStart = strArr(1)
            sRange = goExcel.ExcelApp.ActiveSheet.Cells.Find(What:="*", SearchDirection:=Excel.XlSearchDirection.xlPrevious, Searchorder:=Excel.XlSearchOrder.xlByRows).Rows.Address
            strArr = Split(sRange, "$")
            colLetterEnd = strArr(2)

            sRange = "$" & colLetterStart & "$" & colLetterEnd

            ' Anchoring at Cells(1, 1) includes any empty leading rows and columns in the copied
            ' block.
            goExcel.ExcelApp.ActiveSheet.Range(goExcel.ExcelApp.ActiveSheet.Cells(1, 1), sRange).Select()
            goExcel.ExcelApp.Selection.Copy()

        Catch ex As Exception
            ShowErrorMessage(ex)
        End Try

    End Sub

    ''' <summary>
    ''' Does nothing until ShowPPT has created moPPT. Otherwise it re-parents the PowerPoint window
    ''' into pnlPPTApp and sizes it to the panel.
    ''' </summary>
    Private Sub ResizePPTApp()
        If Not moPPT Is Nothing Then

            Me.moPPT.SetParent(Me.pnlPPTApp.Handle.ToInt32())
            Me.moPPT.SetAppSize(Me.pnlPPTApp, False, True)

        End If

    End Sub

    Public Sub New()
        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
    End Sub

    ''' <summary>
    ''' Stores the list that CopyPres walks.
    ''' </summary>
    Public Sub New(ByVal selctedPresetations As ArrayList)
        ' This call is required by the Windows Form Designer.
        InitializeComponent()
        SelectedPresentations = selctedPresetations
        ' Add any initialization after the InitializeComponent() call.
    End Sub

    ''' <summary>
    ''' Shows the option dialog through ShowPPT and closes the form on cancel. On success, the PPT
    ''' panel is shown, the form itself is hidden, PowerPoint is made visible and CopyPres runs at
    ''' once inside the Load handler.
    ''' </summary>
    Private Sub frmGalleryToPPT_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Cursor = Cursors.WaitCursor
        ' Shows Options like "NEW/OPEN/APPEND" Dialog
        If Not ShowPPT() Then
            ' Cancel the Open, close Form
            Cursor = Cursors.Default
            Me.Close()
        Else
            '(User selects NEW/OPEN/APPEND Options)
            ShowHidePPTPanel(True)   ' We show PPT Panel
            Me.Hide()
            Me.pnlPPTApp.Visible = True
            moPPT.PowerPointApp.Visible = Microsoft.Office.Core.MsoTriState.msoTrue
            CopyPres()
            Cursor = Cursors.Default
        End If
    End Sub

    ''' <summary>
    ''' Closes PowerPoint, then the workbook, then the Excel application, passing the handle of the
    ''' main form's Excel panel. Errors are swallowed so the form can still close.
    ''' </summary>
    Private Sub frmGalleryToPPT_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Try
            If moPPT IsNot Nothing Then
                moPPT.Close()
            End If
            If Not IsNothing(goExcel) AndAlso Not IsNothing(goExcel.ExcelApp) Then
                goExcel.CloseWorkbook()
                goExcel.CloseExcelApplication(goFrmMain.pnlExcelParent.Handle.ToInt32)
            End If
        Catch ex As Exception

        End Try
        
    End Sub
End Class
