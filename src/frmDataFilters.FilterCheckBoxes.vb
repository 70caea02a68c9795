' Keeps the subgroup, unit and source selections of the data-filter form in step with the
' temporary user selection, and puts a header check box on each of the source, unit and subgroup
' grids. ActivateForm clones the shared user selection into moTempUserSelection and records the
' original filter values, and IntializeFilter builds the filters and grids before placing the
' three check boxes. Each check box handler sets the Selected column of every row in whichever
' table the matching Show…By flag picks. UpdateDeletedSubgroupNIds then reads those Selected flags
' back into the comma-separated DeletedSubgroupNIds list of moTempUserSelection.
Imports GaltaRio.Lib.DI_LibBAL.Utility
Imports GaltaRio.Lib.DI_LibDAL.Connection
Imports GaltaRio.Lib.DI_LibDAL.DIQueries
Imports GaltaRio.Lib.DI_LibDAL.Query
Imports GaltaRio.Lib.DI_LibDAL.UserSelection
Imports GaltaRio.Lib.DI_LibDAL.Utility
Imports GaltaRio.UC.DI_UCRTLControl

Imports Infragistics.Win
Imports Infragistics.Win.UltraWinGrid
Imports Infragistics.Win.UltraWinToolbars

Partial Public Class frmDataFilters
    Inherits GaltaRio.UC.DI_UCRTLControl.RTLForm

#Region "Private Variables"
#End Region
#Region "Public Variables"

