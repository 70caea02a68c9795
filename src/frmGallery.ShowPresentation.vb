' Shows spreadsheet presentations inside the gallery form and finds them through folder scans and
' database searches. ShowPresentation checks the file and calls LoadPresentation. LoadPresentation
' switches the thread culture to en-US and uses the ShowExcel preference to choose an embedded
' Excel instance (LoadExcel) or the SpreadsheetGear control (LoadSpreadsheetGear). PerformSearch
' runs the business-layer gallery search, reads its XML into a DataSet and either passes the
' tables to UpdateSearchResult or resets the counts and the view. LoadGalleryCombo binds the
' galleries plus an "ALL" entry with id -1 and sets LastUsedGalleryId, which later searches and
' counts read.
Imports System.IO
Imports System.Globalization
Imports System.Threading
Imports GaltaRio.Lib.DI_LibBAL
Imports GaltaRio.Lib.DI_LibBAL.Utility
Imports GaltaRio.Lib.DI_LibBAL.UI.Presentations.Gallery.Search.Search.GallerySearch
Imports XPCommonControls
Imports GaltaRio.UC.DI_UCMessageBoxControl
Imports Microsoft.Office.Core

Partial Public Class frmGallery
    Inherits GaltaRio.UC.DI_UCRTLControl.RTLForm


    '**********************************************************************
    '   Declaration of variable
    '**********************************************************************

    ''Declare to perform search if search tex is empty

    ''tell if gallery is changed by user


    Private Sub SelectAllOnSheet()

        ' Selects the block from A1 to the last used row and column of the first worksheet and
        ' copies it to the clipboard.
        Try
            Dim lsRow As String
            Dim lsCol As String

            ' Worksheets is 1-based, so index 1 is the first sheet.
            goExcel.ExcelApp.Worksheets(1).Select()

            'Find the last non-blank cell in column A(1) 
            With goExcel.ExcelApp.ActiveWorkbook.ActiveSheet.Cells.Find(What:="*", After:=goExcel.ExcelApp.ActiveWorkbook.ActiveSheet.Range("A1"), LookIn:=Excel.XlFindLookIn.xlValues, LookAt:=Excel.XlLookAt.xlPart, SearchOrder:=Excel.XlSearchOrder.xlByRows, SearchDirection:=Excel.XlSearchDirection.xlPrevious)
                ' Searching "*" backwards from A1 wraps to the end of the sheet, so by rows this
                ' gives the last row holding any value anywhere on the sheet. On a sheet with no
                ' values Find returns Nothing, reading .Row throws, and the Catch shows the error.
                lsRow = .Row
            End With

            'Find the last non-blank cell in Row 1 
            With goExcel.ExcelApp.ActiveWorkbook.ActiveSheet.Cells.Find(What:="*", After:=goExcel.ExcelApp.ActiveWorkbook.ActiveSheet.Range("A1"), LookIn:=Excel.XlFindLookIn.xlValues, LookAt:=Excel.XlLookAt.xlPart, SearchOrder:=Excel.XlSearchOrder.xlByColumns, SearchDirection:=Excel.XlSearchDirection.xlPrevious)
                ' The same backward search by columns gives the last used column, e.g. values in
                ' B3 and D2 give row 3 and column 4.
                lsCol = .Column
            End With

            ' The row and column were kept as strings and are converted back here, so the example
            ' above selects A1:D3.
            goExcel.ExcelApp.ActiveSheet.Range(goExcel.ExcelApp.ActiveSheet.Cells(1, 1), goExcel.ExcelApp.ActiveSheet.Cells(Convert.ToInt32(lsRow), Convert.ToInt32(lsCol))).Select()
            goExcel.ExcelApp.Selection.Copy()

        Catch ex As Exception
            ShowErrorMessage(ex)
        End Try

    End Sub


