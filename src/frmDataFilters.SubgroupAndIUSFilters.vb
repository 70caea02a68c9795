' Drives two filter grids on the form. The subgroup grid (dgvSubgroup) switches between
' subgroup-only and subgroup-by-indicator layouts through btnSubgroup_Click, which flips
' ShowSubgroupByIndicator on moTempUserSelection and calls AddSubgroupData. ApplySubgroupGridStyle
' arranges that grid's columns, and the RowsAdded handler colors rows flagged as global. The
' IUS/indicator data value grid (dgFilters) is built by SetIndicatorDataValueGrid from
' goDIDataView, filled with the From/To bounds held in moTempUserSelection, and laid out by
' Customizegrid. UpdateUserSelectionForIUSFilter later reads the edited bounds back into
' goUserPreference.UserSelection.
Imports GaltaRio.Lib.DI_LibDAL.UserSelection
Imports GaltaRio.Lib.DI_LibBAL.Utility
Imports Infragistics.Win.UltraWinGrid
Imports Infragistics.Win

Partial Public Class frmDataFilters
    Inherits GaltaRio.UC.DI_UCRTLControl.RTLForm

    ''' <summary>
    ''' This method applies the style to subgroup grid.
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub ApplySubgroupGridStyle()
        ' Any exception raised while styling is swallowed, which can leave the grid partly styled
        ' without any message.
        Try

            Dim lnCount As Integer
            Dim lsColName As String
            ' In indicator mode the visible order is checkbox, indicator name, subgroup. The NId
            ' and Global columns stay hidden but still carry the flag values that
            ' dgvSubgroup_RowsAdded reads to color cells.
            If moTempUserSelection.DataViewFilters.ShowSubgroupByIndicator Then
                For lnCount = 0 To dgvSubgroup.Columns.Count - 1
                    'Infra grid code converted to Dot net Data grid
                    lsColName = dgvSubgroup.Columns(lnCount).Name
                    ' Columns whose names are not matched keep their current visibility and
                    ' position.
                    If lsColName = "Selected" Then
                        dgvSubgroup.Columns(lnCount).Visible = True
                        dgvSubgroup.Columns(lnCount).DisplayIndex = 0

                    ElseIf lsColName = "Indicator_Name" Then
                        dgvSubgroup.Columns(lnCount).Visible = True
                        dgvSubgroup.Columns(lnCount).DisplayIndex = 1

                    ElseIf lsColName = "Indicator_Global" Then
                        dgvSubgroup.Columns(lnCount).Visible = False
                        dgvSubgroup.Columns(lnCount).DisplayIndex = 3

                    ElseIf lsColName = "Indicator_NId" Then
                        dgvSubgroup.Columns(lnCount).Visible = False
                        dgvSubgroup.Columns(lnCount).DisplayIndex = 4

                    ElseIf lsColName = "Subgroup_Val" Then
                        dgvSubgroup.Columns(lnCount).Visible = True
                        dgvSubgroup.Columns(lnCount).DisplayIndex = 2

                    ElseIf lsColName = "Subgroup_Val_NId" Then
                        dgvSubgroup.Columns(lnCount).Visible = False
                        dgvSubgroup.Columns(lnCount).DisplayIndex = 5

                    ElseIf lsColName = "Subgroup_Val_Global" Then
                        dgvSubgroup.Columns(lnCount).Visible = False
                        dgvSubgroup.Columns(lnCount).DisplayIndex = 6

                    End If
                Next
            Else
                ' Without indicators only the checkbox and subgroup text are shown. The hidden
                ' NId, Global and GId columns are placed after them.
                For lnCount = 0 To dgvSubgroup.Columns.Count - 1
                    'Infra grid code converted to Dot net Data grid

                    lsColName = dgvSubgroup.Columns(lnCount).Name
                    If lsColName = "Selected" Then
                        dgvSubgroup.Columns(lnCount).Visible = True
                        dgvSubgroup.Columns(lnCount).DisplayIndex = 0

                    ElseIf lsColName = "Subgroup_Val" Then
                        dgvSubgroup.Columns(lnCount).Visible = True
                        dgvSubgroup.Columns(lnCount).DisplayIndex = 1

                    ElseIf lsColName = "Subgroup_Val_NId" Then
                        dgvSubgroup.Columns(lnCount).Visible = False
                        dgvSubgroup.Columns(lnCount).DisplayIndex = 2

                    ElseIf lsColName = "Subgroup_Val_Global" Then
                        dgvSubgroup.Columns(lnCount).Visible = False
                        dgvSubgroup.Columns(lnCount).DisplayIndex = 3

                    ElseIf lsColName = "Subgroup_Val_GId" Then
                        dgvSubgroup.Columns(lnCount).Visible = False
                        dgvSubgroup.Columns(lnCount).DisplayIndex = 4

                    End If

                Next
            End If


            ' Widths are fractions of the grid width, so the visible columns plus the 5% checkbox
            ' fill about 99.5% of it. For a 400-pixel grid that gives indicator 200, subgroup
            ' CInt(178) = 178 and checkbox 20, while subgroup-only mode gives subgroup 378 and
            ' checkbox 20.
            If moTempUserSelection.DataViewFilters.ShowSubgroupByIndicator Then
                dgvSubgroup.Columns("Indicator_Name").HeaderText = DILanguage.GetLanguageString("INDICATOR")
                dgvSubgroup.Columns("Indicator_Name").Width = CInt(dgvSubgroup.Width * 0.5)
                dgvSubgroup.Columns("Indicator_Name").ReadOnly = True

                dgvSubgroup.Columns("Subgroup_Val").HeaderText = DILanguage.GetLanguageString("SUBGROUP")
                dgvSubgroup.Columns("Subgroup_Val").Width = CInt(dgvSubgroup.Width * 0.445)
                dgvSubgroup.Columns("Subgroup_Val").ReadOnly = True

            Else
                dgvSubgroup.Columns("Subgroup_Val").HeaderText = DILanguage.GetLanguageString("SUBGROUP")
                dgvSubgroup.Columns("Subgroup_Val").Width = CInt(dgvSubgroup.Width * 0.945)
                dgvSubgroup.Columns("Subgroup_Val").ReadOnly = True

            End If

            ' The checkbox column has a blank header and is the only column left editable.
            dgvSubgroup.Columns("Selected").HeaderText = String.Empty
            dgvSubgroup.Columns("Selected").Width = CInt(dgvSubgroup.Width * 0.05)
            dgvSubgroup.Columns("Selected").ReadOnly = False

        Catch ex As Exception
        End Try

    End Sub


    ''' <summary>
    ''' Rows added event of dgv.
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    'Infra grid code converted to Dot net Data grid
    Private Sub dgvSubgroup_RowsAdded(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewRowsAddedEventArgs) Handles dgvSubgroup.RowsAdded
        ' A single style object is shared by every global cell in the added batch. Its fore color
        ' is parsed from the user's GlobalColor HTML color string.
        Dim lOriginalStyle As DataGridViewCellStyle
        Dim lnRow As Integer
        Try
            lOriginalStyle = New DataGridViewCellStyle()
            'Forecolor
            lOriginalStyle.ForeColor = ColorTranslator.FromHtml(goUserPreference.General.GlobalColor)

            ' RowsAdded can report a batch, so the loop covers e.RowIndex through e.RowIndex +
            ' e.RowCount - 1. For example, RowIndex 3 with RowCount 2 styles rows 3 and 4.
            For lnRow = e.RowIndex To e.RowIndex + e.RowCount - 1
            ' The mode is checked per row. In indicator mode the indicator cell and the subgroup
            ' cell are each colored from their own Global flag. If a flag cannot be converted by
            ' CBool, the catch below ends styling for the rest of the batch.
            If moTempUserSelection.DataViewFilters.ShowSubgroupByIndicator Then
                'Change the fore color of the indicator
                If CBool(dgvSubgroup.Rows(lnRow).Cells("Indicator_Global").Value) Then
                    dgvSubgroup.Rows(lnRow).Cells("Indicator_Name").Style = lOriginalStyle
                End If
                'check global property
                'change the fore color of the subgroup
                If CBool(dgvSubgroup.Rows(lnRow).Cells("Subgroup_Val_Global").Value) Then
                    dgvSubgroup.Rows(lnRow).Cells("Subgroup_Val").Style = lOriginalStyle
                End If


            Else
                If CBool(dgvSubgroup.Rows(lnRow).Cells("Subgroup_Val_Global").Value) Then
                    dgvSubgroup.Rows(lnRow).Cells("Subgroup_Val").Style = lOriginalStyle
                End If
            End If
            Next
            'Do not call AddSubgroupData here on row added event because we dont want to put ourself
            ' in an endless loop (due to rows added event.)


        Catch ex As Exception
        End Try
    End Sub


    ''' <summary>
    ''' btnSubgroup Click.
    ''' </summary>
    ''' <param name="sender">button.</param>
    ''' <param name="e">btn Click.</param>
    ''' <remarks></remarks>
    Private Sub btnSubgroup_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSubgroup.Click
        ' Tag holds the Button SHOW/HIDE state. It is compared through ToString so the match is
        ' made on the enum member's name.
        Try
            Me.Cursor = Cursors.WaitCursor
            moToolTip.SetToolTip(btnSubgroup, String.Empty)
            Dim lOldImage As System.Drawing.Image = btnSubgroup.Image
            If btnSubgroup.Tag.ToString() = Button.SHOW.ToString Then
                btnSubgroup.Tag = Button.HIDE
                btnSubgroup.Image = System.Drawing.Image.FromFile(gsFldrCommonImages & "IND_normal.png")
                moToolTip.SetToolTip(btnSubgroup, DILanguage.GetLanguageString("INDICATOR"))
            Else
                btnSubgroup.Tag = Button.SHOW
                btnSubgroup.Image = System.Drawing.Image.FromFile(gsFldrCommonImages & "IND_down.png")
                moToolTip.SetToolTip(btnSubgroup, DILanguage.GetLanguageString("INDICATOR"))
            End If
            ' The previous image is disposed only after the new one is assigned. This releases the
            ' bitmap and the file that Image.FromFile keeps open.
            If lOldImage IsNot Nothing Then lOldImage.Dispose()

            'This function updates DeletedSUbgroupNIds collection in userselection
            UpdateDeletedSubgroupNIds()

            ' Deleted subgroup IDs are gathered and transformed while ShowSubgroupByIndicator
            ' still holds the old mode. Only then is the mode flipped, and AddSubgroupData
            ' rebuilds the grid under the new mode.
            moTempUserSelection.DataViewFilters.DeletedSubgroupNIds = goDIDataView.GetTransformedDeletedSubgroupValNIDs(moTempUserSelection)

            moTempUserSelection.DataViewFilters.ShowSubgroupByIndicator = Not moTempUserSelection.DataViewFilters.ShowSubgroupByIndicator

            AddSubgroupData()

            Me.Cursor = Cursors.Default
        Catch ex As Exception
            ' The cursor is restored on both the success and the failure path. On failure the
            ' exception text is also shown.
            Me.Cursor = Cursors.Default
            MsgBox(ex.Message)
        End Try
    End Sub


    ''' <summary>
    ''' func Showing subgroup count.
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub ShowSubgroupCount()

        ' The label shows the row count next to the AVAILABLE text, for example "12" for 12 rows,
        ' or an empty value when the grid has no rows.
        If dgvSubgroup.Rows.Count > 0 Then
            SetLabelPanel(lblSubgroupAvl, "AVAILABLE", CStr(dgvSubgroup.Rows.Count))
        Else
            SetLabelPanel(lblSubgroupAvl, "AVAILABLE", "")
        End If

    End Sub


    ''' <summary>
    '''Func Activating iusfilter
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub ActivateIUSFilter()

        ' The button image and Tag come from the saved preference's ShowIUS. The grid's column set
        ' in SetIndicatorDataValueGrid follows moTempUserSelection's ShowIUS instead.
        If goUserPreference.UserSelection.DataViewFilters.IndicatorDataValueFilters.ShowIUS = True Then
            btnShowInd.Tag = Button.SHOW
            btnShowInd.Image = System.Drawing.Image.FromFile(gsFldrCommonImages & "IUS_down.png")
        Else
            btnShowInd.Tag = Button.HIDE
            btnShowInd.Image = System.Drawing.Image.FromFile(gsFldrCommonImages & "IUS_normal.png")
        End If

        SetIndicatorDataValueGrid()
        ' msOriginalFilterString is taken only after the grid is built and IncludeArea is set, so
        ' it reflects the state as loaded.
        chkIncludeArea.Checked = goUserPreference.UserSelection.DataViewFilters.IndicatorDataValueFilters.IncludeArea

        ''store current filter values
        msOriginalFilterString = GetIUSFilterValue()
    End Sub

    ''' <summary>
    ''' SetIndicatorDataValueGrid
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub SetIndicatorDataValueGrid()

        Dim lsDataView As DataView = Nothing
        Dim lColNames() As String
        Dim lnCount As Integer

        ' ShowIUS picks the source. IUS rows are keyed by IUSNId and include unit and subgroup
        ' columns, while indicator rows are keyed by Indicator_NId. ToTable(True, ...) keeps only
        ' distinct rows over the chosen columns.
        If moTempUserSelection.DataViewFilters.IndicatorDataValueFilters.ShowIUS Then
            ReDim lColNames(6)
            lColNames(0) = "IUSNId"
            lColNames(1) = "Indicator_Name"
            lColNames(2) = "Indicator_Global"
            lColNames(3) = "Unit_Name"
            lColNames(4) = "Unit_Global"
            lColNames(5) = "Subgroup_Val"
            lColNames(6) = "Subgroup_Val_Global"
            Try
                ' If the projection fails, lsDataView stays Nothing. The column additions below
                ' then throw, and the exception reaches the caller because this method has no
                ' outer handler.
                lsDataView = goDIDataView.IUSSource.DefaultView.ToTable(True, lColNames).DefaultView
            Catch ex As Exception

            End Try
        Else
            ReDim lColNames(2)
            lColNames(0) = "Indicator_NId"
            lColNames(1) = "Indicator_Name"
            lColNames(2) = "Indicator_Global"
            Try
                lsDataView = goDIDataView.IUSIndicator.DefaultView.ToTable(True, lColNames).DefaultView
            Catch ex As Exception

            End Try
        End If

        ' Columns added by name alone are string columns. They hold the editable lower and upper
        ' bounds shown to the user.
        With lsDataView.Table.Columns
            .Add(FROM_COLUMN)
            .Add(TO_COLUMN)
        End With

        ' For each stored filter, RowFilter narrows the view to the row with that key, and only
        ' the first match receives the bounds. Filters whose key has no row are skipped. In IUS
        ' mode the stored IndicatorNId is matched against IUSNId, so 15 matches the row with
        ' IUSNId = 15.
        For lnCount = 0 To moTempUserSelection.DataViewFilters.IndicatorDataValueFilters.Count - 1
            If moTempUserSelection.DataViewFilters.IndicatorDataValueFilters.ShowIUS Then
                lsDataView.RowFilter = "IUSNId = " & CStr(moTempUserSelection.DataViewFilters.IndicatorDataValueFilters.Item(lnCount).IndicatorNId)
            Else
                lsDataView.RowFilter = "Indicator_NId = " & CStr(moTempUserSelection.DataViewFilters.IndicatorDataValueFilters.Item(lnCount).IndicatorNId)
            End If

            If lsDataView.Count > 0 Then
                ' The operator decides which cells are filled. Between fills both,
                ' GreaterThenEqualTo fills only From, SmallerThenEqualTo fills only To, and None
                ' writes empty strings to both.
                Select Case CType(moTempUserSelection.DataViewFilters.IndicatorDataValueFilters.Item(lnCount), DataValueFilter).OpertorType
                    Case OpertorType.None
                        lsDataView.Item(0).Item(FROM_COLUMN) = String.Empty
                        lsDataView.Item(0).Item(TO_COLUMN) = String.Empty
                    Case OpertorType.Between
                        lsDataView.Item(0).Item(FROM_COLUMN) = CType(moTempUserSelection.DataViewFilters.IndicatorDataValueFilters.Item(lnCount), DataValueFilter).FromDataValue
                        lsDataView.Item(0).Item(TO_COLUMN) = CType(moTempUserSelection.DataViewFilters.IndicatorDataValueFilters.Item(lnCount), DataValueFilter).ToDataValue
                    Case OpertorType.GreaterThenEqualTo
                        lsDataView.Item(0).Item(FROM_COLUMN) = CType(moTempUserSelection.DataViewFilters.IndicatorDataValueFilters.Item(lnCount), DataValueFilter).FromDataValue
                        lsDataView.Item(0).Item(TO_COLUMN) = String.Empty
                    Case OpertorType.SmallerThenEqualTo
                        lsDataView.Item(0).Item(FROM_COLUMN) = String.Empty
                        lsDataView.Item(0).Item(TO_COLUMN) = CType(moTempUserSelection.DataViewFilters.IndicatorDataValueFilters.Item(lnCount), DataValueFilter).ToDataValue
                    Case OpertorType.Equals

                End Select
            End If
        Next
        ' Binding uses the underlying Table, which holds every row whatever the view's filter. The
        ' filter is reset so the view again covers all rows.
        lsDataView.RowFilter = ""
        dgFilters.DataSource = lsDataView.Table
        dgFilters.DataBind()

        ' Customizegrid must run after DataBind because it walks the band columns that binding
        ' creates.
        Customizegrid()

    End Sub


    ''' <summary>
    ''' Func Customizing grid.
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub Customizegrid()

        Dim lnColWidth As Integer = 0
        With dgFilters
            If moTempUserSelection.DataViewFilters.IndicatorDataValueFilters.ShowIUS = True Then
                ' The reserved pixels cover the two 75-pixel From/To columns plus a margin. In IUS
                ' mode the rest is split among three text columns, so a 605-pixel grid gives 150
                ' each. In indicator mode the single column takes width minus 150, so 500 gives
                ' 350.
                lnColWidth = CInt((dgFilters.Width - 155) / 3)
            Else
                lnColWidth = CInt((dgFilters.Width - 150) / 1)
            End If

            'Layout property
            .DisplayLayout.GroupByBox.Hidden = True
            .DisplayLayout.Override.RowSizing = RowSizing.AutoFree
            .DisplayLayout.AutoFitStyle = AutoFitStyle.ExtendLastColumn
            .DisplayLayout.Override.ActiveRowAppearance.BackColor = Color.White
            .DisplayLayout.Override.ActiveRowAppearance.ForeColor = Color.Black
            .DisplayLayout.BorderStyle = UIElementBorderStyle.None
            .DisplayLayout.Override.BorderStyleCell = UIElementBorderStyle.Dotted
            .DisplayLayout.Override.BorderStyleRow = UIElementBorderStyle.None
            .DisplayLayout.Appearance.BackColor = Color.White
        End With

        Dim lnCount As Integer
        Dim lnCount2 As Integer
        Dim lsColName As String

        With dgFilters.DisplayLayout.Bands(0)
            .Override.RowSelectors = DefaultableBoolean.False

            ' Every column is hidden first, then only the known display columns are revealed, so
            ' ID and Global columns stay hidden.
            For lnCount = 0 To .Columns.Count - 1
                .Columns(lnCount).Hidden = True
            Next

            For lnCount2 = 0 To .Columns.Count - 1
                ' Keys and names are compared in lower case, so a difference in key casing still
                ' matches.
                lsColName = .Columns(lnCount2).Key.ToLower
                If lsColName = "Indicator_Name".ToLower Then
                    .Columns(lnCount2).Hidden = False
                    .Columns(lnCount2).CellActivation = Activation.NoEdit
                    .Columns(lnCount2).Header.Caption = DILanguage.GetLanguageString("INDICATOR")
                    .Columns(lnCount2).Width = lnColWidth
                    .Columns(lnCount2).Header.VisiblePosition = 0

                ElseIf lsColName = "Unit_Name".ToLower Then
                    .Columns(lnCount2).Hidden = False
                    .Columns(lnCount2).CellActivation = Activation.NoEdit
                    .Columns(lnCount2).Header.Caption = DILanguage.GetLanguageString("UNIT")
                    .Columns(lnCount2).Width = lnColWidth
                    ' Setting VisiblePosition to Columns.Count moves each revealed column to the
                    ' end in the order the loop reaches it, after Indicator at position 0. With
                    ' the table's column order this gives Indicator, Unit, Subgroup, From, To.
                    .Columns(lnCount2).Header.VisiblePosition = .Columns.Count

                ElseIf lsColName = "Subgroup_Val".ToLower Then
                    .Columns(lnCount2).Hidden = False
                    .Columns(lnCount2).CellActivation = Activation.NoEdit
                    .Columns(lnCount2).Header.Caption = DILanguage.GetLanguageString("SUBGROUP")
                    .Columns(lnCount2).Width = lnColWidth
                    .Columns(lnCount2).Header.VisiblePosition = .Columns.Count

                ElseIf lsColName = TO_COLUMN.ToLower.ToLower Then
                    .Columns(lnCount2).Hidden = False

                    ' Only the To and From columns allow editing. Their values are what
                    ' UpdateUserSelectionForIUSFilter parses back into filters.
                    .Columns(lnCount2).CellActivation = Activation.AllowEdit
                    .Columns(lnCount2).Header.Caption = DILanguage.GetLanguageString("TO")
                    .Columns(lnCount2).Width = 75
                    .Columns(lnCount2).Header.VisiblePosition = .Columns.Count
                ElseIf lsColName = FROM_COLUMN.ToLower Then
                    .Columns(lnCount2).Hidden = False
                    .Columns(lnCount2).CellActivation = Activation.AllowEdit
                    .Columns(lnCount2).Header.Caption = DILanguage.GetLanguageString("FROM")
                    .Columns(lnCount2).Width = 75
                    .Columns(lnCount2).Header.VisiblePosition = .Columns.Count
                End If
            Next
        End With

    End Sub

    ''' <summary>
    ''' btnShowInd Click
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub btnShowInd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnShowInd.Click
        Try
            moToolTip.SetToolTip(btnShowInd, String.Empty)
            Dim lOldImage As System.Drawing.Image = btnShowInd.Image
            If btnShowInd.Tag.ToString() = Button.SHOW.ToString Then
                btnShowInd.Tag = Button.HIDE
                btnShowInd.Image = System.Drawing.Image.FromFile(gsFldrCommonImages & "IUS_normal.png")
                moToolTip.SetToolTip(btnShowInd, DILanguage.GetLanguageString("IUS"))
            Else
                btnShowInd.Tag = Button.SHOW
                btnShowInd.Image = System.Drawing.Image.FromFile(gsFldrCommonImages & "IUS_down.png")
                moToolTip.SetToolTip(btnShowInd, DILanguage.GetLanguageString("IUS"))
            End If
            ' The old button image is disposed after replacement, as in btnSubgroup_Click.
            If lOldImage IsNot Nothing Then lOldImage.Dispose()

            'clear IUS collection including Indicator collection
            moTempUserSelection.DataViewFilters.IndicatorDataValueFilters.Clear()
            moTempUserSelection.DataViewFilters.DataValueFilter.Clear()
            ' Both collections are emptied before ShowIUS flips, because stored keys refer to
            ' IUSNId in one mode and Indicator_NId in the other. SetIndicatorDataValueGrid then
            ' rebuilds the grid with the other column set and no bounds.
            moTempUserSelection.DataViewFilters.IndicatorDataValueFilters.ShowIUS = Not moTempUserSelection.DataViewFilters.IndicatorDataValueFilters.ShowIUS

            SetIndicatorDataValueGrid()

        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Updates the User Selection object with the updates DataValue Filters.
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub UpdateUserSelectionForIUSFilter()

        Dim lsToValue As String = String.Empty
        Dim lsFromValue As String = String.Empty
        Dim lOperatorType As OpertorType = OpertorType.None
        Dim lnFromDataVal As Double = 0
        Dim lnToDataVal As Double = 0
        Dim lnCount As Integer

        ''Check whether user has selected show Ind filter
        If btnShowInd.Tag.ToString() = Button.HIDE.ToString Then
            goUserPreference.UserSelection.DataViewFilters.IndicatorDataValueFilters.ShowIUS = False
        Else
            goUserPreference.UserSelection.DataViewFilters.IndicatorDataValueFilters.ShowIUS = True
        End If
        ' The collection is cleared and rebuilt from every grid row. Rows without usable bounds
        ' still get an entry with operator None.
        goUserPreference.UserSelection.DataViewFilters.IndicatorDataValueFilters.Clear()

        For lnCount = 0 To dgFilters.Rows.Count - 1

            ' Cells never edited hold DBNull, whose ToString is an empty string, so they count as
            ' empty below.
            lsToValue = dgFilters.Rows(lnCount).Cells.Item(TO_COLUMN).Value.ToString()
            lsFromValue = dgFilters.Rows(lnCount).Cells.Item(FROM_COLUMN).Value.ToString()
            lnFromDataVal = 0
            lnToDataVal = 0

            ' Both bounds numeric gives Between. Otherwise a numeric From gives
            ' GreaterThenEqualTo, and otherwise a numeric To gives SmallerThenEqualTo. For
            ' example, From "10" with To "abc" yields GreaterThenEqualTo with 10 and 0. Both the
            ' check and CDbl use the current thread culture.
            If (String.IsNullOrEmpty(lsToValue) = False And String.IsNullOrEmpty(lsFromValue) = False) AndAlso (DICommon.IsNumeric(lsToValue, System.Threading.Thread.CurrentThread.CurrentCulture) And DICommon.IsNumeric(lsFromValue, System.Threading.Thread.CurrentThread.CurrentCulture)) Then
                lOperatorType = OpertorType.Between
                lnFromDataVal = CDbl(lsFromValue)
                lnToDataVal = CDbl(lsToValue)
            ElseIf Not String.IsNullOrEmpty(lsFromValue) AndAlso DICommon.IsNumeric(lsFromValue, System.Threading.Thread.CurrentThread.CurrentCulture) Then
                lOperatorType = OpertorType.GreaterThenEqualTo
                lnFromDataVal = CDbl(lsFromValue)
                lnToDataVal = 0
            ElseIf Not String.IsNullOrEmpty(lsToValue) AndAlso DICommon.IsNumeric(lsToValue, System.Threading.Thread.CurrentThread.CurrentCulture) Then
                lOperatorType = OpertorType.SmallerThenEqualTo
                lnToDataVal = CDbl(lsToValue)
                lnFromDataVal = 0
            Else
                lOperatorType = OpertorType.None
                lnFromDataVal = 0
                lnToDataVal = 0
            End If
            ' The key column read from the row matches the one SetIndicatorDataValueGrid loaded
            ' for the same ShowIUS mode.
            If goUserPreference.UserSelection.DataViewFilters.IndicatorDataValueFilters.ShowIUS Then
                goUserPreference.UserSelection.DataViewFilters.IndicatorDataValueFilters.Add(CInt(dgFilters.Rows(lnCount).Cells("IUSNId").Value), "", lOperatorType, lnFromDataVal, lnToDataVal)
            Else
                goUserPreference.UserSelection.DataViewFilters.IndicatorDataValueFilters.Add(CInt(dgFilters.Rows(lnCount).Cells("Indicator_NId").Value), "", lOperatorType, lnFromDataVal, lnToDataVal)
            End If

        Next
        ' The include-area checkbox is saved alongside the rebuilt filters.
        goUserPreference.UserSelection.DataViewFilters.IndicatorDataValueFilters.IncludeArea = chkIncludeArea.Checked


    End Sub

End Class
