' Keeps the filter dialog's working copy of the user selection (moTempUserSelection) in step with
' the Selected flags of the source, unit and subgroup rows in the shared data view tables. It can
' also roll both back to the saved global selection. UpdateUserSelection reads the rows' flags
' into comma-separated lists of removed keys on the working copy. UndoChanges re-clones the global
' selection, and the Undo*Table methods replay those lists onto the rows. The key format written
' by the Update methods must match what the Undo methods parse: quoted "'a_b'" pairs in by-IUS or
' by-indicator mode, and bare unit or subgroup NIds otherwise.
Imports GaltaRio.Lib.DI_LibDAL
Imports GaltaRio.Lib.DI_LibDAL.Connection
Imports GaltaRio.Lib.DI_LibDAL.UserSelection
Imports GaltaRio.Lib.DI_LibDAL.Structure


Imports GaltaRio.Lib.DI_LibBAL.Data
Imports GaltaRio.Lib.DI_LibBAL.UserSelection
Imports GaltaRio.Lib.DI_LibBAL.Utility
Imports GaltaRio.UC.DI_UCRTLControl
Imports GaltaRio.UC.DI_UCDisplayFilterRanking
Imports GaltaRio.UC.DI_UCRecommendedSourceUIControl

Imports GaltaRio.Lib.DI_LibDAL.Structure.Utility
Imports GaltaRio.UC.Common


Partial Public Class frmDataFilters
    Inherits RTLForm


