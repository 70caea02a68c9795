' Styles the data grid's rows from the user's preferences, keeps a list of rows the user marks as
' excluded, passes the selected rows' ids to the comments feature, and turns the grid's per-column
' auto filters into filter expressions. InitializeRow stores each row's Data_NId in the row Tag,
' and SetDeletedRecords later reads that Tag to build the comma-separated DeletedDataNIds list in
' goUserPreference.UserSelection.DataViewFilters. MouseDown records the left-clicked column key in
' msColumnClicked, and Click then reads it to choose between opening footnotes and toggling the
' Selected flag. Both the exclusion toggle and filter changes set UserSelectionChanged before the
' view is refreshed.
Imports System.Windows.Forms
Imports GaltaRio.Lib.DI_LibBAL
Imports GaltaRio.Lib.DI_LibDAL
Imports GaltaRio.Lib.DI_LibBAL.UI.Presentations
Imports GaltaRio.Lib.DI_LibBAL.UI.Presentations.Common
Imports GaltaRio.Lib.DI_LibBAL.UI.GridFormatting
Imports GaltaRio.Lib.DI_LibBAL.Utility
Imports GaltaRio.Lib.DI_LibBAL.UI.Print
Imports GaltaRio.Lib.DI_LibBAL.UserInfo
Imports Infragistics.Win.UltraWinGrid
Imports GaltaRio.Lib.DI_LibBAL.UI.Presentations.Table
Imports GaltaRio.Lib.DI_LibBAL.UI.Presentations.Spreadsheet
Imports GaltaRio.Lib.DI_LibBAL.UserSelection
Imports GaltaRio.Lib.DI_LibDAL.UserPreference
Imports GaltaRio.Lib.DI_LibDAL.Queries
Imports Infragistics

Imports GaltaRio.Lib.DI_LibBAL.UI
Imports GaltaRio.Lib.DI_LibBAL.Utility.DICommon

Imports SpreadsheetGear
Imports GaltaRio.Lib.DI_LibBAL.UserInfo.Generic
Imports GaltaRio.Lib.DI_LibDAL.Connection
Imports GaltaRio.Lib.DI_LibBAL.UI.Mapping


Imports GaltaRio.Lib.DI_LibBAL.UI.Mapping.AnalysisIndicatorMapping
Imports Infragistics.Win.UltraWinPrintPreviewDialog
Imports GaltaRio.Lib.DI_LibSdmx

Partial Public Class frmData
    Inherits GaltaRio.UC.DI_UCRTLControl.RTLForm

#Region " Properties "

#End Region

