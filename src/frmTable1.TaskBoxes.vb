' Handles the table-presentation dialog's buttons, task boxes, colour-theme legend and sort list.
' OK and Apply first act on the page named by miPgNumber: page 1 validates axis content, page 3
' copies the tree's selected nodes, and page 5 writes the style template to XML. Apply then pushes
' the changes to the parent and stores clones of TablePresentation. The rows/columns and
' theme-edit task boxes open a second frmTable1 as a modal single-step dialog that shares this
' form's TablePresentation object; on Cancel they restore parts of it from that dialog's
' TempPopupTablePresentation snapshot. FillSort rebuilds the sort list with SuppressCheckedEvents
' set, so its own check changes do not edit the sort fields.
Imports System.Data.OleDb
Imports GaltaRio.Lib.DI_LibDAL.Connection
Imports GaltaRio.Lib.DI_LibBAL
Imports GaltaRio.Lib.DI_LibBAL.UI
Imports GaltaRio.Lib.DI_LibBAL.UI.Presentations
Imports GaltaRio.Lib.DI_LibBAL.Utility
Imports System.Xml
Imports GaltaRio.Lib.DI_LibDAL.UserInformation
Imports Microsoft.Office.Core
Imports System.IO

Partial Public Class frmTable1
    Inherits GaltaRio.UC.DI_UCRTLControl.RTLForm

#Region "Private Events"

#Region "Button Events"

    ''' <summary>
    ''' Apply does the same page-specific saving as OK but keeps the dialog open. It then updates
    ''' the parent and refreshes the snapshots that a Cancel in the opening form restores from.
    ''' </summary>
    Private Sub btnApply_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnApply.Click

        Try

            ' In level-format mode only the level format is saved; the page checks, parent update
            ' and snapshots are all skipped.
            If _ShowAreaLevelFormat Then
                Call SaveLevelFormat()
                Exit Sub
            End If
            ' If the row list fails the axis-content check, the handler returns before anything is
            ' pushed to the parent.
            If miPgNumber = 1 Then

                'Check For Item On Axis Content
                If Not CheckAxisContent(Me.lstRows) Then
                    Exit Sub
                End If
            End If

            If miPgNumber = 3 Then
                Me.TablePresentation.SelectedNodes = trvIC.SelectedNodesInfo()
            End If

            ' SaveTemplateValue must run first so that the style written to <TemplateFileName>.xml
            ' in msTemplateFolder holds the values just edited.
            If miPgNumber = 5 Then
                Call Me.SaveTemplateValue()
                TablePresentation.TemplateStyle.SaveStyleTemplate(System.IO.Path.Combine(msTemplateFolder, TablePresentation.TemplateFileName & ".xml"), TablePresentation.TemplateStyle)
            End If

            Call UpdateParentPresentation()

            ' Each Apply resets both this form's and the parent's snapshot to the current state. A
            ' later Cancel in the opening form therefore rolls back only to the last Apply, or to
            ' the opening state if Apply was never pressed.
            TempPopupTablePresentation = CType(Me.TablePresentation.Clone(), Table.TablePresentation)
            ParentRef.TempTablePresentation = CType(Me.TablePresentation.Clone(), Table.TablePresentation)

        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Setting DialogResult on a modal form closes it, and the opening form treats Cancel as
    ''' "restore from snapshot".
    ''' </summary>
    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        DI5_ToolBar1.Buttons(GaltaRio.UC.DI_UCToolbarControl.ButtonTypes.AutoFit).Enabled = TablePresentation.IsAllowAutoFit
    End Sub

    ''' <summary>
    ''' Saves the current page the same way Apply does, but without updating the parent or taking
    ''' snapshots, and then closes with OK.
    ''' </summary>
    Private Sub btnOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOk.Click

        If _ShowAreaLevelFormat Then
            Call SaveLevelFormat()
        Else
            If miPgNumber = 1 Then

                'Check For Item On Axis Content
                If Not CheckAxisContent(Me.lstRows) Then
                    Exit Sub
                End If
            End If

            If miPgNumber = 3 Then
                Me.TablePresentation.SelectedNodes = trvIC.SelectedNodesInfo()
            End If

            If miPgNumber = 5 Then
                Call Me.SaveTemplateValue()
                TablePresentation.TemplateStyle.SaveStyleTemplate(System.IO.Path.Combine(msTemplateFolder, TablePresentation.TemplateFileName & ".xml"), TablePresentation.TemplateStyle)
            End If
        End If

        ' Setting DialogResult to OK before Close makes the opening form's ShowDialog check take
        ' the "not Cancel" branch.
        Me.DialogResult = Windows.Forms.DialogResult.OK

        Me.Close()
        DI5_ToolBar1.Buttons(GaltaRio.UC.DI_UCToolbarControl.ButtonTypes.AutoFit).Enabled = Me.TablePresentation.IsAllowAutoFit
    End Sub

    ''' <summary>
    ''' Closing without setting DialogResult makes a modal ShowDialog return Cancel, so the opening
    ''' form restores from its snapshot just as it does for the Cancel button.
    ''' </summary>
    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
        Me.Close()
    End Sub

