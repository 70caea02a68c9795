' Handlers for the map wizard's chart-theme options and its step 2 presentation properties. Each
' handler looks up the theme at cboTheme.SelectedIndex in mo_Map.Themes and writes its control's
' value back into that theme, with chart-only settings gated on ThemeType.Chart or on the
' ChartType. Area exclusion works through two pieces: SetChartAreasList fills a checklist, and the
' item-check handler keeps ExcludeAreaIDs in step with it. Choosing Source as the series grouping
' fills the subgroup combo, and selecting a subgroup rebuilds the chart; choosing Time rebuilds
' the chart directly. Step 2 copies title, subtitle and disclaimer into mo_Map and loads, saves
' and deletes style templates kept as XML files in the stock Format folder.
Imports GaltaRio.Lib.DI_LibDAL.Connection
Imports GaltaRio.Lib.DI_LibDAL.Structure
Imports GaltaRio.Lib.DI_LibBAL.UI.Presentations
Imports GaltaRio.Lib.DI_LibBAL.Utility
Imports GaltaRio.Lib.DI_LibBAL
Imports GaltaRio.Lib.DI_LibBAL.UI.Presentations.Graph
Imports GaltaRio.Lib.DI_LibExcel.Common

Imports System.Data.OleDb
Imports GaltaRio.Lib.DI_LibDAL.Utility
Imports GaltaRio.UC.DI_UCToolbarFormatControl
Imports GaltaRio.UC.DI_UCMessageBoxControl
Imports System.Drawing.Imaging
Imports GaltaRio.Lib
Imports GaltaRio.UC
Imports Infragistics.Win.UltraWinGrid