#End Region
    Public Enum Button
        SHOW = 0
        HIDE = 1
    End Enum

    ''' <summary>
    ''' Brings DeletedSubgroupNIds in line with the Selected flags of the subgroup table in use.
    ''' Each unselected row's key is appended if it is missing, and each selected row's key is
    ''' removed if present. For example, with the list "'5_7','5_9'" and the row 5/9 now selected,
    ''' the array becomes {"'5_7'", ""} and the list is rebuilt as "'5_7'".
    ''' </summary>
    Private Sub UpdateDeletedSubgroupNIds()
        Dim sDeletedSubgroupNIds As String = String.Empty
        Dim sDeletedSubgroupNIdListArray() As String
        Dim index As Integer = 0
        Dim oSubgroup As DataRow
        Dim sSubgNId As String
        Dim oDataRow As DataRow
        Dim sDeletedSubgNId As String
        If moTempUserSelection.DataViewFilters.ShowSubgroupByIndicator = True Then
            For Each oSubgroup In goDIDataView.IndicatorSubgroupVal.Rows
                ' The list is split again for every row because earlier rows may already have
                ' changed it, so the membership test sees those changes.
                sDeletedSubgroupNIdListArray = DICommon.SplitString(moTempUserSelection.DataViewFilters.DeletedSubgroupNIds, ",")
                ' In by-indicator mode the key joins both ids inside single quotes, so
                ' Indicator_NId 5 with Subgroup_Val_NId 7 gives "'5_7'". It only matches entries
                ' stored with the same quoting.
                sDeletedSubgroupNIds = "'" & oSubgroup.Item("Indicator_NId").ToString & "_" & oSubgroup.Item("Subgroup_Val_NId").ToString & "'"
                If Not oSubgroup.Item("Selected") Then
                    If Array.IndexOf(sDeletedSubgroupNIdListArray, sDeletedSubgroupNIds) = -1 Then
                        ' Writing the first entry without a comma keeps the list free of a leading
                        ' empty item.
                        If Not String.IsNullOrEmpty(moTempUserSelection.DataViewFilters.DeletedSubgroupNIds) Then
                            moTempUserSelection.DataViewFilters.DeletedSubgroupNIds &= "," & sDeletedSubgroupNIds
                        Else
                            moTempUserSelection.DataViewFilters.DeletedSubgroupNIds = sDeletedSubgroupNIds
                        End If
                    End If
                Else
                    If oSubgroup.Item("Selected") Then
                        If Array.IndexOf(sDeletedSubgroupNIdListArray, sDeletedSubgroupNIds) <> -1 Then
                            ' Array.IndexOf finds only the first match, so only that one entry is
                            ' blanked. The rebuild below then skips every empty item.
                            sDeletedSubgroupNIdListArray(Array.IndexOf(sDeletedSubgroupNIdListArray, sDeletedSubgroupNIds)) = String.Empty
                            ' The list is cleared and then rebuilt from the array, so the entry
                            ' removed above is dropped and the remaining order is kept.
                            moTempUserSelection.DataViewFilters.DeletedSubgroupNIds = String.Empty
                            For Each sSubgNId In sDeletedSubgroupNIdListArray
                                If Not String.IsNullOrEmpty(sSubgNId) Then
                                    If Not String.IsNullOrEmpty(moTempUserSelection.DataViewFilters.DeletedSubgroupNIds) Then
                                        moTempUserSelection.DataViewFilters.DeletedSubgroupNIds &= "," & sSubgNId
                                    Else
                                        moTempUserSelection.DataViewFilters.DeletedSubgroupNIds = sSubgNId
                                    End If
                                End If
                            Next
                        End If
                    End If
                End If
                index += 1
            Next
        Else
            ' This branch lists subgroups by their own id rather than per indicator, using the
            ' SubgroupVals table.
            If moTempUserSelection.DataViewFilters.ShowSubgroupByIndicator = False Then
                For Each oDataRow In goDIDataView.SubgroupVals.Rows
                    sDeletedSubgroupNIdListArray = DICommon.SplitString(moTempUserSelection.DataViewFilters.DeletedSubgroupNIds, ",")
                    ' Here the key is the bare Subgroup_Val_NId without quotes. Entries written in
                    ' the other mode's quoted form never match it.
                    sDeletedSubgroupNIds = oDataRow.Item("Subgroup_Val_NId").ToString
                    If Not oDataRow.Item("Selected") Then
                        If Array.IndexOf(sDeletedSubgroupNIdListArray, sDeletedSubgroupNIds) = -1 Then
                            If Not String.IsNullOrEmpty(moTempUserSelection.DataViewFilters.DeletedSubgroupNIds) Then
                                moTempUserSelection.DataViewFilters.DeletedSubgroupNIds &= "," & sDeletedSubgroupNIds
                            Else
                                moTempUserSelection.DataViewFilters.DeletedSubgroupNIds = sDeletedSubgroupNIds
                            End If
                        End If
                    Else
                        If oDataRow.Item("Selected") Then
                            If Array.IndexOf(sDeletedSubgroupNIdListArray, sDeletedSubgroupNIds) <> -1 Then
                                sDeletedSubgroupNIdListArray(Array.IndexOf(sDeletedSubgroupNIdListArray, sDeletedSubgroupNIds)) = String.Empty
                                moTempUserSelection.DataViewFilters.DeletedSubgroupNIds = String.Empty
                                For Each sDeletedSubgNId In sDeletedSubgroupNIdListArray
                                    If Not String.IsNullOrEmpty(sDeletedSubgNId) Then
                                        If Not String.IsNullOrEmpty(moTempUserSelection.DataViewFilters.DeletedSubgroupNIds) Then
                                            moTempUserSelection.DataViewFilters.DeletedSubgroupNIds &= "," & sDeletedSubgNId
                                        Else
                                            moTempUserSelection.DataViewFilters.DeletedSubgroupNIds = sDeletedSubgNId
                                        End If
                                    End If
                                Next
                            End If
                        End If
                    End If
                    index += 1
                Next
            End If
        End If

    End Sub

#Region "Proeprties"

#End Region
#Region "Private Methods"

