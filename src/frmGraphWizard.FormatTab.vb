' Fills and drives the graph wizard's Format tab, where a style template is chosen, edited and
' saved as an XML file in GraphTemplateFolder. Choosing a template loads that XML into
' GraphPresentation.GraphAppearence, then calls UpdateTemplate and LoadTemplateFile, which copies
' each appearance setting into the title, grid, axis, legend, plot and chart-area controls. The
' New and Save buttons call SaveTemplateValue before writing GraphAppearence back to XML, and
' selecting the new entry in cmbTemplate starts the load path again. The checkbox handlers keep
' each colour panel or toolbar button enabled only while its matching option is on. lvwTemplate
' picks which one of the six element panels is active.
Option Strict Off
Option Explicit On
Imports System
Imports System.Drawing
Imports System.Drawing.Text
Imports System.Windows.Forms
Imports System.Drawing.Imaging
Imports System.Data.OleDb
Imports GaltaRio.UC.DI_UCRTLControl
Imports GaltaRio.UC.DI_UCMessageBoxControl
Imports GaltaRio.UC.DI_UCToolbarFormatControl
Imports GaltaRio.UC.DI_UCDateCalendarControl
Imports GaltaRio.Lib.DI_LibBAL.UI
Imports GaltaRio.Lib.DI_LibBAL.UI.Presentations
Imports GaltaRio.Lib.DI_LibBAL.UI.Presentations.Common
Imports GaltaRio.Lib.DI_LibBAL.Utility
Imports GaltaRio.Lib.DI_LibBAL.UI.GraphicsView

Partial Public Class frmGraphWizard
    Inherits RTLForm