#Region " Grid Events "

    ''' <summary>
    ''' Runs once for each grid row. The backing DataRow is found by position, so this relies on the
    ''' grid row index matching the row's position in the bound DataTable. Any exception stops
    ''' formatting for the rest of that row without any message.
    ''' </summary>
    Private Sub dgdata_InitializeRow(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinGrid.InitializeRowEventArgs) Handles dgdata.InitializeRow
        Try
            ' A grid with no data source has no backing table to read, so the row is left
            ' unstyled.
            If IsNothing(dgdata.DataSource) Then Exit Sub
            ' The Tag is what SetDeletedRecords reads as the row's id.
            e.Row.Tag = e.Row.Cells("Data_NId").Value
            Dim oDataRow As DataRow
            Dim field As TableGraph.Field
            Dim sICFields As String()
            ' Empty entries are dropped, so an empty or comma-only ICFields setting gives zero
            ' names, and the CLS icon block below is skipped.
            sICFields = goUserPreference.DataView.ICFields.Split(",".ToCharArray(), StringSplitOptions.RemoveEmptyEntries)
            oDataRow = CType(dgdata.DataSource, DataTable).Rows(e.Row.Index)

            ' Only fields listed in the data view preferences are styled. A field is matched by
            ' its ID, and the cell it styles is named the same way.
            For Each field In goUserPreference.DataView.Fields.Rows
                ' TimePeriod has a case of its own with nothing in it, so it never reaches the CLS
                ' check in Case Else.
                Select Case field.FieldID
                    Case "TimePeriod"
                    Case "Area_ID"
                        ' The global colour applies only when the row's Global flag is true and
                        ' the preference is on. The colour is an HTML colour string such as
                        ' "#FF0000", parsed by ColorTranslator.FromHtml.
                        If (CBool(oDataRow("Area_Global")) AndAlso goUserPreference.General.ShowGlobalColor = True) Then
                            e.Row.Cells("Area_ID").Appearance.ForeColor = ColorTranslator.FromHtml(goUserPreference.General.GlobalColor)
                        End If
                    Case "Area_Name"
                        If (CBool(oDataRow("Area_Global")) AndAlso goUserPreference.General.ShowGlobalColor = True) Then
                            e.Row.Cells("Area_Name").Appearance.ForeColor = ColorTranslator.FromHtml(goUserPreference.General.GlobalColor)
                        End If
                        ' Icons are looked up by the element's numeric id, and only when
                        ' gbIconExists is set.
                        If gbIconExists Then e.Row.Cells("Area_Name").Appearance.Image = GetIcon(CInt(oDataRow("Area_NId")), IconElementType.AreaNId)

                    Case "Indicator_Name"
                        If (CBool(oDataRow("Indicator_Global")) AndAlso goUserPreference.General.ShowGlobalColor = True) Then
                            e.Row.Cells("Indicator_Name").Appearance.ForeColor = ColorTranslator.FromHtml(goUserPreference.General.GlobalColor)
                        End If
                        If Not IsNothing(e.Row.Cells("Indicator_Name")) Then
                            If gbIconExists Then e.Row.Cells("Indicator_Name").Appearance.Image = GetIcon(CInt(oDataRow("Indicator_NId")), IconElementType.IndicatorNId)
                        End If

                    Case "Data_Value"
                        ' Alignment comes straight from the preference and is applied cell by
                        ' cell.
                        e.Row.Cells("Data_Value").Appearance.TextHAlign = goUserPreference.DataView.DataValueAlignment
                    Case "Unit_Name"
                        If (CBool(oDataRow("Unit_Global")) AndAlso goUserPreference.General.ShowGlobalColor = True) Then
                            e.Row.Cells("Unit_Name").Appearance.ForeColor = ColorTranslator.FromHtml(goUserPreference.General.GlobalColor)
                        End If
                        If gbIconExists Then e.Row.Cells("Unit_Name").Appearance.Image = GetIcon(CInt(oDataRow("Unit_NId")), IconElementType.UnitNId)

                    Case "Subgroup_Val"
                        If (CBool(oDataRow("Subgroup_Val_Global")) AndAlso goUserPreference.General.ShowGlobalColor = True) Then
                            e.Row.Cells("Subgroup_Val").Appearance.ForeColor = ColorTranslator.FromHtml(goUserPreference.General.GlobalColor)
                        End If
                        If gbIconExists Then e.Row.Cells("Subgroup_Val").Appearance.Image = GetIcon(CInt(oDataRow("Subgroup_Val_NId")), IconElementType.SubgroupValNId)

                    Case "IC_Name"
                        If (CBool(oDataRow("IC_Global")) AndAlso goUserPreference.General.ShowGlobalColor = True) Then
                            e.Row.Cells("IC_Name").Appearance.ForeColor = ColorTranslator.FromHtml(goUserPreference.General.GlobalColor)
                        End If
                        ' The whole row is shaded as the recommended source when IC_IUS_Order is
                        ' 1. The empty-string check short-circuits before Convert.ToInt32, so a
                        ' DBNull order value never reaches the conversion.
                        If goUserPreference.General.ShowRecommendedSourceColor AndAlso _
                            Not (String.IsNullOrEmpty(e.Row.Cells("IC_IUS_Order").Value.ToString)) AndAlso _
                            (Convert.ToInt32(e.Row.Cells("IC_IUS_Order").Value) = 1) Then
                            e.Row.Appearance.BackColor = ColorTranslator.FromHtml(goUserPreference.General.RecommendedSourceColor)
                        End If
                        If gbIconExists Then e.Row.Cells("IC_Name").Appearance.Image = GetIcon(CInt(oDataRow("IC_NId")), IconElementType.ICNId)

                    Case Else
                        ' Classification fields are recognised by the "CLS" prefix. Their icons
                        ' come from IUSICNIdInfo rather than from the row itself.
                        If field.FieldID.StartsWith("CLS") Then
                            If gbIconExists And sICFields.Length > 0 Then
                                ' The filter text is built from the row's IUSNId, for example
                                ' "IUSNId = 12". Only the first matching row is used below.
                                Dim oDataRows() As DataRow = goDIDataView.IUSICNIdInfo.Select("IUSNId = " & oDataRow.Item("IUSNId"))
                                If oDataRows.Length > 0 Then
                                    For i As Integer = 0 To sICFields.Length - 1
                                        ' A null IC id for a column leaves that cell without an
                                        ' icon.
                                        If Not IsDBNull(oDataRows(0).Item(sICFields(i))) Then
                                            e.Row.Cells(sICFields(i)).Appearance.Image = GetIcon(CInt(oDataRows(0).Item(sICFields(i))), IconElementType.ICNId)
                                        Else
                                            Debug.Print("System.DBNull")
                                        End If
                                    Next
                                End If
                            End If
                        End If
                End Select
            Next


            ' Each SubgroupInfo row names two columns of the data row: the flag column in "Global"
            ' and the text column in "Name". Each subgroup has its own Try, so a missing column
            ' skips only that subgroup.
            For Each odrSIGlobal As DataRow In goDIDataView.SubgroupInfo.Rows
                Try
                    ' Colouring needs all of these: the flag is not null, the flag is true, the
                    ' name text is not empty, and the preference is on.
                    If (Not IsDBNull(oDataRow.Item(odrSIGlobal("Global"))) AndAlso CBool(oDataRow.Item(odrSIGlobal("Global"))) AndAlso _
                        Not String.IsNullOrEmpty(oDataRow.Item(odrSIGlobal("Name")).ToString) AndAlso goUserPreference.General.ShowGlobalColor) Then
                        e.Row.Cells.Item(odrSIGlobal("Name")).Appearance.ForeColor = ColorTranslator.FromHtml(goUserPreference.General.GlobalColor)
                    End If
                Catch ex As Exception
                    Debug.Print("System.DBNull")
                End Try

            Next

            oDataRow = Nothing
            e.Row.Tag = e.Row.Cells("Data_NId").Value

        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Builds a list from the first cell's text of every selected row, for example "5,9,", and
    ''' trims it to "5,9". In Comments mode the list is written to the INI section mru_notes_data,
    ''' key datanid, and the main form is notified. In any other mode it is handed to
    ''' CommentsControl1. Errors are swallowed.
    ''' </summary>
    Private Sub dgdata_KeyUp(ByVal sender As Object, ByVal e As KeyEventArgs) Handles dgdata.KeyUp
        Try
            Dim vDataNIds As String
            Dim rowCount As Integer
            Dim ctr As Integer
            Dim iniFile As DI5_INIFile.DI5_IniFileReader

            vDataNIds = ""
            ' This holds the last index, so an empty selection gives -1 and the loop does not run.
            rowCount = dgdata.Selected.Rows.Count - 1
            For ctr = 0 To rowCount
                If Not dgdata.Selected.Rows(ctr).Cells Is Nothing Then
                    vDataNIds = vDataNIds & dgdata.Selected.Rows(ctr).Cells(0).Text & ","
                End If
            Next
            If geDXType = DXType.Comments Then
                ' The length guard is needed because Substring(0, Length - 1) on an empty string
                ' would get a negative length and throw.
                If vDataNIds.Length > 0 Then
                    iniFile = New DI5_INIFile.DI5_IniFileReader(msDXPrefFilePath, True)
                    iniFile.SetIniValue("mru_notes_data", "datanid", vDataNIds.Substring(0, vDataNIds.Length - 1))
                    iniFile.OutputFilename = msDXPrefFilePath
                    iniFile.Save()
                    ' The message goes out only after Save, so the receiver can read the file
                    ' already written.
                    goFrmMain.SendDataNidMessage()
                End If
            Else
                If vDataNIds.Length > 0 Then
                    CommentsControl1.di_prp_NIds = vDataNIds.Substring(0, vDataNIds.Length - 1)
                End If
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Follows the same path as KeyUp but uses only the active row, so the list holds at most one
    ''' id. Unlike KeyUp, errors here are shown to the user.
    ''' </summary>
    Private Sub dgdata_MouseUp(ByVal sender As Object, ByVal e As MouseEventArgs) Handles dgdata.MouseUp
        Try
            Dim vDataNIds As String
            Dim iniFile As DI5_INIFile.DI5_IniFileReader
            vDataNIds = String.Empty

            If Not dgdata.ActiveRow Is Nothing AndAlso Not dgdata.ActiveRow.Cells Is Nothing Then
                vDataNIds = vDataNIds & dgdata.ActiveRow.Cells(0).Text & ","
            End If
            If geDXType = DXType.Comments Then
                If vDataNIds.Length > 0 Then
                    iniFile = New DI5_INIFile.DI5_IniFileReader(msDXPrefFilePath, True)
                    iniFile.SetIniValue("mru_notes_data", "datanid", vDataNIds.Substring(0, vDataNIds.Length - 1))
                    iniFile.OutputFilename = msDXPrefFilePath
                    iniFile.Save()
                    goFrmMain.SendDataNidMessage()
                End If
            Else
                If vDataNIds.Length > 0 Then
                    CommentsControl1.di_prp_NIds = vDataNIds.Substring(0, vDataNIds.Length - 1)
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try
    End Sub

    Private Sub dgdata_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles dgdata.KeyDown
        ' The ActiveRow check matters because SetDeletedRecords reads ActiveRow without checking
        ' it.
        If e.KeyCode = Keys.Delete AndAlso Not IsNothing(dgdata.ActiveRow) Then SetDeletedRecords()
    End Sub

    ''' <summary>
    ''' Relies on MouseDown having set msColumnClicked, since MouseDown fires before Click. Clicking
    ''' Data_Value opens footnotes only when the row's FootNote_NId is above 0. Clicking Selected
    ''' toggles the exclusion mark.
    ''' </summary>
    Private Sub dgdata_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles dgdata.Click
        Try
            Dim vDataNId As Integer
            Dim vFootNoteNId As Integer
            If Not IsNothing(dgdata.ActiveRow) Then
                ' Data_NId is read from the backing DataRow first and then replaced by the cell
                ' value when the row has cells.
                Dim oDataRow As DataRow = CType(dgdata.DataSource, DataTable).Rows(dgdata.ActiveRow.Index)
                vDataNId = oDataRow.Item("Data_NId")
                oDataRow = Nothing
                With dgdata.ActiveRow
                    If Not IsNothing(.Cells) Then
                        vDataNId = CInt(.Cells("Data_NId").Value)
                        vFootNoteNId = CInt(.Cells("FootNote_NId").Value)
                    End If
                End With
            End If


            ' An empty key means the press was not a left click on a column, so nothing happens.
            If msColumnClicked = "" Then Exit Sub
            ' Both sides are lowered, so the column key is matched without regard to case.
            If msColumnClicked.ToLower = "Data_Value".ToLower Then
                If vFootNoteNId > 0 Then
                    Dim FootNotesForm As New frmFootnotes()
                    FootNotesForm.Data_NId = vDataNId
                    FootNotesForm.ShowDialog()
                    FootNotesForm.Dispose()
                    FootNotesForm = Nothing
                End If
            ElseIf msColumnClicked.ToLower = "Selected".ToLower Then
                SetDeletedRecords()
            End If

        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Toggles the Selected cell of the active row, or of every selected row, and keeps the
    ''' DeletedDataNIds list in step. If the active row was checked, rows become unchecked and their
    ''' ids are added; otherwise rows become checked and their ids are removed. For example,
    ''' removing 7 from "3,7,9" blanks that slot and rebuilds the list as "3,9", while adding 12 to
    ''' "3,9" gives "3,9,12".
    ''' </summary>
    Private Sub SetDeletedRecords()
        ' The row Tag holds the row's Data_NId, set in InitializeRow. A row with no tag
        ' skips the list update, but the refresh steps below still run.
        Dim vColName As String = CStr(dgdata.ActiveRow.Tag)

        ' The count from before the change is kept, so the toolbar is re-enabled only when the
        ' count moves up from zero.
        Dim prevRecordCount As Integer = goDIDataView.PresentationRecordCount

        Dim isCheckedAsBoolean As Boolean
        Dim SelectedData_NIds As String
        If Not String.IsNullOrEmpty(vColName) Then
            SelectedData_NIds = String.Empty
            ' The active row alone decides the direction. With a mixed selection, every selected
            ' row is set to the opposite of the active row's state.
            isCheckedAsBoolean = CBool(dgdata.ActiveRow.Cells("Selected").Value)

            TablePresentation = Nothing
            If dgdata.Selected.Rows.Count > 1 Then
                For i As Integer = 0 To dgdata.Selected.Rows.Count - 1
                    dgdata.Selected.Rows(i).Cells("Selected").Value = Not isCheckedAsBoolean
                    dgdata.ActiveRow = dgdata.Selected.Rows(i)
                    SelectedData_NIds = SelectedData_NIds & dgdata.Selected.Rows(i).Tag & ","
                Next
                ' This branch ran for at least two rows, so there is always a trailing comma to
                ' trim.
                SelectedData_NIds = SelectedData_NIds.Substring(0, SelectedData_NIds.Length - 1)
            Else
                SelectedData_NIds = CStr(dgdata.ActiveRow.Tag)
                dgdata.ActiveRow.Cells("Selected").Value = Not isCheckedAsBoolean
            End If

            Dim DeletedDataIds() As String
            Dim deletedDataIDs1() As String
            Dim DeletedDataNId As String
            Dim idx As Integer
            Dim ctr1 As Integer

            DeletedDataIds = SplitString(SelectedData_NIds, ",")

            ' With an empty list only an addition can happen, so unchecking leaves the list empty.
            If String.IsNullOrEmpty(goUserPreference.UserSelection.DataViewFilters.DeletedDataNIds) Then
                If isCheckedAsBoolean Then
                    goUserPreference.UserSelection.DataViewFilters.DeletedDataNIds = SelectedData_NIds
                End If
            Else
                deletedDataIDs1 = goUserPreference.UserSelection.DataViewFilters.DeletedDataNIds.Split(",")
                For Each DeletedDataNId In DeletedDataIds
                    ' Ids are compared as exact strings against the stored entries.
                    idx = Array.IndexOf(deletedDataIDs1, DeletedDataNId)

                    If idx = -1 Then
                        If isCheckedAsBoolean Then
                            With goUserPreference.UserSelection.DataViewFilters
                                .DeletedDataNIds = .DeletedDataNIds & "," & DeletedDataNId
                            End With
                        End If
                    Else
                        If isCheckedAsBoolean Then
                            ' An id that is already stored is not added a second time.
                            Continue For
                        Else
                            ' DeletedDataGIds is emptied along with the list and is not refilled
                            ' in this method.
                            deletedDataIDs1.SetValue("", idx)
                            goUserPreference.UserSelection.DataViewFilters.DeletedDataNIds = String.Empty
                            goUserPreference.UserSelection.DataViewFilters.DeletedDataGIds = String.Empty

                            ' The list is rebuilt from the surviving non-empty entries, with a
                            ' comma placed before every entry except the first.
                            For ctr1 = 0 To deletedDataIDs1.Length - 1
                                If ctr1 <> idx And Not String.IsNullOrEmpty(deletedDataIDs1(ctr1)) Then
                                    If Not String.IsNullOrEmpty(goUserPreference.UserSelection.DataViewFilters.DeletedDataNIds) Then
                                        With goUserPreference.UserSelection.DataViewFilters
                                            .DeletedDataNIds = .DeletedDataNIds & ","
                                        End With
                                    End If
                                    With goUserPreference.UserSelection.DataViewFilters
                                        .DeletedDataNIds = .DeletedDataNIds & deletedDataIDs1(ctr1)
                                    End With
                                End If
                            Next

                            If Not String.IsNullOrEmpty(goUserPreference.UserSelection.DataViewFilters.DeletedDataNIds) Then
                                If goUserPreference.UserSelection.DataViewFilters.DeletedDataNIds.Substring(0, 1) = "," Then
                                    goUserPreference.UserSelection.DataViewFilters.DeletedDataNIds = goUserPreference.UserSelection.DataViewFilters.DeletedDataNIds.Substring(1)
                                End If
                            End If
                        End If
                    End If
                Next
            End If
        End If

        ' The flag is set before the comments ids are rewritten and before the caption and preview
        ' are refreshed, so each of them sees the changed selection.
        goUserPreference.UserSelection.UserSelectionChanged = True
        WriteCommentsDataNIds(False)
        SetRecordCountCaption()
        ResetPreview()
        ' The toolbar is turned off when no records remain, and turned back on only when the count
        ' rises from zero.
        If goDIDataView.PresentationRecordCount > 0 Then
            If prevRecordCount = 0 Then
                SetToolbarIcons(True)
            End If
        Else
            SetToolbarIcons(False)
        End If
    End Sub

    ''' <summary>
    ''' Finds the grid element under the pointer and reads its column context. The key is cleared
    ''' first, so a right click or a press outside any column leaves it empty. If no element is
    ''' found, GetContext throws and the key stays empty.
    ''' </summary>
    Private Sub dgdata_Mousedown(ByVal sender As Object, ByVal e As MouseEventArgs) Handles dgdata.MouseDown
        Try
            msColumnClicked = String.Empty
            Dim oUIElement As Infragistics.Win.UIElement
            Dim loc As Point = New Point(e.X, e.Y)
            oUIElement = dgdata.DisplayLayout.UIElement.ElementFromPoint(loc)
            Dim mycol As UltraGridColumn = CType(oUIElement.GetContext(GetType(UltraGridColumn)), UltraGridColumn)

            If Not IsNothing(mycol) Then
                If e.Button = System.Windows.Forms.MouseButtons.Left Then
                    msColumnClicked = mycol.Key
                End If
            End If
        Catch ex As Exception
        End Try

    End Sub

