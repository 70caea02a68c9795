' Edits the legend ranges of the theme chosen in cmbIndicator through the dgrange grid, and drives
' the indicator-classification controls: the level combo, the classification list and the trvIC
' tree. Grid edits are checked in BeforeCellUpdate and written to
' TablePresentation.Themes(...).Legends. The shared mbProcessing flag is raised whenever code
' writes cell values itself, so those writes skip validation. LegendGrid_Enabled hides the grid as
' soon as the form's settings stop matching the stored theme. InitiateStep3 fills the
' classification list and the level table, sets the stored level with its change handler detached,
' and then selects the stored classification.
Imports GaltaRio.Lib.DI_LibBAL.Utility

Partial Public Class frmTable1
    Inherits GaltaRio.UC.DI_UCRTLControl.RTLForm

#Region "Variable"
#End Region

#Region "Controls"
#End Region

#Region "Form Format"
    ''' <summary>
    ''' Sizes dgrange to the form width and shows six named columns of equal width, hiding every
    ''' other column. Each column gets a localized header, and the editable columns are limited to
    ''' Caption, From, To and Color.
    ''' </summary>
    Private Sub ApplyRangeGridStyle()
        Dim lXmlDoc As System.Xml.XmlDocument
        Dim GridWidth As Integer
        Dim ColumnWidth As Integer
        lXmlDoc = GetLanguageFile()
        GridWidth = Me.Width - 50
        Me.dgrange.Size = New Size(Me.Width, Me.dgrange.Height)
        ' With a form width of 650, ColumnWidth is 600 / 6 = 100. The Double result is rounded
        ' when stored in the Integer, so a width of 655 gives 605 / 6 = 100.83, which becomes 101.
        ColumnWidth = (Me.Width - 50) / 6
        With dgrange
            .DisplayLayout.AutoFitStyle = Infragistics.Win.UltraWinGrid.AutoFitStyle.ExtendLastColumn
            ' With external sorting the grid does not reorder rows itself when a header is
            ' clicked, so the legend rows stay in the same order as the theme's Legends list.
            .DisplayLayout.Override.HeaderClickAction = Infragistics.Win.UltraWinGrid.HeaderClickAction.ExternalSortSingle
            .DisplayLayout.Override.ActiveRowAppearance.BackColor = Color.Empty

            .DisplayLayout.Override.ActiveRowAppearance.ForeColor = Color.Black

            .DisplayLayout.GroupByBox.Hidden = True
            .Cursor = Cursors.Hand
        End With
        ' Hides every column except the last one. The loop below then makes only the six columns
        ' it names visible again.
        For i As Integer = 0 To dgrange.DisplayLayout.Bands(0).Columns.Count - 2
            dgrange.DisplayLayout.Bands(0).Columns(i).Hidden = True
        Next
        With Me.dgrange.DisplayLayout.Bands(0)

            ' The Select Case picks the column by name and uses the loop index as its visible
            ' position, so columns 0 to 5 appear in this order: Caption, Legend, From, To, Count,
            ' Color.
            For i As Integer = 0 To 5
                Select Case i
                    Case 0
                        With .Columns("Caption")
                            .Width = ColumnWidth
                            .Header.Caption = GetLngStringValue(lXmlDoc, "CAPTION")
                            .Header.VisiblePosition = i
                            .Header.Appearance.TextHAlign = Infragistics.Win.HAlign.Left
                            ' Caption is the only column given AllowEdit. Legend and Count are
                            ' read-only, and From, To and Color keep the grid's default
                            ' activation.
                            .CellActivation = Infragistics.Win.UltraWinGrid.Activation.AllowEdit
                            .Hidden = False
                            .SortIndicator = Infragistics.Win.UltraWinGrid.SortIndicator.Disabled
                        End With
                    Case 1
                        With .Columns("Legend")
                            .Width = ColumnWidth
                            .Header.Caption = GetLngStringValue(lXmlDoc, "RANGE")
                            .Header.VisiblePosition = i
                            .Header.Appearance.TextHAlign = Infragistics.Win.HAlign.Left
                            .CellActivation = Infragistics.Win.UltraWinGrid.Activation.NoEdit
                            .Hidden = False
                            .SortIndicator = Infragistics.Win.UltraWinGrid.SortIndicator.Disabled
                        End With
                    Case 2
                        With .Columns("From")
                            .Width = ColumnWidth
                            .Header.Caption = GetLngStringValue(lXmlDoc, "FROM")
                            .Header.VisiblePosition = i
                            .Header.Appearance.TextHAlign = Infragistics.Win.HAlign.Right
                            .Hidden = False
                            .SortIndicator = Infragistics.Win.UltraWinGrid.SortIndicator.Disabled
                        End With
                    Case 3
                        With .Columns("To")
                            .Width = ColumnWidth
                            .Header.Caption = GetLngStringValue(lXmlDoc, "TO")
                            .Header.VisiblePosition = i
                            .Header.Appearance.TextHAlign = Infragistics.Win.HAlign.Right
                            .Hidden = False
                            .SortIndicator = Infragistics.Win.UltraWinGrid.SortIndicator.Disabled
                        End With
                    Case 4
                        With .Columns("Count")
                            .Width = ColumnWidth
                            .Header.Caption = GetLngStringValue(lXmlDoc, "COUNT")
                            .Header.VisiblePosition = i
                            .Header.Appearance.TextHAlign = Infragistics.Win.HAlign.Right
                            .CellActivation = Infragistics.Win.UltraWinGrid.Activation.NoEdit
                            .Hidden = False
                            .SortIndicator = Infragistics.Win.UltraWinGrid.SortIndicator.Disabled
                        End With
                    Case 5
                        With .Columns("Color")
                            .Width = ColumnWidth
                            .Header.Caption = GetLngStringValue(lXmlDoc, "COLOR") 'Color
                            .Header.VisiblePosition = i
                            .Header.Appearance.TextHAlign = Infragistics.Win.HAlign.Center
                            .Hidden = False
                            .SortIndicator = Infragistics.Win.UltraWinGrid.SortIndicator.Disabled
                        End With
                    Case 6

                        With .Columns("ID")
                            .Header.VisiblePosition = i
                            .SortIndicator = Infragistics.Win.UltraWinGrid.SortIndicator.Disabled
                        End With
                End Select
            Next i
        End With
        lXmlDoc = Nothing
        GridWidth = Nothing
    End Sub
#Region "Legend Grid Events"
    ''' <summary>
    ''' Clicking a cell at column index 5 opens the color dialog instead of entering edit mode. The
    ''' same event args are passed on, so the Cancel set in the dropdown handler also cancels the
    ''' activation.
    ''' </summary>
    Private Sub dgrange_BeforeCellActivate(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinGrid.CancelableCellEventArgs) Handles dgrange.BeforeCellActivate
        If e.Cell.Column.Index = 5 Then
            dgrange_BeforeCellListDropDown(sender, e)
        End If
    End Sub

    ''' <summary>
    ''' Replaces the grid's own drop-down with the color dialog. mbProcessing is raised before the
    ''' cell value is set, so BeforeCellUpdate returns at once instead of validating that write. The
    ''' drop-down is always cancelled, even when the dialog is dismissed.
    ''' </summary>
    Private Sub dgrange_BeforeCellListDropDown(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinGrid.CancelableCellEventArgs) Handles dgrange.BeforeCellListDropDown
        If dlgColor.ShowDialog() = DialogResult.OK Then 'Color 
            mbProcessing = True
            e.Cell.Value = dlgColor.Color
            ' The grid row index is used as the index into the theme's Legends list, so grid rows
            ' and legends must stay in the same order.
            TablePresentation.Themes(cmbIndicator.SelectedIndex).Legends(e.Cell.Row.Index).Color = dlgColor.Color
        End If
        e.Cancel = True
        mbProcessing = False
    End Sub

    ''' <summary>
    ''' Checks a user edit before the grid accepts it, and copies accepted values into the current
    ''' theme's legend. A rejected edit sets e.Cancel. After any accepted change, FillRangeGrid
    ''' rebuilds the grid.
    ''' </summary>
    Private Sub dgrange_BeforeCellUpdate(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinGrid.BeforeCellUpdateEventArgs) Handles dgrange.BeforeCellUpdate
        If mbProcessing Then Exit Sub
        Try
            Dim ldCurrentTo As Double = 0
            Dim ldCurrentFrom As Double = 0
            Dim ldNextFrom As Double = 0
            Dim lRowIndex As Integer
            ' The row's existing bounds are read from the active cell's row, while the writes
            ' below use e.Cell's row.
            lRowIndex = dgrange.ActiveCell.Row.Index
            If e.Cell.Column.Index = 2 Or e.Cell.Column.Index = 3 Then
                ' FormatNumber rounds to the theme's Decimal places, and the last argument turns
                ' off digit grouping so the string converts back to a Double. In this method
                ' ldCurrentTo holds the new value, ldCurrentFrom the row's From cell, and
                ' ldNextFrom the row's To cell.
                ldCurrentTo = FormatNumber(e.NewValue, TablePresentation.Themes(cmbIndicator.SelectedIndex).Decimal, , , TriState.False)
                ldCurrentFrom = FormatNumber(dgrange.DisplayLayout.Rows(lRowIndex).Cells(2).Value, TablePresentation.Themes(cmbIndicator.SelectedIndex).Decimal, , , TriState.False)
                ldNextFrom = FormatNumber(dgrange.DisplayLayout.Rows(lRowIndex).Cells(3).Value, TablePresentation.Themes(cmbIndicator.SelectedIndex).Decimal, , , TriState.False)
            End If

            Me.Cursor = Cursors.WaitCursor
            Select Case e.Cell.Column.Index
                Case 0
                    ' An empty caption is stored as String.Empty; any other text is stored as
                    ' typed.
                    If String.IsNullOrEmpty(e.NewValue.ToString) Then
                        TablePresentation.Themes(cmbIndicator.SelectedIndex).Legends(e.Cell.Row.Index).Caption = String.Empty
                    Else
                        If e.NewValue.ToString.Length > 0 Then
                            TablePresentation.Themes(cmbIndicator.SelectedIndex).Legends(e.Cell.Row.Index).Caption = CStr(e.NewValue)
                        End If
                    End If
                Case 2
                    ' Rejects the edit when the From cell's text is not numeric in the current
                    ' culture.
                    If Not DICommon.IsNumeric(dgrange.Rows(lRowIndex).Cells(2).Text, Threading.Thread.CurrentThread.CurrentCulture) Then
                        e.Cancel = True
                        Me.Cursor = Cursors.Default
                        Exit Sub
                    End If
                    ' A new From must lie between txtMinimum and the row's current To. For
                    ' example, with a minimum of 0 and a row spanning 10 to 20, a From of 25 is
                    ' cancelled and a From of 5 is stored.
                    If CDbl(e.NewValue) > ldNextFrom Or CDbl(e.NewValue) < CDbl(txtMinimum.Text) Then
                        e.Cancel = True
                        Me.Cursor = Cursors.Default
                        Exit Sub
                    Else
                        TablePresentation.Themes(cmbIndicator.SelectedIndex).Legends(e.Cell.Row.Index).RangeFrom = CDbl(e.NewValue)
                    End If

                Case 3
                    If Not DICommon.IsNumeric(CStr(ldCurrentTo), Threading.Thread.CurrentThread.CurrentCulture) Then
                        e.Cancel = True
                        Me.Cursor = Cursors.Default
                        Exit Sub
                    End If
                    ' The rounded To must lie between the row's From and txtMaximum. For example,
                    ' with 1 decimal place, a row From of 10 and a maximum of 100, typing 15.26
                    ' rounds to 15.3, which is accepted and stored.
                    If ldCurrentTo < ldCurrentFrom Or ldCurrentTo > CDbl(txtMaximum.Text) Then
                        e.Cancel = True
                        Me.Cursor = Cursors.Default
                        Exit Sub
                    Else
                        TablePresentation.Themes(cmbIndicator.SelectedIndex).Legends(e.Cell.Row.Index).RangeTo = CDbl(ldCurrentTo)
                    End If

                Case 5
                    TablePresentation.Themes(cmbIndicator.SelectedIndex).Legends(e.Cell.Row.Index).Color = e.NewValue 'Color
            End Select
            FillRangeGrid()
        Catch ex As Exception
            e.Cancel = True
            Me.Cursor = Cursors.Default
        End Try
        Me.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Controls how the grid reacts to a value it cannot convert. Non-numeric text in the active
    ''' cell restores the cell's original value, while numeric text or no active cell leaves the
    ''' value alone. In every case the grid's own error message is suppressed.
    ''' </summary>
    Private Sub dgrange_CellDataError(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinGrid.CellDataErrorEventArgs) Handles dgrange.CellDataError
        Try
            Dim Num As Integer

            If IsNothing(dgrange.ActiveCell) OrElse DICommon.IsNumeric(dgrange.ActiveCell.Text.ToString, Threading.Thread.CurrentThread.CurrentCulture) Then
                Num = 0
            Else
                Num = 1
            End If

            ' Num is used as a Boolean, so 1 means restore and 0 means keep.
            If Num Then
                e.RestoreOriginalValue = True
            End If
            e.RaiseErrorEvent = False
        Catch ex As Exception

        End Try
    End Sub

    Private Sub dgrange_AfterSortChange(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinGrid.BandEventArgs) Handles dgrange.AfterSortChange
    End Sub
    Private Sub dgrange_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles dgrange.KeyDown

        ' Enter and the four arrow keys (Left, Up, Right and Down have consecutive key codes)
        ' commit the edited row and put focus back on the same cell.
        If e.KeyCode = Keys.Enter Or (e.KeyCode >= Keys.Left And e.KeyCode <= Keys.Down) Then
            Dim activeGrid As Infragistics.Win.UltraWinGrid.UltraGrid
            Dim activeCell As Infragistics.Win.UltraWinGrid.UltraGridCell

            Dim activeRow As Integer = 0
            Dim activeColumn As Integer = 0

            If TypeOf sender Is Infragistics.Win.UltraWinGrid.UltraGrid Then
                activeGrid = sender
            End If
            If Not activeGrid Is Nothing Then
                activeCell = activeGrid.ActiveCell
            End If
            If Not IsNothing(activeCell) AndAlso activeCell.IsInEditMode Then

                activeColumn = activeCell.Column.Index
                activeRow = activeCell.Row.Index

                ' The flag is cleared first so the commit goes through BeforeCellUpdate
                ' validation. It is raised again only after a successful commit, while FormatCells
                ' rewrites the From and To cells.
                mbProcessing = False
                If activeGrid.PerformAction(Infragistics.Win.UltraWinGrid.UltraGridAction.CommitRow) Then
                    mbProcessing = True
                    FormatCells()
                    ' Reactivates the cell by the row and column indexes saved before the commit,
                    ' since focus can move while the cells are rewritten.
                    activeGrid.DisplayLayout.Rows(activeRow).Cells(activeColumn).Activate()
                End If


            End If
        End If


    End Sub
    ''' <summary>
    ''' Right-aligns the From, To and Count cells (indexes 2 to 4) of each row as it is initialized,
    ''' using a new Appearance object for each row.
    ''' </summary>
    Private Sub dgrange_InitializeRow(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinGrid.InitializeRowEventArgs) Handles dgrange.InitializeRow
        Dim alCnter As New Infragistics.Win.Appearance
        alCnter.TextHAlign = Infragistics.Win.HAlign.Right
        e.Row.Cells(2).Appearance = alCnter
        e.Row.Cells(3).Appearance = alCnter
        e.Row.Cells(4).Appearance = alCnter
    End Sub

    ''' <summary>
    ''' Writes each legend's From and To into the grid, rounded to the theme's Decimal places.
    ''' mbProcessing stays raised during the writes so BeforeCellUpdate ignores them. The loop
    ''' assumes the grid has at least as many rows as the theme has legends; otherwise the exception
    ''' ends the loop and the flag is still cleared.
    ''' </summary>
    Private Sub FormatCells()
        Try
            mbProcessing = True
            For i As Integer = 0 To TablePresentation.Themes(cmbIndicator.SelectedIndex).Legends.Count - 1
                dgrange.DisplayLayout.Rows(i).Cells(2).Value = FormatNumber(TablePresentation.Themes(cmbIndicator.SelectedIndex).Legends(i).RangeFrom, TablePresentation.Themes(cmbIndicator.SelectedIndex).Decimal)
                dgrange.DisplayLayout.Rows(i).Cells(3).Value = FormatNumber(TablePresentation.Themes(cmbIndicator.SelectedIndex).Legends(i).RangeTo, TablePresentation.Themes(cmbIndicator.SelectedIndex).Decimal)
            Next
            mbProcessing = False
        Catch ex As Exception
            mbProcessing = False
        End Try
    End Sub

    ''' <summary>
    ''' Runs on any change to the minimum, maximum, high-is-good, decimal or break controls, and
    ''' only when colors are being added. The grid is hidden as soon as one form value differs from
    ''' the stored theme. It is shown again only when every value matches and both bounds are
    ''' numeric; if the bounds are not numeric, its visibility is left as it was.
    ''' </summary>
    Private Sub LegendGrid_Enabled(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtMinimum.TextChanged, txtMaximum.TextChanged, cmbHighGood.SelectedIndexChanged, nudDecimal.ValueChanged, nudBreaks.ValueChanged, cmbBreaks.SelectedIndexChanged
        If Not IsNothing(TablePresentation) Then
            If TablePresentation.AddColor Then
                If TablePresentation.Themes(cmbIndicator.SelectedIndex).BreakCount <> CInt(nudBreaks.Value) Then
                    Me.dgrange.Visible = False
                    Exit Sub
                ElseIf DILanguage.GetLanguageString(TablePresentation.Themes(cmbIndicator.SelectedIndex).BreakType.ToString) <> cmbBreaks.Text Then
                    Me.dgrange.Visible = False
                    Exit Sub
                ElseIf Not String.IsNullOrEmpty(txtMinimum.Text) AndAlso DICommon.IsNumeric(txtMinimum.Text, Threading.Thread.CurrentThread.CurrentCulture) AndAlso TablePresentation.Themes(cmbIndicator.SelectedIndex).Minimum <> CDec(txtMinimum.Text) Then
                    Me.dgrange.Visible = False
                    Exit Sub
                ElseIf Not String.IsNullOrEmpty(txtMaximum.Text) AndAlso DICommon.IsNumeric(txtMaximum.Text, Threading.Thread.CurrentThread.CurrentCulture) AndAlso TablePresentation.Themes(cmbIndicator.SelectedIndex).Maximum <> CDec(txtMaximum.Text) Then
                    Me.dgrange.Visible = False
                    Exit Sub
                ElseIf TablePresentation.Themes(cmbIndicator.SelectedIndex).Decimal <> CInt(nudDecimal.Value) Then
                    Me.dgrange.Visible = False
                    Exit Sub
                ElseIf TablePresentation.Themes(cmbIndicator.SelectedIndex).HighIsGood Then
                    ' In cmbHighGood, index 0 stands for high-is-good and index 1 for the
                    ' opposite. A mismatch with the theme hides the grid.
                    If cmbHighGood.SelectedIndex <> 0 Then
                        Me.dgrange.Visible = False
                        Exit Sub
                    End If
                Else
                    If cmbHighGood.SelectedIndex <> 1 Then
                        Me.dgrange.Visible = False
                        Exit Sub
                    End If
                End If

                If DICommon.IsNumeric(txtMinimum.Text, Threading.Thread.CurrentThread.CurrentCulture) AndAlso DICommon.IsNumeric(txtMaximum.Text, Threading.Thread.CurrentThread.CurrentCulture) Then
                    Me.dgrange.Visible = True
                End If
            End If
        End If
    End Sub

#End Region

    ''' <summary>
    ''' Prepares the classification controls for this step. The level combo is enabled only when an
    ''' indicator classification is selected. The stored level is applied with its change handler
    ''' detached, so this does not rebuild the tree or clear saved node selections. The stored
    ''' classification is selected last.
    ''' </summary>
    Private Sub InitiateStep3()
        cmbClassificationLevel.Enabled = TablePresentation.SelectedIndicatorClassification
        FillColumnArrangementList()
        SetArrangementListViews()
        PageFormatting()
        FillLevels()

        RemoveHandler cmbClassificationLevel.SelectedIndexChanged, AddressOf cmbClassificationLevel_SelectedIndexChanged
        cmbClassificationLevel.SelectedValue = TablePresentation.IndicatorClassificationLevel
        AddHandler cmbClassificationLevel.SelectedIndexChanged, AddressOf cmbClassificationLevel_SelectedIndexChanged


        chkColArrang.Checked = TablePresentation.SelectedColumnArrangement
        chkICArrang.Checked = TablePresentation.SelectedIndicatorClassification
        chkICArrang.Enabled = True
        chkColArrang.Enabled = True
        mbProcessedStep3 = True
        SelectIC()
    End Sub

    ''' <summary>
    ''' Rebuilds the trvIC tree for the current classification type and level, then re-checks the
    ''' saved nodes by their NId strings. Level -1 stands for all levels: it loads up to 10 levels
    ''' and checks every node.
    ''' </summary>
    Private Sub IntializeICTree()
        Dim sSelectedNodes As New List(Of String)
        Dim lSelectedNode As Integer
        ' The Count test runs even when SelectedNodes is Nothing, because `And` evaluates both
        ' sides.
        If Not IsNothing(TablePresentation.SelectedNodes) And TablePresentation.SelectedNodes.Count > 0 Then
            For lSelectedNode = 0 To TablePresentation.SelectedNodes.Count - 1
                sSelectedNodes.Add(TablePresentation.SelectedNodes(lSelectedNode).NId.ToString)
            Next
        End If

        trvIC.TreeType = UC.DI_UCTreeControl.TreeType.ListDataFilterTree
        trvIC.DBConnection = _DbConnection
        trvIC.DBQueries = _DbQuery
        trvIC.GlobalColor = System.Drawing.ColorTranslator.FromHtml(_DbUserPreference.General.GlobalColor)
        trvIC.DisplayCheckboxes = True
        trvIC.IndicatorClassificationType = TablePresentation.IndicatorClassification

        If TablePresentation.IndicatorClassificationLevel = -1 Then
            trvIC.ICMaxTreeLevel = 10
        Else
            trvIC.ICMaxTreeLevel = TablePresentation.IndicatorClassificationLevel
        End If

        trvIC.LoadTree()
        trvIC.LoadAllNodes()
        trvIC.CheckedTreeNodes(sSelectedNodes)

        If TablePresentation.IndicatorClassificationLevel = -1 Then
            trvIC.CheckedAllNodes()
        End If
    End Sub

    ''' <summary>
    ''' Saves the chosen level and rebuilds the tree. Choosing a specific level unchecks all nodes
    ''' and clears both the stored and the tree's selected-node lists, while choosing All (-1)
    ''' leaves every node checked. Errors are shown to the user instead of being thrown.
    ''' </summary>
    Private Sub cmbClassificationLevel_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbClassificationLevel.SelectedIndexChanged
        Try

            If Not IsNothing(TablePresentation) Then
                If cmbClassificationLevel.SelectedValue = -1 Then
                    TablePresentation.IndicatorClassificationLevel = -1
                Else
                    TablePresentation.IndicatorClassificationLevel = Convert.ToInt32(cmbClassificationLevel.SelectedValue.ToString)
                End If
                IntializeICTree()

                If TablePresentation.IndicatorClassificationLevel <> -1 Then
                    trvIC.UncheckedAllNodes()
                    TablePresentation.SelectedNodes.Clear()
                    trvIC.SelectedNodesInfo.Clear()
                End If
            End If
        Catch ex As Exception
            ShowErrorMessage(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Builds the level list 1 to 10 followed by a localized All entry with value -1, and binds it
    ''' to cmbClassificationLevel.
    ''' </summary>
    Private Sub FillLevels()
        Dim lTable As New DataTable
        Dim lRow As DataRow
        lTable.Columns.Add("LevelId", GetType(Integer))
        lTable.Columns.Add("LevelName")

        For lCount As Integer = 1 To 10
            lRow = lTable.NewRow
            lRow("LevelId") = lCount
            lRow("LevelName") = lCount
            lTable.Rows.Add(lRow)
        Next

        lRow = lTable.NewRow
        lRow("LevelId") = -1
        lRow("LevelName") = DILanguage.GetLanguageString("ALL")
        lTable.Rows.Add(lRow)

        ' The handler is detached while the combo is bound, so binding does not rebuild the tree
        ' or clear the saved selection.
        RemoveHandler cmbClassificationLevel.SelectedIndexChanged, AddressOf cmbClassificationLevel_SelectedIndexChanged


        cmbClassificationLevel.DisplayMember = "LevelName"
        cmbClassificationLevel.ValueMember = "LevelId"
        cmbClassificationLevel.DataSource = lTable

        AddHandler cmbClassificationLevel.SelectedIndexChanged, AddressOf cmbClassificationLevel_SelectedIndexChanged

        ' The handler is attached again before this line, so if setting index 0 (level 1) changes
        ' the selection, cmbClassificationLevel_SelectedIndexChanged runs.
        If TablePresentation.SelectedIndicatorClassification = False Then
            cmbClassificationLevel.SelectedIndex = 0
        End If


    End Sub

    ''' <summary>
    ''' Selects the list item that matches the stored classification type. The indexes follow the
    ''' order in which FillSelListViews adds the items, so changing one requires changing the other.
    ''' </summary>
    Private Sub SelectIC()
        If TablePresentation.SelectedIndicatorClassification = True Then
            Select Case TablePresentation.IndicatorClassification
                Case GaltaRio.Lib.DI_LibDAL.Queries.ICType.Source
                    lstClassi.Items(4).Selected = True
                Case GaltaRio.Lib.DI_LibDAL.Queries.ICType.Sector
                    lstClassi.Items(0).Selected = True
                Case GaltaRio.Lib.DI_LibDAL.Queries.ICType.CF
                    lstClassi.Items(2).Selected = True
                Case GaltaRio.Lib.DI_LibDAL.Queries.ICType.Convention
                    lstClassi.Items(6).Selected = True
                Case GaltaRio.Lib.DI_LibDAL.Queries.ICType.Goal
                    lstClassi.Items(1).Selected = True
                Case GaltaRio.Lib.DI_LibDAL.Queries.ICType.Institution
                    lstClassi.Items(5).Selected = True
                Case GaltaRio.Lib.DI_LibDAL.Queries.ICType.Theme
                    lstClassi.Items(3).Selected = True
            End Select
        End If
    End Sub

    ''' <summary>
    ''' Fills lstClassi with seven localized classification names in a fixed order. Each item's Tag
    ''' holds its ICType, and SelectIC selects items by that same order.
    ''' </summary>
    Private Sub FillSelListViews()
        Dim lXmlDoc As System.Xml.XmlDocument
        lXmlDoc = GetLanguageFile()

        lstClassi.Items.Clear()
        lstClassi.Items.Add(GetLngStringValue(lXmlDoc, "Sector".ToUpper)).Tag = GaltaRio.Lib.DI_LibDAL.Queries.ICType.Sector
        lstClassi.Items.Add(GetLngStringValue(lXmlDoc, "Goal".ToUpper)).Tag = GaltaRio.Lib.DI_LibDAL.Queries.ICType.Goal
        lstClassi.Items.Add(GetLngStringValue(lXmlDoc, "CF".ToUpper)).Tag = GaltaRio.Lib.DI_LibDAL.Queries.ICType.CF
        lstClassi.Items.Add(GetLngStringValue(lXmlDoc, "Theme".ToUpper)).Tag = GaltaRio.Lib.DI_LibDAL.Queries.ICType.Theme
        lstClassi.Items.Add(GetLngStringValue(lXmlDoc, "SOURCECOMMON".ToUpper)).Tag = GaltaRio.Lib.DI_LibDAL.Queries.ICType.Source
        lstClassi.Items.Add(GetLngStringValue(lXmlDoc, "Institution".ToUpper)).Tag = GaltaRio.Lib.DI_LibDAL.Queries.ICType.Institution
        lstClassi.Items.Add(GetLngStringValue(lXmlDoc, "Convention".ToUpper)).Tag = GaltaRio.Lib.DI_LibDAL.Queries.ICType.Convention
    End Sub

    ''' <summary>
    ''' Gives lstClassi one localized column at 95% of the list width, then fills its items. Any
    ''' error is shown to the user.
    ''' </summary>
    Private Sub SetArrangementListViews()
        Try
            Dim lXmlDoc As System.Xml.XmlDocument
            lXmlDoc = GetLanguageFile()

            lstClassi.Columns.Clear()
            lstClassi.Columns.Add(GetLngStringValue(lXmlDoc, "CLASSIFICATION_INDICATOR"), CInt(lstClassi.Width * 0.95), HorizontalAlignment.Left)

            FillSelListViews()

        Catch ex As Exception
            ShowErrorMessage(ex)
        End Try
    End Sub

#End Region

End Class
