' These private helpers of the table form move formatting choices between the screen and the table
' presentation. LoadFontSettings fills a font-name combo with the families installed on the
' machine and binds a font-style combo to the styles that the user's preferred language font
' supports. SaveTemplateValue reads every formatting control, checkbox and text box and writes the
' values into the matching sections of TablePresentation.TemplateStyle, along with the title, the
' subtitle and the template file name. SaveTemplateValue writes into the form's shared
' TablePresentation object and returns nothing, so the caller must let the controls hold the
' user's final choices before calling it.
Imports GaltaRio.Lib.DI_LibBAL.Utility
Imports GaltaRio.Lib.DI_LibBAL.UI
Imports GaltaRio.Lib.DI_LibBAL.UI.UserPreference
Imports GaltaRio.Lib.DI_LibBAL.UI.Presentations.Table
Imports GaltaRio.Lib.DI_LibDAL.Metadata

Partial Public Class frmTable1
    Inherits UC.DI_UCRTLControl.RTLForm

#Region " Form Level Variables "

#End Region

#Region " Windows Form Designer generated code "

#End Region

#Region " Private Methods "
    ''***********************************************************
    ''Purpose:     Purpose of this subroutine is to set Font Name and Font Style combobox values
    ''Inputs:      [ComboFontName]    Font Name combobox
    ''             [ComboFontStyle]    Font Style combobox
    ''***********************************************************
    Private Sub LoadFontSettings(ByRef ComboFontName As Object, ByRef ComboFontStyle As Object)

        Dim Ctr As Integer

        ' The installed-font collection is built before the null check, so it is created even when
        ' only the style combo is passed.
        Dim objInstalledFonts As New System.Drawing.Text.InstalledFontCollection
        ' Both parameters are typed Object and cast to ComboBox, so any argument other than
        ' Nothing or a ComboBox throws InvalidCastException at the cast.
        If Not IsNothing(ComboFontName) Then
            ' Loop thru Font Names and add them to Font Name combo box
            For Ctr = 0 To (objInstalledFonts.Families.Length - 1)
                ' Names are appended to whatever the list already holds; nothing here clears it
                ' first, so a second call on the same combo lists each family twice.
                CType(ComboFontName, ComboBox).Items.Add(objInstalledFonts.Families(Ctr).Name)
            Next
            ' SelectedText writes the preferred font name into the edit portion of the combo; it
            ' does not choose a list item by index.
            CType(ComboFontName, ComboBox).SelectedText = _DbUserPreference.Language.FontName
        End If

        ' This untyped two-column table becomes the style combo's data source: StyleName is the
        ' display text and StyleID the value.
        Dim objFontStyles As New DataTable

        objFontStyles.Columns.Add("StyleName")
        objFontStyles.Columns.Add("StyleID")

        ' The FontFamily constructor throws ArgumentException if the preferred font name is not an
        ' installed family, so the style list depends on that name being valid.
        Dim FontFamily As FontFamily = New FontFamily(_DbUserPreference.Language.FontName)

        ' Each style the family supports adds one row, and the IDs 0, 1, 2, 4 and 8 equal the
        ' FontStyle flag values. For example, a family that offers only Regular and Bold yields
        ' two rows with IDs 0 and 1.
        If FontFamily.IsStyleAvailable(FontStyle.Regular) Then objFontStyles.Rows.Add(FontStyle.Regular, 0)
        If FontFamily.IsStyleAvailable(FontStyle.Bold) Then objFontStyles.Rows.Add(FontStyle.Bold, 1)
        If FontFamily.IsStyleAvailable(FontStyle.Italic) Then objFontStyles.Rows.Add(FontStyle.Italic, 2)
        If FontFamily.IsStyleAvailable(FontStyle.Underline) Then objFontStyles.Rows.Add(FontStyle.Underline, 4)
        If FontFamily.IsStyleAvailable(FontStyle.Strikeout) Then objFontStyles.Rows.Add(FontStyle.Strikeout, 8)

        ' The family is needed only for the availability checks, so its GDI+ handle is released
        ' before binding.
        FontFamily.Dispose()

        If Not IsNothing(ComboFontStyle) Then
            ' Items cannot be modified while a DataSource is bound, so an existing binding is
            ' detached before the Add calls below.
            If CType(ComboFontStyle, System.Windows.Forms.ComboBox).Items.Count > 0 Then CType(ComboFontStyle, System.Windows.Forms.ComboBox).DataSource = Nothing
            With CType(ComboFontStyle, System.Windows.Forms.ComboBox)
                .Items.Add(FontStyle.Bold)
                .Items.Add(FontStyle.Italic)
                .Items.Add(FontStyle.Regular)
                .Items.Add(FontStyle.Strikeout)
                .Items.Add(FontStyle.Underline)
                ' ValueMember and DisplayMember are set before DataSource so that the binding
                ' picks up StyleID as the value and StyleName as the text.
                .ValueMember = "StyleID"
                .DisplayMember = "StyleName"
                .DataSource = objFontStyles
            End With
        End If
    End Sub

    ''' <summary>
    ''' Performs a one-way copy from controls to the template with no validation. Each section takes
    ''' its font name, style, size, highlight and font colour from its own format control, and some
    ''' sections also take extra checkbox values.
    ''' </summary>
    Private Sub SaveTemplateValue()
        Me.TablePresentation.TemplateStyle.RowSetting.FontTemplate.FontName = Me.ucTbFormatRowHdr.FontName

        Me.TablePresentation.TemplateStyle.RowSetting.FontTemplate.FontStyle = Me.ucTbFormatRowHdr.FontStyle
        Me.TablePresentation.TemplateStyle.RowSetting.FontTemplate.FontSize = Me.ucTbFormatRowHdr.FontSize
        ' ShowBackColor is stored apart from BackColor; the highlight colour on the next line is
        ' saved whether or not the checkbox is ticked.
        Me.TablePresentation.TemplateStyle.RowSetting.FontTemplate.ShowBackColor = chkRowBackColor.Checked
        Me.TablePresentation.TemplateStyle.RowSetting.FontTemplate.BackColor = Me.ucTbFormatRowHdr.HighlightColor
        Me.TablePresentation.TemplateStyle.RowSetting.FontTemplate.ForeColor = Me.ucTbFormatRowHdr.FontColor
        Me.TablePresentation.TemplateStyle.RowSetting.FontTemplate.WordWrap = chkWordWrap.Checked
        Me.TablePresentation.TemplateStyle.RowSetting.FontTemplate.TextAlignment = Me.ucTbFormatRowHdr.TextAlignment

        Me.TablePresentation.TemplateStyle.RowSetting.FontTemplate.ShowAlternateColor = chkAlternateColor.Checked
        Me.TablePresentation.TemplateStyle.RowSetting.FontTemplate.Show = chkShowRowHeader.Checked
        ' The two alternate colours are written only when alternate colouring is on; otherwise the
        ' template keeps whatever alternate colours it held before.
        If Me.TablePresentation.TemplateStyle.RowSetting.FontTemplate.ShowAlternateColor = True Then
            ' Colours are stored as HTML strings. For example, a button colour built as ARGB
            ' 255,255,0,0 becomes "#FF0000", while a known named colour is written by its name.
            Me.TablePresentation.TemplateStyle.RowSetting.FontTemplate.AlternateBackColor1 = System.Drawing.ColorTranslator.ToHtml(btnRowAlternateColor1.BackColor)
            Me.TablePresentation.TemplateStyle.RowSetting.FontTemplate.AlternateBackColor2 = System.Drawing.ColorTranslator.ToHtml(btnRowAlternateColor2.BackColor)
        End If

        ' No alignment and no ShowBackColor are copied for the column header here; the column
        ' width below is taken from the numeric box.
        Me.TablePresentation.TemplateStyle.ColumnSetting.FontTemplate.FontName = Me.ucTbFormatColHdr.FontName
        Me.TablePresentation.TemplateStyle.ColumnSetting.FontTemplate.FontStyle = Me.ucTbFormatColHdr.FontStyle
        Me.TablePresentation.TemplateStyle.ColumnSetting.FontTemplate.FontSize = Me.ucTbFormatColHdr.FontSize
        Me.TablePresentation.TemplateStyle.ColumnSetting.FontTemplate.BackColor = Me.ucTbFormatColHdr.HighlightColor
        Me.TablePresentation.TemplateStyle.ColumnSetting.FontTemplate.ForeColor = Me.ucTbFormatColHdr.FontColor
        ' Code change for #130452722 : Provision to change the default column width
        Me.TablePresentation.TemplateStyle.ColumnSetting.FontTemplate.ColumnWidth = nudColumnWidth.Value

        ' The content section also carries number formatting: whether to format values, whether to
        ' round them, and how many decimal places to use.
        Me.TablePresentation.TemplateStyle.ContentSetting.FontTemplate.FontName = Me.ucTbFormatDataValue.FontName
        Me.TablePresentation.TemplateStyle.ContentSetting.FontTemplate.FontSize = Me.ucTbFormatDataValue.FontSize
        Me.TablePresentation.TemplateStyle.ContentSetting.FontTemplate.FontStyle = Me.ucTbFormatDataValue.FontStyle
        Me.TablePresentation.TemplateStyle.ContentSetting.FontTemplate.ShowBackColor = Me.chkDataValueBackColor.Checked
        Me.TablePresentation.TemplateStyle.ContentSetting.FontTemplate.BackColor = Me.ucTbFormatDataValue.HighlightColor
        Me.TablePresentation.TemplateStyle.ContentSetting.FontTemplate.ForeColor = Me.ucTbFormatDataValue.FontColor
        Me.TablePresentation.TemplateStyle.ContentSetting.FontTemplate.TextAlignment = Me.ucTbFormatDataValue.TextAlignment
        Me.TablePresentation.TemplateStyle.ContentSetting.FontTemplate.FormatDataValue = Me.chkFormatDataValue.Checked
        Me.TablePresentation.TemplateStyle.ContentSetting.FontTemplate.RoundDataValues = Me.chkDecimalPoint.Checked
        ' The decimal count is saved even when rounding is unchecked, so ticking the box later
        ' reuses this value.
        Me.TablePresentation.TemplateStyle.ContentSetting.FontTemplate.DecimalPlace = Me.nudDecimalPoints.Value

        Me.TablePresentation.TemplateStyle.SubAggregateSetting.FontTemplate.FontName = Me.ucTbFormatAggregate.FontName
        Me.TablePresentation.TemplateStyle.SubAggregateSetting.FontTemplate.FontStyle = Me.ucTbFormatAggregate.FontStyle
        Me.TablePresentation.TemplateStyle.SubAggregateSetting.FontTemplate.FontSize = Me.ucTbFormatAggregate.FontSize
        Me.TablePresentation.TemplateStyle.SubAggregateSetting.FontTemplate.BackColor = Me.ucTbFormatAggregate.HighlightColor
        Me.TablePresentation.TemplateStyle.SubAggregateSetting.FontTemplate.ForeColor = Me.ucTbFormatAggregate.FontColor
        ' AggregateAreaByParent belongs to the sub-aggregate section itself, not to its
        ' FontTemplate.
        Me.TablePresentation.TemplateStyle.SubAggregateSetting.AggregateAreaByParent = chkAggregateAreabyParent.Checked

        Me.TablePresentation.TemplateStyle.GroupAggregateSetting.FontTemplate.FontName = Me.ucTbFormatGAgg.FontName
        Me.TablePresentation.TemplateStyle.GroupAggregateSetting.FontTemplate.FontStyle = Me.ucTbFormatGAgg.FontStyle
        Me.TablePresentation.TemplateStyle.GroupAggregateSetting.FontTemplate.FontSize = Me.ucTbFormatGAgg.FontSize
        Me.TablePresentation.TemplateStyle.GroupAggregateSetting.FontTemplate.BackColor = Me.ucTbFormatGAgg.HighlightColor
        Me.TablePresentation.TemplateStyle.GroupAggregateSetting.FontTemplate.ForeColor = Me.ucTbFormatGAgg.FontColor

        Me.TablePresentation.TemplateStyle.TitleSetting.FontTemplate.FontName = Me.ucTbFormatTitle.FontName
        Me.TablePresentation.TemplateStyle.TitleSetting.FontTemplate.FontStyle = Me.ucTbFormatTitle.FontStyle
        Me.TablePresentation.TemplateStyle.TitleSetting.FontTemplate.FontSize = Me.ucTbFormatTitle.FontSize
        Me.TablePresentation.TemplateStyle.TitleSetting.FontTemplate.BackColor = Me.ucTbFormatTitle.HighlightColor
        Me.TablePresentation.TemplateStyle.TitleSetting.FontTemplate.ForeColor = Me.ucTbFormatTitle.FontColor
        Me.TablePresentation.TemplateStyle.TitleSetting.FontTemplate.TextAlignment = Me.ucTbFormatTitle.TextAlignment
        ' Surrounding spaces are trimmed, so "  Population  " is stored as "Population"; the
        ' subtitle is treated the same way below.
        Me.TablePresentation.Title = txtTitle.Text.Trim

        Me.TablePresentation.TemplateStyle.SubTitleSetting.FontTemplate.FontName = Me.ucTbFormatSubTitle.FontName
        Me.TablePresentation.TemplateStyle.SubTitleSetting.FontTemplate.FontSize = Me.ucTbFormatSubTitle.FontSize
        Me.TablePresentation.TemplateStyle.SubTitleSetting.FontTemplate.FontStyle = Me.ucTbFormatSubTitle.FontStyle
        Me.TablePresentation.TemplateStyle.SubTitleSetting.FontTemplate.BackColor = Me.ucTbFormatSubTitle.HighlightColor
        Me.TablePresentation.TemplateStyle.SubTitleSetting.FontTemplate.ForeColor = Me.ucTbFormatSubTitle.FontColor
        Me.TablePresentation.TemplateStyle.SubTitleSetting.FontTemplate.TextAlignment = ucTbFormatSubTitle.TextAlignment
        Me.TablePresentation.Subtitle = txtSubtitle.Text.Trim

        Me.TablePresentation.TemplateStyle.GroupHeaderSetting.FontTemplate.FontName = Me.ucTbFormatGrpHdr.FontName
        Me.TablePresentation.TemplateStyle.GroupHeaderSetting.FontTemplate.FontStyle = Me.ucTbFormatGrpHdr.FontStyle
        Me.TablePresentation.TemplateStyle.GroupHeaderSetting.FontTemplate.FontSize = Me.ucTbFormatGrpHdr.FontSize
        Me.TablePresentation.TemplateStyle.GroupHeaderSetting.FontTemplate.BackColor = Me.ucTbFormatGrpHdr.HighlightColor
        Me.TablePresentation.TemplateStyle.GroupHeaderSetting.FontTemplate.ForeColor = Me.ucTbFormatGrpHdr.FontColor

        Me.TablePresentation.TemplateStyle.Legends.FontTemplate.FontName = Me.ucTbFormatLegend.FontName
        Me.TablePresentation.TemplateStyle.Legends.FontTemplate.FontStyle = Me.ucTbFormatLegend.FontStyle
        Me.TablePresentation.TemplateStyle.Legends.FontTemplate.FontSize = Me.ucTbFormatLegend.FontSize
        Me.TablePresentation.TemplateStyle.Legends.FontTemplate.BackColor = Me.ucTbFormatLegend.HighlightColor
        Me.TablePresentation.TemplateStyle.Legends.FontTemplate.ForeColor = Me.ucTbFormatLegend.FontColor
        ' The legend caption and the legend range are switched on and off independently.
        Me.TablePresentation.TemplateStyle.Legends.ShowCaption = chkLegendLabel.Checked
        Me.TablePresentation.TemplateStyle.Legends.ShowRange = chkLegendRange.Checked

        Me.TablePresentation.TemplateStyle.Footnotes.FontTemplate.FontName = Me.ucTbFormatFootnote.FontName
        Me.TablePresentation.TemplateStyle.Footnotes.FontTemplate.FontStyle = Me.ucTbFormatFootnote.FontStyle
        Me.TablePresentation.TemplateStyle.Footnotes.FontTemplate.FontSize = Me.ucTbFormatFootnote.FontSize
        Me.TablePresentation.TemplateStyle.Footnotes.FontTemplate.BackColor = Me.ucTbFormatFootnote.HighlightColor
        Me.TablePresentation.TemplateStyle.Footnotes.FontTemplate.ForeColor = Me.ucTbFormatFootnote.FontColor
        Me.TablePresentation.TemplateStyle.Footnotes.Show = chkFootnotes.Checked
        ' The inline checkbox maps to the FootNoteDisplayStyle enum: checked gives DisplayInLine,
        ' and unchecked gives Default.
        If chkFootnotesInLine.Checked = True Then
            Me.TablePresentation.TemplateStyle.Footnotes.FontTemplate.TableFootnoteInLine = GaltaRio.Lib.DI_LibBAL.UI.Presentations.FootNoteDisplayStyle.DisplayInLine
        Else
            Me.TablePresentation.TemplateStyle.Footnotes.FontTemplate.TableFootnoteInLine = GaltaRio.Lib.DI_LibBAL.UI.Presentations.FootNoteDisplayStyle.Default
        End If

        Me.TablePresentation.TemplateStyle.Comments.FontTemplate.FontName = Me.ucTbFormatNotes.FontName
        Me.TablePresentation.TemplateStyle.Comments.FontTemplate.FontStyle = Me.ucTbFormatNotes.FontStyle
        Me.TablePresentation.TemplateStyle.Comments.FontTemplate.FontSize = Me.ucTbFormatNotes.FontSize
        Me.TablePresentation.TemplateStyle.Comments.FontTemplate.BackColor = Me.ucTbFormatNotes.HighlightColor
        Me.TablePresentation.TemplateStyle.Comments.FontTemplate.ForeColor = Me.ucTbFormatNotes.FontColor
        Me.TablePresentation.TemplateStyle.Comments.Show = chkNotes.Checked
        ' Unlike footnotes, the inline setting for comments is stored as a plain boolean.
        Me.TablePresentation.TemplateStyle.Comments.FontTemplate.Inline = chkNotesInline.Checked

        Me.TablePresentation.TemplateStyle.Denominator.FontTemplate.FontName = Me.ucTbFormatDenominator.FontName
        Me.TablePresentation.TemplateStyle.Denominator.FontTemplate.FontStyle = Me.ucTbFormatDenominator.FontStyle
        Me.TablePresentation.TemplateStyle.Denominator.FontTemplate.FontSize = Me.ucTbFormatDenominator.FontSize
        Me.TablePresentation.TemplateStyle.Denominator.FontTemplate.BackColor = Me.ucTbFormatDenominator.HighlightColor
        Me.TablePresentation.TemplateStyle.Denominator.FontTemplate.ForeColor = Me.ucTbFormatDenominator.FontColor

        ' A SelectedIndex of -1 means no template is chosen, so TemplateFileName keeps its earlier
        ' value rather than being cleared.
        If Me.cmbTemplate.SelectedIndex > -1 Then
            ' SelectedItem is an Object and is assigned here by implicit conversion.
            Me.TablePresentation.TemplateFileName = Me.cmbTemplate.SelectedItem
        End If

    End Sub
#End Region

End Class
