' Turns the data-value and most-recent-data settings of the filter dialog into SQL condition text
' and user-preference values, and commits them when OK is pressed. The dgFilters grid gives one
' condition per indicator or IUS row, and the cmbFilter operator with its text boxes gives one
' condition over all data. On OK the temporary selection replaces goUserPreference.UserSelection,
' then the grid is applied if any row has a bound, otherwise the single filter is applied.
' _ChangeRequired is set by comparing the result with the baselines that ActivateDataFilter,
' ActivateTimeFilter and other members of the class recorded.
Imports GaltaRio.Lib.DI_LibDAL.Connection
Imports GaltaRio.Lib.DI_LibDAL
Imports GaltaRio.Lib.DI_LibBAL.Utility
Imports Infragistics.Win.UltraWinGrid
Imports GaltaRio.Lib.DI_LibDAL.DIQueries
Imports GaltaRio.Lib.DI_LibDAL.UserSelection
Imports GaltaRio.Lib.DI_LibBAL.Connection

Partial Public Class frmDataFilters
    Inherits GaltaRio.UC.DI_UCRTLControl.RTLForm

    ' moTempUserSelection holds the changes while the window is open.
    ' On OK it is copied into the user preferences.

#Region " Data Value/IUS Filter "

    ''' <summary>
    ''' Builds a condition joined by OR with one clause per grid row that has a numeric bound; the
    ''' key column is Indicator_NId when btnShowInd.Tag equals Button.HIDE, otherwise IUSNId. For
    ''' example, key 5 with From 1 and To 10 plus key 7 with no bounds gives " ( (IUS.IUSNId = 5 AND
    ''' (expr BETWEEN 1 AND 10)) OR  IUS.IUSNId IN (7))". Here expr is what MakeNumericData builds
    ''' for the server type. The result is "" when dgFilters is Nothing or no row has a numeric
    ''' bound.
    ''' </summary>
    Private Function GetIUSFilterValue() As String
        Dim lFilterString As String
        Dim lsDecimalPointCurrent As String
        Dim lsDecimalPointUniversal As String
        ' Holders for IUSNIds and/or Indicator_NIds
        Dim lsIUSNIds As String
        Dim lsRangeTo As String
        Dim lsRangeFrom As String
        Dim lnRow As Integer

        If IsNothing(dgFilters) Then Return ""
        lFilterString = ""
        lsIUSNIds = ""
        ' SQL number literals need a period, so the current culture's separator is swapped for the
        ' en-US one. Under a comma culture, "2,5" becomes "2.5".
        lsDecimalPointCurrent = Threading.Thread.CurrentThread.CurrentCulture.NumberFormat.NumberDecimalSeparator
        lsDecimalPointUniversal = New Globalization.CultureInfo("en-US").NumberFormat.NumberDecimalSeparator
        lsRangeTo = ""
        lsRangeFrom = ""

        For lnRow = 0 To dgFilters.Rows.Count - 1
            ' Both cells are read as text; IsNumeric below decides whether each bound is usable.
            lsRangeTo = dgFilters.Rows(lnRow).Cells(TO_COLUMN).Value.ToString
            lsRangeFrom = dgFilters.Rows(lnRow).Cells(FROM_COLUMN).Value.ToString
            ' Both bounds numeric gives an inclusive BETWEEN; the From value is written first, as
            ' the lower bound.
            If lsRangeTo.Length > 0 AndAlso lsRangeFrom.Length > 0 AndAlso IsNumeric(lsRangeTo) AndAlso IsNumeric(lsRangeFrom) Then
                If lFilterString.Length > 0 Then
                    lFilterString &= " OR "
                End If
                If btnShowInd.Tag.ToString = Button.HIDE.ToString Then
                    lFilterString &= " (IUS.Indicator_NId = " & dgFilters.Rows(lnRow).Cells("Indicator_NId").Value
                Else
                    lFilterString &= " (IUS.IUSNId = " & dgFilters.Rows(lnRow).Cells("IUSNId").Value
                End If
                lFilterString &= " AND (" & MakeNumericData(goUserPreference.Database.SelectedConnectionDetail.ServerType, "Data_value") & " BETWEEN "
                lFilterString &= Replace(lsRangeFrom, lsDecimalPointCurrent, lsDecimalPointUniversal) & " AND "
                lFilterString &= Replace(lsRangeTo, lsDecimalPointCurrent, lsDecimalPointUniversal) & "))"
            ElseIf lsRangeTo.Length > 0 AndAlso IsNumeric(lsRangeTo) Then
                If lFilterString.Length > 0 Then
                    lFilterString &= " OR "
                End If
                If btnShowInd.Tag.ToString = Button.HIDE.ToString Then
                    lFilterString &= " (IUS.Indicator_NId = " & dgFilters.Rows(lnRow).Cells("Indicator_NId").Value
                Else
                    lFilterString &= " (IUS.IUSNId = " & dgFilters.Rows(lnRow).Cells("IUSNId").Value
                End If
                lFilterString &= " AND (" & MakeNumericData(goUserPreference.Database.SelectedConnectionDetail.ServerType, "Data_value") & " <= "
                lFilterString &= Replace(lsRangeTo, lsDecimalPointCurrent, lsDecimalPointUniversal) & "))"
            ElseIf lsRangeFrom.Length > 0 AndAlso IsNumeric(lsRangeFrom) Then
                If lFilterString.Length > 0 Then
                    lFilterString &= " OR "
                End If
                If btnShowInd.Tag.ToString = Button.HIDE.ToString Then
                    lFilterString &= " (IUS.Indicator_NId = " & dgFilters.Rows(lnRow).Cells("Indicator_NId").Value
                Else
                    lFilterString &= " (IUS.IUSNId = " & dgFilters.Rows(lnRow).Cells("IUSNId").Value
                End If
                lFilterString &= " AND (" & MakeNumericData(goUserPreference.Database.SelectedConnectionDetail.ServerType, "Data_value") & " >= "
                lFilterString &= Replace(lsRangeFrom, lsDecimalPointCurrent, lsDecimalPointUniversal) & "))"
            Else
                ' Formulate IUSN Id's
                If lsIUSNIds.Length > 0 Then lsIUSNIds &= ","
                ' A row with no numeric bound, including one whose cell holds non-numeric text,
                ' adds only its key to a comma list. That list is used only if another row
                ' produced a range clause, so a grid with no bounds yields no condition at all.
                If btnShowInd.Tag.ToString = Button.HIDE.ToString Then
                    lsIUSNIds &= dgFilters.Rows(lnRow).Cells("Indicator_NId").Value.ToString
                Else
                    lsIUSNIds &= dgFilters.Rows(lnRow).Cells("IUSNId").Value.ToString
                End If
            End If

            lsRangeTo = ""
            lsRangeFrom = ""
        Next

        ' If there is a filter for specific IUS (IUSNIDS) then 
        ' Append IUS filters to the datafilters with OR otherwise 
        ' Data filters intersect (AND) Indicator filters and return
        ' incorrect output.
        If lFilterString.Length > 0 AndAlso lsIUSNIds.Length > 0 Then
            If lFilterString.Length > 0 Then
                lFilterString &= " OR "
            End If
            If btnShowInd.Tag.ToString = Button.HIDE.ToString Then
                lFilterString &= " IUS.Indicator_NId IN (" & lsIUSNIds & ")"
            Else
                lFilterString &= " IUS.IUSNId IN (" & lsIUSNIds & ")"
            End If
        End If

        If lFilterString.Length > 0 Then
            ' The whole OR chain is wrapped in parentheses so it stays one unit if it is combined
            ' with other conditions.
            lFilterString = " (" & lFilterString & ")"
        End If

        Return lFilterString
    End Function

    ''' <summary>
    ''' Returns True as soon as any row has a non-blank From or To after trimming, even when the
    ''' text is not numeric. In that case btnOk_Click takes the grid path although GetIUSFilterValue
    ''' may return "". Any exception while reading the grid gives False.
    ''' </summary>
    Private Function IsValidIUSFilter() As Boolean
        Dim lnRet As Boolean = False
        Dim lnRow As Integer
        Try
            For lnRow = 0 To dgFilters.DisplayLayout.Rows.Count - 1
                If Not String.IsNullOrEmpty(dgFilters.DisplayLayout.Rows(lnRow).Cells(FROM_COLUMN).Value.ToString.Trim) _
                    Or Not String.IsNullOrEmpty(dgFilters.DisplayLayout.Rows(lnRow).Cells(TO_COLUMN).Value.ToString.Trim) Then
                    lnRet = True
                    Exit For
                End If
            Next
        Catch ex As Exception
            lnRet = False
        End Try

        Return lnRet
    End Function

#End Region

#Region " Data Value Filter "

    Private Sub ActivateDataFilter()

        ' The items are added in a fixed order because indices 0 to 4 are matched by every Select
        ' Case in this file. SetDataFilterInterface also casts the stored OpertorType straight to
        ' an index.
        cmbFilter.Items.Clear()
        With cmbFilter.Items
            .Add(DILanguage.GetLanguageString("NONE"))
            .Add(DILanguage.GetLanguageString("BETWEEN"))
            .Add(DILanguage.GetLanguageString("GREATERTHAN"))
            .Add(DILanguage.GetLanguageString("LESSTHAN"))
            .Add(DILanguage.GetLanguageString("EQUALTO"))
        End With
        cmbFilter.SelectedIndex = 0

        SetDataFilterInterface()

        ' The single-filter baseline is recorded only when the grid holds no bounds, matching the
        ' branch btnOk_Click will compare against.
        If IsValidIUSFilter() = False Then
            msOriginalFilterString = GetDataFilterValue()
        End If
    End Sub

    Private Sub SetDataFilterInterface()

        ' Selecting the stored operator raises cmbFilter_SelectedIndexChanged, which shows the
        ' text boxes that the operator needs.
        cmbFilter.SelectedIndex = CInt(goUserPreference.UserSelection.DataViewFilters.DataValueFilter.OpertorType)

        Select Case goUserPreference.UserSelection.DataViewFilters.DataValueFilter.OpertorType

            Case OpertorType.NONE
                txtFromValue.Text = String.Empty
                txtToValue.Text = String.Empty

            Case OpertorType.BETWEEN
                txtFromValue.Text = goUserPreference.UserSelection.DataViewFilters.DataValueFilter.FromDataValue
                txtToValue.Text = goUserPreference.UserSelection.DataViewFilters.DataValueFilter.ToDataValue

            Case OpertorType.GREATERTHAN
                txtFromValue.Text = goUserPreference.UserSelection.DataViewFilters.DataValueFilter.FromDataValue
                txtToValue.Text = String.Empty

            ' A less-than value is stored in ToDataValue, as UpdateUserSelectionForDataValueFilter
            ' does, but it is shown and edited in txtFromValue.
            Case OpertorType.LESSTHAN
                txtFromValue.Text = goUserPreference.UserSelection.DataViewFilters.DataValueFilter.ToDataValue
                txtToValue.Text = String.Empty

            Case OpertorType.EQUALTO
                txtFromValue.Text = goUserPreference.UserSelection.DataViewFilters.DataValueFilter.FromDataValue
                txtToValue.Text = String.Empty
        End Select

    End Sub


    ''' <summary>
    ''' Lays out the value boxes to the right of the combo with 7-pixel gaps. With the combo at Left
    ''' 10 and Width 100, txtFromValue.Left becomes 117. Hidden boxes keep their text, but only
    ''' BETWEEN reads txtToValue.
    ''' </summary>
    Private Sub cmbFilter_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbFilter.SelectedIndexChanged

        Select Case cmbFilter.SelectedIndex
            Case 0
                txtFromValue.Visible = False
                txtToValue.Visible = False
                lblAnd.Visible = False

            Case 1
                ' BETWEEN lines up the From box, the "and" label and the To box on one row at the
                ' combo's top.
                txtFromValue.Left = cmbFilter.Left + cmbFilter.Width + 7
                txtFromValue.Top = cmbFilter.Top
                lblAnd.Top = cmbFilter.Top
                lblAnd.Left = txtFromValue.Left + txtFromValue.Width + 7
                txtToValue.Top = cmbFilter.Top
                txtToValue.Left = lblAnd.Left + lblAnd.Width + 7

                txtFromValue.Visible = True
                lblAnd.Visible = True
                txtToValue.Visible = True

            ' GREATERTHAN, LESSTHAN and EQUALTO use only the From box, at the same place as in
            ' BETWEEN.
            Case 2
                txtFromValue.Left = cmbFilter.Left + cmbFilter.Width + 7
                txtFromValue.Top = cmbFilter.Top
                txtFromValue.Visible = True
                lblAnd.Visible = False
                txtToValue.Visible = False

            Case 3
                txtFromValue.Left = cmbFilter.Left + cmbFilter.Width + 7
                txtFromValue.Top = cmbFilter.Top
                txtFromValue.Visible = True
                lblAnd.Visible = False
                txtToValue.Visible = False

            Case 4
                txtFromValue.Left = cmbFilter.Left + cmbFilter.Width + 7
                txtFromValue.Top = cmbFilter.Top
                txtFromValue.Visible = True
                lblAnd.Visible = False
                txtToValue.Visible = False
        End Select
    End Sub


    ''' <summary>
    ''' Writes the single filter straight into goUserPreference, not moTempUserSelection. Clearing
    ''' first means that an operator of NONE or text that is not numeric leaves the stored filter
    ''' cleared.
    ''' </summary>
    Private Sub UpdateUserSelectionForDataValueFilter()
        goUserPreference.UserSelection.DataViewFilters.DataValueFilter.Clear()
        If cmbFilter.SelectedIndex >= 0 Then
            Select Case cmbFilter.SelectedIndex

                Case 0
                    'Do nothing

                Case 1
                    ' Numbers are checked and parsed with the current culture here, unlike the SQL
                    ' text, which is rewritten to en-US form in GetDataFilterValue.
                    If DICommon.IsNumeric(txtToValue.Text, Threading.Thread.CurrentThread.CurrentCulture) _
                    AndAlso DICommon.IsNumeric(txtFromValue.Text, Threading.Thread.CurrentThread.CurrentCulture) Then
                        goUserPreference.UserSelection.DataViewFilters.DataValueFilter.OpertorType = GaltaRio.Lib.DI_LibDAL.UserSelection.OpertorType.BETWEEN
                        goUserPreference.UserSelection.DataViewFilters.DataValueFilter.FromDataValue = CDbl(txtFromValue.Text)
                        goUserPreference.UserSelection.DataViewFilters.DataValueFilter.ToDataValue = CDbl(txtToValue.Text)
                    End If

                Case 2
                    If DICommon.IsNumeric(txtFromValue.Text, Threading.Thread.CurrentThread.CurrentCulture) Then
                        goUserPreference.UserSelection.DataViewFilters.DataValueFilter.OpertorType = GaltaRio.Lib.DI_LibDAL.UserSelection.OpertorType.GREATERTHAN
                        goUserPreference.UserSelection.DataViewFilters.DataValueFilter.FromDataValue = CDbl(txtFromValue.Text)
                        ' The bound that is not used is stored as 0.
                        goUserPreference.UserSelection.DataViewFilters.DataValueFilter.ToDataValue = CDbl(0)
                    End If

                Case 3
                    If DICommon.IsNumeric(txtFromValue.Text, Threading.Thread.CurrentThread.CurrentCulture) Then
                        goUserPreference.UserSelection.DataViewFilters.DataValueFilter.OpertorType = GaltaRio.Lib.DI_LibDAL.UserSelection.OpertorType.LESSTHAN
                        goUserPreference.UserSelection.DataViewFilters.DataValueFilter.FromDataValue = CDbl(0)
                        ' For less-than, the single entered value goes into ToDataValue and
                        ' FromDataValue is 0.
                        goUserPreference.UserSelection.DataViewFilters.DataValueFilter.ToDataValue = CDbl(txtFromValue.Text)
                    End If

                Case 4
                    If DICommon.IsNumeric(txtFromValue.Text, Threading.Thread.CurrentThread.CurrentCulture) Then
                        goUserPreference.UserSelection.DataViewFilters.DataValueFilter.OpertorType = GaltaRio.Lib.DI_LibDAL.UserSelection.OpertorType.EQUALTO
                        goUserPreference.UserSelection.DataViewFilters.DataValueFilter.FromDataValue = CDbl(txtFromValue.Text)
                        goUserPreference.UserSelection.DataViewFilters.DataValueFilter.ToDataValue = CDbl(0)
                    End If
            End Select
        End If
    End Sub


    ''' <summary>
    ''' Returns the single filter as "(expr op value)" over D.Data_Value. Greater-than and less-than
    ''' are strict here, while the grid uses &gt;= and &lt;=. For example, GREATERTHAN with "3,5"
    ''' under a comma culture gives "(expr &gt; 3.5)". Invalid or missing input gives "".
    ''' </summary>
    Private Function GetDataFilterValue() As String
        Dim lsDecimalPointCurrent As String
        Dim lsDecimalPointUniversal As String
        Dim lFilterString As String = ""
        lsDecimalPointCurrent = Threading.Thread.CurrentThread.CurrentCulture.NumberFormat.NumberDecimalSeparator()
        lsDecimalPointUniversal = New Globalization.CultureInfo("en-US").NumberFormat.NumberDecimalSeparator()
        ' An empty combo text, such as before the items are filled, yields no condition.
        If cmbFilter.Text.Length > 0 Then

            Select Case cmbFilter.SelectedIndex

                Case 0
                    'Do nothing

                Case 1
                    If IsNumeric(txtToValue.Text) AndAlso IsNumeric(txtFromValue.Text) Then
                        lFilterString = "(" & MakeNumericData(goUserPreference.Database.SelectedConnectionDetail.ServerType, "D.Data_Value") & " BETWEEN " & Replace(txtFromValue.Text, lsDecimalPointCurrent, lsDecimalPointUniversal)
                        lFilterString += " AND " & Replace(txtToValue.Text, lsDecimalPointCurrent, lsDecimalPointUniversal) & ")"
                    End If

                Case 2
                    If IsNumeric(txtFromValue.Text) Then
                        lFilterString = "(" & MakeNumericData(goUserPreference.Database.SelectedConnectionDetail.ServerType, "D.Data_Value") & " > " & Replace(txtFromValue.Text, lsDecimalPointCurrent, lsDecimalPointUniversal) & ")"
                    End If

                Case 3
                    If IsNumeric(txtFromValue.Text) Then
                        lFilterString = "(" & MakeNumericData(goUserPreference.Database.SelectedConnectionDetail.ServerType, "D.Data_Value") & " < " & Replace(txtFromValue.Text, lsDecimalPointCurrent, lsDecimalPointUniversal) & ")"
                    End If

                Case 4
                    If IsNumeric(txtFromValue.Text) Then
                        lFilterString = "(" & MakeNumericData(goUserPreference.Database.SelectedConnectionDetail.ServerType, "D.Data_Value") & " = " & Replace(txtFromValue.Text, lsDecimalPointCurrent, lsDecimalPointUniversal) & ")"
                    End If
            End Select
        End If
        Return lFilterString
    End Function

    ''' <summary>
    ''' Checks only that the boxes the operator needs are not blank, not that they are numeric. NONE
    ''' is valid, and no selection (index -1) is invalid.
    ''' </summary>
    Private Function IsValidDataFilter() As Boolean
        Dim lValidFilter As Boolean = False
        Select Case cmbFilter.SelectedIndex
            Case 0
                lValidFilter = True
            Case 1
                If txtFromValue.Text.Trim = "" OrElse txtToValue.Text.Trim = "" Then
                    lValidFilter = False
                Else
                    lValidFilter = True
                End If
            Case 2, 3, 4
                If txtFromValue.Text.Trim = "" Then
                    lValidFilter = False
                Else
                    lValidFilter = True
                End If
        End Select
        Return lValidFilter
    End Function
