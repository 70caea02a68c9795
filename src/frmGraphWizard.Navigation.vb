' Runs the navigation and step-1 field editing of a three-page graph wizard form. Changes of the
' selected page on NvBar go through a single handler that checks the row axis, sets the caption
' and buttons, saves the hidden Excel workbook, and then calls NavigateSteps to show the page's
' panel and run its setup. The mbProcessedStep flags record which setup has already run, so
' revisiting a page can skip or redo it. The step-1 list views mirror TablePresentation.Fields,
' and every field move sets mbRegenrateGraph, which the next page change turns into a reset of
' mbProcessedStep2. CreateThumbnail scales a target size to the graph's aspect ratio and writes a
' thumbnail image.
Imports GaltaRio.Lib.DI_LibBAL.UI
Imports GaltaRio.Lib.DI_LibBAL.UI.Presentations.Graph
Imports GaltaRio.Lib.DI_LibBAL.UI.Presentations.Common
Imports GaltaRio.Lib.DI_LibBAL.UI.UserPreference
Imports GaltaRio.Lib.DI_LibBAL.UI.Presentations.Chart
Imports GaltaRio.Lib.DI_LibBAL.Utility
Imports GaltaRio.Lib.DI_LibDAL
Imports GaltaRio.Lib.DI_LibSDMX
Imports GaltaRio.Lib.DI_LibExcel
Imports System.IO

