' Fills the wizard's formatting page with localized captions and combo-box choices, and copies the
' page's control values back into GraphPresentation. RefreshListBox reads the language file and
' builds the item list. It sets the labels, then binds the grid style, axis orientation and legend
' location combos through the Fill helpers. Each helper builds a two-column DataTable that pairs
' localized display text with an enum member name. SaveTemplateValue later turns those names back
' into enum values with Enum.Parse, so each value column must hold exact member names. Both
' public-facing routines report exceptions through ShowErrorMessage instead of rethrowing.
Imports GaltaRio.Lib.DI_LibBAL.UI.UserPreference
Imports SpreadsheetGear.Charts
Imports System.Xml

Imports Infragistics.Win
Imports Infragistics.Win.UltraWinGrid

Imports System.Drawing.Text

Imports GaltaRio.Lib.DI_LibDAL
Imports GaltaRio.Lib.DI_LibBAL
Imports GaltaRio.Lib.DI_LibBAL.Utility
Imports GaltaRio.Lib.DI_LibBAL.UI.Presentations
Imports GaltaRio.Lib.DI_LibBAL.UI.Presentations.Table
Imports GaltaRio.Lib.DI_LibBAL.UI.Presentations.Graph

Partial Public Class frmGraphWizard
    Inherits GaltaRio.UC.DI_UCRTLControl.RTLForm

#Region " Fields and Constants "

#End Region