#End Region

#Region "Auto Filters"

    ''' <summary>
    ''' Auto filtering is offered only when the data view exists and has fewer than 2 pages.
    ''' Otherwise the menu item is disabled and unchecked, and filtering on band 0 is turned off
    ''' whatever the preference says.
    ''' </summary>
    Private Sub SetAutoFilterMenu()
        If Not IsNothing(goDIDataView) AndAlso goDIDataView.PageCount < 2 Then
            mnuAutoFilter.Enabled = True
            If (goUserPreference.DataView.AllowRowFiltering) Then
                mnuAutoFilter.Checked = True
                dgdata.DisplayLayout.Bands(0).Override.AllowRowFiltering = Infragistics.Win.DefaultableBoolean.True
            Else
                mnuAutoFilter.Checked = False
                dgdata.DisplayLayout.Bands(0).Override.AllowRowFiltering = Infragistics.Win.DefaultableBoolean.False
            End If
        Else
            mnuAutoFilter.Enabled = False
            mnuAutoFilter.Checked = False
            dgdata.DisplayLayout.Bands(0).Override.AllowRowFiltering = Infragistics.Win.DefaultableBoolean.False
        End If
    End Sub

    ''' <summary>
    ''' Changes to the Selected column are ignored. For any other column, the stored filter is
    ''' removed first, so each column keeps at most one entry. The conditions are joined with the
    ''' column's logical operator, each value is quoted with single quotes doubled, and the view is
    ''' then reloaded. For example, Equals with the value O'Neil on Area_Name gives "Area_Name =
    ''' 'O''Neil'".
    ''' </summary>
    Private Sub dgdata_AfterRowFilterChanged(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinGrid.AfterRowFilterChangedEventArgs) Handles dgdata.AfterRowFilterChanged
        Dim cFilter As ColumnFilter = e.NewColumnFilter
        Dim oCondition As FilterCondition
        Dim strFilterExpr As String = String.Empty
        Dim sCompValue As String = String.Empty

        If cFilter.Column.Key <> "Selected" Then
            Dim oUltraWinGridAutoFilter As GaltaRio.Lib.DI_LibDAL.UserSelection.UltraWinGridAutoFilter
            oUltraWinGridAutoFilter = goUserPreference.UserSelection.DataViewFilters.UltraWinGridAutoFilters(cFilter.Column.Key)
            If Not IsNothing(oUltraWinGridAutoFilter) Then
                goUserPreference.UserSelection.DataViewFilters.UltraWinGridAutoFilters.Remove(oUltraWinGridAutoFilter)
            End If

            ' When the filter has been cleared there are no conditions, so nothing is re-added and
            ' the column's filter disappears from the saved selection.
            If cFilter.FilterConditions.Count > 0 Then
                For Each oCondition In cFilter.FilterConditions
                    ' DBNull compare values are skipped. A joiner is added only once an earlier
                    ' condition has already been written.
                    If Not IsDBNull(oCondition.CompareValue) Then

                        If Not strFilterExpr.Length = 0 Then
                            If e.NewColumnFilter.LogicalOperator = FilterLogicalOperator.And Then
                                strFilterExpr = strFilterExpr & " AND "
                            ElseIf e.NewColumnFilter.LogicalOperator = FilterLogicalOperator.Or Then
                                strFilterExpr = strFilterExpr & " OR "
                            End If
                        End If

                        strFilterExpr = strFilterExpr & cFilter.Column.Key
                        If String.IsNullOrEmpty(CStr(oCondition.CompareValue)) = False Then
                            sCompValue = oCondition.CompareValue.ToString.Replace("'", "''")
                        Else
                            sCompValue = CStr(oCondition.CompareValue)
                        End If

                        Select Case (oCondition.ComparisionOperator)

                            Case FilterComparisionOperator.Equals
                                strFilterExpr = strFilterExpr & " = '" & sCompValue & "'"

                            Case FilterComparisionOperator.NotEquals
                                strFilterExpr = strFilterExpr & " <> '" & sCompValue & "'"

                            Case FilterComparisionOperator.LessThan
                                strFilterExpr = strFilterExpr & " < '" & sCompValue & "'"

                            Case FilterComparisionOperator.LessThanOrEqualTo
                                strFilterExpr = strFilterExpr & " <= '" & sCompValue & "'"

                            Case FilterComparisionOperator.GreaterThan
                                strFilterExpr = strFilterExpr & " > '" & sCompValue & "'"

                            Case FilterComparisionOperator.GreaterThanOrEqualTo
                                strFilterExpr = strFilterExpr & " >= '" & sCompValue & "'"

                            ' Contains becomes LIKE '%value%'. The Like and NotLike operators
                            ' below produce the same pattern as Contains and DoesNotContain.
                            Case FilterComparisionOperator.Contains
                                strFilterExpr = strFilterExpr & " LIKE '%" & sCompValue & "%'"

                            Case FilterComparisionOperator.DoesNotContain
                                strFilterExpr = strFilterExpr & " NOT LIKE '%" & sCompValue & "%'"

                            Case FilterComparisionOperator.StartsWith
                                strFilterExpr = strFilterExpr & " LIKE '" & sCompValue & "%'"

                            Case FilterComparisionOperator.DoesNotStartWith
                                strFilterExpr = strFilterExpr & " NOT LIKE '" & sCompValue & "%'"

                            Case FilterComparisionOperator.EndsWith
                                strFilterExpr = strFilterExpr & " LIKE '%" & sCompValue & "'"

                            Case FilterComparisionOperator.DoesNotEndWith
                                strFilterExpr = strFilterExpr & " NOT LIKE '%" & sCompValue & "'"

                            Case FilterComparisionOperator.Like
                                strFilterExpr = strFilterExpr & " LIKE '%" & sCompValue & "%'"

                            Case FilterComparisionOperator.NotLike
                                strFilterExpr = strFilterExpr & " NOT LIKE '%" & sCompValue & "%'"
                            Case Else

                        End Select
                    End If
                Next
                ' The entry is keyed by the column key, which matches the key used for the lookup
                ' and removal above.
                goUserPreference.UserSelection.DataViewFilters.UltraWinGridAutoFilters.Add(cFilter.Column.Key, strFilterExpr)
            End If

            goUserPreference.UserSelection.UserSelectionChanged = True

            ' The view is reloaded with the Filter action after every change on a column other
            ' than Selected, including when a filter is cleared.
            ChangeView(GetDataAction.Filter)
        End If
    End Sub

#End Region


End Class
