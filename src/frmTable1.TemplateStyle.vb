' Lets the user pick, create, save and delete style templates stored as XML files in
' msTemplateFolder, each named after its combo box entry plus ".xml". Choosing an entry in
' cmbTemplate loads that file into TablePresentation.TemplateStyle, and then UpdateTemplate and
' LoadTemplateFile copy its fonts, colors and visibility flags onto the toolbar format controls
' and check boxes. Saving runs the other way: SaveTemplateValue is called first, then
' SaveStyleTemplate writes TemplateStyle to disk. The delete handler clones the current style into
' TempStyleTemplate before it loads a replacement, so that level formats can be carried over to
' the new template.
Option Strict Off
Option Explicit On
Imports GaltaRio.Lib.DI_LibBAL
Imports GaltaRio.Lib.DI_LibBAL.UI.Presentations.Common
Imports GaltaRio.Lib.DI_LibBAL.UI.Presentations
Imports System
Imports System.Drawing
Imports System.Windows.Forms
Imports System.Drawing.Printing
Imports System.Drawing.Font
Imports GaltaRio.UC
Imports GaltaRio.UC.DI_UCToolbarFormatControl
Imports GaltaRio.UC.DI_UCMessageBoxControl
Imports System.IO

Partial Public Class frmTable1
    Inherits UC.DI_UCRTLControl.RTLForm