#Region "Methods"
#Region "Format Tab Methods"

    ''' <summary>
    ''' Copies GraphAppearence into the Format tab controls, group by group, and returns True. Any
    ''' exception shows the generic error message and returns False, and every control after the
    ''' failing line keeps its old value. For example, a grid line width outside nudGridWidth's
    ''' Minimum..Maximum makes NumericUpDown throw, so the axis, legend and chart groups are not
    ''' filled.
    ''' </summary>
    Private Function LoadTemplateFile() As Boolean
        Try
            ' For the title toolbar, this disables the border-colour, top-border and bottom-border
            ' buttons, and the next line disables the all-border button. The highlight button is
            ' left for the background-colour checkbox to decide.
            DisableToolBarFormatButtons(ucTbFormatTitle, ToolBarFormatControl.FormatButtonType.BorderColor)

            'Title Properties 
            ucTbFormatTitle.DisableFormattingButton(ToolBarFormatControl.FormatButtonType.AllBorder)
            txtTitleCaption.Text = GraphPresentation.TablePresentation.Title.Trim()
            txtTitleSubTitle.Text = GraphPresentation.TablePresentation.Subtitle.Trim()
            chkShowBgColor.Checked = GraphPresentation.GraphAppearence.TitleSetting.FontTemplate.ShowBackColor
            ' Border colours are stored as HTML colour strings and turned into a Color here. For
            ' example, "#FF0000" becomes red. The panel's BackColor then holds the chosen colour.
            pnlTitleBorderColor.BackColor = ColorTranslator.FromHtml(GraphPresentation.GraphAppearence.TitleSetting.FontTemplate.BorderColor)

            ' The handler logic is repeated here because assigning Checked its current value
            ' raises no CheckedChanged event. Without this, the highlight button could be left in
            ' the state set for the previous template.
            If chkShowBgColor.Checked = True Then
                ucTbFormatTitle.EnableFormattingButton(ToolBarFormatControl.FormatButtonType.HightlightColor)
            Else
                ucTbFormatTitle.DisableFormattingButton(ToolBarFormatControl.FormatButtonType.HightlightColor)
            End If

            ' A border style of None means the border is off, so the checkbox is cleared and its
            ' colour panel is locked. Any other style turns both on.
            If GraphPresentation.GraphAppearence.TitleSetting.FontTemplate.BorderStyle = Common.FontSetting.CellBorderStyle.None Then
                chkTitleShowBorderColor.Checked = False
                pnlTitleBorderColor.Enabled = False
            Else
                chkTitleShowBorderColor.Checked = True
                pnlTitleBorderColor.Enabled = True
            End If

            ucTbFormatTitle.TextAlignment = GraphPresentation.GraphAppearence.TitleSetting.ElementAlignment
            ucTbFormatTitle.FontName = GraphPresentation.GraphAppearence.TitleSetting.FontTemplate.FontName
            ucTbFormatTitle.FontStyle = GraphPresentation.GraphAppearence.TitleSetting.FontTemplate.FontStyle
            ucTbFormatTitle.FontSize = GraphPresentation.GraphAppearence.TitleSetting.FontTemplate.FontSize
            ucTbFormatTitle.FontColor = GraphPresentation.GraphAppearence.TitleSetting.FontTemplate.ForeColor
            ucTbFormatTitle.HighlightColor = GraphPresentation.GraphAppearence.TitleSetting.FontTemplate.BackColor
            ucTbFormatTitle.Refresh()

            chkGridVisible.Checked = GraphPresentation.GraphAppearence.Grid.Show
            ' When the ShowExcel preference is off, the grid style combo is disabled and left
            ' unset, so it does not show the template's line style.
            If _DbUserPreference.General.ShowExcel Then
                cmbGridStyle.SelectedValue = GraphPresentation.GraphAppearence.Grid.LineStyle
            Else
                cmbGridStyle.Enabled = False
            End If

            nudGridWidth.Value = CType(GraphPresentation.GraphAppearence.Grid.LineWidth, Decimal)
            pnlGridColor.BackColor = ColorTranslator.FromHtml(GraphPresentation.GraphAppearence.Grid.LineColor)

            'XAxis 
            DisableToolBarFormatButtons(ucTbFormatXAxis, ToolBarFormatControl.FormatButtonType.BorderColor)
            DisableToolBarFormatButtons(ucTbFormatXAxis, ToolBarFormatControl.FormatButtonType.HightlightColor)
            DisableToolBarFormatButtons(ucTbFormatXAxis, ToolBarFormatControl.FormatButtonType.AllBorder)
            ucTbFormatXAxis.FontName = GraphPresentation.GraphAppearence.XAxis.FontTemplate.FontName
            ucTbFormatXAxis.FontStyle = GraphPresentation.GraphAppearence.XAxis.FontTemplate.FontStyle
            ucTbFormatXAxis.FontSize = GraphPresentation.GraphAppearence.XAxis.FontTemplate.FontSize
            ucTbFormatXAxis.FontColor = GraphPresentation.GraphAppearence.XAxis.FontTemplate.ForeColor

            chkXAxisVisible.Checked = GraphPresentation.GraphAppearence.XAxis.Show
            ' The orientation is matched against the combo's values as its enum name string.
            cmbXAxisOrientation.SelectedValue = GraphPresentation.GraphAppearence.XAxis.Orientation.ToString()
            ' The handler is called directly because setting SelectedValue raises
            ' SelectedIndexChanged only when the index actually changes. The call makes the angle
            ' box's enabled state follow the loaded orientation either way.
            cmbXAxisOrientation_SelectedIndexChanged(Nothing, Nothing)
            nudXAxisOrientationAngle.Value = GraphPresentation.GraphAppearence.XAxis.OrientationAngle

            'YAxis 
            DisableToolBarFormatButtons(ucTbFormatYAxis, ToolBarFormatControl.FormatButtonType.BorderColor)
            DisableToolBarFormatButtons(ucTbFormatYAxis, ToolBarFormatControl.FormatButtonType.HightlightColor)
            DisableToolBarFormatButtons(ucTbFormatYAxis, ToolBarFormatControl.FormatButtonType.AllBorder)
            ucTbFormatYAxis.FontName = GraphPresentation.GraphAppearence.YAxis.FontTemplate.FontName
            ucTbFormatYAxis.FontStyle = GraphPresentation.GraphAppearence.YAxis.FontTemplate.FontStyle
            ucTbFormatYAxis.FontSize = GraphPresentation.GraphAppearence.YAxis.FontTemplate.FontSize
            ucTbFormatYAxis.FontColor = GraphPresentation.GraphAppearence.YAxis.FontTemplate.ForeColor
            chkYAxisVisible.Checked = GraphPresentation.GraphAppearence.YAxis.Show
            cmbYAxisOrientation.SelectedValue = GraphPresentation.GraphAppearence.YAxis.Orientation.ToString()
            ' The Y combo reacts only to SelectionChangeCommitted, which fires for user picks and
            ' not for code that sets SelectedValue. This call is therefore the only thing that
            ' syncs the Y angle box on load.
            cmbYAxisOrientation_SelectionChangeCommitted(Nothing, Nothing)

            nudYAxisOrientationAngle.Value = GraphPresentation.GraphAppearence.YAxis.OrientationAngle

            'Legend
            DisableToolBarFormatButtons(ucTbFormatLegend, ToolBarFormatControl.FormatButtonType.BorderColor)
            DisableToolBarFormatButtons(ucTbFormatLegend, ToolBarFormatControl.FormatButtonType.AllBorder)

            If GraphPresentation.GraphAppearence.Legends.FontTemplate.Show = False Then
                chkLegendShowBgColor.Enabled = False
                pnlLegendBorderColor.Enabled = False
            Else
                chkLegendShowBgColor.Enabled = True
                pnlLegendBorderColor.Enabled = True
            End If


            chkLegendShowBgColor.Enabled = _DbUserPreference.General.ShowExcel
            chkShowLegendBorderColor.Enabled = _DbUserPreference.General.ShowExcel

            ' With ShowExcel on, the legend background and border settings come from the template.
            ' With it off, both checkboxes are forced off and the border panel is locked.
            If _DbUserPreference.General.ShowExcel Then

                chkLegendShowBgColor.Checked = GraphPresentation.GraphAppearence.Legends.FontTemplate.ShowBackColor
                pnlLegendBorderColor.BackColor = _
                        ColorTranslator.FromHtml(GraphPresentation.GraphAppearence.Legends.FontTemplate.BorderColor)

                If GraphPresentation.GraphAppearence.Legends.FontTemplate.BorderStyle = Common.FontSetting.CellBorderStyle.None Then
                    chkShowLegendBorderColor.Checked = False
                    pnlLegendBorderColor.Enabled = False
                Else
                    chkShowLegendBorderColor.Checked = True
                    pnlLegendBorderColor.Enabled = True
                End If
            Else
                ' If this changes Checked, chkLegendBackColor_CheckedChanged fires and writes
                ' False into Legends.FontTemplate.ShowBackColor. So with ShowExcel off, loading a
                ' template can change the legend appearance object itself.
                chkLegendShowBgColor.Checked = False
                chkShowLegendBorderColor.Checked = False
                pnlLegendBorderColor.Enabled = False
            End If

            chkLegendVisible.Checked = GraphPresentation.GraphAppearence.Legends.Show
            cmbLegendLocation.SelectedValue = GraphPresentation.GraphAppearence.Legends.ElementPosition.ToString()
            ucTbFormatLegend.FontColor = GraphPresentation.GraphAppearence.Legends.FontTemplate.ForeColor
            ' The check result decides the highlight button directly, for the same
            ' no-event-on-same-value reason as the title group.
            If chkLegendShowBgColor.Checked Then
                ucTbFormatLegend.EnableFormattingButton(ToolBarFormatControl.FormatButtonType.HightlightColor)
            Else
                DisableToolBarFormatButtons(ucTbFormatLegend, ToolBarFormatControl.FormatButtonType.HightlightColor)
            End If

            ucTbFormatLegend.FontName = GraphPresentation.GraphAppearence.Legends.FontTemplate.FontName
            ucTbFormatLegend.FontStyle = GraphPresentation.GraphAppearence.Legends.FontTemplate.FontStyle
            ucTbFormatLegend.FontSize = GraphPresentation.GraphAppearence.Legends.FontTemplate.FontSize
            ucTbFormatLegend.HighlightColor = GraphPresentation.GraphAppearence.Legends.FontTemplate.BackColor

            'Chart
            'Plot 
            chkShowPlotBgColor.Checked = GraphPresentation.GraphAppearence.PlotArea.FontTemplate.ShowBackColor

            ' Plot and chart-area background colours are assigned as Color values. Their border
            ' colours are parsed from HTML strings, like the title's.
            pnlPloBgColor.BackColor = GraphPresentation.GraphAppearence.PlotArea.FontTemplate.BackColor
            pnlPlotBorderColor.BackColor = ColorTranslator.FromHtml(GraphPresentation.GraphAppearence.PlotArea.FontTemplate.BorderColor)
            If GraphPresentation.GraphAppearence.PlotArea.FontTemplate.BorderStyle = Common.FontSetting.CellBorderStyle.None Then
                chkPlotShowBorder.Checked = False
                pnlPlotBorderColor.Enabled = False
            Else
                chkPlotShowBorder.Checked = True
                pnlPlotBorderColor.Enabled = True
            End If


            ' The background colour panel is usable only while its show-background checkbox is on,
            ' matching chkShowPlotBgColor_CheckedChanged.
            If chkShowPlotBgColor.Checked = True Then
                pnlPloBgColor.Enabled = True
            Else
                pnlPloBgColor.Enabled = False
            End If

            'Chart Area
            chkShowChartBgColor.Checked = GraphPresentation.GraphAppearence.ChartArea.FontTemplate.ShowBackColor
            pnlChartBgColor.BackColor = GraphPresentation.GraphAppearence.ChartArea.FontTemplate.BackColor
            pnlChartBorderColor.BackColor = ColorTranslator.FromHtml(GraphPresentation.GraphAppearence.ChartArea.FontTemplate.BorderColor)
            If GraphPresentation.GraphAppearence.ChartArea.FontTemplate.BorderStyle = Common.FontSetting.CellBorderStyle.None Then
                chkShowChartBorderColor.Checked = False
                pnlChartBorderColor.Enabled = False
            Else
                chkShowChartBorderColor.Checked = True
                pnlChartBorderColor.Enabled = True
            End If

            ' Mirrors chkShowChartBgColor_CheckedChanged, so the chart background panel follows
            ' the loaded flag even when Checked did not change.
            If chkShowChartBgColor.Checked = True Then
                pnlChartBgColor.Enabled = True
            Else
                pnlChartBgColor.Enabled = False
            End If

            Return True
        Catch exp As Exception
            MessageBoxControl.ShowMsg(DIMessage.ErrorOccurred, Msg_IconType.ErrorIcon, Msg_ButtonType.OkOnly, True)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Maps one logical button type to the toolbar buttons it covers. BorderColor disables three
    ''' buttons (border colour, top border, bottom border), and AllBorder, HightlightColor and
    ''' FontColor each disable one. Any other type is ignored. Enabling is done elsewhere through
    ''' EnableFormattingButton.
    ''' </summary>
    Private Sub DisableToolBarFormatButtons(ByRef formatControl As ToolBarFormatControl, _
                          ByVal buttonType As ToolBarFormatControl.FormatButtonType)

        Select Case buttonType
            Case ToolBarFormatControl.FormatButtonType.BorderColor
                formatControl.DisableFormattingButton(ToolBarFormatControl.FormatButtonType.BorderColor)
                formatControl.DisableFormattingButton(ToolBarFormatControl.FormatButtonType.TopBorder)
                formatControl.DisableFormattingButton(ToolBarFormatControl.FormatButtonType.BottomBorder)
            Case ToolBarFormatControl.FormatButtonType.AllBorder
                formatControl.DisableFormattingButton(ToolBarFormatControl.FormatButtonType.AllBorder)
            Case ToolBarFormatControl.FormatButtonType.HightlightColor
                formatControl.DisableFormattingButton(ToolBarFormatControl.FormatButtonType.HightlightColor)
            Case ToolBarFormatControl.FormatButtonType.FontColor
                formatControl.DisableFormattingButton(ToolBarFormatControl.FormatButtonType.FontColor)
        End Select
    End Sub

#End Region

#End Region

#Region "Event Handler"

    ''' <summary>
    ''' The angle box is enabled only when the selected orientation equals the TextRotated enum
    ''' name. Every other orientation locks it, keeping whatever angle it held. With Option Strict
    ''' Off, the Object-to-String comparison is resolved at run time.
    ''' </summary>
    Private Sub cmbXAxisOrientation_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbXAxisOrientation.SelectedIndexChanged
        If cmbXAxisOrientation.SelectedValue = CType(TextOrientation.TextRotated, System.Enum).ToString() Then
            nudXAxisOrientationAngle.Enabled = True
        Else
            nudXAxisOrientationAngle.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Same rule as the X axis. Because this handler is bound to SelectionChangeCommitted, it runs
    ''' on user picks and on LoadTemplateFile's direct call.
    ''' </summary>
    Private Sub cmbYAxisOrientation_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbYAxisOrientation.SelectionChangeCommitted
        If cmbYAxisOrientation.SelectedValue = CType(TextOrientation.TextRotated, System.Enum).ToString() Then
            nudYAxisOrientationAngle.Enabled = True
        Else
            nudYAxisOrientationAngle.Enabled = False
        End If
    End Sub


    ''' <summary>
    ''' Deletes the XML file named by the combo's text and then picks a fallback template. Nothing
    ''' happens when the list is empty.
    ''' </summary>
    Private Sub btnTemplateDelete_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnTemplateDelete.Click
        If cmbTemplate.Items.Count > 0 Then
            StyleTemplate.DeleteStyleTemplate(System.IO.Path.Combine(GraphTemplateFolder, cmbTemplate.Text & ".xml"))
            ' If the deleted template was the last one, the selection is cleared and the
            ' appearance falls back to None.xml, with TemplateFileName set to "None". Index -1 is
            ' skipped by cmbTemplate_SelectedIndexChanged, so the controls are not reloaded here.
            If cmbTemplate.Items.Count = 1 Then
                cmbTemplate.SelectedIndex = -1
                GraphPresentation.TablePresentation.TemplateFileName = "None"
                GraphPresentation.GraphAppearence = StyleTemplate.LoadStyleTemplate(System.IO.Path.Combine(GraphTemplateFolder, "None.xml"))
            Else
                ' Otherwise the list is rebuilt and its first entry becomes the current template.
                ' The appearance is loaded from that entry's file by name.
                LoadTemplateList()
                cmbTemplate.SelectedIndex = 0
                GraphPresentation.TablePresentation.TemplateFileName = cmbTemplate.Text
                GraphPresentation.GraphAppearence = StyleTemplate.LoadStyleTemplate(System.IO.Path.Combine(GraphTemplateFolder, cmbTemplate.Text & ".xml"))
            End If
            FillTemplateList()
        End If
    End Sub

    ''' <summary>
    ''' Loads the selected template's XML into GraphAppearence, runs UpdateTemplate, then refreshes
    ''' every Format control through LoadTemplateFile. The order matters: the controls read
    ''' GraphAppearence, so it must be replaced first. A cleared selection (-1) does nothing.
    ''' </summary>
    Private Sub cmbTemplate_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbTemplate.SelectedIndexChanged
        Try
            If cmbTemplate.SelectedIndex > -1 Then
                GraphPresentation.GraphAppearence = StyleTemplate.LoadStyleTemplate(System.IO.Path.Combine(GraphTemplateFolder, cmbTemplate.Text & ".xml"))
                UpdateTemplate()
                LoadTemplateFile()
            End If
        Catch ex As Exception
            [Global].ShowErrorMessage(ex)
        End Try
    End Sub


    ''' <summary>
    ''' Asks for a name and stores the current settings as a new template file with that name. An
    ''' empty name from the dialog leaves everything unchanged.
    ''' </summary>
    Private Sub btnTemplateNew_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnTemplateNew.Click
        Dim oGetFileName As frmGetFileName
        Dim sFinalFileName As String
        Try
            oGetFileName = New frmGetFileName

            oGetFileName.ShowDialog()
            sFinalFileName = oGetFileName.sFileName
            oGetFileName.Dispose()
            oGetFileName = Nothing
            If Len(sFinalFileName) > 0 Then
                GraphPresentation.TablePresentation.TemplateFileName = sFinalFileName
                ' SaveTemplateValue runs before the file is written, so the saved XML reflects
                ' what it puts into GraphAppearence.
                SaveTemplateValue()

                GraphPresentation.GraphAppearence.SaveStyleTemplate(System.IO.Path.Combine(GraphTemplateFolder, sFinalFileName & ".xml"), GraphPresentation.GraphAppearence)
                cmbTemplate.Items.Add(sFinalFileName)
                ' Selecting the new last item raises SelectedIndexChanged, which reloads the
                ' just-written file and refreshes the controls from it.
                cmbTemplate.SelectedIndex = cmbTemplate.Items.Count - 1
            End If
        Catch ex As Exception
            ShowErrorMessage(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Saves the current settings. With no template selected it works like New and asks for a name.
    ''' Otherwise it overwrites the selected template's file.
    ''' </summary>
    Private Sub btnTemplateSave_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnTemplateSave.Click
        Dim oGetFileName As frmGetFileName
        Dim sFinalFileName As String
        Try
            If cmbTemplate.SelectedIndex = -1 Then
                oGetFileName = New frmGetFileName

                oGetFileName.ShowDialog()
                sFinalFileName = oGetFileName.sFileName
                oGetFileName.Dispose()
                oGetFileName = Nothing
                If sFinalFileName.Length > 0 Then
                    SaveTemplateValue()

                    GraphPresentation.GraphAppearence.SaveStyleTemplate(System.IO.Path.Combine(GraphTemplateFolder, sFinalFileName & ".xml"), GraphPresentation.GraphAppearence)
                    GraphPresentation.TablePresentation.TemplateFileName = sFinalFileName
                    cmbTemplate.Items.Add(sFinalFileName)
                    ' The new name is shown by setting the combo's Text rather than its
                    ' SelectedIndex.
                    cmbTemplate.Text = sFinalFileName
                End If
            Else
                'Save template information
                SaveTemplateValue()

                ' After overwriting the file, the appearance is read back from it, so
                ' GraphAppearence matches exactly what was stored.
                GraphPresentation.GraphAppearence.SaveStyleTemplate(System.IO.Path.Combine(GraphTemplateFolder, cmbTemplate.Text & ".xml"), GraphPresentation.GraphAppearence)
                GraphPresentation.GraphAppearence = StyleTemplate.LoadStyleTemplate(System.IO.Path.Combine(GraphTemplateFolder, cmbTemplate.Text & ".xml"))
            End If
        Catch exp As Exception
            ShowErrorMessage(exp)
        End Try
    End Sub

    ''' <summary>
    ''' One handler serves seven colour panels. The dialog opens on the panel's current colour, and
    ''' that panel's BackColor receives the result. A cancelled dialog keeps its starting Color, so
    ''' cancelling leaves the panel unchanged.
    ''' </summary>
    Private Sub btnContentFClr_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles pnlTitleBorderColor.Click, pnlLegendBorderColor.Click, pnlChartBorderColor.Click, pnlChartBgColor.Click, pnlPloBgColor.Click, pnlPlotBorderColor.Click, pnlGridColor.Click
        Try
            Dim objControl As RTLPanel = sender
            Dim oDLG As ColorDialog = New ColorDialog
            oDLG.Color = objControl.BackColor
            oDLG.ShowDialog()
            objControl.BackColor = oDLG.Color
            objControl = Nothing
            oDLG.Dispose()
            oDLG = Nothing
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' The list item's position selects the element being edited: 0 Title, 1 Grid, 2 X axis, 3 Y
    ''' axis, 4 Legend, 5 Chart. Only that element's panel is enabled and brought to the front, and
    ''' any other index changes nothing.
    ''' </summary>
    Private Sub lvwTemplate_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles lvwTemplate.SelectedIndexChanged
        Try
            If lvwTemplate.SelectedItems.Count > 0 Then
                Select Case lvwTemplate.SelectedItems(0).Index
                    Case 0 'Title TemplateFormatType.TitleFormat

                        pnlGrid.Enabled = False
                        pnlXAxis.Enabled = False
                        pnlYAxis.Enabled = False
                        pnlLegends.Enabled = False
                        pnlChart.Enabled = False
                        pnlTitle.Enabled = True
                        ' The Title case also disables the step panels and the left panel. The
                        ' other cases do not touch them.
                        pnlStep1.Enabled = False
                        pnlStep3.Enabled = False
                        pnlStep4.Enabled = False
                        pnlLeft.Enabled = False

                        pnlTitle.BringToFront()
                        ' The toolbar preview shows the localized element name. The Grid and Chart
                        ' cases have no format toolbar, so they set no preview text.
                        ucTbFormatTitle.PreviewText = DILanguage.GetLanguageString("TITLE")

                    Case 1 'Grid Format
                        pnlGrid.Enabled = True
                        pnlXAxis.Enabled = False
                        pnlYAxis.Enabled = False
                        pnlLegends.Enabled = False
                        pnlChart.Enabled = False
                        pnlTitle.Enabled = False

                        pnlGrid.BringToFront()

                    Case 2 'XAxis Format
                        pnlGrid.Enabled = False
                        pnlXAxis.Enabled = True
                        pnlYAxis.Enabled = False
                        pnlLegends.Enabled = False
                        pnlChart.Enabled = False
                        pnlTitle.Enabled = False

                        pnlXAxis.BringToFront()
                        ucTbFormatXAxis.PreviewText = DILanguage.GetLanguageString("XAXIS")

                    Case 3 'Yaxis
                        pnlGrid.Enabled = False
                        pnlXAxis.Enabled = False
                        pnlYAxis.Enabled = True
                        pnlLegends.Enabled = False
                        pnlChart.Enabled = False
                        pnlTitle.Enabled = False

                        pnlYAxis.BringToFront()
                        ucTbFormatYAxis.PreviewText = DILanguage.GetLanguageString("YAXIS")

                    Case 4 'Legend
                        pnlGrid.Enabled = False
                        pnlXAxis.Enabled = False
                        pnlYAxis.Enabled = False
                        pnlLegends.Enabled = True
                        pnlChart.Enabled = False
                        pnlTitle.Enabled = False

                        pnlLegends.BringToFront()
                        ucTbFormatLegend.PreviewText = DILanguage.GetLanguageString("LEGEND")

                    Case 5 'Chart Format
                        pnlGrid.Enabled = False
                        pnlXAxis.Enabled = False
                        pnlYAxis.Enabled = False
                        pnlLegends.Enabled = False
                        pnlChart.Enabled = True
                        pnlTitle.Enabled = False

                        pnlChart.BringToFront()


                End Select
            End If

        Catch exp As Exception
            ShowErrorMessage(exp)
        End Try
    End Sub

    ''' <summary>
    ''' This is the only checkbox handler here that writes to GraphAppearence. Legend ShowBackColor
    ''' follows the checkbox whenever Checked changes, including changes made by LoadTemplateFile.
    ''' It then enables the highlight button only while the background is shown.
    ''' </summary>
    Private Sub chkLegendBackColor_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles chkLegendShowBgColor.CheckedChanged
        GraphPresentation.GraphAppearence.Legends.FontTemplate.ShowBackColor = chkLegendShowBgColor.Checked
        If chkLegendShowBgColor.Checked = True Then
            ucTbFormatLegend.EnableFormattingButton(ToolBarFormatControl.FormatButtonType.HightlightColor)
        Else
            ucTbFormatLegend.DisableFormattingButton(ToolBarFormatControl.FormatButtonType.HightlightColor)
        End If
    End Sub

    Private Sub pnlYAxisLineColor_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs)
    End Sub

    Private Sub chkYAxisLabelShow_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
    End Sub

    ''' <summary>
    ''' The title highlight button is usable only while the title background is shown.
    ''' LoadTemplateFile applies the same rule for loads that do not change Checked.
    ''' </summary>
    Private Sub chkShowBgColor_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles chkShowBgColor.CheckedChanged
        If chkShowBgColor.Checked = True Then
            ucTbFormatTitle.EnableFormattingButton(ToolBarFormatControl.FormatButtonType.HightlightColor)
        Else
            ucTbFormatTitle.DisableFormattingButton(ToolBarFormatControl.FormatButtonType.HightlightColor)
        End If
    End Sub

    ''' <summary>
    ''' The legend border colour panel follows its checkbox. LoadTemplateFile sets the same pair
    ''' from the border style and the ShowExcel preference.
    ''' </summary>
    Private Sub chkShowLegendBorderColor_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles chkShowLegendBorderColor.CheckedChanged
        If chkShowLegendBorderColor.Checked = True Then
            pnlLegendBorderColor.Enabled = True
        Else
            pnlLegendBorderColor.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' The title border colour panel is enabled only while the title border is switched on.
    ''' </summary>
    Private Sub chkTitleShowBorderColor_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles chkTitleShowBorderColor.CheckedChanged
        If chkTitleShowBorderColor.Checked = True Then
            pnlTitleBorderColor.Enabled = True
        Else
            pnlTitleBorderColor.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' The plot border colour panel is enabled only while the plot border is switched on.
    ''' </summary>
    Private Sub chkPlotShowBorder_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles chkPlotShowBorder.CheckedChanged
        If chkPlotShowBorder.Checked = True Then
            pnlPlotBorderColor.Enabled = True
        Else
            pnlPlotBorderColor.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' The plot background colour panel can be picked only while the plot background is shown.
    ''' </summary>
    Private Sub chkShowPlotBgColor_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles chkShowPlotBgColor.CheckedChanged
        If chkShowPlotBgColor.Checked = True Then
            pnlPloBgColor.Enabled = True
        Else
            pnlPloBgColor.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' The chart-area background colour panel can be picked only while the chart background is
    ''' shown.
    ''' </summary>
    Private Sub chkShowChartBgColor_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles chkShowChartBgColor.CheckedChanged
        If chkShowChartBgColor.Checked = True Then
            pnlChartBgColor.Enabled = True
        Else
            pnlChartBgColor.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' The chart-area border colour panel is enabled only while the chart border is switched on.
    ''' </summary>
    Private Sub chkShowChartBorderColor_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles chkShowChartBorderColor.CheckedChanged
        If chkShowChartBorderColor.Checked = True Then
            pnlChartBorderColor.Enabled = True
        Else
            pnlChartBorderColor.Enabled = False
        End If
    End Sub

#End Region

    ''' <summary>
    ''' Sets Mirrored on the template panel, the format tab and all six element panels from
    ''' [Global].gbRTL, so they lay out right to left when that flag is set and left to right when
    ''' it is not.
    ''' </summary>
    Private Sub ApplyLanguageSettingsToFormat()
        'For Template Panel
        pnlTemplate.Mirrored = [Global].gbRTL
        tbcFormat.Mirrored = [Global].gbRTL
        tbpFormat.Mirrored = [Global].gbRTL

        'For Format Menu Panel 
        pnlFormatMenu.Mirrored = [Global].gbRTL
        pnlTitle.Mirrored = [Global].gbRTL
        pnlGrid.Mirrored = [Global].gbRTL
        pnlLegends.Mirrored = [Global].gbRTL
        pnlXAxis.Mirrored = [Global].gbRTL
        pnlYAxis.Mirrored = [Global].gbRTL
        pnlChart.Mirrored = [Global].gbRTL

    End Sub

End Class