#Region "Indicator CheckBox Functions"

    ''' <summary>
    ''' Adds chkSource to the grid's own controls so that it sits over the grid's top-left corner,
    ''' or its top-right corner in right-to-left layouts. With a grid 300 wide, the RTL x position
    ''' is 300 - 15 - 4 = 281. Note that the RTL y offset here is 20, not 6.
    ''' </summary>
    Private Sub AddSourceCheckBox()
        dgvSource.Controls.Add(chkSource)
        chkSource.Size = New System.Drawing.Size(15, 14)

        If GaltaRio.Lib.DI_LibBAL.Utility.DILanguage.IsRTL = True Then
            chkSource.Location = New System.Drawing.Point(dgvSource.Width - chkSource.Width - 4, dgvSource.Location.Y + 20)
        Else
            chkSource.Location = New System.Drawing.Point(dgvSource.Location.X + 6, dgvSource.Location.Y + 6)
        End If
        chkSource.Text = String.Empty
        chkSource.Anchor = AnchorStyles.Top Or AnchorStyles.Left
        ' If the box was unchecked before this line, setting Checked raises
        ' chkSource_CheckedChanged, which marks every IUSSource row as Selected when
        ' ShowSourceByIUS is on.
        chkSource.Checked = True

    End Sub
    ''' <summary>
    ''' Places chkUnit the same way as the source box, but 12 pixels in from the chosen edge. It
    ''' starts checked, which can fire chkUnit_CheckedChanged.
    ''' </summary>
    Private Sub AddUnitCheckBox()
        dgvUnit.Controls.Add(chkUnit)
        chkUnit.Size = New System.Drawing.Size(15, 14)

        If GaltaRio.Lib.DI_LibBAL.Utility.DILanguage.IsRTL = True Then
            chkUnit.Location = New System.Drawing.Point(dgvUnit.Width - chkUnit.Width - 12, dgvUnit.Location.Y + 6)
        Else
            chkUnit.Location = New System.Drawing.Point(dgvUnit.Location.X + 12, dgvUnit.Location.Y + 6)
        End If

        chkUnit.Text = String.Empty
        chkUnit.Anchor = AnchorStyles.Top Or AnchorStyles.Left
        chkUnit.Checked = True

    End Sub
    ''' <summary>
    ''' Places chkSubgroup 12 pixels in from the left edge, or from the right edge in RTL. It starts
    ''' checked, which can fire chkSubgroup_CheckedChanged.
    ''' </summary>
    Private Sub AddSubgroupCheckBox()
        dgvSubgroup.Controls.Add(chkSubgroup)
        chkSubgroup.Size = New System.Drawing.Size(15, 14)
        If GaltaRio.Lib.DI_LibBAL.Utility.DILanguage.IsRTL = True Then
            chkSubgroup.Location = New System.Drawing.Point(dgvSubgroup.Width - chkSubgroup.Width - 12, dgvSubgroup.Location.Y + 6)
        Else
            chkSubgroup.Location = New System.Drawing.Point(dgvSubgroup.Location.X + 12, dgvSubgroup.Location.Y + 6)

        End If
        chkSubgroup.Text = String.Empty
        chkSubgroup.Anchor = AnchorStyles.Top Or AnchorStyles.Left
        chkSubgroup.Checked = True

    End Sub

    ''' <summary>
    ''' Only acts when ShowSourceByIUS is True. Otherwise toggling the box leaves every source row
    ''' as it was.
    ''' </summary>
    Private Sub chkSource_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles chkSource.CheckedChanged
        Dim dr As DataRow
        If chkSource.Checked = True Then
            If moTempUserSelection.DataViewFilters.ShowSourceByIUS = True Then
                For Each dr In goDIDataView.IUSSource.Rows
                    dr.Item("Selected") = True
                Next
            End If
        Else
            If moTempUserSelection.DataViewFilters.ShowSourceByIUS = True Then
                For Each dr In goDIDataView.IUSSource.Rows
                    dr.Item("Selected") = False
                Next
            End If
        End If
    End Sub
    ''' <summary>
    ''' Picks the table with the same ShowSubgroupByIndicator test that UpdateDeletedSubgroupNIds
    ''' uses, so the flags set here are the ones later turned into DeletedSubgroupNIds.
    ''' </summary>
    Private Sub chkSubgroup_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles chkSubgroup.CheckedChanged
        Dim dr As DataRow
        If chkSubgroup.Checked = True Then
            If moTempUserSelection.DataViewFilters.ShowSubgroupByIndicator = True Then
                For Each dr In goDIDataView.IndicatorSubgroupVal.Rows
                    dr.Item("Selected") = True
                Next
            Else
                For Each dr In goDIDataView.SubgroupVals.Rows
                    dr.Item("Selected") = True
                Next
            End If
        Else
            If moTempUserSelection.DataViewFilters.ShowSubgroupByIndicator = True Then
                For Each dr In goDIDataView.IndicatorSubgroupVal.Rows
                    dr.Item("Selected") = False
                Next
            Else
                For Each dr In goDIDataView.SubgroupVals.Rows
                    dr.Item("Selected") = False
                Next
            End If
        End If

    End Sub

    ''' <summary>
    ''' Sets Selected on every row of IndicatorUnit or of Units, chosen by ShowUnitByIndicator. Rows
    ''' in the table not chosen keep their flags.
    ''' </summary>
    Private Sub chkUnit_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles chkUnit.CheckedChanged
        Dim dr As DataRow
        If chkUnit.Checked = True Then
            If moTempUserSelection.DataViewFilters.ShowUnitByIndicator = True Then
                For Each dr In goDIDataView.IndicatorUnit.Rows
                    dr.Item("Selected") = True
                Next
            Else
                For Each dr In goDIDataView.Units.Rows
                    dr.Item("Selected") = True
                Next
            End If
        Else
            If moTempUserSelection.DataViewFilters.ShowUnitByIndicator = True Then
                For Each dr In goDIDataView.IndicatorUnit.Rows
                    dr.Item("Selected") = False
                Next
            Else
                For Each dr In goDIDataView.Units.Rows
                    dr.Item("Selected") = False
                Next
            End If
        End If

    End Sub


#End Region
    ''' <summary>
    ''' Returns SQL text that reads p_FieldName as a number for the given server. Access wraps it in
    ''' val(), and Oracle and SQL Server 2000 get the field unchanged. SQL Server 2005 casts the
    ''' leading run of digits and dots to Real. Any other server type returns Nothing. The field
    ''' name is pasted into the text as it is.
    ''' </summary>
    Private Shared Function MakeNumericData(ByVal p_ServerType As DIServerType,
                          ByVal p_FieldName As String) As String
        Dim sSQL As String = Nothing

        Select Case p_ServerType

            Case DIServerType.Access
                sSQL = "val(" & p_FieldName & ")"

            Case DIServerType.Oracle
                sSQL = p_FieldName
            Case DIServerType.MicrosoftSQLServer2000
                sSQL = p_FieldName
            Case DIServerType.MicrosoftSQLServer2005

                ' PATINDEX gives the position of the first character that is not a digit or dot.
                ' For '12.5kg' that is 5, so LEFT takes 4 characters, '12.5', and casts them. A
                ' value with no such character is cast whole.
                sSQL = "CASE WHEN (PATINDEX('%[^0-9.]%', " & p_FieldName & ") > 0) THEN " &
                            "(CAST(LEFT(" & p_FieldName & ", PATINDEX('%[^0-9.]%', " & p_FieldName & ") - 1) AS Real))" &
                            " ELSE (CAST(" & p_FieldName & " AS Real)) END"
        End Select

        Return sSQL

    End Function
#End Region

#Region "Public Functions"
    ''' <summary>
    ''' Works on a clone so that edits made in the dialog stay in moTempUserSelection and leave
    ''' goUserPreference.UserSelection as it was. The deleted lists, IncludeArea and MostRecentData
    ''' are read from the shared selection, not the clone. Any exception is caught and ignored, so
    ''' later fields keep their earlier values if an early step fails.
    ''' </summary>
    Public Sub ActivateForm()
        Try
            moTempUserSelection = DirectCast(goUserPreference.UserSelection.Clone(), UserSelection)
            ' The original filter string is taken from the IUS filter when it is valid, and from
            ' the data filter otherwise.
            If IsValidIUSFilter() Then
                msOriginalFilterString = GetIUSFilterValue()
            Else
                msOriginalFilterString = GetDataFilterValue()
            End If
            msSourceDeletedUsed = goUserPreference.UserSelection.DataViewFilters.DeletedSourceNIds
            msRecommendedSourceDeletedUsed = goUserPreference.UserSelection.DataViewFilters.DeletedRanks
            msUnitDeletedUsed = goUserPreference.UserSelection.DataViewFilters.DeletedUnitNIds
            msSubgroupDeletedUsed = goUserPreference.UserSelection.DataViewFilters.DeletedSubgroupNIds
            mbIncludeArea = goUserPreference.UserSelection.DataViewFilters.IndicatorDataValueFilters.IncludeArea
            mbMRDOriginalValue = goUserPreference.UserSelection.DataViewFilters.MostRecentData
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' The check boxes are added after the grids are filled. Their initial Checked = True can then
    ''' set Selected on rows that are already loaded.
    ''' </summary>
    Public Sub IntializeFilter()
        ApplyLanguageSettings()
        ActivateUnitFilter()
        ActivateSubgroupFilter()
        ActivateIUSFilter()
        ActivateDataFilter()
        ActivateTimeFilter()
        AddUnitData()
        AddSubgroupData()
        AddSourceData()
        AddRecommendedSourceData()
        AddSourceCheckBox()
        AddUnitCheckBox()
        AddSubgroupCheckBox()

    End Sub
#End Region


End Class