#Region "Show Presentation"

    ''' <summary>
    ''' Loads a presentation only if the file exists and its name ends with ".xls". The comparison
    ''' is case-sensitive, so ".XLS" names are skipped. The wait cursor is reset in Finally on every
    ''' path.
    ''' </summary>
    Public Sub ShowPresentation(ByVal sFileName As String)

        Try

            Me.Cursor = Cursors.WaitCursor

            ' Stored before the checks, so it holds the requested name even when nothing is
            ' loaded.
            msCurrentFileName = sFileName

            If File.Exists(msCurrentFileName) AndAlso msCurrentFileName.EndsWith(".xls") Then

                LoadPresentation(msCurrentFileName)
                ' The header shows only the file name, not the folder.
                SetLabelPanel(lblPanExlHeader, "", System.IO.Path.GetFileName(sFileName))
                Me.Text = "di Gallery"

            End If

        Catch ex As Exception

            ShowErrorMessage(ex)

        Finally

            Me.Cursor = Cursors.Default

        End Try

    End Sub


    Private Sub LoadPresentation(ByVal filename As String)

        ' Keeps the caller's culture so the Finally can restore it even when loading fails.
        Dim CurrentCulture As Globalization.CultureInfo = Thread.CurrentThread.CurrentCulture
        ' Both loaders run under en-US.
        Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("en-US")

        Try
            ' The user preference chooses between automating Excel and the in-process
            ' SpreadsheetGear control.
            If goUserPreference.General.ShowExcel = True Then
                LoadExcel(filename)
            Else
                LoadSpreadsheetGear(filename)
            End If

        Catch ex As Exception
            ShowErrorMessage(ex)
        Finally

            Thread.CurrentThread.CurrentCulture = CurrentCulture

        End Try

    End Sub


    ''' <summary>
    ''' Replaces the workbook shown in the embedded Excel window with the given file.
    ''' </summary>
    Private Sub LoadExcel(ByVal filename As String)

        Dim objexcelworkbook As Object

        Try

            ' Excel is hidden while the workbook is swapped and shown again after it is
            ' re-parented.
            If goExcel.ExcelApp.Visible = True Then
                goExcel.ExcelApp.Visible = False
            End If

            ' Any open workbook is closed first, so one presentation is open at a time.
            If Not IsNothing(goExcel) AndAlso Not IsNothing(goExcel.ExcelApp) AndAlso goExcel.ExcelApp.Workbooks.Count > 0 Then
                goExcel.CloseWorkbook()
            End If

            ' An open failure gets the "open or blocked" information message, not the generic
            ' error dialog.
            Try
                goExcel.SetExcelToForeground()
                objexcelworkbook = goExcel.ExcelApp.Workbooks.Open(Filename:=filename)
                ' Re-parents Excel's window into pnlExlApp so it draws inside the form.
                goExcel.SetParent(pnlExlApp.Handle.ToInt32)
                goExcel.SetAppSize(pnlExlApp, False, True)

                If pnlExlApp.Visible = False Then
                    pnlExlApp.Visible = True
                End If

                If goExcel.ExcelApp.Visible = False Then
                    goExcel.ExcelApp.Visible = True
                End If

                ' Sized again after the panel and Excel become visible.
                goExcel.SetAppSize(pnlExlApp, False, True)

            Catch ex1 As Exception
                MessageBoxControl.ShowMsg(DIMessage.Presentation_is_either_open_or_blocked, Msg_IconType.Msg_Icon_Information, Msg_ButtonType.Msg_Button_OK)
            End Try

        Catch ex As Exception
            ShowErrorMessage(ex)
        End Try

    End Sub

    ''' <summary>
    ''' The control's lock is held for the whole swap and released in Finally, even if opening
    ''' throws.
    ''' </summary>
    Private Sub LoadSpreadsheetGear(ByVal filename As String)
        moSpreadSheet.GetLock()
        Try
        ' The previous workbook is closed before the new one is assigned.
        If Not IsNothing(moSpreadSheet.ActiveWorkbook) Then
            moSpreadSheet.ActiveWorkbook.Close()

        End If
        pnlExlApp.Visible = True
        moSpreadSheet.Visible = True
        moSpreadSheet.BringToFront()

        moSpreadSheet.ActiveWorkbook = SpreadsheetGear.Factory.GetWorkbook(filename)
        ' Makes shapes on the sheets visible.
        moSpreadSheet.ActiveWorkbook.DisplayDrawingObjects = SpreadsheetGear.DisplayDrawingObjects.DisplayShapes
        Finally
            moSpreadSheet.ReleaseLock()
        End Try
    End Sub