#Region "Form Events"

    ''' <summary>
    ''' Rebuilds the item list from scratch. ListView.Clear removes both the columns and the items,
    ''' so calling this again does not duplicate entries.
    ''' </summary>
    Private Sub RefreshListBox()

        Dim xmlLanguageFile As XmlDocument = GetLanguageFile()

        Try
            ' This procedure loads the language texts and populates the combo's.

            lvwTemplate.Clear()
            ' The single column is 10 pixels narrower than the list itself; for example, a
            ' 200-pixel list gets a 190-pixel column.
            lvwTemplate.Columns.Add(GetLngStringValue(xmlLanguageFile, "ITEM"), lvwTemplate.Width - 10, System.Windows.Forms.HorizontalAlignment.Left)

            ' Items are added in a fixed order: title, grid, X axis, Y axis and legend take
            ' indexes 0 to 4.
            lvwTemplate.Items.Add(GetLngStringValue(xmlLanguageFile, "TITLE"))
            lvwTemplate.Items.Add(GetLngStringValue(xmlLanguageFile, "GRID"))
            lvwTemplate.Items.Add(GetLngStringValue(xmlLanguageFile, "XAXIS"))
            lvwTemplate.Items.Add(GetLngStringValue(xmlLanguageFile, "YAXIS"))
            lvwTemplate.Items.Add(GetLngStringValue(xmlLanguageFile, "LEGEND"))
            ' The CHART entry is appended last, so index 5 exists only when the ShowExcel
            ' preference is on.
            If _DbUserPreference.General.ShowExcel = True Then
                lvwTemplate.Items.Add(GetLngStringValue(xmlLanguageFile, "CHART"))
            End If

            ' Load language text
            Dim strForeColor, strBackColor, strFontName, strFontSize, strFontStyle As String
            Dim strLineStyle, strLineWidth As String
            Dim strOrientation, strOrientationAngle, strColor As String

            Dim strAlignment, strPosition As String


            ' Each caption is fetched once and reused for several controls; for example, the
            ' orientation text labels both the X and the Y axis.
            strBackColor = GetLngStringValue(xmlLanguageFile, "BACKCOLOR")
            strForeColor = GetLngStringValue(xmlLanguageFile, "FORECOLOR")
            strFontName = GetLngStringValue(xmlLanguageFile, "FONTNAME")
            strFontSize = GetLngStringValue(xmlLanguageFile, "FONTSIZE")
            strFontStyle = GetLngStringValue(xmlLanguageFile, "FONTSTYLE")
            strPosition = GetLngStringValue(xmlLanguageFile, "POSITION")

            strOrientation = GetLngStringValue(xmlLanguageFile, "ORIENTATION")
            strOrientationAngle = GetLngStringValue(xmlLanguageFile, "ORIENTATIONANGLE")
            strAlignment = GetLngStringValue(xmlLanguageFile, "ALIGNMENT")
            strColor = GetLngStringValue(xmlLanguageFile, "COLOR")
            strLineStyle = GetLngStringValue(xmlLanguageFile, "STYLE")
            strLineWidth = GetLngStringValue(xmlLanguageFile, "WIDTH")

            lblTitleSubtitle.Text = GetLngStringValue(xmlLanguageFile, "SUBTITLE")
            lblTitleCaption.Text = GetLngStringValue(xmlLanguageFile, "TITLE")

            chkGridVisible.Text = GetLngStringValue(xmlLanguageFile, "GRID")
            lblGridStyle.Text = strLineStyle
            lblGridWidth.Text = strLineWidth
            lblGridColor.Text = strColor

            chkXAxisVisible.Text = GetLngStringValue(xmlLanguageFile, "XAXIS")
            lblXAxisOrientation.Text = strOrientation
            lblXAxisOrientationAngle.Text = strOrientationAngle

            chkYAxisVisible.Text = GetLngStringValue(xmlLanguageFile, "YAXIS")
            lblYAxisOrientation.Text = strOrientation
            lblYAxisOrientationAngle.Text = strOrientationAngle
            chkLegendVisible.Text = GetLngStringValue(xmlLanguageFile, "LEGEND")

            chkLegendShowBgColor.Text = strBackColor

            lblLegendLocation.Text = GetLngStringValue(xmlLanguageFile, "LOCATION")

            chkShowBgColor.Text = strBackColor

            ' Font Settings Section

            Dim ItemIndex As Integer
            For ItemIndex = 0 To 3
                LoadFontSettings(Nothing, Nothing)

            Next

            ' The combos are bound only after the captions are set. Their value columns hold the
            ' enum names that SaveTemplateValue parses.
            FillLineStyle(cmbGridStyle)
            FillOrientation(cmbXAxisOrientation)
            FillOrientation(cmbYAxisOrientation)
            FillLocation(cmbLegendLocation)

            ' The chart-type icon follows the inverse of the CHART list entry: it is enabled only
            ' when ShowExcel is off.
            If Not _DbUserPreference.General.ShowExcel Then
                ' Excel is Off
                Me.ucTbFormatTitle.EnableFormattingButton(UC.DI_UCToolbarFormatControl.ToolBarFormatControl.FormatButtonType.ShowChartTypeIcon)
            Else
                Me.ucTbFormatTitle.DisableFormattingButton(UC.DI_UCToolbarFormatControl.ToolBarFormatControl.FormatButtonType.ShowChartTypeIcon)
            End If

            ' Brings the title panel to the front, so it is the visible panel after every refresh.
            pnlTitle.BringToFront()

        Catch ex As Exception
            ShowErrorMessage(ex)
        Finally
            ' Runs on both success and failure, dropping the reference to the language document.
            xmlLanguageFile = Nothing
        End Try

    End Sub

    ''' <summary>
    ''' The parameter has no declared type, so it is Object. The CType below throws
    ''' InvalidCastException unless a ComboBox is passed. Rows are added in the fixed order Top,
    ''' Left, Right, Bottom. After binding, the combo shows the first row unless something changes
    ''' the selection.
    ''' </summary>
    Private Sub FillLocation(ByRef cmbLocation)
        Dim listOfLocation As Array = System.Enum.GetNames(GetType(SpreadsheetGear.Charts.LegendPosition))
        Dim dt As DataTable = New DataTable()
        dt.Columns.Add("GraphLocation")
        dt.Columns.Add("LocationID")
        ' The value column stores the LegendPosition name, for example "Top", which
        ' SaveTemplateValue parses back.
        dt.Rows.Add(New Object() {DILanguage.GetLanguageString("TOP"), SpreadsheetGear.Charts.LegendPosition.Top.ToString()})
        dt.Rows.Add(New Object() {DILanguage.GetLanguageString("LEFT"), SpreadsheetGear.Charts.LegendPosition.Left.ToString()})
        dt.Rows.Add(New Object() {DILanguage.GetLanguageString("RIGHT"), SpreadsheetGear.Charts.LegendPosition.Right.ToString()})
        dt.Rows.Add(New Object() {DILanguage.GetLanguageString("BOTTOM"), SpreadsheetGear.Charts.LegendPosition.Bottom.ToString()})
        ' The value and display members are set before DataSource, so the binding uses these
        ' columns as soon as it is attached.
        With CType(cmbLocation, ComboBox)
            .ValueMember = "LocationID"
            .DisplayMember = "GraphLocation"
            .DataSource = dt
        End With
    End Sub

    ''' <summary>
    ''' Adds one row per LineDrawStyle member. The display text is looked up with the upper-cased
    ''' name, so a member named Dash would use the key DASH. The untyped parameter must hold a
    ''' ComboBox, or the CType below throws.
    ''' </summary>
    Private Sub FillLineStyle(ByRef cmbLineDrawStyle)
        Dim listOfLineStyle As Array = System.Enum.GetNames(GetType(LineDrawStyle))
        Dim dt As DataTable = New DataTable()
        dt.Columns.Add("LineStyle")
        dt.Columns.Add("StyleID")
        For Each str As String In listOfLineStyle
            ' The raw member name goes into StyleID unchanged, because SaveTemplateValue passes it
            ' straight to Enum.Parse.
            dt.Rows.Add(New Object() {DILanguage.GetLanguageString(str.ToUpper()), str})
        Next
        With CType(cmbLineDrawStyle, ComboBox)
            .ValueMember = "StyleID"
            .DisplayMember = "LineStyle"
            .DataSource = dt
        End With
    End Sub

    ''' <summary>
    ''' Binds four fixed TextOrientation rows in the order custom, vertical right-facing, vertical
    ''' left-facing, horizontal. Both axis combos call this, so both offer the same choices.
    ''' </summary>
    Private Sub FillOrientation(ByRef cmbOrientation)
        Dim listOfOrientation As Array = System.Enum.GetNames(GetType(TextOrientation))
        Dim dt As DataTable = New DataTable()
        dt.Columns.Add("OrientationStyle")
        dt.Columns.Add("StyleID")
        dt.Rows.Add(New Object() {DILanguage.GetLanguageString("CUSTOMORIENTATION"), TextOrientation.CustomOrientation.ToString()})
        dt.Rows.Add(New Object() {DILanguage.GetLanguageString("VERTICALRIGHTFACING"), TextOrientation.VerticalRightFacing.ToString()})
        dt.Rows.Add(New Object() {DILanguage.GetLanguageString("VERTICALLEFTFACING"), TextOrientation.VerticalLeftFacing.ToString()})
        dt.Rows.Add(New Object() {DILanguage.GetLanguageString("HORIZONTAL"), TextOrientation.Horizontal.ToString()})
        With CType(cmbOrientation, ComboBox)
            .ValueMember = "StyleID"
            .DisplayMember = "OrientationStyle"
            .DataSource = dt
        End With
    End Sub

    ''' <summary>
    ''' Does nothing beyond opening and disposing the installed-font collection when ComboFontName
    ''' is Nothing. Otherwise it appends every installed family name without clearing the combo
    ''' first, so repeated calls add duplicates. In that branch ComboFontStyle must also be a
    ''' ComboBox, or the CType further down throws.
    ''' </summary>
    Private Sub LoadFontSettings(ByRef ComboFontName As Object, ByRef ComboFontStyle As Object)
        Dim FontIndex As Integer
        Using FontColl As New InstalledFontCollection

        If Not IsNothing(ComboFontName) Then
            For FontIndex = 0 To FontColl.Families.Length - 1
                CType(ComboFontName, ComboBox).Items.Add(FontColl.Families(FontIndex).Name)
            Next

            ' The preferred font name comes from the user's language preference, not from anything
            ' already chosen in the combo.
            CType(ComboFontName, ComboBox).SelectedText = _DbUserPreference.Language.FontName

            Dim dtFontStyle As DataTable = New DataTable
            dtFontStyle.Columns.Add("StyleName")
            dtFontStyle.Columns.Add("StyleID")
            ' Building a FontFamily from a name that is not installed throws ArgumentException.
            ' That exception leaves this method and reaches the caller.
            Dim fontFamily As System.Drawing.FontFamily = New System.Drawing.FontFamily(_DbUserPreference.Language.FontName)

            ' StyleID mirrors the FontStyle flag values 0, 1, 2, 4 and 8. Both columns are untyped
            ' and therefore text, so a row is stored as, for example, "Bold" and "1". Only styles
            ' the preferred family supports are listed.
            If fontFamily.IsStyleAvailable(System.Drawing.FontStyle.Regular) Then
                dtFontStyle.Rows.Add(System.Drawing.FontStyle.Regular, 0)
            End If
            If fontFamily.IsStyleAvailable(System.Drawing.FontStyle.Bold) Then
                dtFontStyle.Rows.Add(System.Drawing.FontStyle.Bold, 1)
            End If
            If fontFamily.IsStyleAvailable(System.Drawing.FontStyle.Italic) Then
                dtFontStyle.Rows.Add(System.Drawing.FontStyle.Italic, 2)
            End If
            If fontFamily.IsStyleAvailable(System.Drawing.FontStyle.Underline) Then
                dtFontStyle.Rows.Add(System.Drawing.FontStyle.Underline, 4)
            End If
            If fontFamily.IsStyleAvailable(System.Drawing.FontStyle.Strikeout) Then
                dtFontStyle.Rows.Add(System.Drawing.FontStyle.Strikeout, 8)
            End If

            ' The family is disposed before binding, because only the DataTable is bound and the
            ' family is no longer needed.
            fontFamily.Dispose()
            With CType(ComboFontStyle, ComboBox)
                .ValueMember = "StyleID"
                .DisplayMember = "StyleName"
                .DataSource = dtFontStyle
            End With
        End If
        End Using
    End Sub

    ''' <summary>
    ''' Copies the control values into GraphPresentation in a fixed order: title, grid, X axis, Y
    ''' axis, legend, plot area, chart area, and then the template name.
    ''' </summary>
    Private Sub SaveTemplateValue()
        ' Any exception ends the save part-way and shows an error message. Settings assigned before the
        ' failure stay in GraphPresentation.
        Try

            ' Leading and trailing spaces are removed, so "  Sales " is saved as "Sales".
            GraphPresentation.TablePresentation.Title = Me.txtTitleCaption.Text.Trim
            GraphPresentation.TablePresentation.Subtitle = Me.txtTitleSubTitle.Text.Trim

            'Title
            GraphPresentation.GraphAppearence.TitleSetting.ElementAlignment = Me.ucTbFormatTitle.TextAlignment
            GraphPresentation.GraphAppearence.TitleSetting.FontTemplate.FontName = Me.ucTbFormatTitle.FontName
            GraphPresentation.GraphAppearence.TitleSetting.FontTemplate.FontStyle = Me.ucTbFormatTitle.FontStyle
            GraphPresentation.GraphAppearence.TitleSetting.FontTemplate.FontSize = Me.ucTbFormatTitle.FontSize
            GraphPresentation.GraphAppearence.TitleSetting.FontTemplate.ForeColor = Me.ucTbFormatTitle.FontColor
            GraphPresentation.GraphAppearence.TitleSetting.FontTemplate.ShowBackColor = Me.chkShowBgColor.Checked
            ' BorderColor is written only when the border box is checked. When it is unchecked,
            ' only the style changes to NoBorder and the earlier colour stays in the template.
            If Me.chkTitleShowBorderColor.Checked = True Then
                GraphPresentation.GraphAppearence.TitleSetting.FontTemplate.BorderStyle = Common.FontSetting.CellBorderStyle.ContinuousLine
                GraphPresentation.GraphAppearence.TitleSetting.FontTemplate.BorderColor = System.Drawing.ColorTranslator.ToHtml(Me.pnlTitleBorderColor.BackColor)
            Else
                GraphPresentation.GraphAppearence.TitleSetting.FontTemplate.BorderStyle = Common.FontSetting.CellBorderStyle.NoBorder
            End If

            ' ShowBackColor above is stored either way, but BackColor changes only when the box is
            ' checked. An unchecked box therefore keeps the earlier colour and marks it as hidden.
            If Me.chkShowBgColor.Checked Then
                GraphPresentation.GraphAppearence.TitleSetting.FontTemplate.BackColor = Me.ucTbFormatTitle.HighlightColor
            End If

            'Grid Line
            GraphPresentation.GraphAppearence.Grid.Show = Me.chkGridVisible.Checked
            ' This throws if no style is selected. The Catch then leaves every later setting
            ' unsaved.
            GraphPresentation.GraphAppearence.Grid.LineStyle = System.Enum.Parse(GetType(LineDrawStyle), Me.cmbGridStyle.SelectedValue)
            ' Convert.ToInt32 on a Decimal rounds to the nearest even number, so 2.5 becomes 2 and
            ' 3.5 becomes 4.
            GraphPresentation.GraphAppearence.Grid.LineWidth = Convert.ToInt32(Me.nudGridWidth.Value)
            ' ColorTranslator.ToHtml yields a name such as "Red" for known colours, and "#RRGGBB"
            ' text for any other colour.
            GraphPresentation.GraphAppearence.Grid.LineColor = System.Drawing.ColorTranslator.ToHtml(Me.pnlGridColor.BackColor)

            'X-Axis Section
            GraphPresentation.GraphAppearence.XAxis.Show = Me.chkXAxisVisible.Checked
            GraphPresentation.GraphAppearence.XAxis.FontTemplate.FontName = Me.ucTbFormatXAxis.FontName
            GraphPresentation.GraphAppearence.XAxis.FontTemplate.FontStyle = Me.ucTbFormatXAxis.FontStyle
            GraphPresentation.GraphAppearence.XAxis.FontTemplate.FontSize = Me.ucTbFormatXAxis.FontSize
            GraphPresentation.GraphAppearence.XAxis.FontTemplate.ForeColor = Me.ucTbFormatXAxis.FontColor
            ' The value comes from FillOrientation's StyleID column. As with the grid style,
            ' having no selection makes the parse throw and ends the save at this point.
            GraphPresentation.GraphAppearence.XAxis.Orientation = System.Enum.Parse(GetType(TextOrientation), Me.cmbXAxisOrientation.SelectedValue)
            ' The angle is saved whatever orientation was chosen, not only for the custom
            ' orientation.
            GraphPresentation.GraphAppearence.XAxis.OrientationAngle = Convert.ToInt32(Me.nudXAxisOrientationAngle.Value)

            'Y-Axis Section
            GraphPresentation.GraphAppearence.YAxis.Show = Me.chkYAxisVisible.Checked
            GraphPresentation.GraphAppearence.YAxis.FontTemplate.FontName = Me.ucTbFormatYAxis.FontName
            GraphPresentation.GraphAppearence.YAxis.FontTemplate.FontStyle = Me.ucTbFormatYAxis.FontStyle
            GraphPresentation.GraphAppearence.YAxis.FontTemplate.FontSize = Me.ucTbFormatYAxis.FontSize
            GraphPresentation.GraphAppearence.YAxis.FontTemplate.ForeColor = Me.ucTbFormatYAxis.FontColor
            GraphPresentation.GraphAppearence.YAxis.Orientation = System.Enum.Parse(GetType(TextOrientation), Me.cmbYAxisOrientation.SelectedValue)
            GraphPresentation.GraphAppearence.YAxis.OrientationAngle = Convert.ToInt32(Me.nudYAxisOrientationAngle.Value)

            'Legend Section  
            GraphPresentation.GraphAppearence.Legends.FontTemplate.FontName = Me.ucTbFormatLegend.FontName
            GraphPresentation.GraphAppearence.Legends.FontTemplate.FontStyle = Me.ucTbFormatLegend.FontStyle
            GraphPresentation.GraphAppearence.Legends.FontTemplate.FontSize = Me.ucTbFormatLegend.FontSize
            GraphPresentation.GraphAppearence.Legends.FontTemplate.ForeColor = Me.ucTbFormatLegend.FontColor

            GraphPresentation.GraphAppearence.Legends.Show = Me.chkLegendVisible.Checked
            ' Parses the LegendPosition name that FillLocation stored, for example "Bottom".
            GraphPresentation.GraphAppearence.Legends.ElementPosition = System.Enum.Parse(GetType(SpreadsheetGear.Charts.LegendPosition), Me.cmbLegendLocation.SelectedValue)
            GraphPresentation.GraphAppearence.Legends.FontTemplate.ShowBackColor = Me.chkLegendShowBgColor.Checked
            ' Follows the same rule as the title border: the colour is kept only when the border
            ' is shown, and otherwise just the style is reset.
            If Me.chkShowLegendBorderColor.Checked = True Then
                GraphPresentation.GraphAppearence.Legends.FontTemplate.BorderColor = System.Drawing.ColorTranslator.ToHtml(Me.pnlLegendBorderColor.BackColor)
                GraphPresentation.GraphAppearence.Legends.FontTemplate.BorderStyle = Common.FontSetting.CellBorderStyle.ContinuousLine
            Else
                GraphPresentation.GraphAppearence.Legends.FontTemplate.BorderStyle = Common.FontSetting.CellBorderStyle.NoBorder
            End If
            If chkLegendShowBgColor.Checked Then
                GraphPresentation.GraphAppearence.Legends.FontTemplate.BackColor = Me.ucTbFormatLegend.HighlightColor
            End If


            'Plot Area Properties
            If Me.chkPlotShowBorder.Checked Then
                GraphPresentation.GraphAppearence.PlotArea.FontTemplate.BorderColor = System.Drawing.ColorTranslator.ToHtml(Me.pnlPlotBorderColor.BackColor)
                GraphPresentation.GraphAppearence.PlotArea.FontTemplate.BorderStyle = Common.FontSetting.CellBorderStyle.ContinuousLine
            Else
                GraphPresentation.GraphAppearence.PlotArea.FontTemplate.BorderStyle = Common.FontSetting.CellBorderStyle.NoBorder
            End If

            GraphPresentation.GraphAppearence.PlotArea.FontTemplate.ShowBackColor = Me.chkShowPlotBgColor.Checked
            If Me.chkShowPlotBgColor.Checked Then
                ' Plot and chart back colours are assigned as Color values, while every border
                ' colour in this method is stored as HTML text from ToHtml.
                GraphPresentation.GraphAppearence.PlotArea.FontTemplate.BackColor = Me.pnlPloBgColor.BackColor

            End If

            'CHART AREA PROPERTIES
            If Me.chkShowChartBorderColor.Checked Then
                ' The chart-area border follows the same rule as the plot area: the colour is
                ' written only when the border box is checked.
                GraphPresentation.GraphAppearence.ChartArea.FontTemplate.BorderColor = System.Drawing.ColorTranslator.ToHtml(Me.pnlChartBorderColor.BackColor)
                GraphPresentation.GraphAppearence.ChartArea.FontTemplate.BorderStyle = Common.FontSetting.CellBorderStyle.ContinuousLine
            Else
                GraphPresentation.GraphAppearence.ChartArea.FontTemplate.BorderStyle = Common.FontSetting.CellBorderStyle.NoBorder

            End If
            GraphPresentation.GraphAppearence.ChartArea.FontTemplate.ShowBackColor = Me.chkShowChartBgColor.Checked
            If Me.chkShowChartBgColor.Checked Then
                GraphPresentation.GraphAppearence.ChartArea.FontTemplate.BackColor = Me.pnlChartBgColor.BackColor
            End If

            ' The denominator is switched off on every save, regardless of any control on the
            ' page.
            GraphPresentation.GraphAppearence.Denominator.Show = False

            ' The template file name changes only when an entry is selected. A SelectedIndex of -1
            ' keeps the previous name.
            If Me.cmbTemplate.SelectedIndex > -1 Then
                GraphPresentation.TablePresentation.TemplateFileName = Me.cmbTemplate.SelectedItem
            End If

        Catch ex As Exception
            ' The exception is shown but not rethrown, so the caller carries on after a save that
            ' may be partial.
            ShowErrorMessage(ex)
        End Try

    End Sub

#End Region
End Class