Partial Public Class frmGraphWizard
    Inherits GaltaRio.UC.DI_UCRTLControl.RTLForm

    ''' <summary>
    ''' Setup-done flags per page. NavigateSteps reads step 1 (skip list filling), step 3 (dispose
    ''' Excel before setting up page 2 again) and step 4 (skip InitiateStep4). Returning to page 1
    ''' clears step 3, and Previous clears step 4.
    ''' </summary>
    Private mbProcessedStep1 As Boolean
    Private mbProcessedStep2 As Boolean
    Private mbProcessedStep3 As Boolean
    Private mbProcessedStep4 As Boolean
    ''' <summary>
    ''' While True, the axis check at the top of the selection handler is skipped, so a selection
    ''' change the handler makes itself is handled as ordinary navigation.
    ''' </summary>
    Private mbProcessing As Boolean
    ''' <summary>
    ''' Set by every field move in step 1. On the next page change after step 1 has been set up, a
    ''' True value clears mbProcessedStep2.
    ''' </summary>
    Private mbRegenrateGraph As Boolean
    ''' <summary>
    ''' In wizard mode this becomes ApplyWithoutCompare on page 1 and ApplyWithCompare on page 2.
    ''' </summary>
    Private ApplyFormat As TemplateComparison
    ''' <summary>
    ''' Default file name on page 3, and the suffix added after the title.
    ''' </summary>
    Private Const GRAPH As String = "Graph"
    Private _ReportName As String
    Private _PresentationMode As GraphPresentationMode
    Private _ApplyCustomSize As Boolean
    ''' <summary>
    ''' Starts as the global goUserPreference. Supplies ShowExcel and the database language used
    ''' below.
    ''' </summary>
    Private _DbUserPreference As GaltaRio.Lib.DI_LibBAL.UI.UserPreference.UserPreference = goUserPreference

    Public GraphPresentation As GaltaRio.Lib.DI_LibBAL.UI.Presentations.Graph.GraphPresentation
    ''' <summary>
    ''' Current page, 1 to 3, set only by NavigateSteps. Next and Previous compute the neighbouring
    ''' page from it.
    ''' </summary>
    Public miPgNumber As Integer

#Region "Public Method"

    ''' <summary>
    ''' sFormName is the page number as text. CInt below throws on non-numeric text.
    ''' </summary>
    Private Sub DI5_NavigationBar1_DINav_FormSelection_Changed(ByVal sFormName As String) Handles NvBar.DINav_FormSelection_Changed

        ' On page 1, if CheckAxisContent rejects lstRows, the selection is forced back to page 1
        ' and nothing else runs. The inner test always passes here because mbProcessing is already
        ' False. It only brackets the assignment so the check is not repeated meanwhile.
        If mbProcessing = False AndAlso miPgNumber = 1 AndAlso CheckAxisContent(lstRows) = False Then
            If Not mbProcessing Then
                mbProcessing = True
                NvBar.diprop_SelectedItem = 1
            End If
            mbProcessing = False
            Exit Sub
        End If

        Me.SuspendLayout()
        ' The caption is rebuilt only when no custom size is applied. Example: wizard mode, report
        ' "Sales.xml", page 2 gives the GRAPHWIZARD text, " - ", the STEP text, " 2 ", the OF
        ' text, " 3 - Sales". Outside wizard mode it is the report name without extension, or the
        ' GRAPH text when there is no report.
        If _ApplyCustomSize = False Then
            Dim xdoc As System.Xml.XmlDocument = GetLanguageFile()

            If _PresentationMode = GraphPresentationMode.WizardMode Then
                If String.IsNullOrEmpty(Me._ReportName) = True Then
                    Me.Text = GetLngStringValue(xdoc, "GRAPHWIZARD") & " - " & GetLngStringValue(xdoc, "STEP") & " " & sFormName & " " & GetLngStringValue(xdoc, "OF") & " 3"
                Else
                    Me.Text = GetLngStringValue(xdoc, "GRAPHWIZARD") & " - " & GetLngStringValue(xdoc, "STEP") & " " & sFormName & " " & GetLngStringValue(xdoc, "OF") & " 3 - " & System.IO.Path.GetFileNameWithoutExtension(Me._ReportName)
                End If
            Else
                If String.IsNullOrEmpty(Me._ReportName) = True Then
                    Me.Text = GetLngStringValue(xdoc, "GRAPH")
                Else
                    Me.Text = System.IO.Path.GetFileNameWithoutExtension(Me._ReportName)
                End If
                xdoc = Nothing
            End If
        End If

        ' Previous is disabled on page 1 only.
        If CInt(sFormName) = 1 Then
            NvBar.DisableButton(UC.DI_UCNavigationBarControl.DI5_NavigationBar.ButtonType.Previous)
        Else
            NvBar.EnableButton(UC.DI_UCNavigationBarControl.DI5_NavigationBar.ButtonType.Previous)
        End If

        ' The default file name is built only for page 3. With database language "_en", Title
        ' "Population" and Subtitle "Urban" give a valid file name from "Population Urban" plus "
        ' - Graph". With only a title, that title plus " - Graph" is used. Otherwise, or for any
        ' other language, the name is just "Graph".
        If CInt(sFormName) = 3 Then
            If Me._DbUserPreference.Database.DatabaseLanguage.ToLower = "_en" Then
                If String.IsNullOrEmpty(Me.GraphPresentation.TablePresentation.Title) = False AndAlso String.IsNullOrEmpty(GraphPresentation.TablePresentation.Subtitle) = False Then
                    Me.txtFileName.Text = GaltaRio.Lib.DI_LibBAL.Utility.DICommon.GetValidFileName(Me.GraphPresentation.TablePresentation.Title & " " & GraphPresentation.TablePresentation.Subtitle) & " - " & GRAPH
                Else
                    If String.IsNullOrEmpty(GraphPresentation.TablePresentation.Title) = False Then
                        Me.txtFileName.Text = GaltaRio.Lib.DI_LibBAL.Utility.DICommon.GetValidFileName(Me.GraphPresentation.TablePresentation.Title) & " - " & GRAPH
                    Else
                        Me.txtFileName.Text = GRAPH
                    End If
                End If
            Else
                Me.txtFileName.Text = GRAPH
            End If

            ' The name is then trimmed by GetValidLengthFileName against the gallery folder, so
            ' folder plus name fit the allowed length.
            Me.txtFileName.Text = GaltaRio.Lib.DI_LibBAL.Utility.DICommon.GetValidLengthFileName(Me.txtGalleryLocation.Text, Me.txtFileName.Text, GaltaRio.Lib.DI_LibBAL.UI.Presentations.Presentation.PresentationType.Graph)

            ' Page 3 is the last page, so Save replaces Next. Every other page has Save disabled
            ' and Next enabled.
            NvBar.EnableButton(UC.DI_UCNavigationBarControl.DI5_NavigationBar.ButtonType.Save)
            NvBar.DisableButton(UC.DI_UCNavigationBarControl.DI5_NavigationBar.ButtonType.Next)
        Else
            NvBar.DisableButton(UC.DI_UCNavigationBarControl.DI5_NavigationBar.ButtonType.Save)
            NvBar.EnableButton(UC.DI_UCNavigationBarControl.DI5_NavigationBar.ButtonType.Next)
        End If

        ' Runs only after step 1 has been set up. When Excel is hidden and a workbook is open, it
        ' is saved under the spreadsheet lock. Finally releases the lock even if Save throws, and
        ' the outer Catch discards any error so navigation still happens.
        If mbProcessedStep1 Then
            isProcessingRequired()
            Try
                If _DbUserPreference.General.ShowExcel = False AndAlso IsNothing(moSpreadsheet.ActiveWorkbook) = False Then
                    moSpreadsheet.GetLock()
                    Try
                        moSpreadsheet.ActiveWorkbook.Save()
                    Finally
                        moSpreadsheet.ReleaseLock()
                    End Try
                End If
            Catch ex As Exception
            End Try
            ' Field changes in step 1 mark step 2 as needing processing again.
            If mbRegenrateGraph Then mbProcessedStep2 = False
        End If
        ' NavigateSteps runs last, after the caption and buttons are set for the target page.
        NavigateSteps(sFormName)
        Me.ResumeLayout()
    End Sub

    ''' <summary>
    ''' Only changes NvBar's selected item. miPgNumber is updated later by NavigateSteps, not here.
    ''' </summary>
    Private Sub DI5_NavigationBar1_DINav_Next_Clicked() Handles NvBar.DINav_Next_Clicked
        NvBar.diprop_SelectedItem = miPgNumber + 1
    End Sub

    Private Sub DI5_NavigationBar1_DINav_Previous_Clicked() Handles NvBar.DINav_Previous_Clicked
        ' Clearing this makes InitiateStep4 run again the next time page 3 is shown.
        mbProcessedStep4 = False
        NvBar.diprop_SelectedItem = miPgNumber - 1
    End Sub

    ''' <summary>
    ''' Handles only "1", "2" and "3"; any other text changes nothing. Page 2 shows pnlStep3 and
    ''' page 3 shows pnlStep4.
    ''' </summary>
    Private Sub NavigateSteps(ByVal sFormName As String)
        Select Case sFormName
            Case "1"
                miPgNumber = 1 'first page name should be set 1
                PageFormatting()
                Me.pnlStep1.BringToFront()
                ' The lists are filled only on the first visit, so field moves made on page 1
                ' survive a return to it. Clearing mbProcessedStep3 then skips DisposeExcel on the
                ' next visit to page 2.
                If mbProcessedStep1 = False Then
                    FormatListView()
                    InitiateStep1()
                End If
                mbProcessedStep3 = False
                If _PresentationMode = GraphPresentationMode.WizardMode Then ApplyFormat = TemplateComparison.ApplyWithoutCompare
            Case "2"
                Me.pnlLeft.Visible = True
                Me.RtlSplitter1.Visible = True
                miPgNumber = 2
                PageFormatting()
                Me.pnlStep3.BringToFront()
                ' InitiateStep3 runs on every visit to page 2. If it ran before, the earlier Excel
                ' state is disposed first.
                If mbProcessedStep3 Then
                    DisposeExcel()
                End If
                InitiateStep3()
                If _PresentationMode = GraphPresentationMode.WizardMode Then ApplyFormat = TemplateComparison.ApplyWithCompare
            Case "3"
                miPgNumber = 3
                PageFormatting()
                Me.pnlStep4.BringToFront()
                ' Page 3 is set up again only after Previous has cleared mbProcessedStep4.
                If mbProcessedStep4 = False Then InitiateStep4()
        End Select
    End Sub

    ''' <summary>
    ''' Fits the thumbnail into thumbnailSize while keeping imageAspectRatio (width/height).
    ''' Example: 160x120 with ratio 1.5 gives height 120/1.5 = 80, so 160x80. Ratio 0.5 gives width
    ''' 80, so 80x120. A ratio of exactly 1 takes the width branch and leaves the size unchanged.
    ''' </summary>
    Private Sub CreateThumbnail(ByVal presentationFilenameWithPath As String, ByVal imageFilePath As String, ByVal imageFormat As System.Drawing.Imaging.ImageFormat, ByVal imageAspectRatio As Single, ByVal thumbnailSize As System.Drawing.Size)
        Try

            Dim imageThumbnail As System.Drawing.Image
            Dim ThumbnailSize_ As Size = thumbnailSize
            ' When Excel is shown and the active workbook has a chart sheet, the first chart
            ' overrides the ratio with its chart area width/height, and its chart type is copied
            ' into TablePresentation.
            If _DbUserPreference.General.ShowExcel = True Then
                If Not IsNothing(goExcel.ExcelApp.ActiveWorkbook) AndAlso _
                   CType(goExcel.ExcelApp.ActiveWorkbook, Excel._Workbook).Charts.Count > 0 Then

                    Dim chtExcelChart As Excel.Chart = _
                    CType(CType(goExcel.ExcelApp.ActiveWorkbook, Excel._Workbook).Charts(1), Excel.Chart)
                    GraphPresentation.TablePresentation.ChartType = chtExcelChart.ChartType
                    imageAspectRatio = chtExcelChart.ChartArea.Width / chtExcelChart.ChartArea.Height
                End If
            End If

            If imageAspectRatio > 1 Then
                ThumbnailSize_.Height = ThumbnailSize_.Height / imageAspectRatio
            Else
                ThumbnailSize_.Width = ThumbnailSize_.Width * imageAspectRatio
            End If

            ' Without Excel, the image is rendered from the saved file in imageFormat and written
            ' below. With Excel, GenerateGraphImageFromExcel writes imageFilePath itself and
            ' imageThumbnail stays Nothing, so the save below is skipped.
            If _DbUserPreference.General.ShowExcel = False Then
                imageThumbnail = clsExcel.GetPresentationImage(presentationFilenameWithPath, clsExcel.PresentationType.Graph, imageFormat, ThumbnailSize_)
            Else
                ' The presentation takes the scaled size before GenerateGraphImageFromExcel writes
                ' the image.
                GraphPresentation.Height = ThumbnailSize_.Height
                GraphPresentation.Width = ThumbnailSize_.Width
                GraphPresentation.GenerateGraphImageFromExcel(presentationFilenameWithPath, imageFilePath)
            End If
            If Not IsNothing(imageThumbnail) Then
                Try
                    ' A failed delete is ignored and Save still attempts the write. Any other
                    ' error in this method goes to the caller.
                    If File.Exists(imageFilePath) = True Then
                        File.Delete(imageFilePath)
                    End If
                Catch ex As Exception
                End Try
                Try
                    imageThumbnail.Save(imageFilePath)
                Finally
                    imageThumbnail.Dispose()
                End Try
            End If
        Catch ex As Exception
            Throw
        End Try

    End Sub
#End Region
#Region "Private Method"

#Region "Step 1"
    ''' <summary>
    ''' Refills the three list views from Fields.Rows, Columns and Available. Each item shows the
    ''' Caption and carries the FieldID as Tag, which every later move uses as the key into
    ''' Fields.All. Items are added in order, so index count matches the loop counter.
    ''' </summary>
    Private Sub InitiateStep1()
        FormatListView()
        lstRows.Items.Clear()

        For count As Integer = 0 To GraphPresentation.TablePresentation.Fields.Rows.Count - 1
            lstRows.Items.Add(GraphPresentation.TablePresentation.Fields.Rows(count).Caption)
            lstRows.Items(CInt(count)).Tag = GraphPresentation.TablePresentation.Fields.Rows(count).FieldID
        Next count

        lstColumns.Items.Clear()
        For count As Integer = 0 To GraphPresentation.TablePresentation.Fields.Columns.Count - 1
            lstColumns.Items.Add(GraphPresentation.TablePresentation.Fields.Columns(count).Caption)
            lstColumns.Items(CInt(count)).Tag = GraphPresentation.TablePresentation.Fields.Columns(count).FieldID
        Next count

        lstAvl.Items.Clear()
        For count As Integer = 0 To GraphPresentation.TablePresentation.Fields.Available.Count - 1
            lstAvl.Items.Add(GraphPresentation.TablePresentation.Fields.Available(count).Caption)
            lstAvl.Items(CInt(count)).Tag = GraphPresentation.TablePresentation.Fields.Available(count).FieldID
        Next count
        mbProcessedStep1 = True
    End Sub

#End Region

#Region "Define Show Area Controls"

    ''' <summary>
    ''' All three lists share one column-sort routine.
    ''' </summary>
    Private Sub lists_ColumnClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ColumnClickEventArgs) Handles lstAvl.ColumnClick, lstRows.ColumnClick, lstColumns.ColumnClick
        ApplyColumnSort(CType(sender, ListView), e.Column)
    End Sub

    ''' <summary>
    ''' Double-clicking a row or column field returns it to lstAvl and Fields.Available.
    ''' Indicator_name also returns all items tagged MD_IND_ from the same list, and ic_name returns
    ''' the MD_SRC_ items. These extra items move only between list views, not into
    ''' Fields.Available.
    ''' </summary>
    Private Sub lst_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstColumns.DoubleClick, lstRows.DoubleClick
        Dim DoubleClickedList As ListView = CType(sender, ListView)
        If DoubleClickedList.SelectedItems.Count > 0 Then
            Try
                Dim boolIndicatorExist As Boolean = False
                Dim boolAreaExist As Boolean = False
                Dim boolICExist As Boolean = False
                Dim strIndAreaIC As String = ""

                If DoubleClickedList.SelectedItems(0).Tag.ToString.ToLower = "indicator_name" Then boolIndicatorExist = True

                If DoubleClickedList.SelectedItems(0).Tag.ToString.ToLower = "ic_name" Then boolICExist = True

                ' strIndAreaIC is built as ",tag," so the Contains test below matches the clicked
                ' area field only.
                If DoubleClickedList.SelectedItems(0).Tag.ToString.ToLower = "area_name" Or DoubleClickedList.SelectedItems(0).Tag.ToString.ToLower = "area_id" Then
                    boolAreaExist = True
                    strIndAreaIC = strIndAreaIC & "," & DoubleClickedList.SelectedItems(0).Tag.ToString.ToLower & ","
                End If

                If boolIndicatorExist Then
                    ' ToArray takes a snapshot so items can be removed from the list inside the
                    ' loop.
                    For Each item As ListViewItem In CType(sender, GaltaRio.UC.DI_UCRTLControl.RTLListView).Items.Cast(Of ListViewItem)().ToArray()
                        If item.Tag IsNot Nothing Then
                            If item.Tag.ToString.ToUpper.StartsWith("MD_IND_") Then
                                Me.lstAvl.Items.Add(item.Text).Tag = item.Tag
                                CType(sender, GaltaRio.UC.DI_UCRTLControl.RTLListView).Items.Remove(item)
                            End If
                        End If
                    Next
                End If

                If boolICExist Then
                    For Each item As ListViewItem In CType(sender, GaltaRio.UC.DI_UCRTLControl.RTLListView).Items.Cast(Of ListViewItem)().ToArray()
                        If item.Tag IsNot Nothing Then
                            If item.Tag.ToString.ToUpper.StartsWith("MD_SRC_") Then
                                Me.lstAvl.Items.Add(item.Text).Tag = item.Tag
                                CType(sender, GaltaRio.UC.DI_UCRTLControl.RTLListView).Items.Remove(item)
                            End If
                        End If
                    Next
                End If

                ' MD_AREA_ items are returned only when no other area_name or area_id stays in the
                ' list. Example: with both area_name and area_id present, double-clicking
                ' area_name finds area_id not in ",area_name,", so the area metadata stays.
                If boolAreaExist Then
                    Dim blnRemoveAreas As Boolean = True
                    For Each item As ListViewItem In CType(sender, GaltaRio.UC.DI_UCRTLControl.RTLListView).Items
                        If item.Tag.ToString.ToLower = "area_name" Or item.Tag.ToString.ToLower = "area_id" Then
                            If strIndAreaIC.Contains(item.Tag.ToString.ToLower) = False Then
                                blnRemoveAreas = False
                            End If
                        End If
                    Next

                    If blnRemoveAreas = True Then
                        For Each item As ListViewItem In CType(sender, GaltaRio.UC.DI_UCRTLControl.RTLListView).Items.Cast(Of ListViewItem)().ToArray()
                            If item.Tag IsNot Nothing Then
                                If item.Tag.ToString.ToUpper.StartsWith("MD_AREA_") Then
                                    Me.lstAvl.Items.Add(item.Text).Tag = item.Tag
                                    CType(sender, GaltaRio.UC.DI_UCRTLControl.RTLListView).Items.Remove(item)
                                End If
                            End If
                        Next
                    End If
                End If
            Catch ex As Exception
                ' An error in the metadata pass is shown, and the clicked field is still moved
                ' below.
                ShowErrorMessage(ex)
            End Try

            ' The clicked field is added to Fields.Available by looking up its Tag in Fields.All,
            ' and only then removed from the list.
            Me.lstAvl.Items.Add(DoubleClickedList.SelectedItems(0).Text).Tag = DoubleClickedList.SelectedItems(0).Tag
            GraphPresentation.TablePresentation.Fields.Available.Add(GraphPresentation.TablePresentation.Fields.All.Item(DoubleClickedList.SelectedItems(0).Tag.ToString))
            DoubleClickedList.SelectedItems(0).Remove()
            mbRegenrateGraph = True
        End If
        DoubleClickedList = Nothing
    End Sub

    ''' <summary>
    ''' RemoveMetadatas runs first on the list. Each selected item then goes to lstAvl and
    ''' Fields.Available. mbRegenrateGraph is set even when nothing was selected.
    ''' </summary>
    Private Sub btnRowRemove_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRowRemove.Click
        If lstRows.SelectedItems.Count > 0 Then
            RemoveMetadatas(lstRows)
        End If
        For Each item As ListViewItem In lstRows.SelectedItems
            lstAvl.Items.Add(item.Text).Tag = item.Tag
            lstRows.Items.Remove(item)
            GraphPresentation.TablePresentation.Fields.Available.Add(GraphPresentation.TablePresentation.Fields.All.Item(item.Tag.ToString))
        Next
        mbRegenrateGraph = True
    End Sub

    ''' <summary>
    ''' Moves every row field to Available using a snapshot of the items. Any error is discarded,
    ''' which can leave a partial move without mbRegenrateGraph being set.
    ''' </summary>
    Private Sub btnRowRemoveAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRowRemoveAll.Click
        Try

            For Each item As ListViewItem In lstRows.Items.Cast(Of ListViewItem)().ToArray()
                GraphPresentation.TablePresentation.Fields.Available.Add(GraphPresentation.TablePresentation.Fields.All.Item(item.Tag))
                lstAvl.Items.Add(item.Text).Tag = item.Tag
                lstRows.Items.Remove(item)
            Next
            mbRegenrateGraph = True
        Catch ex As Exception
        End Try

    End Sub

    Private Sub btnRowSortUp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRowSortUp.Click
        SortUp(lstRows)
    End Sub

    Private Sub btnRowSortDown_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRowSortDown.Click
        SortDown(lstRows)
    End Sub

    ''' <summary>
    ''' Same as the row version, except that errors are discarded.
    ''' </summary>
    Private Sub btnColRemove_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnColRemove.Click
        Try
            If lstColumns.SelectedItems.Count > 0 Then
                RemoveMetadatas(lstColumns)
            End If
            For Each item As ListViewItem In lstColumns.SelectedItems
                lstAvl.Items.Add(item.Text).Tag = item.Tag
                lstColumns.Items.Remove(item)
                GraphPresentation.TablePresentation.Fields.Available.Add(GraphPresentation.TablePresentation.Fields.All.Item(item.Tag.ToString))
            Next
            mbRegenrateGraph = True
        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' Column counterpart of btnRowRemoveAll_Click, with the same snapshot and error handling.
    ''' </summary>
    Private Sub btnColRemoveAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnColRemoveAll.Click
        Try

            For Each item As ListViewItem In lstColumns.Items.Cast(Of ListViewItem)().ToArray()
                GraphPresentation.TablePresentation.Fields.Available.Add(GraphPresentation.TablePresentation.Fields.All.Item(item.Tag))
                lstAvl.Items.Add(item.Text).Tag = item.Tag
                lstColumns.Items.Remove(item)
            Next
            mbRegenrateGraph = True
        Catch ex As Exception
        End Try

    End Sub

    Private Sub btnColSortUp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btncolsortup.Click
        SortUp(lstColumns)
    End Sub

    Private Sub btnColSortDown_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnColSortDown.Click
        SortDown(lstColumns)
    End Sub

    ''' <summary>
    ''' Splitters get the bar gradient drawn with the paint arguments. The panel below gets the
    ''' background gradient without them.
    ''' </summary>
    Private Sub SpltTree_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles spltTopBottom.Paint, spltAvlCol.Paint, spltRowPreview.Paint, spltBottom.Paint
        SetControlGradientEffect(CType(sender, Control), GRAD_EffectFor.BARS, e)
    End Sub

    Private Sub pnlS1AvlCol_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles pnlS1AvlCol.Paint
        SetControlGradientEffect(CType(sender, Control), GRAD_EffectFor.BACKGROUND, Nothing)
    End Sub

    ''Moves the selected items of the given list up by one position,
    ''and moves the matching fields up in the defining axis.
    Private Sub SortUp(ByVal lst As ListView)
        ' For each selected item, a clone is inserted one place higher and selected, then the
        ' original, now at selectedIndex + 1, is removed. Example: A,B,C with C selected becomes
        ' A,C,B,C, then A,C,B. The first item never moves. The list name picks which axis in
        ' Fields is kept in the same order.
        Dim selectedIndex As Integer
        For Each item As ListViewItem In lst.SelectedItems

            selectedIndex = lst.Items.IndexOf(item)
            If selectedIndex > 0 Then
                lst.Items.Insert(selectedIndex - 1, CType(lst.Items.Item(selectedIndex).Clone, ListViewItem)).Selected = True

                lst.Items.RemoveAt(selectedIndex + 1)

                If lst.Name.ToUpper = "lstRows".ToUpper Then
                    GraphPresentation.TablePresentation.Fields.Rows.MoveUp(selectedIndex, GraphPresentation.TablePresentation.Fields.Rows.Item(item.Tag))
                ElseIf lst.Name.ToUpper = "lstColumns".ToUpper Then
                    GraphPresentation.TablePresentation.Fields.Columns.MoveUp(selectedIndex, GraphPresentation.TablePresentation.Fields.Columns.Item(item.Tag))
                End If
            End If
        Next

        selectedIndex = 0
    End Sub

#End Region


#End Region

End Class