#Region "Private Methods"
#Region "Language"

    ''' <summary>
    ''' Localizes the dialog: mirrors panels and tab pages for right-to-left languages, sets
    ''' captions from language keys and rebuilds the tooltips. Any exception is swallowed, so a
    ''' failure partway leaves the remaining controls unchanged rather than stopping the form.
    ''' </summary>
    Private Sub ApplyLanguageSettings()
        UC.Common.CommonUtility.ApplyFont(Me)

        Try
            Me.pnlBottom.Mirrored = DILanguage.IsRTL
            Me.pnlTimeFilter.Mirrored = DILanguage.IsRTL
            ' CInt(True) is -1 in VB, so Math.Abs turns the flag into 1 (RightToLeft.Yes) or 0
            ' (RightToLeft.No). The same conversion is used for every RightToLeft assignment
            ' below.
            Me.chkMRD.RightToLeft = Math.Abs(CInt(DILanguage.IsRTL))
            Me.TbFilters.Mirrored = DILanguage.IsRTL
            Me.tbPgSource.Mirrored = DILanguage.IsRTL
            Me.tbPgUnit.Mirrored = DILanguage.IsRTL
            Me.tbPgSubgroup.Mirrored = DILanguage.IsRTL
            Me.tbPgSelections.Mirrored = DILanguage.IsRTL
            Me.tbpgData.Mirrored = DILanguage.IsRTL
            Me.pnlSourceTop.RightToLeft = Math.Abs(CInt(DILanguage.IsRTL))
            Me.pnlSubgroupTop.RightToLeft = Math.Abs(CInt(DILanguage.IsRTL))
            Me.pnlUnitTop.RightToLeft = Math.Abs(CInt(DILanguage.IsRTL))
            Me.dgvSource.RightToLeft = Math.Abs(CInt(DILanguage.IsRTL))
            Me.dgvUnit.RightToLeft = Math.Abs(CInt(DILanguage.IsRTL))
            Me.dgvSubgroup.RightToLeft = Math.Abs(CInt(DILanguage.IsRTL))
            Me.dgFilters.RightToLeft = Math.Abs(CInt(DILanguage.IsRTL))
            Me.chkSource.RightToLeft = Math.Abs(CInt(DILanguage.IsRTL))
            Me.chkUnit.RightToLeft = Math.Abs(CInt(DILanguage.IsRTL))
            Me.chkSubgroup.RightToLeft = Math.Abs(CInt(DILanguage.IsRTL))
            Me.cmbFilter.RightToLeft = Math.Abs(CInt(DILanguage.IsRTL))
            Me.chkIncludeArea.RightToLeft = Math.Abs(CInt(DILanguage.IsRTL))

            Me.Text = DILanguage.GetLanguageString("APPLYFILTERS")
            Me.chkMRD.Text = DILanguage.GetLanguageString("MOSTRECENT")
            Me.lblFilters.Text = DILanguage.GetLanguageString("APPLYFILTERS")
            Me.lblAnd.Text = DILanguage.GetLanguageString("AND")
            Me.chkIncludeArea.Text = DILanguage.GetLanguageString("INCLUDEAREA")
            Me.tbPgSource.Text = DILanguage.GetLanguageString("SOURCE")
            Me.tbPgUnit.Text = DILanguage.GetLanguageString("UNIT")
            Me.tbPgSubgroup.Text = DILanguage.GetLanguageString("SUBGROUP")
            Me.tbpgData.Text = DILanguage.GetLanguageString("DATAVALUE")
            Me.tbPgSelections.Text = DILanguage.GetLanguageString("IUS")
            Me.tbpgTime.Text = DILanguage.GetLanguageString("TIMEPERIOD")

            ' Reusing the existing ToolTip and clearing it lets this method run again after a
            ' language change without stacking duplicate tooltips on the buttons.
            If moToolTip Is Nothing Then
                moToolTip = New ToolTip
            Else
                moToolTip.RemoveAll()
            End If

            moToolTip.SetToolTip(Me.btnOk, DILanguage.GetLanguageString("OK"))
            moToolTip.SetToolTip(Me.btnCancel, DILanguage.GetLanguageString("CANCEL"))
            moToolTip.SetToolTip(Me.btnReset, DILanguage.GetLanguageString("RESET"))
            moToolTip.SetToolTip(Me.btnUnitIndicator, DILanguage.GetLanguageString("INDICATOR"))
            ' Both indicator toggle buttons share the INDICATOR caption.
            moToolTip.SetToolTip(Me.btnSubgroup, DILanguage.GetLanguageString("INDICATOR"))
            moToolTip.SetToolTip(Me.btnShowInd, DILanguage.GetLanguageString("IUS"))
        Catch ex As Exception

        End Try
    End Sub

#End Region


    ''' <summary>
    ''' Discards edits made in the dialog by bringing the working selection, the data view tables,
    ''' the toggle buttons and the check boxes back to the global user selection.
    ''' </summary>
    Private Sub UndoChanges()

        'roll back
        Me.ShowSourceByIUS = moTempUserSelection.DataViewFilters.ShowSourceByIUS
        ' These flags, with ShowSourceByIUS just above, must be read from the working selection
        ' before the next step replaces it. They hold the mode the grids are currently built for,
        ' and the comparisons below use them to decide which grids to reload.
        Me.ShowSubgroupByIndicator = moTempUserSelection.DataViewFilters.ShowSubgroupByIndicator
        Me.ShowUnitByIndicator = moTempUserSelection.DataViewFilters.ShowUnitByIndicator

        ' From here on moTempUserSelection is the clone of the global selection, so the Undo*Table
        ' calls below read the saved deleted-key lists, not the edited ones.
        moTempUserSelection = [Global].goUserPreference.UserSelection.Clone()

        ' A grid is reloaded only when its display mode differs from the saved one. For example,
        ' if sources are shown by IUS but the saved selection has that off, AddSourceData runs;
        ' subgroups and units follow the same pattern below.
        If Not Me.ShowSourceByIUS = [Global].goUserPreference.UserSelection.DataViewFilters.ShowSourceByIUS Then
            Me.AddSourceData()
        End If


        ' The recommended-source control is reset from the saved DeletedRanks, which hold labels
        ' or ranks depending on the ShowRecommendedSourceByRank flag passed with them.
        Me.DiRecommendedSourceUIControl1.UndoChanges(moTempUserSelection.DataViewFilters.DeletedRanks, moTempUserSelection.DataViewFilters.ShowRecommendedSourceByRank)
        If Not Me.ShowSubgroupByIndicator = [Global].goUserPreference.UserSelection.DataViewFilters.ShowSubgroupByIndicator Then
            Me.AddSubgroupData()
        End If

        If Not Me.ShowUnitByIndicator = [Global].goUserPreference.UserSelection.DataViewFilters.ShowUnitByIndicator Then
            Me.AddUnitData()
        End If

        ' Runs after any reloads, so the saved deleted keys are replayed onto the tables as they
        ' stand afterwards. It uses the form's Show* flags to pick which table and which key
        ' format to read.
        UndoDataviewTable()

        ' Each toggle button keeps its state in Tag (Button.SHOW or HIDE) and mirrors it with the
        ' down or normal image, both following the saved global flag.
        If [Global].goUserPreference.UserSelection.DataViewFilters.ShowUnitByIndicator = True Then
            Me.btnUnitIndicator.Tag = Button.SHOW
            Me.btnUnitIndicator.Image = Image.FromFile([Global].gsFldrCommonImages & "IND_down.png")
        Else
            Me.btnUnitIndicator.Tag = Button.HIDE
            Me.btnUnitIndicator.Image = Image.FromFile([Global].gsFldrCommonImages & "IND_normal.png")
        End If

        If [Global].goUserPreference.UserSelection.DataViewFilters.ShowSubgroupByIndicator = True Then
            Me.btnSubgroup.Tag = Button.SHOW
            Me.btnSubgroup.Image = Image.FromFile([Global].gsFldrCommonImages & "IND_down.png")
        Else
            Me.btnSubgroup.Tag = Button.HIDE
            Me.btnSubgroup.Image = Image.FromFile([Global].gsFldrCommonImages & "IND_normal.png")
        End If

        SetIndicatorDataValueGrid()

        ' The IUS toggle on the data value tab follows the saved ShowIUS flag, using the IUS image
        ' pair instead of the IND pair.
        If [Global].goUserPreference.UserSelection.DataViewFilters.IndicatorDataValueFilters.ShowIUS = True Then
            Me.btnShowInd.Tag = Button.SHOW
            Me.btnShowInd.Image = Image.FromFile([Global].gsFldrCommonImages & "IUS_down.png")
        Else
            Me.btnShowInd.Tag = Button.HIDE
            Me.btnShowInd.Image = Image.FromFile([Global].gsFldrCommonImages & "IUS_normal.png")
        End If

        Me.SetDataFilterInterface()

        Me.chkMRD.Checked = [Global].goUserPreference.UserSelection.DataViewFilters.MostRecentData

    End Sub


    ''' <summary>
    ''' Resets the unit and subgroup toggle buttons, the data value grid and the include-area and
    ''' most-recent check boxes to the saved global selection. Unlike UndoChanges, it neither
    ''' re-clones moTempUserSelection nor touches the source, unit and subgroup tables or the IUS
    ''' toggle.
    ''' </summary>
    Private Sub ClearFilter()

        If [Global].goUserPreference.UserSelection.DataViewFilters.ShowUnitByIndicator = True Then
            Me.btnUnitIndicator.Tag = Button.SHOW
            Me.btnUnitIndicator.Image = Image.FromFile([Global].gsFldrCommonImages & "IND_down.png")
        Else
            Me.btnUnitIndicator.Tag = Button.HIDE
            Me.btnUnitIndicator.Image = Image.FromFile([Global].gsFldrCommonImages & "IND_normal.png")
        End If

        If [Global].goUserPreference.UserSelection.DataViewFilters.ShowSubgroupByIndicator = True Then
            Me.btnSubgroup.Tag = Button.SHOW
            Me.btnSubgroup.Image = Image.FromFile([Global].gsFldrCommonImages & "IND_down.png")
        Else
            Me.btnSubgroup.Tag = Button.HIDE
            Me.btnSubgroup.Image = Image.FromFile([Global].gsFldrCommonImages & "IND_normal.png")
        End If

        SetIndicatorDataValueGrid()

        Me.chkIncludeArea.Checked = [Global].goUserPreference.UserSelection.DataViewFilters.IndicatorDataValueFilters.IncludeArea

        If [Global].goUserPreference.UserSelection.DataViewFilters.ShowSubgroupByIndicator = True Then
            Me.btnSubgroup.Tag = Button.SHOW
            Me.btnSubgroup.Image = Image.FromFile([Global].gsFldrCommonImages & "IND_down.png")
        Else
            Me.btnSubgroup.Tag = Button.HIDE
            Me.btnSubgroup.Image = Image.FromFile([Global].gsFldrCommonImages & "IND_normal.png")
        End If


        Me.SetDataFilterInterface()

        Me.chkMRD.Checked = [Global].goUserPreference.UserSelection.DataViewFilters.MostRecentData
    End Sub

    ''' <summary>
    ''' Replays the working selection's deleted-key lists onto the source, unit and subgroup tables.
    ''' Each call writes only its own tables, so their order does not change the result.
    ''' </summary>
    Private Sub UndoDataviewTable()
        UndoSourceTable()
        UndoUnitTable()
        UndoSubgroupTable()
    End Sub

    ''' <summary>
    ''' Acts only in by-IUS mode; otherwise IUSSource is left as it is. Every row is first marked
    ''' selected, then unmarked if its IUSNId and IC_NId match a deleted key.
    ''' </summary>
    Private Sub UndoSourceTable()

        Dim sSourceRemovedNIds As String()
        Dim nIUSNId As Integer = 0
        Dim nICNid As Integer = 0

        sSourceRemovedNIds = DICommon.SplitString(moTempUserSelection.DataViewFilters.DeletedSourceNIds, ",")

        If ShowSourceByIUS Then

            Try
                For Each orSource As DataRow In [Global].goDIDataView.IUSSource.Rows
                    orSource("Selected") = True
                    For Each sSourceID As String In sSourceRemovedNIds
                        ' Keys look like "'12_34'": splitting on "_" gives "'12" and "34'", and
                        ' stripping the quotes leaves 12 and 34, which are converted to Integer on
                        ' assignment. A key that does not parse throws, and the catch below ends
                        ' the whole pass, leaving later rows as they were.
                        nIUSNId = DICommon.SplitString(sSourceID, "_")(0).Replace("'", "")
                        nICNid = DICommon.SplitString(sSourceID, "_")(1).ToString.Replace("'", "")
                        If CInt(orSource("IUSNId")) = nIUSNId AndAlso CInt(orSource("IC_NId")) = nICNid Then
                            orSource("Selected") = False
                            ' Once a row matches, no other key needs checking.
                            Exit For
                        End If
                    Next
                Next
            Catch ex As Exception

            End Try
        End If

    End Sub

    ''' <summary>
    ''' Replays the unit keys. In by-indicator mode they are quoted "'indicator_unit'" pairs matched
    ''' against IndicatorUnit; otherwise they are bare Unit_NId values such as "7" matched against
    ''' Units. These are the two formats UpdateDeletedUnitNIds writes.
    ''' </summary>
    Private Sub UndoUnitTable()

        Dim sUnitRemovedNIds As String()
        Dim nIndicatorNId As Integer = 0
        Dim nUnitNId As Integer = 0

        sUnitRemovedNIds = DICommon.SplitString(moTempUserSelection.DataViewFilters.DeletedUnitNIds, ",")

        If ShowUnitByIndicator Then

            Try
                For Each orUnit As DataRow In [Global].goDIDataView.IndicatorUnit.Rows
                    orUnit("Selected") = True
                    For Each sUnitID As String In sUnitRemovedNIds
                        nIndicatorNId = DICommon.SplitString(sUnitID, "_")(0).Replace("'", "")
                        nUnitNId = DICommon.SplitString(sUnitID, "_")(1).ToString.Replace("'", "")
                        If CInt(orUnit("Indicator_NId")) = nIndicatorNId AndAlso CInt(orUnit("Unit_NId")) = nUnitNId Then
                            orUnit("Selected") = False
                            Exit For
                        End If
                    Next
                Next
            Catch ex As Exception

            End Try
        Else
            If ShowUnitByIndicator = False Then
                Try
                    For Each orUnit As DataRow In [Global].goDIDataView.Units.Rows
                        orUnit("Selected") = True
                        For Each sUnitID As String In sUnitRemovedNIds
                            nUnitNId = orUnit("Unit_NId")
                            ' Bare keys are compared as integers, so "7" matches a row whose
                            ' Unit_NId is 7; a non-numeric key throws and ends the pass through
                            ' the catch.
                            If CInt(orUnit("Unit_NId")) = Convert.ToInt32(sUnitID) Then
                                orUnit("Selected") = False
                                Exit For
                            End If
                        Next
                    Next
                Catch ex As Exception

                End Try
            End If
        End If

    End Sub

    ''' <summary>
    ''' Replays the subgroup keys. Quoted "'indicator_subgroupval'" pairs are matched against
    ''' IndicatorSubgroupVal in by-indicator mode, and bare Subgroup_Val_NId values against
    ''' SubgroupVals otherwise.
    ''' </summary>
    Private Sub UndoSubgroupTable()

        Dim sSubgroupRemovedNIds As String()
        Dim nIndicatorNId As Integer = 0
        Dim nSubgroupValNId As Integer = 0

        sSubgroupRemovedNIds = DICommon.SplitString(moTempUserSelection.DataViewFilters.DeletedSubgroupNIds, ",")

        If ShowSubgroupByIndicator Then

            Try
                For Each orSubgroupValue As DataRow In [Global].goDIDataView.IndicatorSubgroupVal.Rows
                    orSubgroupValue("Selected") = True
                    For Each sSubgroupID As String In sSubgroupRemovedNIds
                        nIndicatorNId = DICommon.SplitString(sSubgroupID, "_")(0).Replace("'", "")
                        nSubgroupValNId = DICommon.SplitString(sSubgroupID, "_")(1).ToString.Replace("'", "")
                        If CInt(orSubgroupValue("Indicator_NId")) = nIndicatorNId AndAlso CInt(orSubgroupValue("Subgroup_Val_NId")) = nSubgroupValNId Then
                            orSubgroupValue("Selected") = False
                            Exit For
                        End If
                    Next
                Next
            Catch ex As Exception

            End Try
        Else
            If ShowSubgroupByIndicator = False Then
                Try
                    For Each orSubgroupValue As DataRow In [Global].goDIDataView.SubgroupVals.Rows
                        orSubgroupValue("Selected") = True
                        For Each sSubgroupID As String In sSubgroupRemovedNIds
                            ' CInt throws on a non-numeric key, which the catch turns into an
                            ' early end of the pass over SubgroupVals.
                            nSubgroupValNId = CInt(sSubgroupID)
                            If CInt(orSubgroupValue("Subgroup_Val_NId")) = Convert.ToInt32(sSubgroupID) Then
                                orSubgroupValue("Selected") = False
                                Exit For
                            End If
                        Next
                    Next
                Catch ex As Exception

                End Try
            End If
        End If

    End Sub

    ''' <summary>
    ''' Collects the dialog's current choices into moTempUserSelection: removed source, unit and
    ''' subgroup keys, plus the recommended-source deletions and their mode.
    ''' </summary>
    Private Sub UpdateUserSelection()

        UpdateDeletedSourceNIds()
        ' In by-label mode the control's deleted labels are stored in the DeletedRanks field and
        ' ShowRecommendedSourceByRank is cleared. That flag is what UndoChanges passes back so the
        ' control knows how to read DeletedRanks.
        If Me.DiRecommendedSourceUIControl1.RecommendedSourceType = UC.DI_UCRecommendedSourceUIControl.RecommendedSourceType.ByLabel Then
            moTempUserSelection.DataViewFilters.DeletedRanks = Me.DiRecommendedSourceUIControl1.DeletedLabels
            moTempUserSelection.DataViewFilters.ShowRecommendedSourceByRank = False
        Else
            moTempUserSelection.DataViewFilters.DeletedRanks = Me.DiRecommendedSourceUIControl1.DeletedRanks
            moTempUserSelection.DataViewFilters.ShowRecommendedSourceByRank = True
        End If

        UpdateDeletedUnitNIds()

        UpdateDeletedSubgroupNIds()

    End Sub

    ''' <summary>
    ''' Brings DeletedSourceNIds in line with the Selected flags of IUSSource, adding keys for
    ''' unchecked rows and removing keys for checked ones. Keys for rows not in the table are kept.
    ''' Nothing happens unless the working selection is in by-IUS mode.
    ''' </summary>
    Private Sub UpdateDeletedSourceNIds()

        Dim sSourceRemovedNIds As String()
        Dim sSDeletedString As String = String.Empty
        Dim nSourceIndex As Integer = 0
        Dim sSource As String

        If moTempUserSelection.DataViewFilters.ShowSourceByIUS Then

            For Each orSource As DataRow In [Global].goDIDataView.IUSSource.Rows
                ' The list is split again for every row because earlier rows may already have
                ' changed the string.
                sSourceRemovedNIds = DICommon.SplitString(moTempUserSelection.DataViewFilters.DeletedSourceNIds, ",")
                ' This is the key format UndoSourceTable parses; for example, IUSNId 5 with IC_NId
                ' 1 gives "'5_1'".
                sSDeletedString = "'" & orSource("IUSNId").ToString & "_" & orSource("IC_NId").ToString & "'"
                If Not orSource("Selected") Then
                    'It is unselected, add it into selection DeletedMDataSources 
                    If Array.IndexOf(sSourceRemovedNIds, sSDeletedString) = -1 Then
                        If Not String.IsNullOrEmpty(moTempUserSelection.DataViewFilters.DeletedSourceNIds) Then
                            moTempUserSelection.DataViewFilters.DeletedSourceNIds &= "," & sSDeletedString
                        Else
                            moTempUserSelection.DataViewFilters.DeletedSourceNIds = sSDeletedString
                        End If
                    End If
                Else
                    If orSource("Selected") Then
                        'It is selected, remove it from selection DeletedMDataSources
                        If Array.IndexOf(sSourceRemovedNIds, sSDeletedString) <> -1 Then
                            ' Removal blanks the key's slot and rebuilds the string from the
                            ' non-empty slots. For example, "'5_1','7_2'" with row 7/2 checked
                            ' again becomes "'5_1'".
                            sSourceRemovedNIds(Array.IndexOf(sSourceRemovedNIds, sSDeletedString)) = String.Empty
                            moTempUserSelection.DataViewFilters.DeletedSourceNIds = String.Empty

                            For Each sSource In sSourceRemovedNIds
                                If Not String.IsNullOrEmpty(sSource) Then
                                    If Not String.IsNullOrEmpty(moTempUserSelection.DataViewFilters.DeletedSourceNIds) Then
                                        moTempUserSelection.DataViewFilters.DeletedSourceNIds &= "," & sSource
                                    Else
                                        moTempUserSelection.DataViewFilters.DeletedSourceNIds = sSource
                                    End If
                                End If
                            Next
                        End If
                    End If
                End If
                nSourceIndex += 1
            Next

        End If

    End Sub


    ''' <summary>
    ''' Applies the same add-or-remove bookkeeping to DeletedUnitNIds. The working selection's
    ''' ShowUnitByIndicator chooses both the table and the key format.
    ''' </summary>
    Private Sub UpdateDeletedUnitNIds()

        Dim sUnitRemovedNIds As String()
        Dim sUDeletedString As String = String.Empty
        Dim nUnitIndex As Integer = 0
        Dim sUnit As String

        If moTempUserSelection.DataViewFilters.ShowUnitByIndicator Then

            For Each doUnit As DataRow In [Global].goDIDataView.IndicatorUnit.Rows
                sUnitRemovedNIds = DICommon.SplitString(moTempUserSelection.DataViewFilters.DeletedUnitNIds, ",")
                ' Quoted pair key, for example "'3_8'" for indicator 3 with unit 8, as parsed by
                ' the by-indicator branch of UndoUnitTable.
                sUDeletedString = "'" & doUnit("Indicator_NId").ToString & "_" & doUnit("Unit_NId").ToString & "'"
                If Not doUnit("Selected") Then
                    'It is unselected, add it into selection DeletedUnits 
                    If Array.IndexOf(sUnitRemovedNIds, sUDeletedString) = -1 Then
                        If Not String.IsNullOrEmpty(moTempUserSelection.DataViewFilters.DeletedUnitNIds) Then
                            moTempUserSelection.DataViewFilters.DeletedUnitNIds &= "," & sUDeletedString
                        Else
                            moTempUserSelection.DataViewFilters.DeletedUnitNIds = sUDeletedString
                        End If
                    End If
                Else
                    If doUnit("Selected") Then
                        'It is selected, remove it from selection DeletedUnits
                        If Array.IndexOf(sUnitRemovedNIds, sUDeletedString) <> -1 Then
                            sUnitRemovedNIds(Array.IndexOf(sUnitRemovedNIds, sUDeletedString)) = String.Empty
                            moTempUserSelection.DataViewFilters.DeletedUnitNIds = String.Empty
                            For Each sUnit In sUnitRemovedNIds
                                If Not String.IsNullOrEmpty(sUnit) Then
                                    If Not String.IsNullOrEmpty(moTempUserSelection.DataViewFilters.DeletedUnitNIds) Then
                                        moTempUserSelection.DataViewFilters.DeletedUnitNIds &= "," & sUnit
                                    Else
                                        moTempUserSelection.DataViewFilters.DeletedUnitNIds = sUnit
                                    End If
                                End If
                            Next
                        End If
                    End If
                End If
                nUnitIndex += 1
            Next
        Else
            If Not moTempUserSelection.DataViewFilters.ShowUnitByIndicator Then
                For Each doUnit As DataRow In [Global].goDIDataView.Units.Rows
                    sUnitRemovedNIds = DICommon.SplitString(moTempUserSelection.DataViewFilters.DeletedUnitNIds, ",")
                    ' Bare unit NId without quotes, for example "8". This is the format the
                    ' non-indicator branch of UndoUnitTable converts with Convert.ToInt32.
                    sUDeletedString = doUnit("Unit_NId").ToString
                    If Not doUnit("Selected") Then
                        'It is unselected, add it into selection DeletedUnits 
                        If Array.IndexOf(sUnitRemovedNIds, sUDeletedString) = -1 Then
                            If Not String.IsNullOrEmpty(moTempUserSelection.DataViewFilters.DeletedUnitNIds) Then
                                moTempUserSelection.DataViewFilters.DeletedUnitNIds &= "," & sUDeletedString
                            Else
                                moTempUserSelection.DataViewFilters.DeletedUnitNIds = sUDeletedString
                            End If
                        End If
                    Else
                        If doUnit("Selected") Then
                            'It is selected, remove it from selection DeletedUnits
                            If Array.IndexOf(sUnitRemovedNIds, sUDeletedString) <> -1 Then
                                ' Same blank-and-rebuild removal as for sources, so the remaining
                                ' keys keep their order.
                                sUnitRemovedNIds(Array.IndexOf(sUnitRemovedNIds, sUDeletedString)) = String.Empty
                                moTempUserSelection.DataViewFilters.DeletedUnitNIds = String.Empty
                                For Each sUnit In sUnitRemovedNIds
                                    If Not String.IsNullOrEmpty(sUnit) Then
                                        If Not String.IsNullOrEmpty(moTempUserSelection.DataViewFilters.DeletedUnitNIds) Then
                                            moTempUserSelection.DataViewFilters.DeletedUnitNIds &= "," & sUnit
                                        Else
                                            moTempUserSelection.DataViewFilters.DeletedUnitNIds = sUnit
                                        End If
                                    End If
                                Next
                            End If
                        End If
                    End If
                    nUnitIndex += 1
                Next
            End If
        End If

    End Sub


#End Region

End Class