Partial Public Class frmMap
	Inherits GaltaRio.UC.DI_UCRTLControl.RTLForm

	''' <summary>
	''' Rebuilds the area checklist for the selected theme; an item is checked when its key, kept in
	''' Tag, is not in ExcludeAreaIDs, so checked means the area is charted.
	''' </summary>
	Private Sub SetChartAreasList()
		' Sorting is switched off while filling so items are appended in key order, then the list
		' is sorted once at the end.
		lstExcludeChartAreas.Items.Clear()
		lstExcludeChartAreas.Sorting = SortOrder.None

		Dim d As GaltaRio.Lib.DI_LibBAL.UI.Presentations.Map.Theme = mo_Map.Themes(cboTheme.SelectedIndex)

		' A non-chart theme leaves the list empty, since it was already cleared.
		If d.Type <> GaltaRio.Lib.DI_LibBAL.UI.Presentations.Map.ThemeType.Chart Then Exit Sub

		Dim s As Object
		Dim lit As ListViewItem
		Dim _areaInfoOfTheme As GaltaRio.Lib.DI_LibBAL.UI.Presentations.Map.AreaInfo
		' Null keys and areas with an empty name are skipped, so they never appear in the list and
		' cannot be toggled here.
		For Each s In d.AreaIndexes.Keys
			If Not IsNothing(s) Then

				_areaInfoOfTheme = DirectCast(d.AreaIndexes(s), GaltaRio.Lib.DI_LibBAL.UI.Presentations.Map.AreaInfo)
				If Not String.IsNullOrEmpty(_areaInfoOfTheme.AreaName) Then
					lit = New ListViewItem(_areaInfoOfTheme.AreaName)
					lit.Tag = s

					' The key is compared in its CStr form, the same string form the ItemChecked
					' handler gets from Tag.ToString.
					If Not d.ExcludeAreaIDs.Contains(CStr(s)) Then lit.Checked = True
					lstExcludeChartAreas.Items.Add(lit)
				End If
			End If

		Next
		lstExcludeChartAreas.Sorting = SortOrder.Ascending
		lstExcludeChartAreas.Sort()

		' Only ever clears the master box: for example, 5 listed areas and 5 excluded IDs unchecks
		' it; it is never set to checked here.
		If d.ExcludeAreaIDs.Count = lstExcludeChartAreas.Items.Count Then chkStep1ChartAreas.Checked = False
	End Sub

	''' <summary>
	''' Sets every item's check to the master box's state; each change raises the ItemChecked
	''' handler below, which is what actually adds or removes the area IDs in ExcludeAreaIDs.
	''' </summary>
	Private Sub chkStep1ChartAreas_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkStep1ChartAreas.CheckedChanged
		If IsNothing(mo_Map) Then Exit Sub

		Dim d As GaltaRio.Lib.DI_LibBAL.UI.Presentations.Map.Theme = mo_Map.Themes(cboTheme.SelectedIndex)

		'Current theme is non-chart so exit
		If d.Type <> GaltaRio.Lib.DI_LibBAL.UI.Presentations.Map.ThemeType.Chart Then Exit Sub

		Dim lit As ListViewItem

		For Each lit In lstExcludeChartAreas.Items
			lit.Checked = chkStep1ChartAreas.Checked
		Next
	End Sub

	''' <summary>
	''' A checked item removes its ID from ExcludeAreaIDs and an unchecked one adds it; the Contains
	''' tests keep duplicates out and skip removing IDs that are absent.
	''' </summary>
	Private Sub lstExcludeChartAreas_ItemCheckedChanged(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ItemCheckedEventArgs) Handles lstExcludeChartAreas.ItemChecked
		If Not IsNothing(e.Item) AndAlso Not IsNothing(mo_Map) Then

			Dim lit As ListViewItem = e.Item

			Dim d As GaltaRio.Lib.DI_LibBAL.UI.Presentations.Map.Theme = mo_Map.Themes(cboTheme.SelectedIndex)

			If d.Type <> GaltaRio.Lib.DI_LibBAL.UI.Presentations.Map.ThemeType.Chart Then Exit Sub

			If lit.Checked = True Then
				If d.ExcludeAreaIDs.Contains(lit.Tag.ToString) Then d.ExcludeAreaIDs.Remove(lit.Tag.ToString)
			Else
				If Not d.ExcludeAreaIDs.Contains(lit.Tag.ToString) Then d.ExcludeAreaIDs.Add(lit.Tag.ToString)
			End If
		End If
	End Sub

	''' <summary>
	''' Chooses a preview picture by chart type; any other type yields an empty path, File.Exists is
	''' False and the current picture stays. The old image is disposed only after the new one is
	''' assigned, and any load error is swallowed, leaving the previous picture.
	''' </summary>
	Private Sub SetChartImage(ByVal _theme As GaltaRio.Lib.DI_LibBAL.UI.Presentations.Map.Theme)
		Dim sChartImagePath As String = String.Empty
		Try
			Select Case _theme.ChartType
				Case GaltaRio.Lib.DI_LibBAL.UI.Presentations.Map.ChartType.Column
					sChartImagePath = IO.Path.Combine(gsFldrCommonImages, "Map\Chart\Column.jpg")
				Case GaltaRio.Lib.DI_LibBAL.UI.Presentations.Map.ChartType.Line
					sChartImagePath = IO.Path.Combine(gsFldrCommonImages, "Map\Chart\Line.jpg")
				Case GaltaRio.Lib.DI_LibBAL.UI.Presentations.Map.ChartType.Pie
					sChartImagePath = IO.Path.Combine(gsFldrCommonImages, "Map\Chart\Pie.jpg")
				Case Else
					sChartImagePath = String.Empty
			End Select
			If IO.File.Exists(sChartImagePath) Then
				Dim oldImage As Drawing.Image = picBoxStep1Chart.Image
				picBoxStep1Chart.Image = Drawing.Image.FromFile(sChartImagePath)
				If Not IsNothing(oldImage) Then oldImage.Dispose()
			End If
		Catch ex As Exception
		End Try
	End Sub


	''' <summary>
	''' Code, not grouping, keeps the custom and auto pie-size buttons exclusive: checking one
	''' clears the other. PieAutoSize is written as the inverse of this button on both check and
	''' uncheck.
	''' </summary>
	Private Sub rdBtnPieCustomSize_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rdBtnPieCustomSize.CheckedChanged
		If Not IsNothing(mo_Map) Then
			Dim _theme As GaltaRio.Lib.DI_LibBAL.UI.Presentations.Map.Theme = mo_Map.Themes(cboTheme.SelectedIndex)
			cmbStep1PieSize.Enabled = rdBtnPieCustomSize.Checked
			nudPieAutoSizeFactor.Enabled = Not rdBtnPieCustomSize.Checked

			If rdBtnPieCustomSize.Checked Then
				rdBtnPieAutoSize.Checked = False
				If Not IsNothing(_theme) Then
					' A stored size is restored only when positive; setting Value raises the size
					' combo's ValueChanged handler, which writes it back into PieSize.
					If _theme.PieSize > 0 Then cmbStep1PieSize.Value = _theme.PieSize
				End If
			End If

			_theme.PieAutoSize = Not rdBtnPieCustomSize.Checked
		End If
	End Sub

	''' <summary>
	''' Acts only when auto becomes checked; on uncheck, the custom button's handler has already set
	''' PieAutoSize.
	''' </summary>
	Private Sub rdBtnPieAutoSize_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rdBtnPieAutoSize.CheckedChanged
		If IsNothing(mo_Map) Then Exit Sub
		If rdBtnPieAutoSize.Checked Then
			rdBtnPieCustomSize.Checked = False
			Dim _theme As GaltaRio.Lib.DI_LibBAL.UI.Presentations.Map.Theme = mo_Map.Themes(cboTheme.SelectedIndex)
			If Not IsNothing(_theme) Then
				_theme.PieAutoSize = rdBtnPieAutoSize.Checked
			End If
		End If
	End Sub

	Private Sub cmbStep1PieSize_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbStep1PieSize.ValueChanged
		If Not IsNothing(mo_Map) Then
			Dim _theme As GaltaRio.Lib.DI_LibBAL.UI.Presentations.Map.Theme = mo_Map.Themes(cboTheme.SelectedIndex)
			If Not IsNothing(_theme) Then
				' Runs on every value change, including the one made when the custom-size button
				' restores the stored size.
				_theme.PieSize = cmbStep1PieSize.Value.ToString
			End If
		End If
	End Sub

	Private Sub nudPieAutoSizeFactor_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles nudPieAutoSizeFactor.ValueChanged
		If Not IsNothing(mo_Map) Then
			Dim _theme As GaltaRio.Lib.DI_LibBAL.UI.Presentations.Map.Theme = mo_Map.Themes(cboTheme.SelectedIndex)
			' The factor is stored only while auto size is on, so changes made while custom size
			' is selected are not kept; conversion errors are ignored.
			If Not IsNothing(_theme) AndAlso _theme.PieAutoSize Then
				Try
					_theme.PieAutoSizeFactor = Convert.ToSingle(nudPieAutoSizeFactor.Value)
				Catch
				End Try
			End If
		End If
	End Sub

	''' <summary>
	''' Replaces the alpha of every subgroup fill colour while keeping its RGB; fill styles are ARGB
	''' integers held as strings. Percent maps to alpha as Value*255/100, e.g. 50 gives 127.5, which
	''' Convert.ToInt32 rounds to even, giving 128; 100 gives 255.
	''' </summary>
	Private Sub nudChartOpacity_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles nudChartOpacity.ValueChanged
		If Not IsNothing(mo_Map) Then
			Dim _theme As GaltaRio.Lib.DI_LibBAL.UI.Presentations.Map.Theme = mo_Map.Themes(cboTheme.SelectedIndex)
			If Not IsNothing(_theme) AndAlso _theme.Type = GaltaRio.Lib.DI_LibBAL.UI.Presentations.Map.ThemeType.Chart Then
				Try
					' to update opacity 
					Dim oldStyles() As String = _theme.SubgroupFillStyle
					Dim oldStyle As Color
					For iIndex As Integer = 0 To oldStyles.Length - 1
						oldStyle = Color.FromArgb(Int32.Parse(_theme.SubgroupFillStyle(iIndex)))
						' ToArgb's Integer is stored back into the String array by implicit
						' conversion.
						oldStyles(iIndex) = Color.FromArgb(Convert.ToInt32((nudChartOpacity.Value * 255 / 100)), oldStyle).ToArgb()
					Next
					_theme.SubgroupFillStyle = oldStyles
				Catch
				End Try
			End If
		End If
	End Sub

	''' <summary>
	''' The selected item is compared with the enum names of ChartSeriesType. Source shows the
	''' subgroup combo and lets its selection rebuild the chart; Time rebuilds it here through
	''' UpdateChartForMultipleSubgroups followed by SetChart.
	''' </summary>
	Private Sub cmbStep1ChartGroupBy_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbStep1ChartGroupBy.SelectedIndexChanged
		Dim d As GaltaRio.Lib.DI_LibBAL.UI.Presentations.Map.Theme = mo_Map.Themes(cboTheme.SelectedIndex)
		If cmbStep1ChartGroupBy.SelectedItem.ToString = System.Enum.GetName(GetType(GaltaRio.Lib.DI_LibBAL.UI.Presentations.Map.ChartSeriesType), GaltaRio.Lib.DI_LibBAL.UI.Presentations.Map.ChartSeriesType.Source) Then


			' set subgrops combo 
			lblStep1ChartSubgroups.Visible = True
			cmbStep1ChartSubgroups.Visible = True
			cmbStep1ChartSubgroups.Enabled = True


			' The combo is refilled each time Source is chosen, even when the series type is
			' already Source.
			cmbStep1ChartSubgroups.Items.Clear()
			' Only the theme's first indicator NId is used for the subgroup lookup.
			Dim sGIDNId As String = d.IndicatorNId(0)
			Dim slUnit As String = d.UnitNId.ToString
			Dim dtSubgroupVal As DataTable = mo_Map.GetSubgroupsNIDsBy_IndicatorUnit(sGIDNId, slUnit)
			'added subgroup

			For Each dr As DataRow In dtSubgroupVal.Rows
				' Rows with an empty Subgroup_Val are left out of the combo.
				If Not String.IsNullOrEmpty(CStr(dr.Item("Subgroup_Val"))) Then cmbStep1ChartSubgroups.Items.Add(dr.Item("Subgroup_Val"))
			Next

			cmbStep1ChartSubgroups.Focus()

			' Selecting an item raises cmbStep1ChartSubgroups_SelectedIndexChanged, which
			' rebuilds the chart and sets the series type to Source.
			If cmbStep1ChartSubgroups.Items.Count > 0 Then cmbStep1ChartSubgroups.SelectedItem = mo_Map.GetSubgroupNameUsedInChartTheme(d)

		ElseIf cmbStep1ChartGroupBy.SelectedItem.ToString = System.Enum.GetName(GetType(GaltaRio.Lib.DI_LibBAL.UI.Presentations.Map.ChartSeriesType), GaltaRio.Lib.DI_LibBAL.UI.Presentations.Map.ChartSeriesType.Time) Then
			If d.ChartSeriestype <> GaltaRio.Lib.DI_LibBAL.UI.Presentations.Map.ChartSeriesType.Time Then		'update only when it is changed
				d.ChartSeriestype = GaltaRio.Lib.DI_LibBAL.UI.Presentations.Map.ChartSeriesType.Time
				lblStep1ChartSubgroups.Visible = False
				cmbStep1ChartSubgroups.Visible = False
				mo_Map.UpdateChartForMultipleSubgroups(d)
				SetChart(d)
			End If

		End If
	End Sub

	''' <summary>
	''' A line chart keeps at least two time periods. When an item is unchecked, the count of
	''' periods still True includes that item, because the theme has not been updated yet: with 3
	''' the uncheck is stored, leaving 2; with 2 the item is re-checked. That re-check raises this
	''' handler again, which takes the Else branch and stores True.
	''' </summary>
	Private Sub ListStep1TimeSeries_ItemChecked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ItemCheckedEventArgs) Handles rtlListStep1TimeSeries.ItemChecked
		Dim d As GaltaRio.Lib.DI_LibBAL.UI.Presentations.Map.Theme = mo_Map.Themes(cboTheme.SelectedIndex)

		Dim iCount As Int16 = 0

		'Current type is line chart
		If d.ChartType = GaltaRio.Lib.DI_LibBAL.UI.Presentations.Map.ChartType.Line And e.Item.Checked = False Then
			Dim sPeriod As String
			For Each sPeriod In d.ChartTimePeriods.Keys
				If d.ChartTimePeriods(sPeriod) Then iCount += 1
			Next
			If (iCount > 2) Then
				d.ChartTimePeriods.Item(e.Item.Text) = False
			Else
				e.Item.Checked = True
			End If
		Else
			d.ChartTimePeriods.Item(e.Item.Text) = e.Item.Checked
		End If
	End Sub

	''' <summary>
	''' Looks up the NId of the selected subgroup value with DataTable.Select, passing the text
	''' through DICommon.RemoveQuotes before quoting it in the filter. Only the first matching row
	''' is used; if nothing matches, the index error is swallowed and the theme is left unchanged.
	''' </summary>
	Private Sub cmbStep1ChartSubgroups_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbStep1ChartSubgroups.SelectedIndexChanged
		Dim d As GaltaRio.Lib.DI_LibBAL.UI.Presentations.Map.Theme = mo_Map.Themes(cboTheme.SelectedIndex)

		Try
			Dim rows() As DataRow = mo_Map.DIDataView.SubgroupVals.Select("Subgroup_Val = '" & Global.GaltaRio.Lib.DI_LibBAL.Utility.DICommon.RemoveQuotes(cmbStep1ChartSubgroups.SelectedItem.ToString) & "'")
			mo_Map.UpdateChartForMultipleSource(rows(0).Item("Subgroup_Val_NId").ToString, d)
			d.ChartSeriestype = GaltaRio.Lib.DI_LibBAL.UI.Presentations.Map.ChartSeriesType.Source
			SetChart(d)
		Catch
		End Try
	End Sub

	''' <summary>
	''' MRD is not allowed for line charts: the check is reverted and time series is selected
	''' instead. Unchecking re-enters this handler, which writes False again.
	''' </summary>
	Private Sub rdbStep1ChartMRD_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rdbStep1ChartMRD.CheckedChanged
		Dim d As GaltaRio.Lib.DI_LibBAL.UI.Presentations.Map.Theme = mo_Map.Themes(cboTheme.SelectedIndex)
		d.DisplayChartMRD = rdbStep1ChartMRD.Checked

		If rdbStep1ChartMRD.Checked And d.ChartType = GaltaRio.Lib.DI_LibBAL.UI.Presentations.Map.ChartType.Line Then
			rdbStep1ChartMRD.Checked = False
			rdbStep1ChartTimeSeries.Checked = True
			d.DisplayChartMRD = False
		End If

	End Sub

	''' <summary>
	''' The time-series list follows this button for every chart type, and the column-only axis and
	''' gap controls follow it for column charts. Errors from the theme lookup are swallowed after
	''' the list state has been set.
	''' </summary>
	Private Sub rdbStep1ChartTimeSeries_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rdbStep1ChartTimeSeries.CheckedChanged
		rtlListStep1TimeSeries.Enabled = rdbStep1ChartTimeSeries.Checked
		Try
			Dim d As GaltaRio.Lib.DI_LibBAL.UI.Presentations.Map.Theme = mo_Map.Themes(cboTheme.SelectedIndex)
			If d.ChartType = GaltaRio.Lib.DI_LibBAL.UI.Presentations.Map.ChartType.Column Then
				chkStep1ChartShowAxis.Enabled = rdbStep1ChartTimeSeries.Checked
				cmbStep1ChartColumnGap.Enabled = rdbStep1ChartTimeSeries.Checked
			End If
		Catch

		End Try
	End Sub

	Private Sub chkStep1ChartShowAxis_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkStep1ChartShowAxis.CheckedChanged
		If Not IsNothing(mo_Map) Then
			Dim d As GaltaRio.Lib.DI_LibBAL.UI.Presentations.Map.Theme = mo_Map.Themes(cboTheme.SelectedIndex)
			' Axis display and line thickness (below) are ignored for pie charts, while the column
			' gap only applies to column charts.
			If d.ChartType <> GaltaRio.Lib.DI_LibBAL.UI.Presentations.Map.ChartType.Pie Then d.ShowChartAxis = chkStep1ChartShowAxis.Checked
		End If
	End Sub

	Private Sub cmbStep1ChartColumnGap_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbStep1ChartColumnGap.ValueChanged
		Dim d As GaltaRio.Lib.DI_LibBAL.UI.Presentations.Map.Theme = mo_Map.Themes(cboTheme.SelectedIndex)
		If d.ChartType = GaltaRio.Lib.DI_LibBAL.UI.Presentations.Map.ChartType.Column Then d.ColumnsGap = Convert.ToInt32(cmbStep1ChartColumnGap.Value)
	End Sub


	Private Sub cmbChartLineThickness_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbChartLineThickness.ValueChanged

		If Not IsNothing(mo_Map) Then
			Dim d As GaltaRio.Lib.DI_LibBAL.UI.Presentations.Map.Theme = mo_Map.Themes(cboTheme.SelectedIndex)
			If d.ChartType <> GaltaRio.Lib.DI_LibBAL.UI.Presentations.Map.ChartType.Pie Then d.ChartLineThickness = Convert.ToInt32(cmbChartLineThickness.Value)
		End If
	End Sub

	Private Sub cmbChartRoundDecimals_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbChartRoundDecimals.ValueChanged
		If Not IsNothing(mo_Map) Then
			Dim d As GaltaRio.Lib.DI_LibBAL.UI.Presentations.Map.Theme = mo_Map.Themes(cboTheme.SelectedIndex)
			' Stored for whichever theme is selected, with no check on theme or chart type.
			d.RoundDecimals = Convert.ToInt32(cmbChartRoundDecimals.Value)
		End If
	End Sub

	''' <summary>
	''' Opens the label editor on the theme's data-label settings. The result replaces them only on
	''' OK, so Cancel leaves them untouched, and Nothing settings open no dialog; the axis-label
	''' button below works the same way.
	''' </summary>
	Private Sub btnChartDataLabelEdit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnChartDataLabelEdit.Click
		Try
			Dim d As GaltaRio.Lib.DI_LibBAL.UI.Presentations.Map.Theme = mo_Map.Themes(cboTheme.SelectedIndex)

			If d.Type <> GaltaRio.Lib.DI_LibBAL.UI.Presentations.Map.ThemeType.Chart Then Exit Sub

			If Not IsNothing(d.ChartDataLabelSettings) Then
				Dim frmMapCLabel As New frmMapChartLabel(d.ChartDataLabelSettings)
				If frmMapCLabel.ShowDialog = Windows.Forms.DialogResult.OK Then
					d.ChartDataLabelSettings = frmMapCLabel.GetLabelSetting()
				End If
			End If
		Catch
		End Try
	End Sub

	Private Sub btnChartAxisLabelEdit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnChartAxisLabelEdit.Click
		Try
			Dim d As GaltaRio.Lib.DI_LibBAL.UI.Presentations.Map.Theme = mo_Map.Themes(cboTheme.SelectedIndex)

			If d.Type <> GaltaRio.Lib.DI_LibBAL.UI.Presentations.Map.ThemeType.Chart Then Exit Sub

			If Not IsNothing(d.ChartAxisLabelSettings) Then
				Dim frmMapCLabel As New frmMapChartLabel(d.ChartAxisLabelSettings)
				If frmMapCLabel.ShowDialog = Windows.Forms.DialogResult.OK Then
					d.ChartAxisLabelSettings = frmMapCLabel.GetLabelSetting()
				End If
			End If
		Catch
		End Try
	End Sub

#Region "Step 2 - Presentation Properties"

	''' <summary>
	''' Loads the text boxes from mo_Map. In view mode, when there is no template name, it applies
	''' None.xml from the Format folder if that file exists. It then fills the font list and sets
	''' the toolbar from the title's font template, which assumes TemplateStyle is set by this
	''' point.
	''' </summary>
	Private Sub InitializeStep2()

		'Set Title SubTitle and Disclaimer control values from mo_map property
		txtTitle.Text = mo_Map.Title
		txtSubtitle.Text = mo_Map.Subtitle
		txtDisclaimer.Text = mo_Map.Disclaimer

		'Added in view mode only
		If _WizardMode = GaltaRio.Lib.DI_LibBAL.UI.Presentations.Presentation.WizardMode.ViewMode Then
			If String.IsNullOrEmpty(mo_Map.TemplateStyleName) Then
				'load preferences xml 'None.pres'
				If IO.File.Exists(IO.Path.Combine(gsFldrStock & "Format", "None.xml")) Then
					mo_Map.TemplateStyle = GaltaRio.Lib.DI_LibBAL.UI.Presentations.Common.StyleTemplate.LoadStyleTemplate(IO.Path.Combine((gsFldrStock & "Format"), "None.xml"))
					mo_Map.TemplateStyleName = "None"
					SetStyleTemplate(mo_Map.TemplateStyle)
				End If
			End If
		End If

		'Set list of Fonts Items in listview
		SetFontItems()

		'Set selected font in front end with values from XML
		Dim fs As GaltaRio.Lib.DI_LibBAL.UI.Presentations.Common.FontSetting = Me.mo_Map.TemplateStyle.TitleSetting.FontTemplate
		Me.ToolBarFormatControl1.FontName = fs.FontName
		Me.ToolBarFormatControl1.FontSize = Convert.ToSingle(fs.FontSize)
		Me.ToolBarFormatControl1.FontStyle = fs.FontStyle

		Me.ToolBarFormatControl1.DisableFormattingButton(GaltaRio.UC.DI_UCToolbarFormatControl.ToolBarFormatControl.FormatButtonType.NotuseinTab_4)
		Me.ToolBarFormatControl1.DisableFormattingButton(GaltaRio.UC.DI_UCToolbarFormatControl.ToolBarFormatControl.FormatButtonType.NotuseinTab_5)
		Me.ToolBarFormatControl1.DisableFormattingButton(GaltaRio.UC.DI_UCToolbarFormatControl.ToolBarFormatControl.FormatButtonType.NotuseinTab_3)
		Me.ToolBarFormatControl1.DisableFormattingButton(GaltaRio.UC.DI_UCToolbarFormatControl.ToolBarFormatControl.FormatButtonType.NotuseinTab_2)
		Me.ToolBarFormatControl1.DisableFormattingButton(GaltaRio.UC.DI_UCToolbarFormatControl.ToolBarFormatControl.FormatButtonType.NotuseinTab_1)
		fs = Nothing

		lblFontForeColor.BackColor = Color.Black

           'checked Footenote and scale 
           chkFootnote.Checked = mo_Map.Footnote
           chkScale.Checked = mo_Map.Scale
	End Sub

	''' <summary>
	''' Title, subtitle and disclaimer reach mo_Map only on LostFocus, so text still being typed in
	''' the box is not yet in the map.
	''' </summary>
	Private Sub txtTitle_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtTitle.LostFocus
		If Not IsNothing(mo_Map) Then mo_Map.Title = txtTitle.Text
	End Sub

	Private Sub txtSubtitle_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtSubtitle.LostFocus
		If Not IsNothing(mo_Map) Then mo_Map.Subtitle = txtSubtitle.Text
	End Sub

	Private Sub txtDisclaimer_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtDisclaimer.LostFocus
		If Not IsNothing(mo_Map) Then mo_Map.Disclaimer = txtDisclaimer.Text
	End Sub

	''' <summary>
	''' In popup mode, reselecting the map's current template keeps the in-memory TemplateStyle
	''' instead of reloading it. Otherwise the XML is loaded only when the name differs, ignoring
	''' case, and a failed load leaves the map unchanged. Selecting the first font item raises
	''' lvFontItem_SelectedIndexChanged, which applies its settings.
	''' </summary>
	Private Sub cmbFontTemplate_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbFontTemplate.SelectedIndexChanged
		Dim styletemp As GaltaRio.Lib.DI_LibBAL.UI.Presentations.Common.StyleTemplate

		If PopupMode And cmbFontTemplate.SelectedIndex = cmbFontTemplate.Items.IndexOf(mo_Map.TemplateStyleName) Then
			styletemp = mo_Map.TemplateStyle
		Else
			If mo_Map.TemplateStyleName.ToLower <> cmbFontTemplate.Text.ToLower Then
				'load xml presentation 
				styletemp = GaltaRio.Lib.DI_LibBAL.UI.Presentations.Common.StyleTemplate.LoadStyleTemplate(IO.Path.Combine((gsFldrStock & "Format"), cmbFontTemplate.Text & ".xml"))

				If Not IsNothing(styletemp) Then

					'set StyleTemplate 
					mo_Map.TemplateStyle = styletemp
					mo_Map.TemplateStyleName = cmbFontTemplate.Text
					SetStyleTemplate(styletemp)

				End If
			End If
		End If

		If lvFontItem.SelectedItems.Count = 0 Then
			If lvFontItem.Items.Count > 0 Then lvFontItem.Items(0).Selected = True
		Else
			SetFontSettings(lvFontItem.SelectedItems(0).Index)
		End If
	End Sub


	Private Sub btnFontNew_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnFontNew.Click
		SetNewFont()
	End Sub

	''' <summary>
	''' Asks for a name, prefilled with the localized NEW string. An empty name does nothing and
	''' returns False; an existing file shows message E32 and saves nothing. Otherwise it saves the
	''' current TemplateStyle under that name, refreshes the list and selects it. Because SavePref
	''' has already set TemplateStyleName, the combo's handler does not reload the file.
	''' </summary>
	Private Function SetNewFont() As Boolean
		Dim frm As New frmGetFileName
		With frm
			.CaptionVariable = "TEMPLATE"
			.sFileName = GetLngStringValue(GetLanguageFile(), "NEW")
			.ShowDialog()
			If .sFileName <> "" Then
				If IO.File.Exists(gsFldrStock & "Format\" & .sFileName & ".xml") Then
					MessageBoxControl.ShowMsg(DIMessage.E32, 4, 1, True)
				Else
					SavePref(.sFileName)
					SetFontItems()     'refresh 
					cmbFontTemplate.Text = .sFileName
					SetNewFont = True
				End If
			End If
			.Dispose()
		End With

	End Function


	''' <summary>
	''' Save and Save As both overwrite the file of the selected template, and need a selected item.
	''' </summary>
	Private Sub btnFontSave_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnFontSave.Click, btnFormatSaveAs.Click
		If String.IsNullOrEmpty(CStr(cmbFontTemplate.SelectedItem)) Then
			cmbFontTemplate.Focus()
			Exit Sub
		End If

		SavePref(cmbFontTemplate.Text)

	End Sub

	''' <summary>
	''' An empty name is saved as None.xml without changing TemplateStyleName; any other name
	''' becomes the map's current template name. An existing file is deleted first, and a failed
	''' delete is ignored before the save is still attempted.
	''' </summary>
	Private Sub SavePref(ByVal FileName As String)
		Dim sFolder As String = IO.Path.Combine(gsFldrStock, "Format")
		If String.IsNullOrEmpty(FileName) Then
			FileName = "None"
		Else
			mo_Map.TemplateStyleName = FileName
		End If

		'Delete XML File if it already exist
		Try
			If IO.File.Exists(sFolder & "\" & FileName & ".xml") Then
				IO.File.Delete(sFolder & "\" & FileName & ".xml")
			End If
		Catch
		End Try

		'Save current profile with name
		mo_Map.TemplateStyle.SaveStyleTemplate(IO.Path.Combine(sFolder, FileName & ".xml"), mo_Map.TemplateStyle)

	End Sub

	''' <summary>
	''' The file and its combo entry are removed only if the file exists. Clearing the map's
	''' template name when it matches makes a later selection reload from file, while TemplateStyle
	''' itself is kept.
	''' </summary>
	Private Sub btnFontDelete_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnFontDelete.Click
		Dim sFileName As String = cmbFontTemplate.Text & ".xml"
		Dim sFolderName As String = gsFldrStock & "Format"

		'Delete XML File if it already exist
		Try
			If IO.File.Exists(sFolderName & "\" & sFileName) Then
				IO.File.Delete(sFolderName & "\" & sFileName)
				If mo_Map.TemplateStyleName = cmbFontTemplate.Text Then mo_Map.TemplateStyleName = String.Empty
				cmbFontTemplate.Items.RemoveAt(cmbFontTemplate.SelectedIndex)
			End If
		Catch
		End Try
	End Sub

	Private Sub lvFontItem_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lvFontItem.SelectedIndexChanged
		If lvFontItem.SelectedItems.Count = 0 Then Exit Sub
		' Handlers that check mb_SupressChangeEvent see it as True while SetFontSettings fills the
		' controls from the selected item.
		mb_SupressChangeEvent = True
		SetFontSettings(lvFontItem.SelectedItems(0).Index)
		mb_SupressChangeEvent = False
	End Sub

#End Region

End Class