#Region " Template Style "

    ''' <summary>
    ''' Delete Style Template File From the Template Folder
    ''' </summary>
    Private Sub btnTemplateDelete_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnTemplateDelete.Click
        ' With no combo entries there is no file name to delete, so the whole handler does
        ' nothing.
        If cmbTemplate.Items.Count > 0 Then
            ' The file name comes from the combo's current text, so the entry shown at click time
            ' is the one removed from disk.
            StyleTemplate.DeleteStyleTemplate(System.IO.Path.Combine(msTemplateFolder, cmbTemplate.Text & ".xml"))
            TempStyleTemplate = CType(TablePresentation.TemplateStyle.Clone, GaltaRio.Lib.DI_LibBAL.UI.Presentations.Common.StyleTemplate)
            ' The count is read before the list is refreshed, so a count of 1 means the deleted
            ' file was the only template.
            If cmbTemplate.Items.Count = 1 Then
                ' Delete the last template
                cmbTemplate.SelectedIndex = -1
                ' With no templates left, the presentation falls back to the name "None" and loads
                ' None.xml. Setting SelectedIndex to -1 just above raises no load, because the
                ' change handler ignores -1.
                Me.TablePresentation.TemplateFileName = "None"
                Me.TablePresentation.TemplateStyle = StyleTemplate.LoadStyleTemplate(System.IO.Path.Combine(msTemplateFolder, "None.xml"))
            Else
                ' The list is refreshed first so that index 0 and cmbTemplate.Text refer to a
                ' remaining template and not the deleted one.
                LoadTemplateList()
                cmbTemplate.SelectedIndex = 0
                Me.TablePresentation.TemplateFileName = cmbTemplate.Text
                Me.TablePresentation.TemplateStyle = StyleTemplate.LoadStyleTemplate(System.IO.Path.Combine(msTemplateFolder, cmbTemplate.Text & ".xml"))
            End If
            'ENHANCEMENT: must retain disaggreaget levels 
            If String.IsNullOrEmpty(Me.TablePresentation.TableReport.AreaSelection.SecondryAreaLevels) OrElse Me.TablePresentation.TemplateStyle.LevelFormat.Count = Me.TempStyleTemplate.LevelFormat.Count Then
            Else
                ' The empty Then branch is the "leave as loaded" case: either no secondary area
                ' levels are set or the level counts already match. Otherwise the snapshot's level
                ' formats replace the new template's. Example: secondary levels are set, the old
                ' style had 3 level formats and the newly loaded one has 2, so all 3 old entries
                ' are kept.
                Me.TablePresentation.TemplateStyle.LevelFormat = Me.TempStyleTemplate.LevelFormat
            End If
            ' FillTemplateList runs after the new TemplateStyle and its level formats are in
            ' place.
            Call Me.FillTemplateList()
        End If
    End Sub

    ''' <summary>
    ''' Load Style Template File From the Template Folder
    ''' </summary>
    Private Sub cmbTemplate_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbTemplate.SelectedIndexChanged
        Try
            ' An index of -1 occurs when the selection is cleared, as in the last-template delete
            ' path, and nothing is loaded then.
            If cmbTemplate.SelectedIndex > -1 Then
                ' Loading replaces the whole TemplateStyle object, so any unsaved edits to the
                ' previous template are discarded.
                Me.TablePresentation.TemplateStyle = StyleTemplate.LoadStyleTemplate(System.IO.Path.Combine(msTemplateFolder, cmbTemplate.Text & ".xml"))
                ' UpdateTemplate runs before LoadTemplateFile, so the controls are filled only
                ' after the newly loaded style has been applied.
                Call UpdateTemplate()

                Call LoadTemplateFile()

            End If
        Catch ex As Exception
            ' Errors from loading or from UpdateTemplate land here. LoadTemplateFile reports its
            ' own failures and returns False instead of throwing.
            ShowErrorMessage(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Create New Style Template file
    ''' </summary>
    Private Sub btnTemplateNew_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnTemplateNew.Click
        ' The name dialog is modal, and its sFileName is read only after it closes and before it
        ' is disposed.
        Dim objGetText As frmGetFileName = New frmGetFileName
        objGetText.ShowDialog()
        Dim sFileName As String = objGetText.sFileName
        objGetText.Dispose()
        objGetText = Nothing
        ' A zero-length name is treated as a cancel, and nothing is added or written.
        If sFileName.Length > 0 Then
            TablePresentation.TemplateFileName = sFileName
            cmbTemplate.Items.Add(sFileName)
            ' SaveTemplateValue is called before the write, so the new file captures the current
            ' TemplateStyle. A new template therefore starts as a copy of the settings now on
            ' screen.
            SaveTemplateValue()
            Me.TablePresentation.TemplateStyle.SaveStyleTemplate(System.IO.Path.Combine(msTemplateFolder, sFileName & ".xml"), TablePresentation.TemplateStyle)
            ' The new entry is the last item, so selecting Count - 1 picks it. The resulting
            ' SelectedIndexChanged reloads the file just written and refreshes the controls.
            cmbTemplate.SelectedIndex = cmbTemplate.Items.Count - 1
        End If
    End Sub

    ''' <summary>
    ''' Save Style Template file into the template folder
    ''' </summary>
    Private Sub btnTemplateSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnTemplateSave.Click
        Try
            ' With nothing selected there is no target file, so the user is asked for a name, as
            ' in the New handler.
            If cmbTemplate.SelectedIndex = -1 Then
                Dim objGetText As frmGetFileName = New frmGetFileName
                objGetText.ShowDialog()
                Dim sFileName As String = objGetText.sFileName
                objGetText.Dispose()
                objGetText = Nothing
                ' An empty name cancels the save, and nothing is written or added to the list.
                If sFileName.Length > 0 Then
                    SaveTemplateValue()
                    Me.TablePresentation.TemplateStyle.SaveStyleTemplate(System.IO.Path.Combine(msTemplateFolder, sFileName & ".xml"), TablePresentation.TemplateStyle)
                    TablePresentation.TemplateFileName = sFileName
                    cmbTemplate.Items.Add(sFileName)
                    ' The new name is added to the list and set as the combo text, so a later save
                    ' with this entry selected writes to the same file.
                    cmbTemplate.Text = sFileName
                End If
            Else
                ' When an entry is selected, it is overwritten in place after SaveTemplateValue
                ' runs.
                SaveTemplateValue()
                Me.TablePresentation.TemplateStyle.SaveStyleTemplate(System.IO.Path.Combine(msTemplateFolder, cmbTemplate.Text & ".xml"), TablePresentation.TemplateStyle)
                ' Reloading right after the write makes TemplateStyle match exactly what was
                ' written to disk.
                Me.TablePresentation.TemplateStyle = StyleTemplate.LoadStyleTemplate(System.IO.Path.Combine(msTemplateFolder, cmbTemplate.Text & ".xml"))
            End If

        Catch ex As Exception
            ShowErrorMessage(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Get Background A Foreground Background Color 
    ''' </summary>
    Private Sub btnContentBGClr_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' This handler has no Handles clause and casts sender to TextBox, so it only works when
        ' attached to TextBox controls.
        Dim bBGClr As ColorDialog = New ColorDialog
        Dim txtBox As TextBox = CType(sender, TextBox)
        bBGClr.Color = txtBox.BackColor
        bBGClr.ShowDialog()
        txtBox.BackColor = bBGClr.Color
        txtBox = Nothing
        bBGClr = Nothing
    End Sub

    ''' <summary>
    ''' Get Background For First/Second AlternativeRow
    ''' </summary>
    Private Sub btnContentFClr_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRowAlternateColor2.Click, btnRowAlternateColor1.Click
        ' Both alternate-row color buttons share this handler, and sender is cast to RTLPanel, so
        ' both controls must be RTLPanel instances.
        Dim btn As UC.DI_UCRTLControl.RTLPanel = CType(sender, UC.DI_UCRTLControl.RTLPanel)

        Dim bFGClr As ColorDialog = New ColorDialog
        bFGClr.Color = btn.BackColor
        bFGClr.ShowDialog()
        btn.BackColor = bFGClr.Color
        btn = Nothing
        bFGClr = Nothing
    End Sub

    ''' <summary>
    ''' Load the Template file into the screen 
    ''' </summary>
    ''' <returns>True or False</returns>
    Private Function LoadTemplateFile() As Boolean
        ' Copies each settings section of TemplateStyle onto its toolbar format control and check
        ' boxes, then sets which formatting buttons are available. Any exception shows the
        ' no-template message and returns False, and controls filled before the failure keep their
        ' new values.
        Try
            ' Row Header
            ucTbFormatRowHdr.FontName = TablePresentation.TemplateStyle.RowSetting.FontTemplate.FontName
            ucTbFormatRowHdr.FontStyle = TablePresentation.TemplateStyle.RowSetting.FontTemplate.FontStyle
            ' The template's FontSize is converted to Single because the toolbar control's
            ' FontSize takes a Single.
            ucTbFormatRowHdr.FontSize = Convert.ToSingle(TablePresentation.TemplateStyle.RowSetting.FontTemplate.FontSize)
            ucTbFormatRowHdr.HighlightColor = TablePresentation.TemplateStyle.RowSetting.FontTemplate.BackColor
            chkRowBackColor.Checked = TablePresentation.TemplateStyle.RowSetting.FontTemplate.ShowBackColor
            ucTbFormatRowHdr.FontColor = TablePresentation.TemplateStyle.RowSetting.FontTemplate.ForeColor
            ucTbFormatRowHdr.TextAlignment = TablePresentation.TemplateStyle.RowSetting.FontTemplate.TextAlignment
            ' ColRow Word Wrap
            chkWordWrap.Checked = TablePresentation.TemplateStyle.RowSetting.FontTemplate.WordWrap
            chkAlternateColor.Checked = TablePresentation.TemplateStyle.RowSetting.FontTemplate.ShowAlternateColor

            ' Alternate row colors are stored as HTML color strings, such as "#RRGGBB" or a named
            ' color, and ColorTranslator.FromHtml turns them into Color values.
            btnRowAlternateColor1.BackColor = ColorTranslator.FromHtml(TablePresentation.TemplateStyle.RowSetting.FontTemplate.AlternateBackColor1)
            btnRowAlternateColor2.BackColor = ColorTranslator.FromHtml(TablePresentation.TemplateStyle.RowSetting.FontTemplate.AlternateBackColor2)

            chkShowRowHeader.Checked = TablePresentation.TemplateStyle.RowSetting.FontTemplate.Show

            ucTbFormatRowHdr.DisableFormattingButton(ToolBarFormatControl.FormatButtonType.LeftAlign)
            ucTbFormatRowHdr.DisableFormattingButton(ToolBarFormatControl.FormatButtonType.RightAlign)
            ucTbFormatRowHdr.DisableFormattingButton(ToolBarFormatControl.FormatButtonType.Center)

            ucTbFormatRowHdr.EnableFormattingButton(ToolBarFormatControl.FormatButtonType.HighlightColor)
            ' Column Header
            ucTbFormatColHdr.FontName = TablePresentation.TemplateStyle.ColumnSetting.FontTemplate.FontName
            ucTbFormatColHdr.FontStyle = TablePresentation.TemplateStyle.ColumnSetting.FontTemplate.FontStyle
            ucTbFormatColHdr.FontSize = Convert.ToSingle(TablePresentation.TemplateStyle.ColumnSetting.FontTemplate.FontSize)
            ucTbFormatColHdr.HighlightColor = TablePresentation.TemplateStyle.ColumnSetting.FontTemplate.BackColor
            ucTbFormatColHdr.FontColor = TablePresentation.TemplateStyle.ColumnSetting.FontTemplate.ForeColor

            ' NumericUpDown.Value throws ArgumentOutOfRangeException when the value is outside its
            ' Minimum..Maximum. That sends control to the Catch block, leaving the later sections
            ' unfilled.
            nudColumnWidth.Value = CDec(TablePresentation.TemplateStyle.ColumnSetting.FontTemplate.ColumnWidth)

            ucTbFormatColHdr.DisableFormattingButton(ToolBarFormatControl.FormatButtonType.LeftAlign)
            ucTbFormatColHdr.DisableFormattingButton(ToolBarFormatControl.FormatButtonType.RightAlign)
            ucTbFormatColHdr.DisableFormattingButton(ToolBarFormatControl.FormatButtonType.Center)

            ucTbFormatColHdr.DisableFormattingButton(ToolBarFormatControl.FormatButtonType.HighlightColor)
            ' Data Value

            ucTbFormatDataValue.FontName = TablePresentation.TemplateStyle.ContentSetting.FontTemplate.FontName
            ucTbFormatDataValue.FontSize = Convert.ToSingle(TablePresentation.TemplateStyle.ContentSetting.FontTemplate.FontSize)
            ucTbFormatDataValue.FontStyle = TablePresentation.TemplateStyle.ContentSetting.FontTemplate.FontStyle
            chkDataValueBackColor.Checked = TablePresentation.TemplateStyle.ContentSetting.FontTemplate.ShowBackColor
            ucTbFormatDataValue.HighlightColor = TablePresentation.TemplateStyle.ContentSetting.FontTemplate.BackColor
            ucTbFormatDataValue.FontColor = TablePresentation.TemplateStyle.ContentSetting.FontTemplate.ForeColor
            ucTbFormatDataValue.TextAlignment = TablePresentation.TemplateStyle.ContentSetting.FontTemplate.TextAlignment
            chkFormatDataValue.Checked = TablePresentation.TemplateStyle.ContentSetting.FontTemplate.FormatDataValue
            ' DecimalPlace goes through the same NumericUpDown range check as the column width
            ' above.
            nudDecimalPoints.Value = CDec(TablePresentation.TemplateStyle.ContentSetting.FontTemplate.DecimalPlace)
            chkDecimalPoint.Checked = TablePresentation.TemplateStyle.ContentSetting.FontTemplate.RoundDataValues

            ' Passing LeftAlign to the helper disables all three alignment buttons, doing the same
            ' as the three explicit calls used for the row and column headers.
            Me.DisableToolBarFormatButtons(ucTbFormatDataValue, ToolBarFormatControl.FormatButtonType.LeftAlign)

            ' Highlight color is enabled for data values, as for row headers, while every other
            ' section below disables it.
            ucTbFormatDataValue.EnableFormattingButton(ToolBarFormatControl.FormatButtonType.HighlightColor)

            ' Sub Aggregate

            ucTbFormatAggregate.FontName = TablePresentation.TemplateStyle.SubAggregateSetting.FontTemplate.FontName
            ucTbFormatAggregate.FontStyle = TablePresentation.TemplateStyle.SubAggregateSetting.FontTemplate.FontStyle
            ucTbFormatAggregate.FontSize = Convert.ToSingle(TablePresentation.TemplateStyle.SubAggregateSetting.FontTemplate.FontSize)
            ucTbFormatAggregate.HighlightColor = TablePresentation.TemplateStyle.SubAggregateSetting.FontTemplate.BackColor
            ucTbFormatAggregate.FontColor = TablePresentation.TemplateStyle.SubAggregateSetting.FontTemplate.ForeColor
            chkAggregateAreabyParent.Checked = TablePresentation.TemplateStyle.SubAggregateSetting.AggregateAreaByParent
            Me.DisableToolBarFormatButtons(ucTbFormatAggregate, ToolBarFormatControl.FormatButtonType.LeftAlign)
            ucTbFormatAggregate.DisableFormattingButton(ToolBarFormatControl.FormatButtonType.HighlightColor)

            ' Group Aggregate
            ucTbFormatGAgg.FontName = TablePresentation.TemplateStyle.GroupAggregateSetting.FontTemplate.FontName
            ucTbFormatGAgg.FontStyle = TablePresentation.TemplateStyle.GroupAggregateSetting.FontTemplate.FontStyle
            ucTbFormatGAgg.FontSize = Convert.ToSingle(TablePresentation.TemplateStyle.GroupAggregateSetting.FontTemplate.FontSize)
            ucTbFormatGAgg.HighlightColor = TablePresentation.TemplateStyle.GroupAggregateSetting.FontTemplate.BackColor
            ucTbFormatGAgg.FontColor = TablePresentation.TemplateStyle.GroupAggregateSetting.FontTemplate.ForeColor
            Me.DisableToolBarFormatButtons(ucTbFormatGAgg, ToolBarFormatControl.FormatButtonType.LeftAlign)
            ucTbFormatGAgg.DisableFormattingButton(ToolBarFormatControl.FormatButtonType.HighlightColor)

            ' Title
            ucTbFormatTitle.FontName = TablePresentation.TemplateStyle.TitleSetting.FontTemplate.FontName
            ucTbFormatTitle.FontStyle = TablePresentation.TemplateStyle.TitleSetting.FontTemplate.FontStyle
            ucTbFormatTitle.FontSize = Convert.ToSingle(TablePresentation.TemplateStyle.TitleSetting.FontTemplate.FontSize)
            ucTbFormatTitle.HighlightColor = TablePresentation.TemplateStyle.TitleSetting.FontTemplate.BackColor
            ucTbFormatTitle.FontColor = TablePresentation.TemplateStyle.TitleSetting.FontTemplate.ForeColor
            ucTbFormatTitle.TextAlignment = TablePresentation.TemplateStyle.TitleSetting.FontTemplate.TextAlignment
            ' Title and subtitle text come from TablePresentation itself, not from the template,
            ' so switching templates refreshes the displayed text but does not change it.
            txtTitle.Text = TablePresentation.Title.Trim()

            ucTbFormatTitle.DisableFormattingButton(ToolBarFormatControl.FormatButtonType.LeftAlign)
            ucTbFormatTitle.DisableFormattingButton(ToolBarFormatControl.FormatButtonType.RightAlign)
            ucTbFormatTitle.DisableFormattingButton(ToolBarFormatControl.FormatButtonType.Center)

            ' Sub Title
            ucTbFormatSubTitle.FontName = TablePresentation.TemplateStyle.SubTitleSetting.FontTemplate.FontName
            ucTbFormatSubTitle.FontSize = Convert.ToSingle(TablePresentation.TemplateStyle.SubTitleSetting.FontTemplate.FontSize)
            ucTbFormatSubTitle.FontStyle = TablePresentation.TemplateStyle.SubTitleSetting.FontTemplate.FontStyle
            ucTbFormatSubTitle.HighlightColor = TablePresentation.TemplateStyle.SubTitleSetting.FontTemplate.BackColor
            ucTbFormatSubTitle.FontColor = TablePresentation.TemplateStyle.SubTitleSetting.FontTemplate.ForeColor
            ucTbFormatSubTitle.TextAlignment = TablePresentation.TemplateStyle.SubTitleSetting.FontTemplate.TextAlignment
            txtSubtitle.Text = TablePresentation.Subtitle.Trim()

            ucTbFormatSubTitle.DisableFormattingButton(ToolBarFormatControl.FormatButtonType.LeftAlign)
            ucTbFormatSubTitle.DisableFormattingButton(ToolBarFormatControl.FormatButtonType.RightAlign)
            ucTbFormatSubTitle.DisableFormattingButton(ToolBarFormatControl.FormatButtonType.Center)

            ' Group Header
            ucTbFormatGrpHdr.FontName = TablePresentation.TemplateStyle.GroupHeaderSetting.FontTemplate.FontName
            ucTbFormatGrpHdr.FontStyle = TablePresentation.TemplateStyle.GroupHeaderSetting.FontTemplate.FontStyle
            ucTbFormatGrpHdr.FontSize = Convert.ToSingle(TablePresentation.TemplateStyle.GroupHeaderSetting.FontTemplate.FontSize)
            ucTbFormatGrpHdr.HighlightColor = TablePresentation.TemplateStyle.GroupHeaderSetting.FontTemplate.BackColor
            ucTbFormatGrpHdr.FontColor = TablePresentation.TemplateStyle.GroupHeaderSetting.FontTemplate.ForeColor
            Me.DisableToolBarFormatButtons(ucTbFormatGrpHdr, ToolBarFormatControl.FormatButtonType.LeftAlign)
            ucTbFormatGrpHdr.DisableFormattingButton(ToolBarFormatControl.FormatButtonType.HighlightColor)
            ' Legend

            ucTbFormatLegend.FontName = TablePresentation.TemplateStyle.Legends.FontTemplate.FontName
            ucTbFormatLegend.FontStyle = TablePresentation.TemplateStyle.Legends.FontTemplate.FontStyle
            ucTbFormatLegend.FontSize = Convert.ToSingle(TablePresentation.TemplateStyle.Legends.FontTemplate.FontSize)
            ucTbFormatLegend.HighlightColor = TablePresentation.TemplateStyle.Legends.FontTemplate.BackColor
            ucTbFormatLegend.FontColor = TablePresentation.TemplateStyle.Legends.FontTemplate.ForeColor
            chkLegendLabel.Checked = TablePresentation.TemplateStyle.Legends.ShowCaption
            chkLegendRange.Checked = TablePresentation.TemplateStyle.Legends.ShowRange

            Me.DisableToolBarFormatButtons(ucTbFormatLegend, ToolBarFormatControl.FormatButtonType.LeftAlign)
            ucTbFormatLegend.DisableFormattingButton(ToolBarFormatControl.FormatButtonType.HighlightColor)
            ' FootNote
            ucTbFormatFootnote.FontName = TablePresentation.TemplateStyle.Footnotes.FontTemplate.FontName
            ucTbFormatFootnote.FontStyle = TablePresentation.TemplateStyle.Footnotes.FontTemplate.FontStyle
            ucTbFormatFootnote.FontSize = Convert.ToSingle(TablePresentation.TemplateStyle.Footnotes.FontTemplate.FontSize)
            ucTbFormatFootnote.HighlightColor = TablePresentation.TemplateStyle.Footnotes.FontTemplate.BackColor
            ucTbFormatFootnote.FontColor = TablePresentation.TemplateStyle.Footnotes.FontTemplate.ForeColor
            chkFootnotes.Checked = TablePresentation.TemplateStyle.Footnotes.Show
            ' The footnote display style is an enum, so only the InLine value checks the box and
            ' any other value clears it.
            If TablePresentation.TemplateStyle.Footnotes.FontTemplate.TableFootnoteInLine = FootNoteDisplayStyle.InLine Then
                chkFootnotesInLine.Checked = True
            Else
                chkFootnotesInLine.Checked = False
            End If
            Me.DisableToolBarFormatButtons(ucTbFormatFootnote, ToolBarFormatControl.FormatButtonType.LeftAlign)
            ucTbFormatFootnote.DisableFormattingButton(ToolBarFormatControl.FormatButtonType.HighlightColor)
            ' Notes
            ucTbFormatNotes.FontName = TablePresentation.TemplateStyle.Comments.FontTemplate.FontName
            ucTbFormatNotes.FontStyle = TablePresentation.TemplateStyle.Comments.FontTemplate.FontStyle
            ucTbFormatNotes.FontSize = Convert.ToSingle(TablePresentation.TemplateStyle.Comments.FontTemplate.FontSize)
            ucTbFormatNotes.HighlightColor = TablePresentation.TemplateStyle.Comments.FontTemplate.BackColor
            ucTbFormatNotes.FontColor = TablePresentation.TemplateStyle.Comments.FontTemplate.ForeColor
            chkNotes.Checked = TablePresentation.TemplateStyle.Comments.Show
            ' Notes keep their inline setting as a plain flag on the font template, while
            ' footnotes use the display style enum above.
            chkNotesInline.Checked = TablePresentation.TemplateStyle.Comments.FontTemplate.Inline

            Me.DisableToolBarFormatButtons(ucTbFormatNotes, ToolBarFormatControl.FormatButtonType.LeftAlign)
            ucTbFormatNotes.DisableFormattingButton(ToolBarFormatControl.FormatButtonType.HighlightColor)
            ' Denominator

            ucTbFormatDenominator.FontName = TablePresentation.TemplateStyle.Denominator.FontTemplate.FontName
            ucTbFormatDenominator.FontStyle = TablePresentation.TemplateStyle.Denominator.FontTemplate.FontStyle
            ucTbFormatDenominator.FontSize = Convert.ToSingle(TablePresentation.TemplateStyle.Denominator.FontTemplate.FontSize)
            ucTbFormatDenominator.HighlightColor = TablePresentation.TemplateStyle.Denominator.FontTemplate.BackColor
            ucTbFormatDenominator.FontColor = TablePresentation.TemplateStyle.Denominator.FontTemplate.ForeColor
            chkDenominator.Checked = TablePresentation.TemplateStyle.Denominator.Show
            Me.DisableToolBarFormatButtons(ucTbFormatDenominator, ToolBarFormatControl.FormatButtonType.LeftAlign)
            ucTbFormatDenominator.DisableFormattingButton(ToolBarFormatControl.FormatButtonType.HighlightColor)

            ' True is returned only when every section above was copied without an exception.
            Return True
        Catch ex As Exception
            MessageBoxControl.ShowMsg(DIMessage.Msg_No_Template_File, Msg_IconType.Error, Msg_ButtonType.OK, True)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Disable Tool Bar buttons of the given toolBarFormatControl
    ''' </summary>
    ''' <param name="formatControl">ToolBarFormatControl type</param>
    Private Sub DisableToolBarFormatButtons(ByRef formatControl As GaltaRio.UC.DI_UCToolbarFormatControl.ToolBarFormatControl, ByVal buttonType As GaltaRio.UC.DI_UCToolbarFormatControl.ToolBarFormatControl.FormatButtonType)
        ' LeftAlign acts as shorthand for "all alignment buttons" and disables left, right and
        ' center together. HighlightColor disables only that button, and any other button type is
        ' ignored.
        Select Case buttonType
            Case GaltaRio.UC.DI_UCToolbarFormatControl.ToolBarFormatControl.FormatButtonType.LeftAlign
                formatControl.DisableFormattingButton(GaltaRio.UC.DI_UCToolbarFormatControl.ToolBarFormatControl.FormatButtonType.LeftAlign)
                formatControl.DisableFormattingButton(GaltaRio.UC.DI_UCToolbarFormatControl.ToolBarFormatControl.FormatButtonType.RightAlign)
                formatControl.DisableFormattingButton(GaltaRio.UC.DI_UCToolbarFormatControl.ToolBarFormatControl.FormatButtonType.Center)
            Case GaltaRio.UC.DI_UCToolbarFormatControl.ToolBarFormatControl.FormatButtonType.HighlightColor
                formatControl.DisableFormattingButton(GaltaRio.UC.DI_UCToolbarFormatControl.ToolBarFormatControl.FormatButtonType.HighlightColor)
        End Select
    End Sub

    ''' <summary>
    ''' Convert from string alignment to Horizontal Alignment
    ''' </summary>
    Private Function GetHorizontalAlignment(ByVal stringAlignment As Drawing.StringAlignment) As HorizontalAlignment
        ' Center is the default for any value not matched below. Near maps to Right and Far maps
        ' to Left.
        GetHorizontalAlignment = Windows.Forms.HorizontalAlignment.Center
        Select Case stringAlignment
            Case Drawing.StringAlignment.Center
                GetHorizontalAlignment = Windows.Forms.HorizontalAlignment.Center
            Case Drawing.StringAlignment.Near
                GetHorizontalAlignment = Windows.Forms.HorizontalAlignment.Right
            Case Drawing.StringAlignment.Far
                GetHorizontalAlignment = Windows.Forms.HorizontalAlignment.Left
        End Select
    End Function

    ''' <summary>
    ''' Convert from Horizontal alignment to string Alignment
    ''' </summary>
    Private Function GetStringAlignment(ByVal HAlignment As HorizontalAlignment) As Drawing.StringAlignment
        ' This is the exact inverse of GetHorizontalAlignment, so the values round-trip: Near
        ' becomes Right and Right becomes Near again, and the same holds for Far and Left.
        ' Anything unmatched becomes Center.
        GetStringAlignment = Drawing.StringAlignment.Center
        Select Case HAlignment
            Case Windows.Forms.HorizontalAlignment.Center
                GetStringAlignment = Drawing.StringAlignment.Center
            Case Windows.Forms.HorizontalAlignment.Right
                GetStringAlignment = Drawing.StringAlignment.Near
            Case Windows.Forms.HorizontalAlignment.Left
                GetStringAlignment = Drawing.StringAlignment.Far
        End Select
    End Function

#End Region

#Region "                   ----- PUBLIC PROPERTIES -----               "

    'Property declaration part of the Table Class

#End Region

End Class
