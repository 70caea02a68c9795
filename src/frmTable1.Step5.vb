' Manages the table wizard's sort list and its Step 5 template options. The sort list
' lstRowsSortSel mirrors TablePresentation.Fields.Sort. Moving, dropping or toggling an item
' changes the list and the Sort collection at the same index, so the two must stay in the same
' order. InitiateStep5 picks one of two layouts by _ShowAreaLevelFormat: the general template
' items with a template combo, or per-area-level format panels built from TableReport's secondary
' levels. Checkbox handlers write straight into TablePresentation.TemplateStyle, and templates are
' xml files in msTemplateFolder, with None.xml written as the fallback style.
Imports GaltaRio.Lib.DI_LibBAL
Imports GaltaRio.Lib.DI_LibBAL.UI
Imports GaltaRio.Lib.DI_LibBAL.UI.Presentations
Imports GaltaRio.Lib.DI_LibBAL.UI.Presentations.Common
Imports GaltaRio.Lib.DI_LibBAL.Utility
Imports GaltaRio.Lib.DI_LibDAL.Queries
Imports GaltaRio.Lib.DI_LibBAL.Connection
Imports GaltaRio.Lib.DI_LibSDMX
Imports GaltaRio.Lib.DI_LibDAL.Metadata
Imports GaltaRio.Lib.DI_LibDAL.Connection
Imports GaltaRio.UC.DI_UCRTLControl
Imports GaltaRio.UC.DI_UCToolbarFormatControl
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Core
Imports XPCommonControls
Imports System.IO
Imports System.Xml

