' Drives the font and style step of the map form. SetFontItems fills the style template combo and
' a list of six text items: title, subtitle, disclaimer, legend title, legend body and theme
' label. Choosing an item calls SetFontSettings, which loads that item's template font into the
' shared toolbar format control while mb_SupressChangeEvent blocks write-back. The toolbar's font
' and color events then write the edited values into mo_Map.TemplateStyle and, for the legend and
' label items, into the map's themes and layers. SetStyleTemplate pushes a whole style template
' onto themes and layers, and ResetMapActionButton matches the toolbar check states and the map
' cursor to meMapAction.
#Region " Imports directives "

Imports System.IO
Imports System.Xml
Imports System.Data.OleDb
Imports GaltaRio.Lib.DI_LibBAL.UI
Imports GaltaRio.Lib.DI_LibBAL.UI.Presentations.Map
Imports DI_LibExcel

#End Region ' Imports directives

Partial Public Class frmMap
	Inherits GaltaRio.UC.DI_UCRTLControl.RTLForm

#Region " Fields region "

#End Region ' Fields region

#Region " Controls region "

#End Region ' Controls region

	''' <summary>
	''' ItemIndex is the list position 0 to 5 set up by SetFontItems. For 0 to 2 it shows the
	''' matching title, subtitle or disclaimer panel, places pnlStep2FormatInner 10 pixels below
	''' that panel's bottom, and forces the toolbar color to black. For 3 to 5 it takes the color
	''' from the template's ForeColor. The second Select reads lvFontItem.SelectedItems(0), so an
	''' item must be selected before this is called.
	''' </summary>
	Private Sub SetFontSettings(ByVal ItemIndex As Integer)

		' The legend options panel is hidden for every item, and only case 4 shows it again.
		pnlStep2LegendOptions.Visible = False
		' Assigning toolbar properties below can raise FontChanged, FontSizeChanged or
		' FontStyleChanged, and FontSettingChanged ignores them while this flag is True. This
		' keeps loading a font from being written straight back into the template.
		mb_SupressChangeEvent = True


		Select Case ItemIndex
			Case 0
				Dim FontSet As Presentations.Common.FontSetting
				FontSet = mo_Map.TemplateStyle.TitleSetting.FontTemplate
				pnlStep2Title.Visible = True
				pnlStep2SubTitle.Visible = False
				pnlStep2Disclaimer.Visible = False
				pnlStep2FormatInner.Top = pnlStep2Title.Bottom + 10

				ToolBarFormatControl1.FontName = FontSet.FontName
				ToolBarFormatControl1.FontSize = FontSet.FontSize
				ToolBarFormatControl1.FontStyle = FontSet.FontStyle
				ToolBarFormatControl1.FontColor = Color.Black
			Case 1
				Dim FontSet As Presentations.Common.FontSetting
				FontSet = mo_Map.TemplateStyle.SubTitleSetting.FontTemplate

				pnlStep2Title.Visible = False
				pnlStep2SubTitle.Visible = True
				pnlStep2Disclaimer.Visible = False
				pnlStep2FormatInner.Top = pnlStep2SubTitle.Bottom + 10

				ToolBarFormatControl1.FontName = FontSet.FontName
				ToolBarFormatControl1.FontSize = FontSet.FontSize
				ToolBarFormatControl1.FontStyle = FontSet.FontStyle
				ToolBarFormatControl1.FontColor = Color.Black

			Case 2
				Dim FontSet As Presentations.Common.FontSetting
				FontSet = mo_Map.TemplateStyle.DisclaimerFont.FontTemplate

				pnlStep2Title.Visible = False
				pnlStep2SubTitle.Visible = False
				pnlStep2Disclaimer.Visible = True
				pnlStep2FormatInner.Top = pnlStep2Disclaimer.Bottom + 10

				ToolBarFormatControl1.FontName = FontSet.FontName
				ToolBarFormatControl1.FontSize = FontSet.FontSize
				ToolBarFormatControl1.FontStyle = FontSet.FontStyle
				ToolBarFormatControl1.FontColor = Color.Black

			Case 3
				Dim FontSet As Presentations.Common.FontSetting
				Dim ActiveTheme As Theme = mo_Map.Themes.GetActiveTheme()
				If IsNothing(ActiveTheme) Then
					ActiveTheme = New Theme()
				End If

				FontSet = mo_Map.TemplateStyle.LegendTitle.FontTemplate

				ToolBarFormatControl1.FontName = FontSet.FontName
				ToolBarFormatControl1.FontSize = FontSet.FontSize
				ToolBarFormatControl1.FontStyle = FontSet.FontStyle
				ToolBarFormatControl1.FontColor = FontSet.ForeColor

			Case 4
				Dim FontSet As Presentations.Common.FontSetting
				Dim ActiveTheme As Theme = mo_Map.Themes.GetActiveTheme()
				If IsNothing(ActiveTheme) Then
					ActiveTheme = New Theme()
				End If

				FontSet = mo_Map.TemplateStyle.Legends.FontTemplate
				pnlStep2LegendOptions.Visible = True
				' The legend checkbox handlers do not check mb_SupressChangeEvent. If a checked
				' state changes here, they still run and store the value back into Legends,
				' applying the rule that keeps caption or range on.
				chkShowLegendCaption.Checked = mo_Map.TemplateStyle.Legends.ShowCaption
				chkShowLegendRange.Checked = mo_Map.TemplateStyle.Legends.ShowRange
				chkShowMissingLegend.Checked = mo_Map.TemplateStyle.Legends.ShowMissingLegend

				ToolBarFormatControl1.FontName = FontSet.FontName
				ToolBarFormatControl1.FontSize = FontSet.FontSize
				ToolBarFormatControl1.FontStyle = FontSet.FontStyle
				ToolBarFormatControl1.FontColor = FontSet.ForeColor

			Case 5
				Dim FontSet As Presentations.Common.FontSetting
				Dim ActiveTheme As Theme = mo_Map.Themes.GetActiveTheme()
				If IsNothing(ActiveTheme) Then
					ActiveTheme = New Theme()
				End If
				FontSet = mo_Map.TemplateStyle.LabelFontSetting.FontTemplate

				ToolBarFormatControl1.FontName = FontSet.FontName
				ToolBarFormatControl1.FontSize = FontSet.FontSize
				ToolBarFormatControl1.FontStyle = FontSet.FontStyle
				ToolBarFormatControl1.FontColor = FontSet.ForeColor

		End Select

		mb_SupressChangeEvent = False

		' The preview shows the caption of the selected list item, which is the localized text
		' from SetFontItems.
		ToolBarFormatControl1.PreviewText = lvFontItem.SelectedItems(0).Text

		'Enable or disabled tool bar formatting control buttons
		Select Case lvFontItem.SelectedItems(0).Index
			' Title, subtitle and disclaimer always use black, so the color label is hidden and
			' the toolbar's ForeColor button is disabled.
			Case 0, 1, 2
				'For Legend Font Color minipictureBox black is assigned in simple color combo box
				lblFontForeColor.BackColor = Color.Black
				'Legend Font Color controls should be disabled
				lblFontColor.Visible = False
				lblFontForeColor.Visible = False
				ToolBarFormatControl1.DisableFormattingButton( _
					UC.DI_UCToolbarFormatControl.ToolBarFormatControl.FormatButtonType.ForeColor)
			' The first Select does not touch the title, subtitle and disclaimer panels for
			' indices 3 to 5, so they are hidden here. Otherwise the panel from the previous
			' selection would stay visible.
			Case 3, 4, 5
				lblFontForeColor.Enabled = True
				'Legend Font Color controls should be enabled
				lblFontColor.Visible = True
				lblFontForeColor.Visible = True
				pnlStep2Title.Visible = False
				pnlStep2SubTitle.Visible = False
				pnlStep2Disclaimer.Visible = False
				ToolBarFormatControl1.EnableFormattingButton( _
					UC.DI_UCToolbarFormatControl.ToolBarFormatControl.FormatButtonType.ForeColor)
		End Select

	End Sub

	''' <summary>
	''' Maps a single FontStyle value to 0 to 4. A combined style such as Bold Or Italic matches no
	''' case, and the function then returns Integer's default of 0, the same as Regular.
	''' </summary>
	Private Function GetIndexFromFontStyle(ByVal fontStyle As FontStyle) As Integer
		Select Case fontStyle
			Case FontStyle.Regular
				Return 0
			Case FontStyle.Bold
				Return 1
			Case FontStyle.Italic
				Return 2
			Case FontStyle.Underline
				Return 3
			Case FontStyle.Strikeout
				Return 4
		End Select
	End Function

	''' <summary>
	''' One handler serves the toolbar's font name, size and style events. It rebuilds a Font from
	''' the toolbar's three values and stores it in the template setting of the selected list item,
	''' and also in themes and layers for the legend and label items.
	''' </summary>
	Private Sub FontSettingChanged() Handles ToolBarFormatControl1.FontChanged, _
		ToolBarFormatControl1.FontSizeChanged, _
		ToolBarFormatControl1.FontStyleChanged

		' Returns with no selection, before mb_FormLoad is set, or while SetFontSettings is
		' loading values. Or evaluates all three conditions, and none of them can throw.
		If lvFontItem.SelectedItems.Count = 0 Or _
			mb_FormLoad = False Or _
			mb_SupressChangeEvent = True Then
			Return
		End If

		' Any exception is swallowed. The Font is built before any assignment, so a failed
		' construction leaves the map and template unchanged.
		Try

			' The same Font instance is assigned to every theme and layer below. The template
			' keeps only its name, size and style.
			Dim oNewFont As New Font(ToolBarFormatControl1.FontName, _
				ToolBarFormatControl1.FontSize, ToolBarFormatControl1.FontStyle)

			Select Case lvFontItem.SelectedItems(0).Index
				Case 0 'Title
					mo_Map.TemplateStyle.TitleSetting.FontTemplate.FontName = oNewFont.Name
					mo_Map.TemplateStyle.TitleSetting.FontTemplate.FontSize = _
						oNewFont.Size
					mo_Map.TemplateStyle.TitleSetting.FontTemplate.FontStyle = _
						oNewFont.Style
				Case 1 'Subtitle
					mo_Map.TemplateStyle.SubTitleSetting.FontTemplate.FontName = oNewFont.Name
					mo_Map.TemplateStyle.SubTitleSetting.FontTemplate.FontSize = _
						oNewFont.Size
					mo_Map.TemplateStyle.SubTitleSetting.FontTemplate.FontStyle = _
						oNewFont.Style
				Case 2 'Disclaimer
					mo_Map.TemplateStyle.DisclaimerFont.FontTemplate.FontName = oNewFont.Name
					mo_Map.TemplateStyle.DisclaimerFont.FontTemplate.FontSize = _
						oNewFont.Size
					mo_Map.TemplateStyle.DisclaimerFont.FontTemplate.FontStyle = _
						oNewFont.Style
				Case 3 'Legend Title
					' Only Standard and Range themes receive the legend title font; themes of
					' other types keep theirs, while the template is always updated.
					For Each ActiveTheme As Theme In mo_Map.Themes
						Select Case ActiveTheme.Type
							Case GaltaRio.Lib.DI_LibBAL.UI.Presentations.Map.ThemeType.Standard, _
								GaltaRio.Lib.DI_LibBAL.UI.Presentations.Map.ThemeType.Range
								ActiveTheme.LegendFont = oNewFont
						End Select
					Next
					mo_Map.TemplateStyle.LegendTitle.FontTemplate.FontName = oNewFont.Name
					mo_Map.TemplateStyle.LegendTitle.FontTemplate.FontSize = _
						oNewFont.Size
					mo_Map.TemplateStyle.LegendTitle.FontTemplate.FontStyle = _
						oNewFont.Style
				Case 4 'Legend Body
					For Each ActiveTheme As Theme In mo_Map.Themes
						Select Case ActiveTheme.Type
							Case GaltaRio.Lib.DI_LibBAL.UI.Presentations.Map.ThemeType.Standard, _
								GaltaRio.Lib.DI_LibBAL.UI.Presentations.Map.ThemeType.Range
								ActiveTheme.LegendBodyFont = oNewFont
						End Select
					Next
					mo_Map.TemplateStyle.Legends.FontTemplate.FontName = oNewFont.Name
					mo_Map.TemplateStyle.Legends.FontTemplate.FontSize = _
						oNewFont.Size
					mo_Map.TemplateStyle.Legends.FontTemplate.FontStyle = _
						oNewFont.Style
				' Theme label item: Standard themes get LabelFont, and layers of the six
				' label-bearing shape types get the same font.
				Case 5
					For Each ActiveTheme As Theme In mo_Map.Themes
						If ActiveTheme.Type = GaltaRio.Lib.DI_LibBAL.UI.Presentations.Map.ThemeType.Standard Then
							ActiveTheme.LabelFont = oNewFont
						End If

						' The layer loop sits inside the theme loop, so each matching layer is
						' assigned once per theme, always with the same font. With no themes,
						' layers are not touched.
						For Each oLayer As Presentations.Map.Layer In mo_Map.Layers
							Select Case oLayer.LayerType
								Case Presentations.Map.ShapeType.AdminArea, Presentations.Map.ShapeType.Country, _
									Presentations.Map.ShapeType.Point, Presentations.Map.ShapeType.Polyline, _
									Presentations.Map.ShapeType.Region, Presentations.Map.ShapeType.StarChart
									oLayer.LabelFont = oNewFont
							End Select
						Next
					Next
					mo_Map.TemplateStyle.LabelFontSetting.FontTemplate.FontName = oNewFont.Name
					mo_Map.TemplateStyle.LabelFontSetting.FontTemplate.FontSize = _
						oNewFont.Size
					mo_Map.TemplateStyle.LabelFontSetting.FontTemplate.FontStyle = _
						oNewFont.Style
			End Select
		Catch ex As Exception
			' Do nothing- most of the time this eception is cause because the form is not loaded conpletely
		End Try
	End Sub

	''' <summary>
	''' Writes the toolbar color into the legend title, legend body or label settings. Unlike
	''' FontSettingChanged it does not check mb_FormLoad or mb_SupressChangeEvent.
	''' </summary>
	Private Sub FontForeColor_Changed() Handles ToolBarFormatControl1.FontColorChanged

		If lvFontItem.SelectedItems.Count = 0 Then
			Return
		End If

		Dim clr As Color = ToolBarFormatControl1.FontColor

		' Subtracting 3 maps items 3, 4 and 5 to cases 0, 1 and 2. For example, legend body at
		' index 4 becomes case 1. Items 0 to 2 give negative values that match no case, so their
		' colors are never stored here.
		Select Case lvFontItem.SelectedItems(0).Index - 3
			Case 0 'Legend Title
				For Each ActiveTheme As Theme In mo_Map.Themes
					' Legend colors go to every theme whatever its type, while legend fonts are
					' limited to Standard and Range themes.
					ActiveTheme.LegendColor = clr
				Next
				mo_Map.TemplateStyle.LegendTitle.FontTemplate.ForeColor = clr
			Case 1 'Legend Body
				For Each ActiveTheme As Theme In mo_Map.Themes
					ActiveTheme.LegendBodyColor = clr
				Next
				mo_Map.TemplateStyle.Legends.FontTemplate.ForeColor = clr

			Case 2 'Theme Label
				For Each ActiveTheme As Theme In mo_Map.Themes
					If ActiveTheme.Type = GaltaRio.Lib.DI_LibBAL.UI.Presentations.Map.ThemeType.Standard Then
						ActiveTheme.LabelColor = clr
					End If

					' As in the font handler, layers are updated inside the theme loop, so a map
					' with no themes leaves layer label colors unchanged.
					For Each oLayer As Presentations.Map.Layer In mo_Map.Layers
						Select Case oLayer.LayerType
							Case Presentations.Map.ShapeType.AdminArea, Presentations.Map.ShapeType.Country, _
								Presentations.Map.ShapeType.Point, Presentations.Map.ShapeType.Polyline, _
								Presentations.Map.ShapeType.Region, Presentations.Map.ShapeType.StarChart
								oLayer.LabelColor = clr
						End Select
					Next
				Next
				mo_Map.TemplateStyle.LabelFontSetting.FontTemplate.ForeColor = clr
		End Select

	End Sub

	''' <summary>
	''' Builds the style template combo from the XML files in the stock Format folder and fills
	''' lvFontItem with the six localized item captions.
	''' </summary>
	Private Sub SetFontItems()

		' Set Language File
		Dim oXmlDoc As XmlDocument = [Global].GetLanguageFile

		cmbFontTemplate.Items.Clear()

		' Set filenames of style templates into Combobox
		Dim ar() As String = IO.Directory.GetFiles([Global].gsFldrStock + "Format", "*.xml")
		For i As Integer = 0 To ar.Length - 1
			' The expression parses as (name = "none") = False. It drops a template file named
			' None in any letter case; for example, NONE.xml is left out.
			If System.IO.Path.GetFileNameWithoutExtension(ar(i)).ToLower = "None".ToLower = False Then
				cmbFontTemplate.Items.Add(System.IO.Path.GetFileNameWithoutExtension(ar(i)))
			End If
		Next

		' Select Style template
		If String.IsNullOrEmpty(mo_Map.TemplateStyleName) = False Then
			' IndexOf returns -1 when the stored template name has no matching file, and a
			' SelectedIndex of -1 leaves the combo with no selection.
			cmbFontTemplate.SelectedIndex = cmbFontTemplate.Items.IndexOf(mo_Map.TemplateStyleName)
		End If

		lvFontItem.View = View.Details
		lvFontItem.HideSelection = False
		lvFontItem.Columns.Clear()
		' A single column, sized 5 pixels narrower than the list, holds the item captions.
		lvFontItem.Columns.Add([Global].GetLngStringValue(oXmlDoc, "ITEM"), lvFontItem.Width - 5, HorizontalAlignment.Left) ' "Item"

		' The order of these six entries fixes indices 0 to 5, which SetFontSettings,
		' FontSettingChanged and FontForeColor_Changed rely on. Reordering them would send edits
		' to the wrong setting.
		With lvFontItem.Items
			.Clear()
			.Add([Global].GetLngStringValue(oXmlDoc, "TITLE")) '"Title"
			.Add([Global].GetLngStringValue(oXmlDoc, "SUBTITLE")) '"Subtitle"
			.Add([Global].GetLngStringValue(oXmlDoc, "DISCLAIMER"))
			.Add([Global].GetLngStringValue(oXmlDoc, "LEGEND")) '"Legend"
			.Add([Global].GetLngStringValue(oXmlDoc, "LEGENDBODY")) '"Legend Body"
			.Add([Global].GetLngStringValue(oXmlDoc, "THEMELABEL"))
		End With

		oXmlDoc = Nothing

	End Sub

	''' <summary>
	''' The checkbox state goes straight into the map's Footnote flag.
	''' </summary>
	Private Sub chkFootnote_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkFootnote.CheckedChanged
		mo_Map.Footnote = chkFootnote.Checked
	End Sub

	Private Sub chkScale_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkScale.CheckedChanged
		mo_Map.Scale = chkScale.Checked
	End Sub

	''' <summary>
	''' Keeps at least one of ShowRange and ShowCaption on. For example, with the caption already
	''' off, unchecking range sets it back to checked. That raises CheckStateChanged again, and the
	''' nested call stores True.
	''' </summary>
	Private Sub chkShowLegendRange_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkShowLegendRange.CheckStateChanged

		If IsNothing(mo_Map) = False AndAlso IsNothing(mo_Map.TemplateStyle) = False Then

			' Do not allow to uncheck both Caption and Range Checkboxes
			If chkShowLegendRange.Checked = False AndAlso mo_Map.TemplateStyle.Legends.ShowCaption = False Then
				chkShowLegendRange.Checked = True
			End If
			mo_Map.TemplateStyle.Legends.ShowRange = chkShowLegendRange.Checked
		End If
	End Sub

	''' <summary>
	''' Mirror of the range handler. Unchecking the caption while ShowRange is False checks it
	''' again, so the legend keeps at least one of the two parts.
	''' </summary>
	Private Sub chkShowLegendCaption_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkShowLegendCaption.CheckStateChanged

		If IsNothing(mo_Map) = False AndAlso IsNothing(mo_Map.TemplateStyle) = False Then

			' Do not allow to uncheck both Caption and Range Checkboxes
			If chkShowLegendCaption.Checked = False AndAlso mo_Map.TemplateStyle.Legends.ShowRange = False Then
				chkShowLegendCaption.Checked = True
			End If
			mo_Map.TemplateStyle.Legends.ShowCaption = chkShowLegendCaption.Checked
		End If
	End Sub

	''' <summary>
	''' Missing-value legend display has no pairing rule and is copied as is.
	''' </summary>
	Private Sub chkShowMissingLegend_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkShowMissingLegend.CheckStateChanged

		If IsNothing(mo_Map) = False AndAlso IsNothing(mo_Map.TemplateStyle) = False Then
			mo_Map.TemplateStyle.Legends.ShowMissingLegend = chkShowMissingLegend.Checked
		End If
	End Sub

	''' <summary>
	''' Builds three fonts from the template's legend title, legend body and label settings and
	''' applies them with their colors. Legend fonts go to every theme whatever its type, and labels
	''' only to Standard themes and label-bearing layers. mo_Map.TemplateStyle itself is not changed
	''' here.
	''' </summary>
	Private Sub SetStyleTemplate(ByVal oStyleTemplate As Presentations.Common.StyleTemplate)

		' Set Legend Title style
		Dim oFSTemp As Presentations.Common.FontSetting = oStyleTemplate.LegendTitle.FontTemplate
		' CSng converts FontSize to the Single that the Font constructor takes.
		Dim oFont As New Font(oFSTemp.FontName, CSng(oFSTemp.FontSize), oFSTemp.FontStyle)
		Dim ForeColor As Color = oFSTemp.ForeColor

		For Each ActiveTheme As Theme In mo_Map.Themes
			ActiveTheme.LegendFont = oFont
			ActiveTheme.LegendColor = ForeColor
		Next

		' Set Legend Body style
		oFSTemp = oStyleTemplate.Legends.FontTemplate
		oFont = New Font(oFSTemp.FontName, CSng(oFSTemp.FontSize), oFSTemp.FontStyle)
		ForeColor = oFSTemp.ForeColor
		For Each ActiveTheme As Theme In mo_Map.Themes
			ActiveTheme.LegendBodyFont = oFont
			ActiveTheme.LegendBodyColor = ForeColor
		Next

		' set Label Style
		oFSTemp = oStyleTemplate.LabelFontSetting.FontTemplate
		oFont = New Font(oFSTemp.FontName, CSng(oFSTemp.FontSize), oFSTemp.FontStyle)
		ForeColor = oFSTemp.ForeColor
		For Each ActiveTheme As Theme In mo_Map.Themes
			If ActiveTheme.Type = GaltaRio.Lib.DI_LibBAL.UI.Presentations.Map.ThemeType.Standard Then
				ActiveTheme.LabelFont = oFont
				ActiveTheme.LabelColor = ForeColor

				' Layers get label fonts only from inside a Standard theme, so a map with no
				' Standard theme keeps its layer labels as they are.
				For Each oLayer As Presentations.Map.Layer In mo_Map.Layers
					Select Case oLayer.LayerType
						Case Presentations.Map.ShapeType.AdminArea, Presentations.Map.ShapeType.Country, _
							Presentations.Map.ShapeType.Point, Presentations.Map.ShapeType.Polyline, _
							Presentations.Map.ShapeType.Region, Presentations.Map.ShapeType.StarChart
							oLayer.LabelFont = oFont
							oLayer.LabelColor = ForeColor
					End Select
				Next
			End If
		Next 'For Each ActiveTheme As Theme In mo_Map.Themes
	End Sub

	''' <summary>
	''' Unchecks all eight action buttons, then checks the one for meMapAction and sets the map
	''' cursor. Cursors are loaded from .CUR files in gsFldrMapImages, and the Cursor constructor
	''' throws if a file is missing. An action value not listed leaves every button unchecked and
	''' the cursor unchanged.
	''' </summary>
	Private Sub ResetMapActionButton()
		With DI5_ToolBar1
			.Buttons(UC.DI_UCToolbarControl.ButtonTypes.ZoomRubber).Checked = False
			.Buttons(UC.DI_UCToolbarControl.ButtonTypes.ZoomIn).Checked = False
			.Buttons(UC.DI_UCToolbarControl.ButtonTypes.ZoomOut).Checked = False
			.Buttons(UC.DI_UCToolbarControl.ButtonTypes.PanMode).Checked = False
			.Buttons(UC.DI_UCToolbarControl.ButtonTypes.Actual_Selection).Checked = False
			.Buttons(UC.DI_UCToolbarControl.ButtonTypes.Select_To_Highlight).Checked = False
			.Buttons(UC.DI_UCToolbarControl.ButtonTypes.Legend_Nudge).Checked = False
			.Buttons(UC.DI_UCToolbarControl.ButtonTypes.Move_Label_Nudge).Checked = False
		End With

		Select Case meMapAction
			Case MapAction.None
				' The default tool button is never cleared above; it is only checked here, for
				' MapAction.None.
				DI5_ToolBar1.Buttons(UC.DI_UCToolbarControl.ButtonTypes.ToolButton_MA_Default).Checked = True
				picMap.Cursor = System.Windows.Forms.Cursors.Default

			Case MapAction.RubberZoom
				DI5_ToolBar1.Buttons(UC.DI_UCToolbarControl.ButtonTypes.ZoomRubber).Checked = True
				picMap.Cursor = New Cursor([Global].gsFldrMapImages + "\" + "Zoom_Rubber.CUR")

			Case MapAction.ZoomIn
				DI5_ToolBar1.Buttons(UC.DI_UCToolbarControl.ButtonTypes.ZoomIn).Checked = True
				picMap.Cursor = New Cursor([Global].gsFldrMapImages + "\" + "Zoom_In.CUR")

			Case MapAction.ZoomOut
				DI5_ToolBar1.Buttons(UC.DI_UCToolbarControl.ButtonTypes.ZoomOut).Checked = True
				picMap.Cursor = New Cursor([Global].gsFldrMapImages + "\" + "Zoom_Out.CUR")

			Case MapAction.panmode
				DI5_ToolBar1.Buttons(UC.DI_UCToolbarControl.ButtonTypes.PanMode).Checked = True
				picMap.Cursor = New Cursor([Global].gsFldrMapImages + "\" + "Pan_Up.cur")

			Case MapAction.Information
				' Information uses the Legend_Nudge button. The cursor loaded on the next line is
				' replaced at once, so the map shows the default cursor in this mode.
				DI5_ToolBar1.Buttons(UC.DI_UCToolbarControl.ButtonTypes.Legend_Nudge).Checked = True
				picMap.Cursor = New Cursor([Global].gsFldrMapImages + "\" + "Information.CUR")
				picMap.Cursor = System.Windows.Forms.Cursors.Default

			Case MapAction.SelectLayer
				DI5_ToolBar1.Buttons(UC.DI_UCToolbarControl.ButtonTypes.Select_To_Highlight).Checked = True
				picMap.Cursor = New Cursor([Global].gsFldrMapImages + "\" + "Select_To_Highlight.CUR")

			Case MapAction.NudgeLabel
				DI5_ToolBar1.Buttons(UC.DI_UCToolbarControl.ButtonTypes.Move_Label_Nudge).Checked = True
				picMap.Cursor = New Cursor([Global].gsFldrMapImages + "\" + "Label_Nudge.CUR")
		End Select
	End Sub
End Class
