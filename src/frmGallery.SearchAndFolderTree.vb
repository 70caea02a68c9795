' Part of the gallery form: it turns search results into the set of gallery presentation paths,
' lists a gallery folder in the tree, builds and applies a workbook colour palette from a table
' presentation's template, and sets language and right-to-left layout. Search methods parse an XML
' string into a DataSet, keep only items that still exist on disk, and store them in
' GalleryPresentaions; SearchResultCount, taken from that set, then decides which toolbar buttons
' are enabled. ActivateForm fixes the start-up order: screen layout, toolbar load, language
' settings, then FormatTree, which clears the tree before FillTree fills it level by level.
' Closing the open workbook uses one of two paths, chosen by the ShowExcel preference.
#Region "Option Statements"

Option Explicit On

#End Region

#Region "Imports Statements"

Imports System.IO


Imports SpreadsheetGear.Shapes

Imports Infragistics.Win.UltraWinToolbars
Imports System.Drawing.Imaging

Imports Infragistics.Win.UltraWinGrid

Imports GaltaRio.Lib.DI_LibBAL
Imports GaltaRio.Lib.DI_LibBAL.Utility
Imports GaltaRio.Lib.DI_LibBAL.UI
Imports GaltaRio.Lib.DI_LibBAL.UI.Presentations
Imports GaltaRio.Lib.DI_LibBAL.UI.Presentations.Table

Imports GaltaRio.Lib.DI_LibExcel
Imports GaltaRio.Lib.DI_LibDAL.Connection

Imports System.Xml

#End Region

Partial Public Class frmGallery
    Inherits UC.DI_UCRTLControl.RTLForm

#Region "Gallery Search Library Details"

    ''' <summary>
    ''' Parses the search result XML into a DataSet; a null or empty string returns a DataSet with
    ''' no tables, so callers that index tables must allow for that.
    ''' </summary>
    Private Function GetDatasetFromSearchResult(ByVal searchResultFromDB As String) As DataSet

        Dim dataset As New DataSet

        If Not String.IsNullOrEmpty(searchResultFromDB) Then

            ' This constructor overload reads the string itself as XML content, not as a file name
            ' or URI.
            Dim xmlreader As New XmlTextReader(searchResultFromDB, XmlNodeType.Document, Nothing)
            ' With no resolver, ReadXml cannot fetch external entities or DTDs that the XML refers
            ' to.
            xmlreader.XmlResolver = Nothing
            ' With no schema set on the DataSet, ReadXml infers the tables, columns and relations
            ' from the XML's elements.
            dataset.ReadXml(xmlreader)

        End If

        Return dataset

    End Function

    ''' <summary>
    ''' Rebuilds GalleryPresentaions from positional columns: in table 0, column 0 is the id, column
    ''' 1 the name without extension and column 3 the gallery id; in table 1, column 1 is the
    ''' gallery folder. Every gallery id in table 0 needs a matching row in table 1, or Item(0)
    ''' fails.
    ''' </summary>
    Private Sub UpdateGalleryPresentationsFromSearchResult(ByVal resultDataset As DataSet)
        Dim iLastGalleryId As Integer = Nothing
        Dim sLastPath As String = String.Empty
        Dim relation As String = "GalleryId"
        Dim dtView As DataView
        Dim dtrow As DataRow
        GalleryPresentaions.Clear()

        ' The DefaultView is reused for every lookup; only its RowFilter changes.
        dtView = resultDataset.Tables(1).DefaultView
        Dim count As Integer = 1
        For Each dtrow In resultDataset.Tables(0).Rows

            ' The folder lookup runs only when the gallery id changes, so rows with ids 5, 5, 7
            ' filter the view twice, not three times.
            If Not String.Equals(iLastGalleryId.ToString, dtrow(3).ToString) Then
                iLastGalleryId = Convert.ToInt32(dtrow(3))

                ' Builds a filter such as "GalleryId= 7"; the first matching row supplies that
                ' gallery's folder.
                dtView.RowFilter = relation + "= " + CStr(iLastGalleryId)

                sLastPath = CStr(dtView.Item(0).Item(1).ToString)
            End If
            ' ".xls" is appended to the stored name, and only files that exist are added; missing
            ' files are skipped without any message.
            If File.Exists(Path.Combine(sLastPath, dtrow(1).ToString + ".xls")) Then
                GalleryPresentaions.Add(Convert.ToInt32(dtrow(0)), Path.Combine(sLastPath, dtrow(1).ToString + ".xls"))
                count += 1
            End If

        Next
    End Sub

    Public Property DocumentName() As String
        Get
            Return _DocumentName
        End Get
        Set(ByVal value As String)
            _DocumentName = value
        End Set
    End Property

