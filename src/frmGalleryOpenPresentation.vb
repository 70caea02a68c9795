' Lists a set of gallery presentation files in a tree, shows the selected one in either an
' embedded Excel window or a SpreadsheetGear control, and can copy a presentation's content into
' PowerPoint slides through the clipboard. On Load, ActivateForm styles the form, builds a flat
' list from GalleryPresentaions and selects the file passed to the constructor, which raises
' AfterSelect and runs ShowPresentation, then LoadPresentation, then LoadExcel or
' LoadSpreadsheetGear. CopyPres loads a file, copies its chart, used range or pictures according
' to its presentation type, pastes each into PowerPoint with InsertSlide_PasteClipboard, and then
' reloads msCurrentFileName. The form shares goExcel, moSpreadSheet, goFrmMain and
' goUserPreference with the rest of the program.
Imports System.Runtime.InteropServices
Imports GaltaRio.Lib.DI_LibDAL
Imports GaltaRio.Lib.DI_LibDAL.Connection
Imports System.Globalization
Imports System.Threading
Imports System.IO
Imports GaltaRio.Lib.DI_LibBAL
Imports GaltaRio.Lib.DI_LibBAL.UI.Presentations
Imports GaltaRio.UC.Common
Imports GaltaRio.UC.DI_UCMessageBoxControl
Imports GaltaRio.Lib.DI_LibBAL.UI.DocumentLibrary
Public Class frmGalleryOpenPresentation

#Region " Private Variables "

    ''' <summary>
    ''' Filename and GalleryFolderPath are split from the constructor path and joined again in
    ''' FillTree() to find the node to select first.
    ''' </summary>
    Private Filename As String = String.Empty
    Private GalleryFolderPath As String = String.Empty
    Private moPPT As clsPowerPoint
    ''' <summary>
    ''' Late-bound PowerPoint presentation that receives the pasted slides; it is set from the
    ''' active presentation or from a newly added one before any slide is added.
    ''' </summary>
    Private mPptPresentation As Object
    ''' <summary>
    ''' Set for the span of ActivateForm and cleared in its Finally, so it goes back to False even
    ''' when a step throws.
    ''' </summary>
    Private bprocessing As Boolean = False
    ''' <summary>
    ''' Stays True in this class, so every selection, including the one SetSelectedNode makes, loads
    ''' the selected presentation.
    ''' </summary>
    Private SelectNodeAfterTreeFill As Boolean = True
    ''' <summary>
    ''' Path of the presentation last loaded successfully; CopyPres reloads it at the end so the
    ''' viewer shows the tree selection again after the copy has replaced the workbook.
    ''' </summary>
    Private msCurrentFileName As String = String.Empty
#End Region

#Region " Public Property "
    ''' <summary>
    ''' Values are full file paths and become the tree nodes in dictionary enumeration order; the
    ''' integer keys are not read in this class.
    ''' </summary>
    Private _GalleryPresentaions As New Dictionary(Of Integer, String)
    Public Property GalleryPresentaions() As Dictionary(Of Integer, String)
        Get
            Return _GalleryPresentaions
        End Get
        Set(ByVal value As Dictionary(Of Integer, String))
            _GalleryPresentaions = value
        End Set
    End Property
#End Region

#Region " Constructor "

    ''' <summary>
    ''' Create an object of frmGalleryOpenPresentation
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub New()
        ' This call is required by the Windows Form Designer.
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' filePath names the presentation to preselect, and galleryPresentations becomes the source of
    ''' the tree.
    ''' </summary>
    Public Sub New(ByVal filePath As String, ByVal galleryPresentations As Dictionary(Of Integer, String))

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' For "Gallery\Sales.xls", Filename is "Sales.xls" and GalleryFolderPath is "Gallery".
        Filename = Path.GetFileName(filePath)
        GalleryFolderPath = Path.GetDirectoryName(filePath)
        _GalleryPresentaions = galleryPresentations
    End Sub

#End Region