#End Region

    ''' <summary>
    ''' Recursively lists presentations whose names contain the search text. Subfolders are handled
    ''' first, then the files in sPath. Each match becomes a root node of trvFolders, so the tree
    ''' stays flat. Errors are swallowed, so unreadable folders are skipped silently.
    ''' </summary>
    Private Sub SearchFolder(ByVal sPath As String, ByVal sSearchText As String)

        Try
            For Each dirsub As DirectoryInfo In New DirectoryInfo(sPath).GetDirectories()
                SearchFolder(dirsub.FullName, sSearchText)
            Next
        Catch ex As Exception
        End Try

        Try

            ' A three-letter extension in a .NET search pattern also matches longer extensions
            ' such as ".xlsx".
            For Each file As FileInfo In New DirectoryInfo(sPath).GetFiles("*" & sSearchText & "*.xls")
                Dim NewNode As New TreeNode()
                NewNode.Text = file.Name
                ' The Tag holds the full path, which trvFolders_AfterSelect passes to
                ' ShowPresentation.
                NewNode.Tag = file.FullName
                NewNode.ImageIndex = 3
                trvFolders.Nodes.Add(NewNode)
            Next

        Catch ex As Exception
        End Try

    End Sub


    ''' <summary>
    ''' Resizes only in Excel mode and only when the Excel wrapper exists.
    ''' </summary>
    Private Sub ResizeExcelApp()

        If goUserPreference.General.ShowExcel = True Then
            If goExcel Is Nothing Then
                Exit Sub
            End If

            goExcel.SetAppSize(pnlExlApp, False, True)
        End If

    End Sub

    Private Sub ResizePPTApp()

        If Not moPPT Is Nothing Then
            ' Re-parents the PowerPoint window before sizing it to pnlPPTApp.
            moPPT.SetParent(pnlPPTApp.Handle.ToInt32)
            moPPT.SetAppSize(pnlPPTApp, False, True)
        End If

    End Sub

    Private Sub trvFolders_AfterSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles trvFolders.AfterSelect

        Try

            ' Selections are ignored unless SelectNodeAfterTreeFill is set.
            If SelectNodeAfterTreeFill = True Then

                Me.Cursor = Cursors.WaitCursor


                Dim node As TreeNode = e.Node

                DocumentName = node.Tag
                ShowPresentation(node.Tag)

            End If

        Catch ex As Exception
            ' Exceptions are not reported. Only the cursor is reset.
            Me.Cursor = Cursors.Default
        End Try

        Me.Cursor = Cursors.Default
        ' Gives focus back to the form after the embedded window was shown.
        Me.Activate()

    End Sub


    ''' <summary>
    ''' Manages the searching of presentations. Shows the searched presentations in the gallery control.
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub PerformSearch()

        ' Searches the trimmed text with an empty condition.
        PerformSearch(searchControl.SearchText.Trim, "")

    End Sub

    ''' <summary>
    ''' Manages the searching of presentations. Shows the searched presentations in the gallery control.
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub PerformSearch(ByVal searchText As String, ByVal searchCondition As String)

        Dim DTSearchResults As DataSet
        Dim dtEndTime As DateTime
        Dim sSearchResult As String = String.Empty
        Dim dtStartTime As DateTime

        Dim Xmltextreader As Xml.XmlTextReader

        Dim bIsSearchMatched As Boolean

        Dim ts As TimeSpan

        Try

            ' Searches only when there is text or a gallery change asks for one. Otherwise
            ' sSearchResult stays empty and the "no results" branch runs.
            bIsSearchMatched = Not String.IsNullOrEmpty(searchText) _
                               Or bSearchOnGalleryChange

            If bIsSearchMatched = True Then

                BALGallerySearch = New UI.Presentations.Gallery.Search.Search.GallerySearch(Me.GalleryDatabashPath)

                'get the start time of the search
                dtStartTime = Now
                sSearchResult = BALGallerySearch.StartGallerySearch(searchText, searchCondition, GallerySearchType, LastUsedGalleryId)

                'get the end time of the search
                dtEndTime = Now
                ts = dtEndTime - dtStartTime

                ' Elapsed time in seconds, e.g. 1500 ms gives 1.5.
                SearchTimeSpan = ts.TotalMilliseconds / 1000

            End If

            If String.IsNullOrEmpty(sSearchResult) = False Then

                DTSearchResults = New DataSet()
                ' Parses the result string as an XML document. A null XmlResolver stops external
                ' resources from being resolved.
                Xmltextreader = New Xml.XmlTextReader(sSearchResult, Xml.XmlNodeType.Document, Nothing)
                Xmltextreader.XmlResolver = Nothing

                DTSearchResults.ReadXml(Xmltextreader)

                'Gallery level Search
                If DTSearchResults.Tables.Count > 0 Then

                    ' Any result with at least one table goes to UpdateSearchResult.
                    UpdateSearchResult(DTSearchResults)
                    goWaitControl.HideWaitAnimator()

                Else

                    goWaitControl.HideWaitAnimator()

                    ' No message is shown when the search text was empty or the gallery changed.
                    ' The time is zeroed instead.
                    If (String.IsNullOrEmpty(searchText) = True) Or (bGalleryChanged = True) Then
                        SearchTimeSpan = 0.0

                    Else
                        searchControl.HideProcessingImage()
                        MessageBoxControl.ShowMsg(DIMessage.Nossearchresultsfound, Msg_IconType.Msg_Icon_Information, Msg_ButtonType.Msg_Button_OK)
                    End If

                    ' With no matches, the count is zeroed, the total is taken from the current
                    ' gallery, and the presentation list is cleared before the view is refreshed.
                    SearchResultCount = 0

                    TotalPresentations = BALGallerySearch.GetPresentaionCount(LastUsedGalleryId)
                    SetSearchResult()
                    GalleryPresentaions.Clear()
                    RefreshView()

                End If

                ' The reader is closed only on this path.
                Xmltextreader.Close()

                Xmltextreader = Nothing
                DTSearchResults = Nothing

            Else
                goWaitControl.HideWaitAnimator()
                searchControl.HideProcessingImage()
                MessageBoxControl.ShowMsg(DIMessage.Nossearchresultsfound, Msg_IconType.Msg_Icon_Information, Msg_ButtonType.Msg_Button_OK)

            End If


        Catch ex As Exception
            ' Both busy indicators are hidden before the error is shown.
            goWaitControl.HideWaitAnimator()
            searchControl.HideProcessingImage()
            ShowErrorMessage(ex)
        End Try

    End Sub