#End Region

#Region "Copy Spreadsheetgear objects from presentation"

    Private Sub CopySpreadsheetGearObjects(ByVal presentationPath As String)

    End Sub

#End Region

#Region "ColorPallete"

    ''' <summary>
    ''' Builds a palette of 22 fixed colours, a fore and back colour for each of 11 template
    ''' sections in a fixed order, followed by one colour per break of the first theme when AddColor
    ''' is set.
    ''' </summary>
    Private Function GetColorPelette(ByVal tablePresentation As TablePresentation) As Color()

        Dim ColorPelatte As Color()
        'Total default Colors+number of Breaks defined 
        Dim iColorCount As Integer = 22
        Dim iBreakCount As Integer

        If tablePresentation.AddColor Then
            ' Example: with AddColor set and BreakCount 5, the array holds 27 colours.
            iColorCount += tablePresentation.Themes(0).BreakCount
        End If
        ' ReDim takes an upper bound, so iColorCount - 1 gives exactly iColorCount slots.
        ReDim ColorPelatte(iColorCount - 1)

        'reset Indexes
        ColorPelatte(0) = tablePresentation.TemplateStyle.TitleSetting.FontTemplate.ForeColor

        ColorPelatte(1) = tablePresentation.TemplateStyle.TitleSetting.FontTemplate.BackColor

        ColorPelatte(2) = tablePresentation.TemplateStyle.SubTitleSetting.FontTemplate.ForeColor

        ColorPelatte(3) = tablePresentation.TemplateStyle.SubTitleSetting.FontTemplate.BackColor

        ColorPelatte(4) = tablePresentation.TemplateStyle.ColumnSetting.FontTemplate.ForeColor

        ColorPelatte(5) = tablePresentation.TemplateStyle.ColumnSetting.FontTemplate.BackColor

        ColorPelatte(6) = tablePresentation.TemplateStyle.Comments.FontTemplate.ForeColor

        ColorPelatte(7) = tablePresentation.TemplateStyle.Comments.FontTemplate.BackColor

        ColorPelatte(8) = tablePresentation.TemplateStyle.ContentSetting.FontTemplate.ForeColor

        ColorPelatte(9) = tablePresentation.TemplateStyle.ContentSetting.FontTemplate.BackColor

        ColorPelatte(10) = tablePresentation.TemplateStyle.Footnotes.FontTemplate.ForeColor

        ColorPelatte(11) = tablePresentation.TemplateStyle.Footnotes.FontTemplate.BackColor

        ColorPelatte(12) = tablePresentation.TemplateStyle.GroupAggregateSetting.FontTemplate.ForeColor

        ColorPelatte(13) = tablePresentation.TemplateStyle.GroupAggregateSetting.FontTemplate.BackColor

        ColorPelatte(14) = tablePresentation.TemplateStyle.GroupHeaderSetting.FontTemplate.ForeColor

        ColorPelatte(15) = tablePresentation.TemplateStyle.GroupHeaderSetting.FontTemplate.BackColor

        ColorPelatte(16) = tablePresentation.TemplateStyle.RowSetting.FontTemplate.ForeColor

        ColorPelatte(17) = tablePresentation.TemplateStyle.RowSetting.FontTemplate.BackColor

        ColorPelatte(18) = tablePresentation.TemplateStyle.SubAggregateSetting.FontTemplate.ForeColor

        ColorPelatte(19) = tablePresentation.TemplateStyle.SubAggregateSetting.FontTemplate.BackColor

        ColorPelatte(20) = tablePresentation.TemplateStyle.Legends.FontTemplate.ForeColor

        ColorPelatte(21) = tablePresentation.TemplateStyle.Legends.FontTemplate.BackColor

        If tablePresentation.AddColor Then
            ' Break colours fill slots from 22 upward, in legend order, from Themes(0) only.
            For iBreakCount = 0 To tablePresentation.Themes(0).BreakCount - 1
                ColorPelatte(22 + iBreakCount) = tablePresentation.Themes(0).Legends(iBreakCount).Color

            Next
        End If
        Return ColorPelatte
    End Function

    ''' <summary>
    ''' Copies the palette into the workbook index by index, so slot i of the array becomes workbook
    ''' colour i.
    ''' </summary>
    Private Sub SetWorkbookColorPalette(ByVal workbook As SpreadsheetGear.IWorkbook, ByVal ColorPelatte As Color())
        Dim i As Integer

        ' Any exception, such as an index beyond the workbook's palette, ends the loop quietly;
        ' colours already written stay applied.
        Try
            For i = 0 To ColorPelatte.Length - 1

                workbook.Colors(i) = ColorPelatte(i)
            Next i
        Catch ex As Exception
        End Try
    End Sub

#End Region

#Region "Methods"
    ''' <summary>
    ''' Selects the tree node whose Tag holds the given path; Tag is the full path FillTree stores.
    ''' </summary>
    Private Sub SetSelectedNode(ByVal presentationPath As String)

        Me.Refresh()
        ' Only top-level nodes are compared, not expanded children; with no match, the current
        ' selection is kept.
        For Each objNode As TreeNode In trvFolders.Nodes
            If objNode.Tag = presentationPath Then
                trvFolders.SelectedNode = objNode
                Exit For
            End If
        Next


    End Sub

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' This function customizes the form when it displayed.
    ''' </summary>
    ''' <remarks>
    ''' </remarks>
    ''' -----------------------------------------------------------------------------
    Private Sub ActivateForm()

        ' The order matters: Type is set before LoadToolBarControl so the gallery button set is
        ' loaded, and the Gallery button is checked only after loading, once it exists.
        Try
            Call CustomizeScreen()

            With DI5_ToolBar1
                .Type = UC.DI_UCToolbarControl.ToolBarType.Gallery
                ' The adaptation stores the toolbar colour as an HTML colour string.
                .BackColor = System.Drawing.ColorTranslator.FromHtml(goAdaptation.Graphics.ToolbarBgColor)
                DI5_ToolBar1.LoadToolBarControl()

                .Buttons(UC.DI_UCToolbarControl.ButtonTypes.Gallery).Checked = True

            End With
            ' Language settings run after the toolbar load, so DI5_ToolBar1.ApplyLanguageSettings
            ' reaches the loaded buttons; FormatTree then leaves the tree empty for FillTree.
            Call ApplyLanguageSettings()
            Call FormatTree()

        Catch ex As Exception
            ShowErrorMessage(ex)
        End Try

    End Sub


    ''' <summary>
    ''' Sets the splitters and the gradient panels, then hides the PPT panel so the spreadsheet
    ''' panel fills the area.
    ''' </summary>
    Private Sub CustomizeScreen()

        Try
            Call SetSplitters(Me)

            Call SetControlGradientEffect(pnlTreeTop, GRAD_EffectFor.BACKGROUND, Nothing)
            Call SetControlGradientEffect(pnlTreeGrad1, GRAD_EffectFor.BOTTOM_LINE1, Nothing)
            Call SetControlGradientEffect(pnlTreeGrad2, GRAD_EffectFor.BOTTOM_LINE2, Nothing)

            Call ShowHidePPTPanel(False)

        Catch ex As Exception
            ShowErrorMessage(ex)
        End Try

    End Sub