#Region " Sub and Function "

    ''' <summary>
    ''' To activate presentation module screen, front form (frmMain) will call this function
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub ActivateForm()
        ' The order matters: CustomizeScreen hides the PowerPoint panel, FormatTree clears and
        ' sets up the tree, and only then does FillTree add nodes and select the first one, which
        ' loads its presentation.
        Try

            bprocessing = True

            CustomizeScreen()
            ApplyLanguageSettings()

            'Format Tree
            FormatTree()

            'Fill Tree
            FillTree()


            ' Until a presentation is shown the title uses gsFldrGall; ShowPresentation later
            ' replaces it with the folder of the loaded file.
            Me.Text = GetLngStringValue(GetLanguageFile(), "GALLERY") & " - " & gsFldrGall

            bprocessing = False

        Catch ex As Exception
            ShowErrorMessage(ex)
        Finally
            bprocessing = False
        End Try
    End Sub

    ''' <summary>
    ''' Load and apply screen wise properties
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub CustomizeScreen()
        Try
            'Set Splitters & Gradient effect for panels
            SetSplitters(Me)
            SetControlGradientEffect(pnlTreeTop, GRAD_EffectFor.BACKGROUND, Nothing)
            SetControlGradientEffect(pnlTreeGrad1, GRAD_EffectFor.BOTTOM_LINE1, Nothing)
            SetControlGradientEffect(pnlTreeGrad2, GRAD_EffectFor.BOTTOM_LINE2, Nothing)

            ' The form starts with the Excel panel filling the client area and the PowerPoint
            ' panel and splitter hidden.
            ShowHidePPTPanel(False)

        Catch ex As Exception
            ShowErrorMessage(ex)
        Finally
            bprocessing = False
        End Try
    End Sub

    ''' <summary>
    ''' Sets language wise corresponding name
    ''' </summary>
    ''' <remarks></remarks>
    Friend Sub ApplyLanguageSettings()

        'Create Language file Object
        Dim xmlDoc As Xml.XmlDocument = GetLanguageFile()

        'Declare a tooltip, used to add tooltips to controls
        Dim toolTip1 As New ToolTip

        ' The font is applied outside the Try, so a failure here reaches the caller, ActivateForm,
        ' which shows it.
        CommonUtility.ApplyFont(Me)

        ' Any exception in this block is ignored, and the Finally drops the local references
        ' either way.
        Try

            'Setting Mirrored Property for All Panels
            pnlFolders.Mirrored = gbRTL
            pnlExcel.Mirrored = gbRTL
            pnlPPT.Mirrored = gbRTL
            pnlTreeTop.Mirrored = gbRTL
            spltPPT.Mirrored = gbRTL

            Dim strHeader As String
            strHeader = "PRESENTATIONS"

            SetLabelPanel(lblPanTreeHeader, strHeader, "")

            'Apply Tooltips
            If toolTip1 Is Nothing Then
                toolTip1 = New ToolTip
            Else
                toolTip1.RemoveAll()
            End If

        Catch ex As Exception

        Finally

            toolTip1 = Nothing
            xmlDoc = Nothing

        End Try

    End Sub

    ''' <summary>
    ''' Clears the tree and sets its look; with lines hidden and an indent of 1, the gallery entries
    ''' show as a flat list, and the image list comes from the main form.
    ''' </summary>
    Private Sub FormatTree()
        With trvFolders
            .Nodes.Clear()
            .HideSelection = False
            .ImageList = goFrmMain.imgLst_16x16

            .HotTracking = True
            .FullRowSelect = True
            .LabelEdit = False
            .Cursor = Cursors.Hand
            .Indent = 1

            .ShowLines = False
            .ShowRootLines = False
        End With
    End Sub

    ''' <summary>
    ''' Fills one folder level from disk. It returns silently for a missing path, only expands a
    ''' parent that already has children so each folder is read once, and on a root call clears the
    ''' tree and closes the SpreadsheetGear workbook when Excel is not the chosen viewer.
    ''' </summary>
    Private Sub FillTree(ByVal sPath As String, ByVal oParentNode As TreeNode)
        Dim oNode As TreeNode
        Dim oListDirInfo As DirectoryInfo
        Dim oListFilesInfo As FileInfo
        If (Not Directory.Exists(sPath)) Then
            Exit Sub
        End If

        If (oParentNode IsNot Nothing) Then
            ' GetNodeCount(True) counts every descendant, so any nonzero count means this folder
            ' was filled before.
            If oParentNode.GetNodeCount(True) > 0 Then
                oParentNode.Expand()
                Exit Sub
            End If
        Else
            Me.trvFolders.Nodes.Clear()
            ''Used to close the workbook
            If Not goUserPreference.General.ShowExcel Then
                ' The control is locked while its workbook is closed, so it is not used from
                ' elsewhere during the change.
                moSpreadSheet.GetLock()
                If Not IsNothing(moSpreadSheet.ActiveWorkbook) Then
                    moSpreadSheet.ActiveWorkbook.Close()
                End If
                moSpreadSheet.ReleaseLock()
            End If
        End If

        Try
            For Each oListDirInfo In (New DirectoryInfo(sPath)).GetDirectories

                ' Do not show folders ending with xls
                If Not oListDirInfo.Name.EndsWith(".xls") Then

                    oNode = New TreeNode
                    oNode.Text = oListDirInfo.Name
                    oNode.Tag = oListDirInfo.FullName
                    oNode.ImageIndex = 15
                    oNode.SelectedImageIndex = 16

                    If oParentNode Is Nothing Then
                        trvFolders.Nodes.Add(oNode)
                    Else
                        oParentNode.Nodes.Add(oNode)
                    End If

                End If

            Next

            ' A three-letter extension pattern also matches longer extensions that begin with it,
            ' such as .xlsx.
            For Each oListFilesInfo In New DirectoryInfo(sPath).GetFiles("*.xls")
                oNode = New TreeNode
                oNode.Text = oListFilesInfo.Name
                oNode.Tag = oListFilesInfo.FullName
                oNode.ImageIndex = 24
                oNode.SelectedImageIndex = 24
                If oParentNode Is Nothing Then
                    trvFolders.Nodes.Add(oNode)
                Else
                    oParentNode.Nodes.Add(oNode)
                End If
            Next

            ' The parent is expanded after filling so its new children are visible at once.
            If oParentNode IsNot Nothing Then
                If oParentNode.GetNodeCount(True) > 0 Then
                    oParentNode.Expand()
                End If
            End If
        Catch ex As Exception
            ShowErrorMessage(ex)
        End Try

    End Sub

    ''' <summary>
    ''' Builds the tree from GalleryPresentaions rather than from disk: one top-level node per path,
    ''' with the path kept in Tag for AfterSelect. Any exception while filling or selecting is
    ''' ignored.
    ''' </summary>
    Private Sub FillTree()
        Me.trvFolders.Nodes.Clear()
        Dim oNode As TreeNode
        ''Used to close the workbook
        If Not goUserPreference.General.ShowExcel Then
            moSpreadSheet.GetLock()
            If Not IsNothing(moSpreadSheet.ActiveWorkbook) Then
                moSpreadSheet.ActiveWorkbook.Close()
            End If
            moSpreadSheet.ReleaseLock()
        End If

        Try
            For Each presentation As KeyValuePair(Of Int32, String) In GalleryPresentaions
                oNode = New TreeNode
                ' A value of "Gallery\Sales.xls" shows as "Sales".
                oNode.Text = Path.GetFileNameWithoutExtension(presentation.Value)
                oNode.Tag = presentation.Value
                trvFolders.Nodes.Add(oNode)
            Next

            ' Selecting the node raises AfterSelect, which loads the file; if no node matches,
            ' nothing is selected and no presentation is loaded.
            SetSelectedNode(Path.Combine(GalleryFolderPath, Filename))

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Compares presentationPath with the Tag of each top-level node only, which fits the flat list
    ''' FillTree() builds. Each match sets SelectedNode and so raises AfterSelect, and with
    ''' duplicate paths the last match stays selected.
    ''' </summary>
    Private Sub SetSelectedNode(ByVal presentationPath As String)
        ' The form is repainted before the selection below starts loading a workbook.
        Me.Refresh()
        For Each node As TreeNode In Me.trvFolders.Nodes
            If node.Tag = presentationPath Then
                Me.trvFolders.SelectedNode = node
            End If
        Next
    End Sub

#End Region

#Region " Control Events "

    ''' <summary>
    ''' Closes the open workbook and then the Excel application, passing the handle of the main
    ''' form's Excel panel, only when goExcel and its application both exist.
    ''' </summary>
    Private Sub frmOpenGalleryPresentation_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing

        If Not IsNothing(goExcel) AndAlso Not IsNothing(goExcel.ExcelApp) Then
            goExcel.CloseWorkbook()
            goExcel.CloseExcelApplication(goFrmMain.pnlExcelParent.Handle)
        End If

    End Sub

    ''' <summary>
    ''' The icon comes from the main form; ActivateForm then fills the list and preselects the
    ''' constructor's file.
    ''' </summary>
    Private Sub frmOpenGalleryPresentation_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Me.Icon = goFrmMain.Icon
        ActivateForm()

    End Sub

    ''' <summary>
    ''' Loads the file whose path is in the selected node's Tag. A failure only restores the cursor
    ''' here, since ShowPresentation reports its own errors.
    ''' </summary>
    Private Sub trvFolders_AfterSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles trvFolders.AfterSelect
        Try
            'Show Presentation
            If SelectNodeAfterTreeFill = True Then
                Dim oNode As TreeNode
                oNode = e.Node
                Me.Cursor = Cursors.WaitCursor
                ShowPresentation(CStr(oNode.Tag))
                Me.Cursor = Cursors.Default
            End If
        Catch ex As Exception
            Me.Cursor = Cursors.Default
        End Try
    End Sub

#End Region

#Region "Public Functions For Gallery "

    ''' <summary>
    ''' Works only when the Excel application already has at least one workbook open; it then splits
    ''' the form to show the PowerPoint panel, makes PowerPoint visible and copies the given file
    ''' into it.
    ''' </summary>
    Public Sub CopyPresentaionToPPT(ByVal PresentationPath As String)

        Me.Cursor = Cursors.WaitCursor

        If (Not (goExcel.ExcelApp.Workbooks.Count = 0)) Then
            If Not (ShowPPT()) Then Exit Sub
            ShowHidePPTPanel(True)
            pnlPPTApp.Visible = True
            moPPT.PowerPointApp.Visible = True


            CopyPres(PresentationPath)

            Me.Cursor = Cursors.Default
        End If

    End Sub

    ''' <summary>
    ''' To show presentation based on user selection node
    ''' </summary>
    ''' <param name="sFileName"></param>
    ''' <remarks></remarks>
    Public Sub ShowPresentation(ByVal sFileName As String)

        Try
            Me.Cursor = Cursors.WaitCursor


            Dim pptname As String = sFileName

            'Show excel presentation
            LoadPresentation(pptname)
            ' Recorded only after the load returns, so a failed load keeps the previous name.
            msCurrentFileName = sFileName
            txtWordControl.Visible = False
            SetLabelPanel(lblPanExlHeader, "", Path.GetFileName(sFileName))

            Me.Text = GetLngStringValue(GetLanguageFile(), "GALLERY") & " - " & Path.GetDirectoryName(sFileName)

        Catch ex As Exception
            ShowErrorMessage(ex)
        Finally
            Me.Cursor = Cursors.Default
        End Try
    End Sub


    ''' <summary>
    ''' Open a new excel/spreadsheet object and opens the specified presentation
    ''' </summary>
    ''' <param name="filename">Presentation Object</param>
    ''' <remarks></remarks>
    Private Sub LoadPresentation(ByVal filename As String)

        Dim prevCultureInfo As System.Globalization.CultureInfo = Thread.CurrentThread.CurrentCulture
        Dim cultureInfo As System.Globalization.CultureInfo = New System.Globalization.CultureInfo("en-US")
        Thread.CurrentThread.CurrentCulture = cultureInfo

        Try

            ' The user preference decides between the embedded Excel window and the
            ' SpreadsheetGear control.
            If goUserPreference.General.ShowExcel Then
                LoadExcel(filename)
            Else
                LoadSpreadsheetGear(filename)
            End If

        Catch ex As Exception
            Throw
        Finally
            Thread.CurrentThread.CurrentCulture = prevCultureInfo

        End Try
    End Sub

    ''' <summary>
    ''' Loads Excel Presentation object
    ''' </summary>
    ''' <param name="filename"></param>
    ''' <remarks></remarks>
    Private Sub LoadExcel(ByVal filename As String)
        Try
            Dim oResult
            If goExcel.ExcelApp.Visible Then goExcel.ExcelApp.Visible = False

            If Not (IsNothing(goExcel) OrElse IsNothing(goExcel.ExcelApp)) Then
                goExcel.CloseWorkbook()
            End If
            Try
                goExcel.SetExcelToForeground()
                oResult = goExcel.ExcelApp.Workbooks.Open(filename)

                ' The panel's handle is passed as a 32-bit integer.
                goExcel.SetParent(pnlExlApp.Handle.ToInt32)

                ' Excel is sized once while hidden and again after both the panel and Excel are
                ' visible, with the two flags swapped.
                goExcel.SetAppSize(pnlExlApp, False, True)

                If Not pnlExlApp.Visible Then pnlExlApp.Visible = True
                If Not goExcel.ExcelApp.Visible Then goExcel.ExcelApp.Visible = True
                goExcel.SetAppSize(pnlExlApp, True, False)
            Catch ex As Exception
                ' Any failure from foregrounding to sizing, a missing or unreadable file included,
                ' produces this same message.
                MessageBoxControl.ShowMsg(DIMessage.E_EXCEL_NOT_INSTALLED, Msg_IconType.ICON_ERROR, Msg_ButtonType.BUTTON_OK)
            End Try
        Catch ex As Exception
            ShowErrorMessage(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Loads Spreadsheetgear object
    ''' </summary>
    ''' <param name="filename"></param>
    ''' <remarks></remarks>
    Private Sub LoadSpreadsheetGear(ByVal filename As String)
        moSpreadSheet.GetLock()
        Try
            If Not IsNothing(moSpreadSheet.ActiveWorkbook) Then
                moSpreadSheet.ActiveWorkbook.Close()
            End If
            moSpreadSheet.Visible = True
            moSpreadSheet.ActiveWorkbook = SpreadsheetGear.Factory.GetWorkbook(filename)
            moSpreadSheet.ActiveWorkbook.DisplayDrawingObjects = SpreadsheetGear.DisplayDrawingObjects.DisplayShapes
        Finally
            moSpreadSheet.ReleaseLock()
        End Try
    End Sub

    ''' <summary>
    ''' For a name ending in ".xls" in any case, hides Excel and closes every open workbook with its
    ''' changes saved; all exceptions are ignored.
    ''' </summary>
    Private Sub CloseWorkbook(ByVal ExlFile As String)
        Try
            If ExlFile.ToLower.EndsWith(".xls") Then

                If Not (goExcel Is Nothing OrElse goExcel.ExcelApp Is Nothing) Then
                    goExcel.ExcelApp.Visible = False

                    For Each wbookObj In goExcel.ExcelApp.Workbooks
                        wbookObj.Close(SaveChanges:=True)
                    Next

                Else
                    goExcel.CloseWorkbook()
                End If
            End If
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Enable/Disable Ppt panels
    ''' </summary>
    ''' <param name="bMode"></param>
    ''' <remarks></remarks>
    Private Sub ShowHidePPTPanel(ByVal bMode As Boolean)
        If bMode Then
            pnlExcel.Dock = DockStyle.Left
            pnlExcel.Width = Me.Width / 3
            pnlPPT.Dock = DockStyle.Fill
        Else
            pnlExcel.Dock = DockStyle.Fill
        End If

        pnlPPT.Visible = bMode
        spltPPT.Visible = bMode

    End Sub

    ''' <summary>
    ''' Used to switch to PPT panel
    ''' </summary>
    ''' <remarks></remarks>
    Private Function ShowPPT() As Boolean

    End Function

    ''' <summary>
    ''' When presentations exist and PowerPoint is hidden, it closes moPPT, calls ShowPPT and
    ''' appends a slide; when PowerPoint is visible it takes the active presentation; with none open
    ''' it adds a new presentation with a window. Exceptions are ignored.
    ''' </summary>
    Private Sub CreateNewPresentation()
        Try
            If moPPT.PowerPointApp.Presentations.Count > 0 Then
                If moPPT.PowerPointApp.Visible = 0 Then
                    moPPT.Close()
                    If Not (ShowPPT()) Then
                        Exit Sub
                    End If

                    Dim UBSlides As Object = mPptPresentation.Slides.Add(mPptPresentation.Slides.Count + 1, 12)
                Else
                    mPptPresentation = moPPT.PowerPointApp.ActivePresentation
                End If
            Else
                mPptPresentation = moPPT.PowerPointApp.Presentations.Add(True)
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Closes the current Excel workbook, then for an .xls path loads it, copies content according
    ''' to its presentation type and pastes it into PowerPoint. It closes the workbook again and
    ''' reloads msCurrentFileName, which also happens for paths that are not .xls.
    ''' </summary>
    Private Sub CopyPres(ByVal SelectedPresentation As String)
        Try
            If Not (IsNothing(goExcel) OrElse IsNothing(goExcel.ExcelApp)) Then
                goExcel.CloseWorkbook()
            End If

            Dim iNoOfShapes As Integer
            Dim iCount As Integer

            ' The path is lowercased first, so ".XLS" is accepted as well.
            If SelectedPresentation.ToLower.EndsWith(".xls") Then


                If Len(Trim(SelectedPresentation)) > 0 Then
                    'Show excel presentation
                    LoadPresentation(SelectedPresentation)

                    ' The type comes from Presentation.GetPresentationType for this path and picks
                    ' one of the copy branches below.
                    Dim presentationType As Presentation.PresentationType = Presentation.GetPresentationType(SelectedPresentation)

                    Select Case presentationType

                        Case Presentation.PresentationType.CHART

                            Try
                                ' If no chart is active but the sheet holds embedded charts, the
                                ' first one is activated so its chart area can be copied.
                                If goExcel.ExcelApp.ActiveChart Is Nothing And goExcel.ExcelApp.ActiveSheet.chartobjects.count > 0 Then
                                    goExcel.ExcelApp.ActiveSheet.chartObjects(1).activate()
                                End If
                                If Not goExcel.ExcelApp.ActiveChart Is Nothing Then

                                    goExcel.ExcelApp.ActiveChart.ChartArea.Select()
                                    ' The chart area goes to the clipboard and is pasted onto a
                                    ' new slide.
                                    goExcel.ExcelApp.ActiveChart.ChartArea.Copy()

                                    InsertSlide_PasteClipboard()

                                End If
                            Catch ex As Exception
                                ShowErrorMessage(ex)
                                ' Returning here skips both closing the workbook and reloading the
                                ' current file.
                                Exit Sub
                            End Try

                        ' The used range of the first worksheet is copied and pasted onto one new
                        ' slide.
                        Case Presentation.PresentationType.TABLE
                            ' Copy Presentation
                            SelectAllOnSheet()

                            'Paste clipboard
                            InsertSlide_PasteClipboard()

                        ' Copies shapes by the names "Picture 1" to "Picture n", where n is the
                        ' shape count; the first is pasted onto a new slide and the rest onto that
                        ' same last slide. With 3 shapes, one slide gets all three. If a name is
                        ' missing, the Catch reports it and the remaining pictures are not copied.
                        Case Presentation.PresentationType.DOC
                            Try

                                iNoOfShapes = goExcel.ExcelApp.ActiveSheet.Shapes.count

                                For iCount = 1 To iNoOfShapes

                                    goExcel.ExcelApp.ActiveSheet.Shapes("Picture " & iCount).Select()
                                    goExcel.ExcelApp.Selection.Copy()
                                    If iCount = 1 Then

                                        InsertSlide_PasteClipboard()

                                    Else

                                        InsertSlide_PasteClipboard(False)

                                    End If

                                Next

                            Catch ex As Exception

                                ShowErrorMessage(ex)

                            End Try

                        ' The same copy as TABLE, but errors are reported inside this branch.
                        Case Presentation.PresentationType.UNKNOWN


                            Try

                                SelectAllOnSheet()
                                InsertSlide_PasteClipboard()

                            Catch ex As Exception

                                ShowErrorMessage(ex)

                            End Try

                    End Select

                    ' The workbook is closed before the current file is reloaded below.
                    If Not (IsNothing(goExcel) OrElse IsNothing(goExcel.ExcelApp)) Then
                        goExcel.CloseWorkbook()
                    End If

                End If
            End If

            ' Reloads the presentation selected in the tree, so the viewer goes back to it after
            ' the copy.
            ShowPresentation(msCurrentFileName)

        Catch ex As Exception
            ShowErrorMessage(ex)
        End Try

    End Sub

    ''' <summary>
    ''' To paste Clipboard text
    ''' </summary>
    ''' <param name="bNewSlide">Set insert as new slide</param>
    ''' <remarks></remarks>
    Private Sub InsertSlide_PasteClipboard(Optional ByVal bNewSlide As Boolean = True)
        Try
            ' Visible is read late-bound and compared with 0, which means hidden; in that case
            ' moPPT is closed and ShowPPT must succeed before anything is pasted.
            If moPPT.PowerPointApp.Visible = 0 Then
                moPPT.Close()
                If Not (ShowPPT()) Then
                    Exit Sub
                End If
            Else
                If (moPPT.PowerPointApp.Presentations.Count > 0) Then
                    mPptPresentation = moPPT.PowerPointApp.ActivePresentation
                Else
                    ' No presentation is open here, so CreateNewPresentation takes its branch that
                    ' adds one.
                    CreateNewPresentation()
                End If
            End If

            If bNewSlide Then
                ' Count + 1 appends the slide after the current last one.
                Dim UBSlides As Object = mPptPresentation.Slides.Add(mPptPresentation.Slides.Count + 1, 12)
            End If

            moPPT.PowerPointApp.ActiveWindow.View.GotoSlide(mPptPresentation.Slides.Count)
            moPPT.PowerPointApp.ActiveWindow.View.Paste()
            moPPT.PowerPointApp.Visible = True
            ' Clear the contents of the clipboard set earlier for the paste.
            Clipboard.SetDataObject(New DataObject(""))
        Catch ex As Exception
            ShowErrorMessage(ex)
        End Try
    End Sub

    ''' <summary>
    ''' To Select all items present on specific sheet
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub SelectAllOnSheet()
        Try
            Dim splitArray() As String
            Dim XlRowStart, XlColEnd As String
            Dim RangeStart As String

            goExcel.ExcelApp.Worksheets.Item(1).Select()


            ' A backward search for "*" by columns stops on a cell in the rightmost used column,
            ' and its address looks like "$F$9".
            RangeStart = goExcel.ExcelApp.ActiveSheet.Cells.Find(What:="*", SearchDirection:=Excel.XlSearchDirection.xlPrevious, Searchorder:=Excel.XlSearchOrder.xlByColumns).Rows.Address

            splitArray = Split(RangeStart, "$")
            XlRowStart = splitArray(1)

            ' This searches again by rows and keeps element 2, the row number of the last used
            ' row. "$D$12" gives "12", so RangeStart is rebuilt from the column and row found.
            RangeStart = goExcel.ExcelApp.ActiveSheet.Cells.Find(What:="*", SearchDirection:=Excel.XlSearchDirection.xlPrevious, Searchorder:=Excel.XlSearchOrder.xlByRows).Rows.Address
            splitArray = Split(RangeStart, "$")
            XlColEnd = splitArray(2)

            RangeStart = "$" & XlRowStart & "$" & XlColEnd

            'Select range
            goExcel.ExcelApp.ActiveSheet.Range(goExcel.ExcelApp.ActiveSheet.Cells(1, 1), RangeStart).Select()

            ' The copied range stays on the clipboard for InsertSlide_PasteClipboard to paste.
            goExcel.ExcelApp.Selection.Copy()
        Catch ex As Exception
            ShowErrorMessage(ex)
        End Try
    End Sub

#End Region

    ''' <summary>
    ''' Paints the splitter with the shared gradient style, using this paint event's graphics.
    ''' </summary>
    Private Sub RtlSplitter1_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles RtlSplitter1.Paint
        SetControlGradientEffect(sender, GRAD_EffectFor.BARS, e)
    End Sub

    ''' <summary>
    ''' Resizes the embedded Excel window to pnlExlApp only when Excel is the chosen viewer, and
    ''' returns at once when goExcel does not exist.
    ''' </summary>
    Private Sub frmGalleryOpenPresentation_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        If IsNothing(goExcel) Then Return
        If goUserPreference.General.ShowExcel Then
            goExcel.SetAppSize(pnlExlApp, False, True)
        End If
    End Sub

End Class
