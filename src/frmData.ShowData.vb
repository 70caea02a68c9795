' Loads one page of rows from the shared data view into the grid, then sets the toolbar, the
' previews, the paging controls and the comment state to match. GetData decides from the action
' whether to rebuild the data view, reapply filters or sort, or only refetch the page. It then
' passes the page to ShowData, which binds it and calls HandlePaging to refresh the page combo and
' the record-count label. The code shares goDIDataView and the saved page number in
' goUserPreference, so GetData must have created the data view before the other methods read it.
' mbProcessing is raised while the page combo and the grid's sort columns are changed from code.
Imports GaltaRio.Lib.DI_LibBAL
Imports GaltaRio.Lib.DI_LibDAL
Imports GaltaRio.UC.DI_UCMessageBoxControl

Partial Public Class frmData
    Inherits GaltaRio.UC.DI_UCRTLControl.RTLForm

    ''' <summary>
    ''' Table name given to the DataTable that ShowData copies out of the page view.
    ''' </summary>
    Private Const DATA_SET_TBL_NAME As String = "Data"

#Region "Controls"
#End Region

#Region "Private Variables"

#End Region

#Region "Data display"

    ''' <summary>
    ''' sCommentDataNIds is passed to a newly built data view and, when not empty, makes the method
    ''' finish with WriteCommentsDataNIds(True) instead of False.
    ''' </summary>
    Private Sub GetData(ByVal Action As GetDataAction, Optional ByVal sCommentDataNIds As String = "")
        Dim dvData As DataView
        Cursor = Cursors.WaitCursor
        goWaitControl.ShowWaitAnimator()
        ' NewData clears the combo selection, so the page number worked out below is -1 + 1 = 0,
        ' which the clamp then turns into page 1.
        If Action = GetDataAction.NewData Then
            mbProcessing = True
            cmbPages.SelectedIndex = -1
            mbProcessing = False
        End If

        ' The page is the combo's zero-based index plus one, so index 2 gives page 3.
        goUserPreference.General.PageNumber = cmbPages.SelectedIndex + 1
        If goUserPreference.General.PageNumber <= 0 Then
            goUserPreference.General.PageNumber = 1
        End If

        DI5_ToolBar1.Buttons(UC.DI_UCToolbarControl.ButtonTypes.MostRecentData).Checked = goUserPreference.UserSelection.DataViewFilters.MostRecentData
        DI5_ToolBar1.Buttons(UC.DI_UCToolbarControl.ButtonTypes.FlexibleData).Checked = False
        Dim sGroupbyfields As String = String.Empty
        ' The group-by columns are recorded by header tag before the reload, so the grouping can
        ' be rebuilt once the grid is rebound below. For example, tags A and B build ",A,B", which
        ' is trimmed to "A,B".
        Dim groupBySortedColl As Infragistics.Win.UltraWinGrid.SortedColumnsCollection = dgdata.DisplayLayout.Bands(0).SortedColumns()
        For i As Integer = 0 To groupBySortedColl.Count - 1
            If groupBySortedColl(i).IsGroupByColumn Then
                sGroupbyfields &= "," & groupBySortedColl(i).Header.Tag
            End If
        Next
        groupBySortedColl = Nothing
        If sGroupbyfields.Length > 0 Then
            sGroupbyfields = Mid(sGroupbyfields, 2)
        End If
        dvData = Nothing
        Try
            'If Action is None and cancel background process, then toolbar will get grayed out after full data load
            If Not Action = GetDataAction.None Then
                'Cancel query
                If Not IsNothing(goDIDataView) Then
                    goDIDataView.CancelBackgroundProcess()
                End If
            End If


            ' Only the actions that change the set of rows put the previews into their loading
            ' state.
            If Action = GetDataAction.NewData Or Action = GetDataAction.NewDataPreserveFilter Or Action = GetDataAction.Filter Then
                MapPreviewControl.ShowLoaderImage()
                GraphPreviewControl.ShowLoaderImage()
                TablePreviewControl.ShowLoaderImage()
            End If
            Select Case Action
                Case GetDataAction.None
                Case GetDataAction.NewData, GetDataAction.NewDataPreserveFilter
                    If (Action = GetDataAction.NewData) Then
                        goDataFilter = New frmDataFilters
                        gbResetFilter = True
                        moImageDic.Clear()
                    End If

                    ' The filters are cloned and the sort fields saved before they are reset, so
                    ' NewDataPreserveFilter can put them back after the new view is built. The
                    ' reset happens only outside wizard mode.
                    Dim objFilterConditions As UserSelection.DataViewFilters = CType(goUserPreference.UserSelection.DataViewFilters.Clone, UserSelection.DataViewFilters)
                    Dim sSortFields As String = goUserPreference.DataView.SortFields

                    If Not gbDIWizardMode Then
                        ' Clear conditions
                        goUserPreference.UserSelection.DataViewFilters.Reset()
                        goUserPreference.DataView.SortFields = String.Empty
                    End If

                    ' The new view is built from the preferences as they stand now, which means
                    ' with cleared filters and sort unless wizard mode is on.
                    goDIDataView = New UI.DataViewPage.DIDataView(goUserPreference, goDIConnection, goDIQueries, gsFldrFileTemplates & "Metadata\Mask", sCommentDataNIds)

                    If (Action = GetDataAction.NewDataPreserveFilter) Then
                        ' Retain the filter conditions
                        goUserPreference.UserSelection.DataViewFilters = objFilterConditions
                        goUserPreference.DataView.SortFields = sSortFields
                        goDIDataView.GenerateAllPages()
                        goDIDataView.ApplyFilters()
                    End If

                    ' In wizard mode NewData keeps its filters, but it generates pages and filters
                    ' them only when MostRecentData is set or DeletedSourceNIds is not empty.
                    If (Action = GetDataAction.NewData And gbDIWizardMode) Then
                        If goUserPreference.UserSelection.DataViewFilters.MostRecentData Or Not String.IsNullOrEmpty(goUserPreference.UserSelection.DataViewFilters.DeletedSourceNIds) Then
                            'DIWizard New data
                            goDIDataView.GenerateAllPages()
                            goDIDataView.ApplyFilters()
                            goUserPreference.UserSelection.UserSelectionChanged = True
                            ResetPreview()
                        End If
                    End If

                ' Filter and Sort work on the view that already exists and do not rebuild it.
                Case GetDataAction.Filter
                    goDIDataView.ApplyFilters()

                Case GetDataAction.Sort
                    goDIDataView.ApplySort()
            End Select
            ' Lets pending window messages run before the page fetch, which may block.
            Application.DoEvents()
            dvData = goDIDataView.GetPageData(goUserPreference.General.PageNumber)
        Catch e As Exception
            ' After an error dvData stays Nothing, so the no-records branch below runs.
            ShowErrorMessage(e)
        End Try

        ' Handle the display if no records exist.
        ' This should rather be part of data model.
        If IsNothing(dvData) OrElse dvData.Count = 0 Then
            ' With no rows, the Filter button stays enabled only after a filter action, so the
            ' user can still change the filter that emptied the result.
            With DI5_ToolBar1
                ' Enable the filter button
                If (Action = GetDataAction.Filter) Then
                    .Buttons(UC.DI_UCToolbarControl.ButtonTypes.Filter).Enabled = True
                Else
                    .Buttons(UC.DI_UCToolbarControl.ButtonTypes.Filter).Enabled = False
                End If

                ' And disable the rest
                .Buttons(UC.DI_UCToolbarControl.ButtonTypes.MostRecentData).Enabled = False
                .Buttons(UC.DI_UCToolbarControl.ButtonTypes.Sort).Enabled = False
            End With

            'Turn-off image buttons
            SetToolbarIcons(False)

            goWaitControl.HideWaitAnimator()
            dgdata.Select()

            ' The wait animator is hidden before the modal message, so it is not left running
            ' behind the dialog.
            MessageBoxControl.ShowMsg(DIMessage.msg_GeneralMessage, Msg_IconType.mit_Information, Msg_ButtonType.mbt_OK, True)

            ' Set the datasource to be nothing
            ShowData(dvData)
            dgdata.ContextMenu = Nothing

            MapPreviewControl.Clear()
            GraphPreviewControl.Clear()
            TablePreviewControl.Clear()
        Else
            With DI5_ToolBar1
                .Buttons(UC.DI_UCToolbarControl.ButtonTypes.Filter).Enabled = True
                .Buttons(UC.DI_UCToolbarControl.ButtonTypes.MostRecentData).Enabled = True
                .Buttons(UC.DI_UCToolbarControl.ButtonTypes.Sort).Enabled = True
            End With

            ShowData(dvData)
            dgdata.ContextMenu = mnuDatagrid

            ' 2010.08.23
            ' ADD the sort columns here
            If (sGroupbyfields.Length > 0) Then
                Dim arrGroupbyfields() As String = Split(sGroupbyfields, ",")

                Dim i As Integer
                For i = 0 To UBound(arrGroupbyfields)
                    ' Each saved column is looked up using its saved header tag as the column key.
                    ' It is added back as an ascending group-by column, since the second argument
                    ' is descending and the third is group-by.
                    Dim scSort_Columns As Infragistics.Win.UltraWinGrid.SortedColumnsCollection = dgdata.DisplayLayout.Bands(0).SortedColumns()
                    mbProcessing = True
                    scSort_Columns.Add(dgdata.DisplayLayout.Bands(0).Columns(arrGroupbyfields(i)), False, True)
                    scSort_Columns = Nothing
                Next i
                mbProcessing = False
                ' Set the group by row expansion state
                dgdata.DisplayLayout.Override.GroupByRowInitialExpansionState = Infragistics.Win.UltraWinGrid.GroupByRowInitialExpansionState.Expanded

            End If


            ' Reset the preview in case the user is not doing a quick filter
            If Action = GetDataAction.Filter Then
                ResetPreview()
                SetToolbarIcons(True)
            End If
        End If

        ' A background fetch of the full data starts only on page 1 when there is more than one
        ' page, and only for NewData or Filter.
        If ((goUserPreference.General.PageNumber = 1) And (goDIDataView.PageCount > 1)) Then
            If Action = GetDataAction.NewData Or Action = GetDataAction.Filter Then
                'Fetch full data
                goDIDataView.RunBackgroundProcess()
            End If
        End If

        ' The second argument follows mbComments_IsDataView, and the first is always False here.
        If (mbComments_IsDataView) Then
            ClearCommentsDataNIdsAndFilterConditions(False, True)
        Else
            ClearCommentsDataNIdsAndFilterConditions(False, False)
        End If
        If sCommentDataNIds.Length > 0 Then
            WriteCommentsDataNIds(True)
        Else
            WriteCommentsDataNIds(False)
        End If

        goWaitControl.HideWaitAnimator()
        Cursor = Cursors.Default

    End Sub

    ''' <summary>
    ''' Binds a copy of the page rows to the grid and then syncs paging, grid styling, the comments
    ''' target and the footnote images.
    ''' </summary>
    Private Sub ShowData(ByVal DV As DataView)

        If Not IsNothing(DV) AndAlso DV.Count > 0 Then
            Dim dtData As DataTable

            ' ToTable copies the filtered rows into a new table. Turning off AllowNew and
            ' AllowDelete on its default view stops the grid from adding or removing rows.
            dtData = DV.ToTable(DATA_SET_TBL_NAME)
            'Do not allow new row or delete row
            dtData.DefaultView.AllowNew = False
            dtData.DefaultView.AllowDelete = False

            ' Added 8th Nov 2006
            ' Resolves hanging problem #336; but it leads to a binding error.
            dgdata.DataSource = Nothing
            dgdata.DataSource = dtData

            ' PAGING: Get the page data nids
            msPageDataNIds = goDIDataView.GetPageDataNIds(goUserPreference.General.PageNumber)

            HandlePaging()

            ' The layout saved from the grid-format dialog, under the style the selection gives.
            ApplyGridSelections()
            ApplyGridStyle(dgdata)

            ' Set the Data_NId for the first visible cell there by managing the FNA comments
            ' Set this the active cell so as to apply the FNA image and the 
            ' comment images to the header and footer cell.
            ' Correspondingly the comment textbox should also display text
            ' corresponding to the active cell in the grid.
            Try
                ' In Comments mode SetDXPref takes over. Otherwise the comments control gets the
                ' Data_NId of the active row, or of the first row when no row is active. Any error
                ' is swallowed so the footnote images are still set.
                If geDXType = DXType.Comments Then
                    SetDXPref()

                Else
                    If Not IsNothing(dgdata.ActiveRow) Then
                        CommentsControl1.di_prp_NIds = dgdata.ActiveRow.Cells("Data_NId").Value
                    ElseIf dgdata.Rows.Count > 0 Then
                        CommentsControl1.di_prp_NIds = dgdata.Rows(0).Cells("Data_NId").Value
                    End If
                End If

            Catch ex As Exception
            End Try

            ' Set the footnotes images.
            SetFootnoteCommentsImages()

        Else
            ' No rows means no data source, but HandlePaging still runs so the labels match an
            ' empty result.
            dgdata.DataSource = Nothing
            HandlePaging()
        End If



    End Sub


#End Region

#Region "Show Page Details"

    ''' <summary>
    ''' Shows the page selector only when the view has more than one page. It keeps the combo in
    ''' step with the page count and the saved page, and it always refreshes the record count.
    ''' </summary>
    Private Sub HandlePaging()
        pnlPaging.BackColor = ColorTranslator.FromHtml("#ffffff")
        pnlDIWizardNavigation.BackColor = ColorTranslator.FromHtml("#ffffff")
        pnlPaging.ForeColor = ColorTranslator.FromHtml("black")


        Dim Index As Integer
        If goDIDataView.PageCount > 1 Then
            pnlPaging.Visible = True
            lblPagecount.Visible = True
            pnlPageStatus.Visible = True

            ' Fill the combo box with page numbers
            ' If the last item in Combo box is lesser then PageCount the
            ' populate combo box again
            If cmbPages.Items.Count = 0 OrElse CInt(cmbPages.Items(cmbPages.Items.Count - 1)) <> goDIDataView.PageCount Then
                cmbPages.Items.Clear()
                For Index = 1 To goDIDataView.PageCount
                    cmbPages.Items.Add(Index)
                Next
                mbProcessing = True
                If goUserPreference.General.PageNumber > goDIDataView.PageCount Then
                    cmbPages.SelectedItem = cmbPages.Items(cmbPages.Items.Count - 1)
                Else
                    ' Set the page count in paging Combo Box
                    ' PAGING: Set the current page number in paging control
                    cmbPages.SelectedItem = cmbPages.Items(goUserPreference.General.PageNumber - 1)
                End If
                mbProcessing = False
            End If
            ' END

            lblPagecount.Text = GaltaRio.Lib.DI_LibBAL.Utility.DILanguage.GetLanguageString("PAGE") & " " & IIf(cmbPages.Text = "", 1, cmbPages.Text) & " " & _
                GaltaRio.Lib.DI_LibBAL.Utility.DILanguage.GetLanguageString("OF") & " " & _
                    goDIDataView.PageCount.ToString & "  "

            ' The panel is sized to the label plus the status panel plus 10 pixels. The status
            ' panel sits 5 pixels from the right edge, and the label sits 5 pixels to its left.
            pnlPages.Width = lblPagecount.Width + 10 + pnlPageStatus.Width
            pnlPageStatus.Left = pnlPages.Width - pnlPageStatus.Width - 5
            lblPagecount.Left = pnlPageStatus.Left - lblPagecount.Width - 5
        Else

            ' With one page only the label and the status panel are hidden, and pnlPaging keeps
            ' whatever visibility it already had.
            lblPagecount.Visible = False
            pnlPageStatus.Visible = False
        End If

        ' Set the record count
        SetRecordCountCaption()
    End Sub

    ''' <summary>
    ''' The caption text comes entirely from the data view, which is why HandlePaging needs
    ''' goDIDataView to be set.
    ''' </summary>
    Private Sub SetRecordCountCaption()
        lblRecordCount.Text = goDIDataView.GetRecordCountCaption
    End Sub

#End Region


End Class