#End Region

#Region " Time Filter "

    Private Sub ActivateTimeFilter()
        ' The starting value is kept so btnOk_Click can tell whether the user toggled the
        ' checkbox.
        chkMRD.Checked = moTempUserSelection.DataViewFilters.MostRecentData
        mbMRDOriginalValue = moTempUserSelection.DataViewFilters.MostRecentData
    End Sub

#End Region

#Region " Tab Control "

    ''' <summary>
    ''' There is no Handles clause, so this sort runs only for list views it has been attached to
    ''' with AddHandler.
    ''' </summary>
    Private Sub listview_ColumnClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ColumnClickEventArgs)
        [Global].ApplyColumnSort(CType(sender, ListView), e.Column)
    End Sub

    Private Sub btnOk_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnOk.Click
        Dim lsFilterString As String = String.Empty

        ' The temporary selection is filled from the controls before it is copied; the user may
        ' press OK without changing tabs.
        UpdateUserSelection()
        'User selection has to be changed as user can press the ok button directly.
        goUserPreference.UserSelection.Reset()
        ' Reset before the copy means preference values missing from moTempUserSelection do not
        ' carry over.
        goUserPreference.UserSelection.CopyUserSelection(moTempUserSelection)

        ' Both value-filter collections are cleared so that only one of the grid filter and the
        ' single filter is stored below.
        goUserPreference.UserSelection.DataViewFilters.IndicatorDataValueFilters.Clear()
        goUserPreference.UserSelection.DataViewFilters.DataValueFilter.Clear()

        ' The grid takes priority: if any row has a bound, the single filter is ignored and its
        ' controls are cleared.
        If IsValidIUSFilter() = True Then
            lsFilterString = GetIUSFilterValue()
            If lsFilterString.Length > 0 Then
                UpdateUserSelectionForIUSFilter()
                ' A change to chkIncludeArea counts as a change only on this grid path.
                If msOriginalFilterString <> lsFilterString Or mbIncludeArea <> chkIncludeArea.Checked Then
                    _ChangeRequired = True
                End If
            End If
            'Following code if to remove data from filters as we do not have flter for IUS(IUSNIids)
            txtFromValue.Text = String.Empty
            txtToValue.Text = String.Empty
            ' Index 0 (NONE) hides the value boxes through cmbFilter_SelectedIndexChanged.
            cmbFilter.SelectedIndex = 0
        Else
            ' An invalid single filter, such as BETWEEN with a blank box, writes nothing, so the
            ' filter stays cleared and this block does not flag a change.
            If IsValidDataFilter() Then
                lsFilterString = GetDataFilterValue()
                UpdateUserSelectionForDataValueFilter()
                If lsFilterString.Length > 0 Then
                    If msOriginalFilterString <> lsFilterString Then
                        _ChangeRequired = True
                    End If
                ElseIf String.IsNullOrEmpty(msOriginalFilterString) = False Then
                    _ChangeRequired = True
                End If
            End If
        End If

        If chkMRD.Checked = True Then
            goUserPreference.UserSelection.DataViewFilters.MostRecentData = True
        Else
            goUserPreference.UserSelection.DataViewFilters.MostRecentData = False
        End If

        ' Each deleted-items string is compared with the baseline recorded when the dialog was set
        ' up. String.Compare treats Nothing as lower than any string, including "", so a Nothing
        ' baseline against an empty value counts as a change.
        If String.Compare(msSourceDeletedUsed, goUserPreference.UserSelection.DataViewFilters.DeletedSourceNIds) <> 0 Then
            _ChangeRequired = True
        End If
        If String.Compare(msRecommendedSourceDeletedUsed, goUserPreference.UserSelection.DataViewFilters.DeletedRanks) <> 0 Then
            _ChangeRequired = True
        End If
        If String.Compare(msUnitDeletedUsed, goUserPreference.UserSelection.DataViewFilters.DeletedUnitNIds) <> 0 Then
            _ChangeRequired = True
        End If
        If String.Compare(msSubgroupDeletedUsed, goUserPreference.UserSelection.DataViewFilters.DeletedSubgroupNIds) <> 0 Then
            _ChangeRequired = True
        End If
        ' Only toggling the checkbox counts, because MostRecentData was already written above.
        If chkMRD.Checked <> mbMRDOriginalValue Then
            _ChangeRequired = True
        End If
        [Global].FadeOutForm(Me)
        ' Ending the dialog by its result hides it and keeps the form and its state, including
        ' _ChangeRequired, available after it disappears (Mono leaves the main window disabled
        ' after a dialog that is only hidden).
        Me.DialogResult = DialogResult.OK
    End Sub

    ''' <summary>
    ''' The change flag is cleared before the changes are undone, so callers see no change after
    ''' Cancel. Any exception is caught and ignored, so a failure before the last line leaves the
    ''' dialog open.
    ''' </summary>
    Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Try
            _ChangeRequired = False

            UndoChanges()

            [Global].FadeOutForm(Me)
            Me.DialogResult = DialogResult.Cancel
        Catch ex As Exception
        End Try
    End Sub

    Private Sub btnReset_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnReset.Click
        Try
            ' The three show-by flags are saved from the temporary selection before the reset, so
            ' the lists can be reloaded only where the reset changed them.
            ShowSourceByIUS = moTempUserSelection.DataViewFilters.ShowSourceByIUS
            ShowSubgroupByIndicator = moTempUserSelection.DataViewFilters.ShowSubgroupByIndicator
            ShowUnitByIndicator = moTempUserSelection.DataViewFilters.ShowUnitByIndicator

            ' Both the temporary and the committed filters are reset, so the OK call below copies
            ' defaults into the preference.
            moTempUserSelection.DataViewFilters.Reset()
            goUserPreference.UserSelection.DataViewFilters.Reset()

            ' Unchecking chkMRD keeps btnOk_Click from writing MostRecentData back as True.
            chkMRD.Checked = False
            chkIncludeArea.Checked = False

            cmbFilter.SelectedIndex = 0
            txtFromValue.Visible = False
            txtToValue.Visible = False
            lblAnd.Visible = False

            If ShowSourceByIUS <> goUserPreference.UserSelection.DataViewFilters.ShowSourceByIUS Then
                ' The source list is rebuilt only when the reset flipped its grouping by IUS.
                AddSourceData()
            End If

            DiRecommendedSourceUIControl1.Reset()

            If ShowSubgroupByIndicator <> goUserPreference.UserSelection.DataViewFilters.ShowSubgroupByIndicator Then
                AddSubgroupData()
            End If

            If ShowUnitByIndicator <> goUserPreference.UserSelection.DataViewFilters.ShowUnitByIndicator Then
                AddUnitData()
            End If

            ' All three properties end True, whatever the reset produced.
            ShowSourceByIUS = True
            ShowSubgroupByIndicator = True
            ShowUnitByIndicator = True

            ' The dataview table is restored before the filters are cleared, and the result is
            ' then committed through the OK path.
            UndoDataviewTable()             'Returns the dataview table back to the orginal data
            ClearFilter()

            ' btnOk_Click does not use its arguments, so Nothing is passed; it also closes the
            ' dialog with an OK result.
            btnOk_Click(Nothing, Nothing)
            ' This is set after the OK call because that call sets the flag only from comparisons,
            ' and a reset must always count as a change.
            _ChangeRequired = True
        Catch ex As Exception

        End Try
    End Sub
#End Region

End Class