Partial Public Class frmTable1
    Inherits GaltaRio.UC.DI_UCRTLControl.RTLForm

    '*************************************************************************************
    '*Page 5  Table Options starts here
    '*************************************************************************************
    Private Sub btnRowsSortSelMoveDown_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRowsSortSelMoveDown.Click


        ' Works through the selected items from last to first, so a lower item moves down before
        ' the one above it needs that slot. lastFree is the lowest index an item may still reach.
        ' A selected item already at that index stays put and lowers the limit by one. Example:
        ' with four items and indexes 2 and 3 selected, index 3 equals lastFree 3, so lastFree
        ' becomes 2; index 2 then equals lastFree and also stays, so the block stays together at
        ' the bottom.
        Dim selItem As ListViewItem
        Dim selItemIndex As Integer = 0
        ' The selection is copied to an array first because Insert and RemoveAt below change
        ' SelectedItems while the loop runs.
        Dim selItems(lstRowsSortSel.SelectedItems.Count - 1) As ListViewItem
        Dim lastFree As Integer = lstRowsSortSel.Items.Count - 1
        lstRowsSortSel.SelectedItems.CopyTo(selItems, 0)

        For selPos As Integer = selItems.Length - 1 To 0 Step -1
            selItem = selItems(selPos)
            selItemIndex = selItem.Index

            If selItemIndex < lastFree Then
                ' The clone goes two places down because the original still holds its slot.
                ' Removing the original then leaves the clone one place lower. Example: the item
                ' at 1 is cloned into 3, index 1 is removed, and the clone ends at 2, still
                ' selected.
                lstRowsSortSel.Items.Insert(selItemIndex + 2, CType(lstRowsSortSel.Items(selItemIndex).Clone, ListViewItem)).Selected = True
                lstRowsSortSel.Items.RemoveAt(selItemIndex)
                ' Applies the same move to the Sort collection so its order keeps matching the
                ' list. The Tag is the field key into Fields.All.
                TablePresentation.Fields.Sort.MoveDown(selItemIndex, TablePresentation.Fields.All.Item(selItem.Tag))
            Else
                lastFree = selItemIndex - 1
            End If

        Next
    End Sub

    'Handled in new on sort item added is always created at top
    'When checkbox changed

    'this is when aggregation toogle changed or the field is dropped by way of di drag
    Private Sub SetTopOnSort()
        'if option drop down's value is not NONE and aggregation is on at top is the selected option and is sorted
        If Not IsNothing(cmbRowsList.SelectedValue) AndAlso lstRowsSortSel.Items.Count > 0 Then
            ' Puts the aggregate field chosen in cmbRowsList first in the sort only when
            ' aggregation is on, the choice is not NONE and the field is not already the first
            ' list item. InitiateStep4 then runs again so that step reflects the new order.
            If TablePresentation.AggregateOn And (cmbRowsList.SelectedValue.ToString <> "NONE") AndAlso lstRowsSortSel.Items(0).Tag <> cmbRowsList.SelectedValue.ToString Then
                TablePresentation.Fields.Sort.MoveToTop(TablePresentation.Fields.All.Item(cmbRowsList.SelectedValue.ToString))
                Me.InitiateStep4()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Adds the aggregate field to the sort only when aggregation is on, the field id is not NONE
    ''' and Sort.Item finds no entry for that id, so a field already sorted is not added twice.
    ''' </summary>
    Private Sub AddAggreagateField()
        'Aggregation is checked then only it adds on top not if it is not sorted
        If TablePresentation.AggregateOn AndAlso _
            ((TablePresentation.AggregateFieldID <> "NONE") And IsNothing(TablePresentation.Fields.Sort.Item(TablePresentation.AggregateFieldID))) Then
            TablePresentation.Fields.Sort.Add(TablePresentation.Fields.All.Item(TablePresentation.AggregateFieldID))
            Me.InitiateStep4()
        End If
    End Sub

    ''' <summary>
    ''' A mouse-up within 16 pixels of the selected item's left edge counts as a click on its order
    ''' icon. Image 10 goes with Descending and image 9 with Ascending, and each click switches the
    ''' image, the sub-item text and the Sort entry at the same index. With nothing selected,
    ''' SelectedItems(0) throws and the empty Catch ignores it, so the click does nothing.
    ''' </summary>
    Private Sub lstSortSel_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lstRowsSortSel.MouseUp
        'Do the clicking of the item when CheckToCheck is true here
        Try
            If e.X <= (Me.lstRowsSortSel.SelectedItems(0).Bounds.X + 16) Then
                'All descending
                If Me.lstRowsSortSel.SelectedItems(0).ImageIndex = 10 Then
                    Me.lstRowsSortSel.SelectedItems(0).ImageIndex = 9
                    TablePresentation.Fields.Sort.Item(lstRowsSortSel.SelectedItems(0).Index).SortType = TableGraph.OrderType.Ascending
                    Me.lstRowsSortSel.SelectedItems(0).SubItems(1).Text = TableGraph.OrderType.Ascending.ToString
                Else 'All Ascending
                    Me.lstRowsSortSel.SelectedItems(0).ImageIndex = 10
                    lstRowsSortSel.SelectedItems(0).SubItems(1).Text = TableGraph.OrderType.Descending.ToString
                    TablePresentation.Fields.Sort.Item(lstRowsSortSel.SelectedItems(0).Index).SortType = TableGraph.OrderType.Descending
                End If

            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Reads the payload in the first format the data offers and expects the
    ''' SelectedListViewItemCollection passed by lstRowsSortAvl_ItemDrag; any other payload ends the
    ''' drop. Each dragged item whose Tag is already in the list is skipped. Every other item is
    ''' added to Sort and to the list as Ascending with image 9. bFound is reset after each item so
    ''' one duplicate does not block the rest.
    ''' </summary>
    Private Sub lstsortSel_DragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles lstRowsSortSel.DragDrop
        Dim SelectedItems As ListView.SelectedListViewItemCollection
        SelectedItems = TryCast(e.Data.GetData(e.Data.GetFormats()(0), True), ListView.SelectedListViewItemCollection)
        If IsNothing(SelectedItems) Then Exit Sub
        Dim SelectedItem As ListViewItem
        Dim i As Integer
        Dim bFound As Boolean

        bFound = False

        For Each SelectedItem In SelectedItems
            For i = 0 To (Me.lstRowsSortSel.Items.Count - 1)
                If lstRowsSortSel.Items(i).Tag = SelectedItem.Tag Then
                    bFound = True
                    Exit For
                End If
            Next
            If bFound = False Then
                Dim LvItem As New System.Windows.Forms.ListViewItem

                TablePresentation.Fields.Sort.Add(TablePresentation.Fields.All.Item(SelectedItem.Tag))
                LvItem.Text = SelectedItem.Text
                LvItem.Tag = SelectedItem.Tag
                LvItem.SubItems.Add(TableGraph.OrderType.Ascending.ToString)
                LvItem.ImageIndex = 9
                Me.lstRowsSortSel.Items.Add(LvItem)
            End If
            bFound = False
        Next

    End Sub

    ''' <summary>
    ''' KeyState 1 is the left mouse button alone with no modifier keys, which gives Copy for text
    ''' data; any other key state gives Move. Data with no Text format, such as the item collection
    ''' started in lstRowsSortAvl_ItemDrag, gets All.
    ''' </summary>
    Private Sub lstsortSel_DragEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles lstRowsSortSel.DragEnter
        If e.Data.GetDataPresent(DataFormats.Text) Then
            If e.KeyState = 1 Then
                e.Effect = DragDropEffects.Copy
            Else
                e.Effect = DragDropEffects.Move
            End If
        Else
            e.Effect = DragDropEffects.All
        End If
    End Sub

    ''' <summary>
    ''' The selected-items collection itself is the drag payload, and lstsortSel_DragDrop reads it
    ''' back.
    ''' </summary>
    Private Sub lstRowsSortAvl_ItemDrag(ByVal sender As Object, ByVal e As System.Windows.Forms.ItemDragEventArgs) Handles lstRowsSortAvl.ItemDrag
        lstRowsSortAvl.DoDragDrop(lstRowsSortAvl.SelectedItems, DragDropEffects.All)
    End Sub

    '********************************* STEP 5 *******************************************************


    Private Sub InitiateStep5()
        ' The order matters. RefreshListBox must fill lstTemplate before Items(0) is selected. The
        ' handler is detached around that selection so choosing the first entry in code does not
        ' run lstTemplate_SelectedIndexChanged.
        If Not _ShowAreaLevelFormat Then

            Call UpdateTemplate()
            Call RefreshListBox()
            Call FillTemplateList()
            RemoveHandler lstTemplate.SelectedIndexChanged, AddressOf lstTemplate_SelectedIndexChanged
            lstTemplate.Items(0).Selected = True
            AddHandler lstTemplate.SelectedIndexChanged, AddressOf lstTemplate_SelectedIndexChanged
            chkBorderLines.Checked = TablePresentation.TemplateStyle.ShowBorderLines
        Else

            ' _ReportInfo must be set on TableReport before CreatePanel and RefreshAreaListBox,
            ' because both read TableReport.AreaSelection.SecondryAreaLevels.
            LoadTemplateFile()
            LoadTemplateList()
            TablePresentation.TableReport = _ReportInfo
            CreatePanel()
            RefreshAreaListBox()

        End If

    End Sub

    Private Sub CreatePanel()
        Try

            ' The first level reuses the designer controls (pnlAreaLevel, nudRowHeight,
            ' ToolBarFormatControl1). The loop below builds panels only for indexes 1 to Length-2,
            ' so the last element of the split gets no panel.
            Dim lstLvls = GaltaRio.Lib.DI_LibBAL.Utility.DICommon.SplitString(TablePresentation.TableReport.AreaSelection.SecondryAreaLevels, ",")

            Dim pnl As RTLPanel
            Dim nud As NumericUpDown
            Dim ucFrmt As ToolBarFormatControl
            ' Each tag joins a prefix constant with the level id, which ties the control to its
            ' area level.
            pnlAreaLevel.Tag = LEVEL & lstLvls(0)

            'and other default properties also
            nudRowHeight.Tag = NUMERICUPDOWN & lstLvls(0)
            ToolBarFormatControl1.Tag = FORMAT & lstLvls(0)

            ' The designer controls take the saved format only when one exists for this level;
            ' otherwise they keep their current values.
            If Not IsNothing(TablePresentation.TemplateStyle.LevelFormat(lstLvls(0))) Then
                nudRowHeight.Value = TablePresentation.TemplateStyle.LevelFormat(lstLvls(0)).FontSetting.RowHeight
                ToolBarFormatControl1.FontName = TablePresentation.TemplateStyle.LevelFormat(lstLvls(0)).FontSetting.FontName
                ToolBarFormatControl1.FontStyle = TablePresentation.TemplateStyle.LevelFormat(lstLvls(0)).FontSetting.FontStyle
                ToolBarFormatControl1.FontSize = CSng(TablePresentation.TemplateStyle.LevelFormat(lstLvls(0)).FontSetting.FontSize)
                ToolBarFormatControl1.FontColor = TablePresentation.TemplateStyle.LevelFormat(lstLvls(0)).FontSetting.ForeColor
                ToolBarFormatControl1.HighlightColor = TablePresentation.TemplateStyle.LevelFormat(lstLvls(0)).FontSetting.BackColor
                ToolBarFormatControl1.CellBorderStyle = TablePresentation.TemplateStyle.LevelFormat(lstLvls(0)).FontSetting.BorderStyle
                ToolBarFormatControl1.BorderSize = TablePresentation.TemplateStyle.LevelFormat(lstLvls(0)).FontSetting.BorderSize
                ' The border colour is kept as an HTML colour string and is turned into a Color
                ' here.
                ToolBarFormatControl1.BorderColor = ColorTranslator.FromHtml(TablePresentation.TemplateStyle.LevelFormat(lstLvls(0)).FontSetting.BorderColor)
                ToolBarFormatControl1.TextAlignment = TablePresentation.TemplateStyle.LevelFormat(lstLvls(0)).FontSetting.TextAlignment
            End If

            For i As Integer = 1 To lstLvls.Length - 2

                ' Each extra level gets a Fill-docked panel in pnlTemplateSettings. Its row-height
                ' box, label and format control copy the position and size of the designer
                ' controls.
                pnl = New RTLPanel
                pnlTemplateSettings.Controls.Add(pnl)
                pnl.Tag = LEVEL & lstLvls(i)
                pnl.Dock = DockStyle.Fill

                nud = New NumericUpDown
                pnl.Controls.Add(nud)
                nud.Location = New Point(Me.nudRowHeight.Location.X, Me.nudRowHeight.Location.Y)
                nud.Size = New Size(Me.nudRowHeight.Size.Width, Me.nudRowHeight.Size.Height)
                ' Maximum and Minimum are copied before Value is set, so the saved or fallback
                ' height is checked against the same range as the designer box.
                nud.Maximum = nudRowHeight.Maximum
                nud.Minimum = nudRowHeight.Minimum
                If Not IsNothing(TablePresentation.TemplateStyle.LevelFormat(lstLvls(i))) Then
                    nud.Value = TablePresentation.TemplateStyle.LevelFormat(lstLvls(i)).FontSetting.RowHeight
                Else
                    ' With no saved format, the new level starts at the row height currently shown
                    ' for the first level.
                    nud.Value = Me.nudRowHeight.Value
                End If

                nud.Tag = NUMERICUPDOWN & lstLvls(i)

                Dim lbl As New Label
                pnl.Controls.Add(lbl)
                lbl.Location = New Point(Me.lblRowHeight.Location.X, Me.lblRowHeight.Location.Y)
                lbl.Size = New Size(Me.lblRowHeight.Size.Width, Me.lblRowHeight.Size.Height)

                lbl.Text = Me.lblRowHeight.Text
                lbl.Tag = LEVEL & lstLvls(i)

                ucFrmt = New ToolBarFormatControl
                pnl.Controls.Add(ucFrmt)
                ucFrmt.Location = New Point(Me.ToolBarFormatControl1.Location.X, Me.ToolBarFormatControl1.Location.Y)
                ucFrmt.Size = New Size(Me.ToolBarFormatControl1.Size.Width, Me.ToolBarFormatControl1.Size.Height)
                ucFrmt.Tag = FORMAT & lstLvls(i)

                ' There is no Else here, so a level with no saved format keeps the format
                ' control's own default settings.
                If Not IsNothing(TablePresentation.TemplateStyle.LevelFormat(lstLvls(i))) Then
                    ucFrmt.FontName = TablePresentation.TemplateStyle.LevelFormat(lstLvls(i)).FontSetting.FontName
                    ucFrmt.FontStyle = TablePresentation.TemplateStyle.LevelFormat(lstLvls(i)).FontSetting.FontStyle
                    ucFrmt.FontSize = CSng(TablePresentation.TemplateStyle.LevelFormat(lstLvls(i)).FontSetting.FontSize)
                    ucFrmt.FontColor = TablePresentation.TemplateStyle.LevelFormat(lstLvls(i)).FontSetting.ForeColor
                    ucFrmt.HighlightColor = TablePresentation.TemplateStyle.LevelFormat(lstLvls(i)).FontSetting.BackColor
                    ucFrmt.CellBorderStyle = TablePresentation.TemplateStyle.LevelFormat(lstLvls(i)).FontSetting.BorderStyle
                    ucFrmt.BorderSize = TablePresentation.TemplateStyle.LevelFormat(lstLvls(i)).FontSetting.BorderSize
                    ucFrmt.BorderColor = ColorTranslator.FromHtml(TablePresentation.TemplateStyle.LevelFormat(lstLvls(i)).FontSetting.BorderColor)
                    ucFrmt.TextAlignment = TablePresentation.TemplateStyle.LevelFormat(lstLvls(i)).FontSetting.TextAlignment
                End If

            Next

        Catch ex As Exception

            ' An exception stops the build part way, and any panels already added remain.
            [Global].ShowErrorMessage(ex)

        End Try
    End Sub

    ''' <summary>
    ''' Joins the level ids for indexes 0 to Length-2 into a comma list and drops the leading comma.
    ''' Example: {"2","3","4"} gives ",2,3", which becomes "2,3". The query then runs only when at
    ''' least one id remains.
    ''' </summary>
    Private Sub RefreshAreaListBox()
        Dim iCount As Integer = 0
        Dim aReader As IDataReader
        Dim lstLvls As String()
        Dim levelIds As String = String.Empty
        lstTemplate.Items.Clear()
        lstTemplate.Columns.Clear()
        lstLvls = GaltaRio.Lib.DI_LibBAL.Utility.DICommon.SplitString(TablePresentation.TableReport.AreaSelection.SecondryAreaLevels, ",")
        lstTemplate.Columns.Add(DILanguage.GetLanguageString("ITEM"), lstTemplate.Width - 5, HorizontalAlignment.Left)
        For j As Integer = 0 To lstLvls.Length - 2
            levelIds += "," & lstLvls(j)
        Next
        If Not String.IsNullOrEmpty(levelIds) Then
            levelIds = levelIds.Substring(1)
        End If
        If Not String.IsNullOrEmpty(levelIds) Then
            iCount = 0
            ' Each returned area level becomes one list item, with levels below 10 zero-padded to
            ' two digits. Example: level 3 named Province shows "L03 - Province", and level 12
            ' shows "L12 - ...". The item tag uses the same LEVEL prefix as the panels in
            ' CreatePanel.
            aReader = _DbConnection.ExecuteReader(_DbQuery.Area.GetAreaLevel(FilterFieldType.AreaId, levelIds))
            Try
            While (aReader.Read())
                If Convert.ToInt32(aReader("Area_Level")) < 10 Then
                    lstTemplate.Items.Add("L0" + aReader("Area_Level").ToString + " - " + aReader("Area_Level_Name").ToString)
                Else
                    lstTemplate.Items.Add("L" + aReader("Area_Level").ToString + " - " + aReader("Area_Level_Name").ToString)
                End If

                lstTemplate.Items(iCount).Tag = LEVEL & aReader("Area_Level").ToString
                ' iCount is the index of the item just added, so the tag is set on the right row.
                iCount += 1
            End While
            lstTemplate.Items(0).Selected = True
            Finally
                ' The reader is closed in Finally even when reading a row or selecting Items(0)
                ' throws; that happens when no rows come back, and the exception goes on to the
                ' caller.
                aReader.Close()
            End Try

        End If


    End Sub

    ''' <summary>
    ''' The inline option is enabled only while footnotes are shown. Its Checked state and the
    ''' inline setting are left as they are.
    ''' </summary>
    Private Sub chkFootnotes_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkFootnotes.CheckedChanged

        TablePresentation.TemplateStyle.Footnotes.Show = chkFootnotes.Checked
        If chkFootnotes.Checked Then
            chkFootnotesInLine.Enabled = True
        Else
            chkFootnotesInLine.Enabled = False
        End If
    End Sub

    Private Sub chkNotes_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkNotes.CheckedChanged

        TablePresentation.TemplateStyle.Comments.Show = chkNotes.Checked
        If chkNotes.Checked Then
            chkNotesInline.Enabled = True
        Else
            chkNotesInline.Enabled = False
        End If

    End Sub

    ''' <summary>
    ''' When footnotes are shown, checked means AtEnd with Inline True and unchecked means AtBottom
    ''' with Inline False. When footnotes are hidden, the box is disabled and the template is not
    ''' changed.
    ''' </summary>
    Private Sub chkFootnotesInLine_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkFootnotesInLine.CheckedChanged
        If chkFootnotes.Checked Then
            chkFootnotesInLine.Enabled = True
            If chkFootnotesInLine.Checked Then
                TablePresentation.TemplateStyle.Footnotes.FontTemplate.TableFootnoteInLine = FootNoteDisplayStyle.AtEnd
                TablePresentation.TemplateStyle.Footnotes.FontTemplate.Inline = True
            Else
                TablePresentation.TemplateStyle.Footnotes.FontTemplate.TableFootnoteInLine = FootNoteDisplayStyle.AtBottom
                TablePresentation.TemplateStyle.Footnotes.FontTemplate.Inline = False
            End If

        Else
            chkFootnotesInLine.Enabled = False
        End If

    End Sub

    ''' <summary>
    ''' With notes hidden, the box is forced off. Setting Checked raises this handler again, and
    ''' that second run finds the same state. The template's inline flag always ends up equal to the
    ''' box, so it is False whenever notes are hidden.
    ''' </summary>
    Private Sub chkNotesInline_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkNotesInline.CheckedChanged

        If chkNotes.Checked = False Then
            chkNotesInline.Checked = False
            chkNotesInline.Enabled = False
        Else
            chkNotesInline.Enabled = True
        End If
        TablePresentation.TemplateStyle.Comments.FontTemplate.Inline = chkNotesInline.Checked

    End Sub
    Private Sub chkDenominator_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkDenominator.CheckedChanged
        TablePresentation.TemplateStyle.Denominator.Show = chkDenominator.Checked
    End Sub

    ''' <summary>
    ''' Lists every file in msTemplateFolder by name without extension, whatever the extension. None
    ''' is skipped without regard to case. The folder must exist; FillTemplateList creates it before
    ''' calling this.
    ''' </summary>
    Private Sub LoadTemplateList()
        'Fill all template file into the combo
        cmbTemplate.Items.Clear()
        Dim template As System.IO.FileInfo
        For Each template In New IO.DirectoryInfo(msTemplateFolder).GetFiles
            'Ignore if file name is none.xml as it would be by default added.
            If System.IO.Path.GetFileNameWithoutExtension(template.FullName).ToLower <> "None".ToLower Then
                cmbTemplate.Items.Add(System.IO.Path.GetFileNameWithoutExtension(template.FullName))
            End If
        Next

    End Sub

    ''' <summary>
    ''' Makes sure the folder and None.xml exist, and None.xml is written from the current style
    ''' only when it is missing. When a presentation is being created with no template name, None is
    ''' selected. Otherwise the current style is saved under TemplateFileName if no such file
    ''' exists, and then that name is selected.
    ''' </summary>
    Private Sub FillTemplateList()
        Try

            If Not (System.IO.Directory.Exists(msTemplateFolder)) Then System.IO.Directory.CreateDirectory(msTemplateFolder)
            LoadTemplateList()

            If Not System.IO.File.Exists(IO.Path.Combine(msTemplateFolder, "None.xml")) Then TablePresentation.TemplateStyle.SaveStyleTemplate(System.IO.Path.Combine(msTemplateFolder, "None.xml"), TablePresentation.TemplateStyle)

            If _WizardMode = UI.Presentations.Presentation.WizardMode.PresentationCreate And String.IsNullOrEmpty(TablePresentation.TemplateFileName) Then
                cmbTemplate.SelectedItem = "None"
            Else
                'Check if the loaded template is not the default template) then lets save it with the customised name
                If Not System.IO.File.Exists(System.IO.Path.Combine(msTemplateFolder, TablePresentation.TemplateFileName & ".xml")) Then
                    'Save the current the name is same as the table name to pick up 

                    TablePresentation.TemplateStyle.SaveStyleTemplate(System.IO.Path.Combine(msTemplateFolder, TablePresentation.TemplateFileName & ".xml"), TablePresentation.TemplateStyle)
                    'Add the new template to the combo choice
                    'If it is not None' Add it to the list
                    If TablePresentation.TemplateFileName.ToLower <> "None".ToLower Then cmbTemplate.Items.Add(TablePresentation.TemplateFileName)
                End If
                cmbTemplate.SelectedItem = TablePresentation.TemplateFileName

                ' SelectedIndex stays -1 when the name is not in the combo. Example:
                ' TemplateFileName "None" has a file, but LoadTemplateList leaves None out, so
                ' nothing matches. The style is then reloaded from None.xml and the controls are
                ' refreshed from it.
                If cmbTemplate.SelectedIndex = -1 Then
                    TablePresentation.TemplateStyle = StyleTemplate.LoadStyleTemplate(System.IO.Path.Combine(msTemplateFolder, "None.xml"))
                    Call UpdateTemplate()
                    Call LoadTemplateFile()

                End If
            End If
        Catch ex As Exception

            [Global].ShowErrorMessage(ex)

        End Try
    End Sub

    Private Sub chkBorderLines_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkBorderLines.CheckedChanged
        TablePresentation.TemplateStyle.ShowBorderLines = chkBorderLines.Checked
    End Sub

    ''' <summary>
    ''' Fills lstTemplate with twelve fixed entries and sets the panel and control captions from the
    ''' language file. A blank NOTES_NOTES string falls back to "Notes" in the list and "#Notes" on
    ''' the panel.
    ''' </summary>
    Private Sub RefreshListBox()
        Dim xmlDoc As XmlDocument = [Global].GetLanguageFile

        Try
            Dim colForeColor, annotationBackColor As Object
            Dim colBackColor, annotationFontName, annotationFontSize, annotationFontStyle, annotationForeColor As String
            Dim iCount As Integer
            Dim i As Integer

            lstTemplate.Items.Clear()
            lstTemplate.Columns.Clear()
            lstTemplate.Columns.Add([Global].GetLngStringValue(xmlDoc, "ITEM"), lstTemplate.Width - 5, HorizontalAlignment.Left)
            lstTemplate.Items.Add([Global].GetLngStringValue(xmlDoc, "TITLE"))
            lstTemplate.Items.Add([Global].GetLngStringValue(xmlDoc, "SUBTITLE"))
            lstTemplate.Items.Add([Global].GetLngStringValue(xmlDoc, "COLUMNS"))
            lstTemplate.Items.Add([Global].GetLngStringValue(xmlDoc, "ROWS"))
            lstTemplate.Items.Add([Global].GetLngStringValue(xmlDoc, "DATAVALUE"))
            lstTemplate.Items.Add([Global].GetLngStringValue(xmlDoc, "AGGREGATE"))
            lstTemplate.Items.Add([Global].GetLngStringValue(xmlDoc, "GROUP_AGGREGATE_FUNCTION"))
            lstTemplate.Items.Add([Global].GetLngStringValue(xmlDoc, "CLASSIFICATION_ARRANGEMENT"))
            lstTemplate.Items.Add([Global].GetLngStringValue(xmlDoc, "LEGEND"))
            lstTemplate.Items.Add([Global].GetLngStringValue(xmlDoc, "FOOTNOTES"))
            lstTemplate.Items.Add([Global].GetLngStringValue(xmlDoc, "DENOMINATOR"))
            'if its blank than adding notecol name to it for template
            If [Global].GetLngStringValue(xmlDoc, "NOTES_NOTES") = "" Then
                lstTemplate.Items.Add("Notes")
            Else
                lstTemplate.Items.Add([Global].GetLngStringValue(xmlDoc, "NOTES_NOTES"))
            End If


            pnlColHdr.BringToFront()
            pnlColHdr.Text = [Global].GetLngStringValue(xmlDoc, "COLUMNS")
            pnlRowHdr.Text = [Global].GetLngStringValue(xmlDoc, "ROWS")
            pnlContent.Text = [Global].GetLngStringValue(xmlDoc, "CONTENTSETTINGS")
            pnlTitle.Text = [Global].GetLngStringValue(xmlDoc, "TITLE")
            pnlSubTitle.Text = [Global].GetLngStringValue(xmlDoc, "SUBTITLE")
            pnlAggregate.Text = [Global].GetLngStringValue(xmlDoc, "AGGREGATE")
            pnlGAgg.Text = [Global].GetLngStringValue(xmlDoc, "GROUP_AGGREGATE_FUNCTION")
            pnlGrpHdr.Text = [Global].GetLngStringValue(xmlDoc, "CLASSIFICATION_ARRANGEMENT")
            pnlLegend.Text = [Global].GetLngStringValue(xmlDoc, "LEGEND")
            pnlFootnotes.Text = [Global].GetLngStringValue(xmlDoc, "FOOTNOTES")
            'checking for blank notes string
            If [Global].GetLngStringValue(xmlDoc, "NOTES_NOTES") = "" Then
                pnlNotes.Text = "#Notes"
            Else
                pnlNotes.Text = [Global].GetLngStringValue(xmlDoc, "NOTES_NOTES")
            End If
            colBackColor = [Global].GetLngStringValue(xmlDoc, "BACKCOLOR")
            annotationForeColor = [Global].GetLngStringValue(xmlDoc, "FORECOLOR")
            annotationFontName = [Global].GetLngStringValue(xmlDoc, "FONTNAME")
            annotationFontSize = [Global].GetLngStringValue(xmlDoc, "FONTSIZE")
            annotationFontStyle = [Global].GetLngStringValue(xmlDoc, "FONTSTYLE")
            chkFormatDataValue.Text = [Global].GetLngStringValue(xmlDoc, "FORMAT_DATA_VALUE")
            lblColumnWidth.Text = [Global].GetLngStringValue(xmlDoc, "COLUMN_WIDTH")
            chkRowBackColor.Text = colBackColor
            chkAlternateColor.Text = [Global].GetLngStringValue(xmlDoc, "ALTERNATE_ROW_COLOR")
            chkWordWrap.Text = [Global].GetLngStringValue(xmlDoc, "WORD_WRAP")
            chkShowRowHeader.Text = [Global].GetLngStringValue(xmlDoc, "DX_FG_ROW_HEADER")
            chkDataValueBackColor.Text = colBackColor
            lblSubtitle.Text = [Global].GetLngStringValue(xmlDoc, "SUBTITLE")
            lblTitle.Text = [Global].GetLngStringValue(xmlDoc, "TITLE")
            chkFootnotes.Text = [Global].GetLngStringValue(xmlDoc, "FOOTNOTES")
            chkFootnotesInLine.Text = [Global].GetLngStringValue(xmlDoc, "INLINE")
            chkNotesInline.Text = [Global].GetLngStringValue(xmlDoc, "INLINE")
            ' Calls LoadFontSettings once for each of the twelve list entries, i from 0 to 11.
            For i = 0 To 11
                iCount = i
                Call LoadFontSettings(colForeColor, annotationBackColor)
            Next

            ' pnlColHdr was brought forward earlier, but pnlTitle is raised last, so the title
            ' panel ends up on top.
            pnlTitle.BringToFront()
        Catch ex As Exception

            [Global].ShowErrorMessage(ex)

        Finally

            ' Only the local reference to the language document is cleared here, whether or not an
            ' error occurred.
            xmlDoc = Nothing

        End Try

    End Sub

End Class