#End Region

#Region "TaskBox Events"

    ''' <summary>
    ''' Toggles between single-step mode and wizard mode, using the navigation panel's visibility as
    ''' the current mode. Both modes land on page 6.
    ''' </summary>
    Private Sub xptbsWizard_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles xptbsWizard.Click

        Me.Cursor = Cursors.WaitCursor

        Dim sLng As XmlDocument
        sLng = GetLanguageFile()

        ' Navigation panel is visible, so the form is in wizard mode: switch to single step,
        ' titled with the localized "TABLE" text or with the report file name without its
        ' extension.
        If Me.pnlNavigation.Visible Then

            Me._PresentationMode = TablePresentationMode.SingleStepMode
            miPgNumber = 6

            If String.IsNullOrEmpty(Me._ReportName) Then
                Me.Text = GetLngStringValue(sLng, "TABLE")
            Else
                Me.Text = System.IO.Path.GetFileNameWithoutExtension(Me._ReportName)
            End If

            Me.pnlNavigation.Visible = False
            Me.pnlBottom.Visible = True

        Else
            ' Before entering wizard mode, a clone of the style template is kept in
            ' TempStyleTemplate.
            Me.TempStyleTemplate = CType(Me.TablePresentation.TemplateStyle.Clone(), Common.StyleTemplate)

            Me._PresentationMode = TablePresentationMode.WizardMode
            miPgNumber = 6

            If String.IsNullOrEmpty(Me._ReportName) Then
                ' The title shows a fixed "step 6 of 7" made from localized pieces, followed by
                ' the report name when one is set.
                Me.Text = GetLngStringValue(sLng, "TABLEWIZARD") & " - " & GetLngStringValue(sLng, "STEP") & " 6 " & GetLngStringValue(sLng, "OF") & " 7"
            Else
                Me.Text = GetLngStringValue(sLng, "TABLEWIZARD") & " - " & GetLngStringValue(sLng, "STEP") & " 6 " & GetLngStringValue(sLng, "OF") & " 7" & " - " & System.IO.Path.GetFileNameWithoutExtension(Me._ReportName)
            End If

            ' ApplyLanguageSettingStep5 is a one-time flag, so the step-5 language settings are
            ' applied only on the first switch into wizard mode.
            If Not Me.ApplyLanguageSettingStep5 Then
                Me.ApplyLanguageSettingsOfStep5()
                Me.ApplyLanguageSettingStep5 = True
            End If

            ' All five step pages are initialised before the navigation panel is shown, so
            ' stepping back from page 6 finds each page filled.
            Me.IntiateStep1()
            Me.InitiateStep2()
            Me.InitiateStep3()
            Me.InitiateStep4()
            Me.InitiateStep5()
            Me.pnlBottom.Visible = False
            Me.pnlNavigation.Visible = True
            Me.EnableStepsPanel()

        End If

        sLng = Nothing
        Me.Cursor = Cursors.Default

    End Sub

    ''' <summary>
    ''' Forcing IsExpanded back to False makes this task box act as a click target that never stays
    ''' expanded.
    ''' </summary>
    Private Sub xptbsWizard_Expanded(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles xptbsWizard.Expanded
        Me.xptbsWizard.IsExpanded = False
    End Sub

    ''' <summary>
    ''' Turns colour theming on or off and shows or hides the legend swatches that go with it, then
    ''' mirrors the state into chkApplyColor.
    ''' </summary>
    Private Sub chkThemeApplyColor_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkThemeApplyColor.CheckedChanged
        Try
            If chkThemeApplyColor.Checked Then
                ' The default colours are seeded only when AddColor was off. Re-checking while
                ' AddColor is already on keeps the current theme colours.
                If Not TablePresentation.AddColor Then
                    TablePresentation.AddColor = True
                    ' The first four DefaultLegendColors strings from the user preferences are
                    ' parsed as HTML colour strings and passed to SetColorTheme.
                    Dim oColor() As System.Drawing.Color = {System.Drawing.ColorTranslator.FromHtml(Me._DbUserPreference.Mapping.DefaultLegendColors(0)), System.Drawing.ColorTranslator.FromHtml(Me._DbUserPreference.Mapping.DefaultLegendColors(1)), System.Drawing.ColorTranslator.FromHtml(Me._DbUserPreference.Mapping.DefaultLegendColors(2)), System.Drawing.ColorTranslator.FromHtml(Me._DbUserPreference.Mapping.DefaultLegendColors(3))}
                    TablePresentation.SetColorTheme(oColor)
                End If
                Me.pnlThemeLegends.Visible = True
                Me.picThemeEdit.Visible = True
                AddThemes()

                ' SuppressCheckedEvents lets code set this check box without triggering a redraw.
                If Not SuppressCheckedEvents Then
                    UpdatePresentation()
                End If

            Else

                TablePresentation.AddColor = False
                Me.pnlThemeLegends.Visible = False
                Me.picThemeEdit.Visible = False
                ' Removing the swatch controls here means the next check starts AddThemes with an
                ' empty panel.
                Me.pnlThemeLegends.Controls.Clear()

                If Not SuppressCheckedEvents Then
                    UpdatePresentation()
                End If
            End If
            chkApplyColor.Checked = chkThemeApplyColor.Checked
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Builds one clickable colour swatch and one range label per legend of the first theme,
    ''' stacked vertically in pnlThemeLegends.
    ''' </summary>
    Private Sub AddThemes()
        If chkThemeApplyColor.Checked Then
            Dim x As Integer = chkThemeApplyColor.Location.X
            Dim y As Integer = 0

            ' The starting offset depends on whether pnlLegendTop is mirrored: 20 when mirrored, 4
            ' otherwise.
            If pnlLegendTop.Mirrored Then
                y = 20
            Else
                y = 4
            End If

            ' Example, not mirrored: the swatch tops come out at 8, 26, 44… because each row sits
            ' at y + 4 and y grows by 14 + 4 = 18.
            For k As Integer = 0 To TablePresentation.Themes.Item(0).Legends.Count - 1

                PicThemeColor = New System.Windows.Forms.PictureBox
                PicThemeColor.Anchor = AnchorStyles.Top Or AnchorStyles.Left
                PicThemeColor.Size = New System.Drawing.Size(14, 14)
                PicThemeColor.Location = New System.Drawing.Point(x, y + 4)
                PicThemeColor.BackColor = TablePresentation.Themes.Item(0).Legends.Item(k).Color
                ' Tag holds the legend index and Name holds "pic" plus that index;
                ' PicThemeColor_Click relies on both to find the legend and the swatch.
                PicThemeColor.Tag = k
                PicThemeColor.Name = "pic" & k
                PicThemeColor.Cursor = Cursors.Hand

                AddHandler PicThemeColor.Click, AddressOf PicThemeColor_Click
                pnlThemeLegends.Controls.Add(PicThemeColor)

                lblThemeCaption = New System.Windows.Forms.Label
                lblThemeCaption.Anchor = AnchorStyles.Top Or AnchorStyles.Left
                lblThemeCaption.AutoSize = True
                lblThemeCaption.Size = New Size(14, 14)
                ' The label starts 10 pixels to the right of the 14-pixel swatch, at x + 24.
                lblThemeCaption.Location = New System.Drawing.Point(x + PicThemeColor.Size.Width + 10, y + 4)
                lblThemeCaption.Text = TablePresentation.Themes.Item(0).Legends.Item(k).Range
                pnlThemeLegends.Controls.Add(lblThemeCaption)

                y = y + PicThemeColor.Height + 4

            Next

        End If
    End Sub

    ''' <summary>
    ''' Lets the user recolour one legend. The new colour is stored in the theme first, then copied
    ''' onto the swatch and drawn.
    ''' </summary>
    Private Sub PicThemeColor_Click(ByVal sender As Object, ByVal e As System.EventArgs)

        ' The swatch's Tag, set by AddThemes, is the legend index.
        Dim picIndex As Integer = CType(CType(sender, PictureBox).Tag, Integer)
        If dlgColor.ShowDialog() = System.Windows.Forms.DialogResult.OK Then

            TablePresentation.Themes.Item(0).Legends.Item(picIndex).Color = dlgColor.Color

            For k As Integer = 0 To Me.pnlThemeLegends.Controls.Count - 1

                ' The swatch is found by its "pic" + index name. The presentation is refreshed
                ' only when that control is found, although the legend colour is already stored
                ' either way.
                If Me.pnlThemeLegends.Controls(k).Name = "pic" & picIndex Then
                    CType(Me.pnlThemeLegends.Controls(k), PictureBox).BackColor = dlgColor.Color
                    ' miPgNumber is set to 2 before UpdatePresentation, the same page the
                    ' theme-edit dialog is opened on.
                    miPgNumber = 2
                    UpdatePresentation()
                    Exit Sub
                End If
            Next
        End If

    End Sub

    ''' <summary>
    ''' Opens a second frmTable1 as a modal single-step dialog on page 2 to edit the colour theme.
    ''' That dialog works directly on this form's TablePresentation object.
    ''' </summary>
    Private Sub picThemeEdit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles picThemeEdit.Click

        Dim oFrmTable2 As New frmTable1

        ' The snapshot is taken before the dialog opens. If the user cancels without ever pressing
        ' Apply, this opening state is what gets restored.
        oFrmTable2.TempPopupTablePresentation = CType(Me.TablePresentation.Clone(), Table.TablePresentation)

        oFrmTable2.PresentationMode = TablePresentationMode.SingleStepMode '1 Step Change

        ' The same object is passed rather than a copy, so edits in the dialog change this form's
        ' presentation right away; only the snapshot stands apart.
        oFrmTable2.TablePresentation = Me.TablePresentation
        oFrmTable2.DbConnection = Me._DbConnection
        oFrmTable2.DbUserPreference = Me._DbUserPreference
        oFrmTable2.DbQuery = Me._DbQuery

        oFrmTable2.WizardMode = Presentation.WizardMode.NA
        oFrmTable2.ExcelFileName = Me._ExcelFileName

        oFrmTable2.miPgNumber = 2

        'Set Custom Size For Dialog
        oFrmTable2.ApplyCustomSize = True
        oFrmTable2.ParentRef = Me

        ' Any result other than Cancel keeps the shared edits and redraws. Cancel, including
        ' closing the dialog, takes the Else branch.
        If oFrmTable2.ShowDialog() <> Windows.Forms.DialogResult.Cancel Then
            Me.Refresh()
            Me._ExcelFileName = oFrmTable2.ExcelFileName

            miPgNumber = 2
            UpdatePresentation()

        Else
            Me.Refresh()
            miPgNumber = 2
            Me._ExcelFileName = oFrmTable2.ExcelFileName
            ' On cancel only the themes are put back from the dialog's snapshot, then the legends
            ' are rebuilt from them.
            TablePresentation.Themes = oFrmTable2.TempPopupTablePresentation.Themes
            TablePresentation.IntializeLegends()
            Call UpdateSteps()
        End If

        ' The dialog is disposed and collected, and miPgNumber is reset to 6, the single-step page
        ' this form normally sits on.
        oFrmTable2.Dispose()
        GC.Collect()
        miPgNumber = 6

    End Sub

    ''' <summary>
    ''' Opens a second frmTable1 as a modal single-step dialog on page 1 to edit rows and columns.
    ''' It follows the same shared-object and snapshot pattern as picThemeEdit_Click.
    ''' </summary>
    Private Sub xptbsRowsColumns_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles xptbsRowsColumns.Click

        Dim oFrmTable2 As New frmTable1
        oFrmTable2.TempPopupTablePresentation = CType(Me.TablePresentation.Clone(), Table.TablePresentation)
        oFrmTable2.PresentationMode = TablePresentationMode.SingleStepMode '1 Step Change

        oFrmTable2.TablePresentation = Me.TablePresentation
        oFrmTable2._WizardMode = Presentation.WizardMode.NA

        oFrmTable2.TablePresentation = Me.TablePresentation
        oFrmTable2.DbConnection = Me._DbConnection
        oFrmTable2.DbQuery = Me._DbQuery
        oFrmTable2.DbUserPreference = Me._DbUserPreference
        oFrmTable2.ExcelFileName = Me._ExcelFileName
        oFrmTable2.ApplyCustomSize = True
        oFrmTable2.miPgNumber = 1

        oFrmTable2.ParentRef = Me
        If oFrmTable2.ShowDialog() <> Windows.Forms.DialogResult.Cancel Then

            Me.Refresh()
            Me._ExcelFileName = oFrmTable2.ExcelFileName

            miPgNumber = 1

            UpdatePresentation()

        Else


            Me.Refresh()
            miPgNumber = 1
            Me._ExcelFileName = oFrmTable2.ExcelFileName

            ' On cancel the aggregate function, aggregate target, duplicate suppression and all
            ' field lists are restored from the dialog's snapshot.
            Me.TablePresentation.LstAggregateFunction = oFrmTable2.TempPopupTablePresentation.LstAggregateFunction
            Me.TablePresentation.AggregateOn = oFrmTable2.TempPopupTablePresentation.AggregateOn
            Me.TablePresentation.SuppressDuplicate = oFrmTable2.TempPopupTablePresentation.SuppressDuplicate
            UpdateFields(oFrmTable2.TempPopupTablePresentation)

            UpdateSteps()

        End If
        oFrmTable2.Dispose()
        GC.Collect()
        miPgNumber = 6

    End Sub

    Private Sub xptbsRowsColumns_Expanded(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles xptbsRowsColumns.Expanded
        Me.xptbsRowsColumns.IsExpanded = False
    End Sub

    ''' <summary>
    ''' Replaces the contents of the Rows, Columns, Available and Sort lists with the snapshot's
    ''' Field objects. Each list is cleared first, so an empty snapshot list leaves it empty.
    ''' Fields.All is not touched.
    ''' </summary>
    Private Sub UpdateFields(ByVal tempPresentation As [Lib].DI_LibBAL.UI.Presentations.Table.TablePresentation)

        Me.TablePresentation.Fields.Rows.Clear()
        For Each Fields As Common.TableGraph.Field In tempPresentation.Fields.Rows
            Me.TablePresentation.Fields.Rows.Add(Fields)
        Next

        Me.TablePresentation.Fields.Columns.Clear()
        For Each Fields As Common.TableGraph.Field In tempPresentation.Fields.Columns
            Me.TablePresentation.Fields.Columns.Add(Fields)
        Next
        Me.TablePresentation.Fields.Available.Clear()
        For Each Fields As Common.TableGraph.Field In tempPresentation.Fields.Available
            Me.TablePresentation.Fields.Available.Add(Fields)
        Next


        Me.TablePresentation.Fields.Sort.Clear()
        For Each Fields As Common.TableGraph.Field In tempPresentation.Fields.Sort
            Me.TablePresentation.Fields.Sort.Add(Fields)
        Next

    End Sub

    ''' <summary>
    ''' The sort buttons take their icons by fixed position from the main form's 16x16 image list.
    ''' </summary>
    Private Sub AddSortButtonImage()
        btnSortDown.Image = goFrmMain.imgLst_16x16.Images.Item(12)
        btnSortUp.Image = goFrmMain.imgLst_16x16.Images.Item(11)
    End Sub

    ''' <summary>
    ''' Rebuilds lvwSort in three blocks: the sort fields in sort order, then the row fields that
    ''' are not sorted, then Data_Value if it is not sorted. Only the first block is checked.
    ''' </summary>
    Private Sub FillSort()
        Try
            ' With the flag set, checking items while the list is built does not run the
            ' add/remove logic in lvwSort_ItemChecked.
            SuppressCheckedEvents = True

            lvwSort.Clear()
            ' A single untitled column is used, 18 pixels narrower than the list.
            lvwSort.Columns.Add("", lvwSort.Width - 18)
            lvwSort.FullRowSelect = False
            For iSortCounter As Integer = 0 To TablePresentation.Fields.Sort.Count - 1
                lvwSort.SmallImageList = goFrmMain.imgLst_16x16
                Dim oSortOrder As Common.TableGraph.OrderType = TablePresentation.Fields.Sort.Item(iSortCounter).SortType
                Dim oListItem As New ListViewItem
                oListItem.Tag = TablePresentation.Fields.Sort.Item(iSortCounter).FieldID
                oListItem.Text = TablePresentation.Fields.Sort.Item(iSortCounter).Caption
                oListItem.Checked = True
                oListItem.ImageIndex = IIf(oSortOrder = Common.TableGraph.OrderType.Ascending, Icons_16x16.IMG_IDX_SORT_ASC, Icons_16x16.IMG_IDX_SORT_DESC)
                lvwSort.Items.Add(oListItem)
            Next

            Dim oListItemSort As ListViewItem

            ' Sort.Item(FieldID) returning Nothing is taken to mean the row field is not sorted.
            ' Such a field is listed with its own SortType icon.
            For iField As Integer = 0 To TablePresentation.Fields.Rows.Count - 1
                If IsNothing(TablePresentation.Fields.Sort.Item(TablePresentation.Fields.Rows(iField).FieldID)) Then
                    lvwSort.SmallImageList = goFrmMain.imgLst_16x16
                    Dim oSortOrder As Common.TableGraph.OrderType = Common.TableGraph.OrderType.Ascending
                    oListItemSort = New ListViewItem
                    oListItemSort.Tag = TablePresentation.Fields.Rows(iField).FieldID
                    oListItemSort.Text = TablePresentation.Fields.Rows(iField).Caption
                    oSortOrder = TablePresentation.Fields.Rows(iField).SortType
                    If Not IsNothing(TablePresentation.Fields.Sort.Item(TablePresentation.Fields.Rows(iField).FieldID)) Then
                        oListItemSort.Checked = True
                    End If
                    oListItemSort.ImageIndex = IIf(oSortOrder = Common.TableGraph.OrderType.Ascending, Icons_16x16.IMG_IDX_SORT_ASC, Icons_16x16.IMG_IDX_SORT_DESC)
                    lvwSort.Items.Add(oListItemSort)
                End If
            Next

            ' Data_Value is always offered as a sort candidate, whether or not it is on the rows.
            If IsNothing(TablePresentation.Fields.Sort.Item("Data_Value")) Then
                lvwSort.SmallImageList = goFrmMain.imgLst_16x16
                Dim oSortOrder As Common.TableGraph.OrderType = Common.TableGraph.OrderType.Ascending
                oListItemSort = New ListViewItem
                oListItemSort.Tag = TablePresentation.Fields.All.Item("Data_Value").FieldID
                oListItemSort.Text = TablePresentation.Fields.All.Item("Data_Value").Caption
                oListItemSort.Checked = False
                oListItemSort.ImageIndex = IIf(oSortOrder = Common.TableGraph.OrderType.Ascending, Icons_16x16.IMG_IDX_SORT_ASC, Icons_16x16.IMG_IDX_SORT_DESC)
                lvwSort.Items.Add(oListItemSort)
            End If

            ' The flag is cleared only after a normal finish.
            SuppressCheckedEvents = False

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Moves the selected sort field up one place, both in the list and in Fields.Sort. This only
    ''' happens when at least two fields are sorted and the selected item is checked, that is, in
    ''' the sorted block.
    ''' </summary>
    Private Sub btnSortUp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSortUp.Click
        Try
            If TablePresentation.Fields.Sort.Count > 1 Then
                ' With nothing selected, SelectedItems(0) throws and the Catch ends the handler.
                If lvwSort.SelectedItems(0).Checked Then
                    SuppressCheckedEvents = True
                    Dim selIndex As Integer = 0
                    For Each Item As ListViewItem In lvwSort.SelectedItems
                        selIndex = Item.Index
                        If selIndex > 0 Then
                            ' A clone is inserted one place above. Example: an item at 2 is cloned
                            ' to 1, the original shifts to 3 and is removed there.
                            lvwSort.Items.Insert(selIndex - 1, CType(lvwSort.Items(selIndex).Clone, ListViewItem)).Selected = True
                            lvwSort.Items.RemoveAt(selIndex + 1)
                            ' Fields.Sort is moved by the same index, keeping its order in step
                            ' with the list's sorted block.
                            Me.TablePresentation.Fields.Sort.MoveUp(selIndex, Me.TablePresentation.Fields.All.Item(Item.Tag))
                        End If
                    Next
                    MoveAggregateItemOnTop()
                    UpdatePresentation()

                    SuppressCheckedEvents = False
                    ' The item is reselected by position after UpdatePresentation, because the
                    ' inserted clone replaced the original item.
                    If selIndex > 0 Then
                        lvwSort.Items(selIndex - 1).Selected = True
                    End If
                End If
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Moves the selected sort field down one place, both in the list and in Fields.Sort, under the
    ''' same conditions as btnSortUp_Click.
    ''' </summary>
    Private Sub btnSortDown_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSortDown.Click
        Try
            If TablePresentation.Fields.Sort.Count > 1 Then
                If lvwSort.SelectedItems(0).Checked Then
                    SuppressCheckedEvents = True
                    Dim selIndex As Integer = 0
                    For Each Item As ListViewItem In lvwSort.SelectedItems
                        selIndex = Item.Index
                        ' Sort fields are listed first; the last one stays above the unsorted ones.
                        If selIndex < TablePresentation.Fields.Sort.Count - 1 Then
                            ' The clone is inserted two places down, below the next item, and the
                            ' original is removed. Example with three sort fields: an item at 0 is
                            ' cloned to 2, removing 0 leaves the clone at 1.
                            lvwSort.Items.Insert(selIndex + 2, CType(lvwSort.Items(selIndex).Clone, ListViewItem)).Selected = True
                            lvwSort.Items.RemoveAt(selIndex)
                            Me.TablePresentation.Fields.Sort.MoveDown(selIndex, Me.TablePresentation.Fields.All.Item(Item.Tag))
                        End If
                    Next
                    MoveAggregateItemOnTop()
                    UpdatePresentation()

                    SuppressCheckedEvents = False
                    ' After the move the item sits at selIndex + 1, which is reselected.
                    If selIndex < TablePresentation.Fields.Sort.Count - 1 Then
                        lvwSort.Items(selIndex + 1).Selected = True
                    End If
                End If
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Checking a listed field adds it to Fields.Sort as ascending; unchecking removes it. The list
    ''' is then redrawn and rebuilt.
    ''' </summary>
    Private Sub lvwSort_ItemChecked(ByVal sender As Object, ByVal e As System.Windows.Forms.ItemCheckedEventArgs) Handles lvwSort.ItemChecked
        Try
            ' Ignored while FillSort or the move buttons are changing items.
            If Not SuppressCheckedEvents Then
                If e.Item.Checked Then
                    ' A field already in Fields.Sort is not added a second time.
                    If IsNothing(TablePresentation.Fields.Sort.Item(TablePresentation.Fields.All.Item(e.Item.Tag.ToString()).FieldID)) Then
                        TablePresentation.Fields.Sort.Add(TablePresentation.Fields.All.Item(e.Item.Tag.ToString()))
                        Me.lvwSort.Items(e.Item.Index).ImageIndex = 9
                        TablePresentation.Fields.Sort.Item(e.Item.Tag.ToString()).SortType = Common.TableGraph.OrderType.Ascending
                    End If
                Else
                    ' On uncheck the handler is detached and Timer1 is started for 200 ms. While
                    ' Timer1 is already running, no further field is removed.
                    RemoveHandler lvwSort.ItemChecked, AddressOf lvwSort_ItemChecked
                    If Not Timer1.Enabled Then
                        TablePresentation.Fields.Sort.Remove(TablePresentation.Fields.All.Item(e.Item.Tag.ToString()))
                    End If
                    Timer1.Interval = 200
                    Timer1.Enabled = True
                End If
                UpdatePresentation()
                ' FillSort rebuilds the list from Fields.Sort, so a newly checked field moves into
                ' the checked block and an unchecked one drops out of it.
                FillSort()
            End If
        Catch ex As Exception
            ' An exception clears SuppressCheckedEvents, so later check changes are handled again.
            SuppressCheckedEvents = False
        End Try
    End Sub

    ''' <summary>
    ''' A double-click toggles a ListView check box. This handler puts the check state back to
    ''' SortItemCheckedValue while ItemChecked is detached, so the sort fields are not changed.
    ''' </summary>
    Private Sub lvwSort_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles lvwSort.DoubleClick
        Try
            RemoveHandler lvwSort.ItemChecked, AddressOf lvwSort_ItemChecked
            If lvwSort.SelectedItems.Count > 0 Then
                lvwSort.SelectedItems(0).Checked = SortItemCheckedValue
            Else
                ' With nothing selected, the item at SortItemCheckedIndex gets the stored value
                ' instead.
                lvwSort.Items(SortItemCheckedIndex).Checked = SortItemCheckedValue
            End If
            AddHandler lvwSort.ItemChecked, AddressOf lvwSort_ItemChecked
        Catch ex As Exception

        End Try
    End Sub

#End Region

#End Region

End Class