#End Region

#Region "Language settings"

    ''' <summary>
    ''' Opens the current language file, sets mirroring and RightToLeft on each affected control,
    ''' then fills captions and tooltips from language keys.
    ''' </summary>
    Friend Sub ApplyLanguageSettings()

        Dim Doc As XmlDocument
        Dim objToolTip As ToolTip

        Call DILanguage.Open(gsLanguageFilePath)
        Doc = GetLanguageFile()
        objToolTip = New ToolTip()
        UC.Common.CommonUtility.ApplyFont(Me)
        ' Any exception inside this block is ignored, so controls after the failing line keep
        ' their old text.
        Try
            ' Both branches set the same controls, so switching from either direction resets them
            ' fully.
            If DILanguage.IsRTL Then
                pnlFolders.Mirrored = True
                pnlExcel.Mirrored = True
                pnlPPT.Mirrored = True
                pnlTreeTop.Mirrored = True
                spltExcel.Mirrored = True
                spltPPT.Mirrored = True

                pnlTop.Mirrored = True
                pnlSearchResult.Mirrored = True
                pnlGalleryText.Mirrored = True
                pnlSearchAll.Mirrored = True

                rtlPnlTiles.Mirrored = True
                rtlPnlDetails.Mirrored = True
                rtlPanelClassicView.Mirrored = True

                pnlAdvanced.Mirrored = True
                pnlAdvSearchText.Mirrored = True

                lsvDetails.Mirrored = True

                lblSelectAll.RightToLeft = Windows.Forms.RightToLeft.Yes
                lblClearAll.RightToLeft = Windows.Forms.RightToLeft.Yes
                lblSearchResult.RightToLeft = Windows.Forms.RightToLeft.Yes
                lblGalleryText.RightToLeft = Windows.Forms.RightToLeft.Yes
                cboGallery.RightToLeft = Windows.Forms.RightToLeft.Yes

                lblAdvCaption.RightToLeft = Windows.Forms.RightToLeft.Yes
                txtExactPhrase.RightToLeft = Windows.Forms.RightToLeft.Yes
                txtWithAllWords.RightToLeft = Windows.Forms.RightToLeft.Yes

                lblSearchResult.RightToLeft = Windows.Forms.RightToLeft.Yes


            Else
                pnlFolders.Mirrored = False
                pnlExcel.Mirrored = False
                pnlPPT.Mirrored = False
                pnlTreeTop.Mirrored = False
                spltExcel.Mirrored = False
                spltPPT.Mirrored = False


                rtlPnlTiles.Mirrored = False
                rtlPnlDetails.Mirrored = False
                rtlPanelClassicView.Mirrored = False

                pnlAdvanced.Mirrored = False
                pnlAdvSearchText.Mirrored = False

                lsvDetails.Mirrored = False

                pnlTop.Mirrored = False
                pnlSearchResult.Mirrored = False
                pnlSearchAll.Mirrored = False
                pnlGalleryText.Mirrored = False


                lblSelectAll.RightToLeft = Windows.Forms.RightToLeft.No
                lblClearAll.RightToLeft = Windows.Forms.RightToLeft.No
                lblSearchResult.RightToLeft = Windows.Forms.RightToLeft.No
                lblGalleryText.RightToLeft = Windows.Forms.RightToLeft.No
                cboGallery.RightToLeft = Windows.Forms.RightToLeft.No

                lblAdvCaption.RightToLeft = Windows.Forms.RightToLeft.No
                txtExactPhrase.RightToLeft = Windows.Forms.RightToLeft.No
                txtWithAllWords.RightToLeft = Windows.Forms.RightToLeft.No
                lblSearchResult.RightToLeft = Windows.Forms.RightToLeft.No
            End If

            Me.Text = "di Gallery"

            ' In wizard mode the search title is left unchanged.
            If Not gbDIWizardMode Then
                searchControl.SearchTitle = DILanguage.GetLanguageString("SEARCH")

            End If

            Call SetLabelPanel(Me.lblPanTreeHeader, "PRESENTATIONS", "")

            If objToolTip Is Nothing Then
                objToolTip = New ToolTip()
                objToolTip.SetToolTip(btnAdvSearch, DILanguage.GetLanguageString("SEARCH"))
                objToolTip.SetToolTip(btnAdvCancel, DILanguage.GetLanguageString("CANCEL"))
            Else
                objToolTip.SetToolTip(btnAdvSearch, DILanguage.GetLanguageString("SEARCH"))
                objToolTip.SetToolTip(btnAdvCancel, DILanguage.GetLanguageString("CANCEL"))
            End If
            objToolTip.SetToolTip(picFolderExplToggle, DILanguage.GetLanguageString("SHOW_HIDE_ICON"))
            objToolTip.SetToolTip(picFolderExpClose, DILanguage.GetLanguageString("CLOSE"))

            tsmDeleteIcon.Text = DILanguage.GetLanguageString("DELETE_ICON")
            tsmItemEditIcon.Text = DILanguage.GetLanguageString("EDIT_ICON")
            tsmItemSetIcon.Text = DILanguage.GetLanguageString("ADD_ICON")

            lblSelectAll.Text = DILanguage.GetLanguageString("SELECTALL")
            lblClearAll.Text = DILanguage.GetLanguageString("CLEARALL")
            ' Placed 10 pixels after lblSelectAll's right edge, computed after lblSelectAll's text
            ' has been set.
            lblClearAll.Left = lblSelectAll.Right + 10

            lblAdvCaption.Text = DILanguage.GetLanguageString("GAL_ADV")

            lblGalleryTextConstant.Text = DILanguage.GetLanguageString("GALLERY")
            lblGalleryTextConstant.Font = New Drawing.Font(lblGalleryTextConstant.Font, FontStyle.Bold)
            lblFldrGallerytext.Text = DILanguage.GetLanguageString("GALLERY")
            ' Built from lblGalleryTextConstant's font, so both gallery labels get the same bold
            ' font.
            lblFldrGallerytext.Font = New Drawing.Font(lblGalleryTextConstant.Font, FontStyle.Bold)

            lblWithAllWords.Text = DILanguage.GetLanguageString("ALL_WORDS")
            lblWithExactPhrase.Text = DILanguage.GetLanguageString("EXACT_PHRASE")

            ' lsvDetails needs at least two columns here.
            lsvDetails.Columns(0).Text = DILanguage.GetLanguageString("NAME")
            lsvDetails.Columns(1).Text = DILanguage.GetLanguageString("DATE_MODIFIED")


            DI5_ToolBar1.ApplyLanguageSettings()

        Catch
        Finally
            If Doc IsNot Nothing Then
                Doc = Nothing
            End If

        End Try

        ' The preview control may not exist yet; it is updated outside the Try, so it runs even if
        ' captions failed.
        If Not IsNothing(GalleryObjPreviewCtrl) Then
            GalleryObjPreviewCtrl.ApplyLanguageSettings()
        End If
    End Sub