#Region " Gallery Combo handling "
    ''' <summary>
    ''' Updates the presentation data with the check that the preentation if deleted from disk manualy or not.
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub UpdatePresCountByChkingExistance(ByVal galleryPath As String, ByVal dibookPresCount As Integer)


        ' Gives a missing gallery folder zero presentations.
        If IO.Directory.Exists(galleryPath) = False Then
            'If the gallery does not exists the presentation are counted as zero.
            TotalPresentations = 0

        Else
            'else search for the total presentation in the folder count
            Dim itotalFiles As Integer

            Dim diDirectory As New DirectoryInfo(galleryPath)

            ' Uses the same ".xls" pattern as SearchFolder, so ".xlsx" files count too.
            itotalFiles = diDirectory.GetFiles("*.xls").Length

            ' Can only lower the total. E.g. a total of 10 with 6 files and 2 dibook presentations
            ' becomes 8, while 12 leaves it at 10.
            If (itotalFiles + dibookPresCount < TotalPresentations) Then
                TotalPresentations = itotalFiles + dibookPresCount

            End If
        End If

    End Sub

    ''' <summary>
    ''' Loads the gallery combo with the data from database.
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub LoadGalleryCombo()

        Dim dtGallery As DataTable
        Dim drNewRow As DataRow
        Dim bIsLastUsedGalleyAvailable As Boolean = True

        ' The search object is created on first use.
        If IsNothing(BALGallerySearch) Then
            BALGallerySearch = New UI.Presentations.Gallery.Search.Search.GallerySearch(Me.GalleryDatabashPath)
        End If

        Try

            dtGallery = BALGallerySearch.GetAllGalleryFromDB

            ' Adds the "ALL" entry with id -1, which is not marked last used. It sits after the
            ' database rows.
            drNewRow = dtGallery.NewRow
            drNewRow(0) = -1
            drNewRow(1) = DILanguage.GetLanguageString("ALL")
            drNewRow(2) = False
            dtGallery.Rows.Add(drNewRow)

            cboGallery.ValueMember = "GalleryFolderNId"
            cboGallery.DisplayMember = "GalleryFolder"
            cboGallery.DataSource = dtGallery

            ' The last-used gallery is restored unless both the wizard mode and its pending
            ' handling are set.
            If (Not gbDIWizardMode) Or (Not bDIWizardModeHandlingRequired) Then

                For Each drGallery As DataRow In dtGallery.Rows
                    ' The first row flagged LastUsed is selected. bIsLastUsedGalleyAvailable stays
                    ' True when no row is flagged.
                    If Not IsDBNull(drGallery("LastUsed")) AndAlso drGallery("LastUsed") = True Then
                        'Show the Gallery Which was shown in last application run
                        cboGallery.SelectedValue = drGallery("GalleryfolderNid")
                        bIsLastUsedGalleyAvailable = False
                        Exit For
                    End If

                Next

                'If the last used gallery is not available show ALL gallery
                If bIsLastUsedGalleyAvailable Then
                    ' Falls back to "ALL" when no gallery is flagged.
                    cboGallery.SelectedValue = -1
                End If

                'last used gallery
                LastUsedGalleryId = Convert.ToInt32(cboGallery.SelectedValue)

            Else
                If gbDIWizardMode Then
                    ' The wizard-mode handling applies once, so the next load restores the
                    ' last-used gallery.
                    bDIWizardModeHandlingRequired = False
                End If

                'All Gallery 
                cboGallery.SelectedValue = -1
                ' Searches then cover all galleries.
                LastUsedGalleryId = -1
            End If

            'load the gallery explorer control with the gallery information
            LoadGalleryExplorer()

        Catch ex As Exception
            ShowErrorMessage(ex)
        End Try

    End Sub

#End Region

End Class