#End Region

#Region "PowerPoint"

#End Region

#Region "Folder Structure"

    ''' <summary>
    ''' Clears the tree and sets a flat, hand-cursor look; FillTree's image indexes 15, 16 and 24
    ''' point into the main form's 16x16 image list.
    ''' </summary>
    Private Sub FormatTree()

        With trvFolders
            .Nodes.Clear()
            .HideSelection = False
            .ImageList = goFrmMain.imgLst_16x16
            .HotTracking = True
            .FullRowSelect = True
            .LabelEdit = False

            .Cursor = System.Windows.Forms.Cursors.Hand
            .Indent = 1
            .ShowLines = False
            .ShowRootLines = False
        End With

    End Sub

    ''' <summary>
    ''' Enables toolbar buttons from SearchResultCount, the current GalleryView and the ShowExcel
    ''' preference.
    ''' </summary>
    Private Sub EnabledDisabledToolbar()
        'Set True/False/null to toolbar enabled and disabled

        Dim bState As Boolean = True

        ' Example: with no results in Tiles view, only Zoom and Refresh end up enabled, and Save
        ' is disabled only when ShowExcel is on; otherwise Save keeps its state.
        If SearchResultCount = 0 Then
            bState = False
        Else
            bState = True
        End If

        'Return  
        DI5_ToolBar1.Buttons(UC.DI_UCToolbarControl.ButtonTypes.ReturnToSearchResult).Enabled = bState

        'Delete
        If GalleryView = GalleryPresentationView.ClassicView AndAlso bState = True Then
            DI5_ToolBar1.Buttons(UC.DI_UCToolbarControl.ButtonTypes.Delete).Enabled = bState
            DI5_ToolBar1.Buttons(UC.DI_UCToolbarControl.ButtonTypes.ShowPPTicon).Enabled = bState
        Else
            DI5_ToolBar1.Buttons(UC.DI_UCToolbarControl.ButtonTypes.Delete).Enabled = False
            DI5_ToolBar1.Buttons(UC.DI_UCToolbarControl.ButtonTypes.ShowPPTicon).Enabled = False
        End If

        If goUserPreference.General.ShowExcel AndAlso bState = True Then
            DI5_ToolBar1.Buttons(UC.DI_UCToolbarControl.ButtonTypes.GridView).Enabled = bState
        Else
            DI5_ToolBar1.Buttons(UC.DI_UCToolbarControl.ButtonTypes.GridView).Enabled = False
        End If

        'Zoom in Out


        If GalleryView = frmGallery.GalleryPresentationView.Tiles Then

            ' Zoom depends only on the view, not on whether there are results.
            DI5_ToolBar1.Buttons(UC.DI_UCToolbarControl.ButtonTypes.ZoomButton).Enabled = True
        Else
            DI5_ToolBar1.Buttons(UC.DI_UCToolbarControl.ButtonTypes.ZoomButton).Enabled = False
        End If

        'Clear
        DI5_ToolBar1.Buttons(UC.DI_UCToolbarControl.ButtonTypes.New).Enabled = bState

        'Refresh
        DI5_ToolBar1.Buttons(UC.DI_UCToolbarControl.ButtonTypes.Refresh).Enabled = True

        'Import
        DI5_ToolBar1.Buttons(UC.DI_UCToolbarControl.ButtonTypes.Import).Enabled = bState

        'Open
        DI5_ToolBar1.Buttons(UC.DI_UCToolbarControl.ButtonTypes.Open).Enabled = bState

        'Save
        If goUserPreference.General.ShowExcel Then
            DI5_ToolBar1.Buttons(UC.DI_UCToolbarControl.ButtonTypes.Save).Enabled = bState
        End If

    End Sub

    ''' <summary>
    ''' Fills one level of the tree from sPath: subfolders first, then .xls files, each tagged with
    ''' its full path. A missing folder adds nothing.
    ''' </summary>
    Private Sub FillTree(ByVal sPath As String, ByVal oParentNode As TreeNode)
        Dim oNode As TreeNode
        Dim child As System.IO.DirectoryInfo
        Dim chldFile As System.IO.FileInfo

        If Not System.IO.Directory.Exists(sPath) Then
            Exit Sub
        End If

        ' A node that already has children is only expanded, so each folder is read from disk
        ' once.
        If Not oParentNode Is Nothing Then

            If oParentNode.GetNodeCount(True) > 0 Then
                oParentNode.Expand()
                Exit Sub
            End If
        Else
            ' A root fill replaces the whole tree; when the embedded sheet is in use, its active
            ' workbook is closed under the sheet's lock first.
            trvFolders.Nodes.Clear()
            If Not goUserPreference.General.ShowExcel Then
                moSpreadSheet.GetLock()
                If Not IsNothing(moSpreadSheet.ActiveWorkbook) Then
                    moSpreadSheet.ActiveWorkbook.Close()
                End If
                moSpreadSheet.ReleaseLock()
            End If
        End If

        Try
            Dim oDirs As IO.DirectoryInfo() = New IO.DirectoryInfo(sPath).GetDirectories()

            For Each child In oDirs
                '''''''''''''''Check for all children files of current node and add them to tree
                If Not (child.Name.EndsWith("_Images")) Then
                    oNode = New TreeNode
                    oNode.Text = child.Name
                    oNode.Tag = child.FullName
                    ' Folder icons switch from 15 to 16 when selected; file icons stay at 24.
                    oNode.ImageIndex = 15
                    oNode.SelectedImageIndex = 16
                    If oParentNode Is Nothing Then
                        trvFolders.Nodes.Add(oNode)
                    Else
                        oParentNode.Nodes.Add(oNode)
                    End If
                End If

            Next child

            ' A three-letter extension pattern also makes GetFiles match longer extensions such as
            ' .xlsx.
            For Each chldFile In New IO.DirectoryInfo(sPath).GetFiles("*.xls")
                ''''''''''''''Aadd the xls files in the current folder to the tree
                oNode = New TreeNode
                oNode.Text = chldFile.Name
                oNode.Tag = chldFile.FullName
                oNode.ImageIndex = 24
                oNode.SelectedImageIndex = 24
                If oParentNode Is Nothing Then
                    trvFolders.Nodes.Add(oNode)
                Else
                    oParentNode.Nodes.Add(oNode)
                End If

            Next chldFile

            ' Expands the parent only if something was added; an empty folder stays collapsed and
            ' is read again the next time it is filled.
            If Not oParentNode Is Nothing Then
                If oParentNode.GetNodeCount(True) > 0 Then
                    oParentNode.Expand()
                    Exit Sub
                End If
            End If
        Catch ex As Exception
            ShowErrorMessage(ex)
        End Try

    End Sub

    ''' <summary>
    ''' Rebuilds GalleryPresentaions from the "gallery" and "file" tables, which must have at least
    ''' one gallery row. It then sets SearchResultCount, calls SetSearchResult and refreshes the
    ''' current view.
    ''' </summary>
    Private Sub UpdateSearchResult(ByVal ResultDataSet As DataSet)

        Dim sLastPath As String = String.Empty
        Dim relation As String = "GalleryId"
        Dim dtView As DataView

        Dim iLastGalleryId As Integer = Nothing
        Dim sFolderName As String = "name"
        Dim dtrow As DataRow
        Dim dtFileTable As DataTable
        Dim dtFolderTable As DataTable
        Dim iCount As Integer = 1
        Dim iFileCount As Integer = 0

        Dim sPresentationPath As String

        iLastGalleryId = 0

        dtFolderTable = ResultDataSet.Tables("gallery")
        dtFileTable = ResultDataSet.Tables("file")

        dtView = dtFolderTable.DefaultView

        ' The first gallery's path and the count of existing book folders and videos go to
        ' UpdatePresCountByChkingExistance, unless LastUsedGalleryId is -1.
        sLastPath = dtFolderTable.Rows(0).Item("Path").ToString

        If Not IsNothing(dtFileTable) AndAlso dtFileTable.Rows.Count > 0 Then

            iFileCount = GetDiBookOrVideoCountFromSearchResult(dtFileTable)
        End If
        If Not LastUsedGalleryId = -1 Then

            UpdatePresCountByChkingExistance(sLastPath, iFileCount)
        End If

        If GalleryPresentaions.Count > 0 Then
            GalleryPresentaions.Clear()
        End If

        Try
            For Each dtrow In dtFileTable.Rows

                ' The gallery id starts at 0, so the first row with a non-zero id triggers a
                ' lookup, and later lookups happen only when the id changes.
                If Not String.Equals(iLastGalleryId.ToString, dtrow("GalleryId").ToString) Then
                    iLastGalleryId = Convert.ToInt32(dtrow("GalleryId"))

                    dtView.RowFilter = relation + "= " + CStr(iLastGalleryId)

                    sLastPath = dtView.Item(0).Item("Path").ToString
                End If

                ''''''''''''''''''''''Dont add branch in search result'''''''''''''''''''''''''''''
                If Not String.Equals(dtrow("type").ToString.ToLower(), "b") Then
                    If String.Equals(dtrow("type").ToString.ToLower(), "v") Then
                        ''''''''''''''''''Check if video exist
                        If File.Exists(dtrow("name").ToString) Then
                            GalleryPresentaions.Add(Convert.ToInt32(dtrow("id")), dtrow("name").ToString)
                            iCount = iCount + 1
                        End If

                    Else
                        ' Only the file-name part of name is kept, so "Sub\Sales" becomes
                        ' Sales.xls inside the gallery's folder.
                        sPresentationPath = Path.Combine(sLastPath, Path.GetFileName(dtrow("name").ToString + ".xls"))
                        If File.Exists(sPresentationPath) Then

                            GalleryPresentaions.Add(Convert.ToInt32(dtrow("id")), sPresentationPath)
                            iCount = iCount + 1
                        End If

                    End If
                Else

                    If IO.Directory.Exists(dtrow.Item("name").ToString) Then
                        GalleryPresentaions.Add(Convert.ToInt32(dtrow("id")), dtrow.Item("name").ToString)
                        iCount = iCount + 1

                    End If

                End If

            Next
            ' Only items found on disk are counted, and this count drives EnabledDisabledToolbar.
            SearchResultCount = GalleryPresentaions.Count
            SetSearchResult()

        Catch ex As Exception
            ShowErrorMessage(ex)
        End Try

        ' Update pager

        Select Case GalleryView
            Case GalleryPresentationView.ClassicView
                RefreshClassicView()
            Case GalleryPresentationView.Details
                RefreshDetailsView()
            Case GalleryPresentationView.Tiles
                RefreshTileView()
        End Select

    End Sub

    ''' <summary>
    ''' Counts "b" rows whose folder exists and "v" rows whose file exists; other types are not
    ''' counted. Example: an existing book, a missing video and a presentation give 1. Any exception
    ''' returns 0.
    ''' </summary>
    Private Function GetDiBookOrVideoCountFromSearchResult(ByVal resultTable As DataTable) As Integer

        Dim dtrow As DataRow
        Dim iCount As Integer = 0

        Try
            For Each dtrow In resultTable.Rows

                If String.Equals(dtrow("type").ToString.ToLower(), "b") Then
                    If Directory.Exists(dtrow.Item("name").ToString) Then

                        iCount = iCount + 1
                    End If
                ElseIf String.Equals(dtrow("type").ToString.ToLower(), "v") Then
                    If File.Exists(dtrow.Item("name").ToString) Then

                        iCount = iCount + 1
                    End If
                End If


            Next
        Catch
            iCount = 0
        End Try
        Return iCount

    End Function

    ''' <summary>
    ''' Closes whichever workbook is open: the embedded sheet's workbook under its lock, or, with
    ''' ShowExcel on, the external application's workbook if it has any. Errors are ignored.
    ''' </summary>
    Public Sub CloseExcel()
        ' Close excel
        Try

            If Not goUserPreference.General.ShowExcel Then
                moSpreadSheet.GetLock()

                If Not IsNothing(moSpreadSheet.ActiveWorkbook) Then
                    moSpreadSheet.ActiveWorkbook.Close()
                End If

                moSpreadSheet.ReleaseLock()
            Else
                If Not IsNothing(goExcel) AndAlso Not IsNothing(goExcel.ExcelApp) AndAlso goExcel.ExcelApp.Workbooks.Count > 0 Then
                    goExcel.CloseWorkbook()
                End If

            End If

        Catch
        End Try
    End Sub

#End Region

    ''' <summary>
    ''' True docks the spreadsheet panel left at a third of the form width (a 900-pixel form gives
    ''' 300) and lets the PPT panel fill the rest. False makes the spreadsheet panel fill and hides
    ''' the PPT panel and its splitter.
    ''' </summary>
    Private Sub ShowHidePPTPanel(ByVal bMode As Boolean)

        'Enable sub panel 
        If bMode Then
            pnlExcel.Dock = DockStyle.Left
            pnlExcel.Width = CInt(Me.Width / 3)
            pnlPPT.Dock = DockStyle.Fill
        Else
            pnlExcel.Dock = DockStyle.Fill
        End If
        pnlPPT.Visible = bMode
        spltPPT.Visible = bMode

    End Sub
End Class
