' Implements steps 6 and 7 of the table wizard: choosing a template element to format, saving
' per-area-level formatting, building or reusing the generated table workbook, showing it in the
' SpreadsheetGear control, and preparing the gallery save or open page. IntializeStep6 decides
' whether the workbook must be rebuilt by comparing TablePresentation with the
' TempTablePresentation snapshot. GenerateNewExcelFile writes the workbook to gsFldrStock
' Temp\Table, copies it to msFldrCache and refreshes that snapshot. LoadSpreadsheetGear then opens
' the named file. The shared flags LoadNewExcel, gbPresentationOpen and LoadExcelAtfirstTimeOnly,
' with _ExcelFileName, carry the state between these calls.
Imports GaltaRio.Lib.DI_LibBAL.UI.Presentations
Imports GaltaRio.Lib.DI_LibBAL.Utility
Imports GaltaRio.Lib.DI_LibBAL.UI.UIControls
Imports GaltaRio.Lib.DI_LibBAL.UI
Imports System.Threading
Imports GaltaRio.Lib.DI_LibDAL
Imports GaltaRio.Lib.DI_LibBAL
Imports System.IO
Imports GaltaRio.Lib.DI_LibBAL.Utility.DILanguage
Imports GaltaRio.Lib.DI_LibBAL.Utility.DIException
Imports GaltaRio.Lib.DI_LibDAL.Queries.Spatial
Imports GaltaRio.Lib.DI_LibBAL.UI.Presentations.Table
Imports System.Globalization
Imports GaltaRio.Lib.DI_LibBAL.DataCollection
Imports GaltaRio.Lib.DI_LibBAL.UI.Forms
Imports GaltaRio.Lib.DI_LibDAL.Connection
Imports GaltaRio.Lib.DI_LibBAL.Utility.Configuration
Imports GaltaRio.Lib.DI_LibExcel
Imports GaltaRio.Lib.DI_LibBAL.UI.Presentations.Common
Imports GaltaRio.UC.DI_UCRTLControl
Imports GaltaRio.UC.DI_UCToolbarFormatControl
Imports GaltaRio.UC.DI_UCMessageBoxControl
Imports System.Runtime.InteropServices

Partial Public Class frmTable1
    Inherits RTLForm

    ''' <summary>
    ''' Shows the formatting panel for the chosen template element, setting its toolbar's preview
    ''' text to a language string or to the item's text. Any exception, such as a cast failure or a
    ''' selected item with no Tag, is passed to ShowErrorMessage.
    ''' </summary>
    Private Sub lstTemplate_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lstTemplate.SelectedIndexChanged
        Try
            ' In the fixed layout, every panel, including the step and area-level panels, is
            ' disabled first. At most one element panel is re-enabled afterwards, and the step and
            ' area-level panels stay disabled.
            If _ShowAreaLevelFormat = False Then
                pnlAreaLevel.Enabled = False
                pnlStep1.Enabled = False
                pnlStep2.Enabled = False
                pnlStep3.Enabled = False
                pnlStep4.Enabled = False
                pnlStep6.Enabled = False
                pnlStep7.Enabled = False
                pnlLeft.Enabled = False
                pnlTitle.Enabled = False
                pnlSubTitle.Enabled = False
                pnlRowHdr.Enabled = False
                pnlColHdr.Enabled = False
                pnlContent.Enabled = False
                pnlLegend.Enabled = False
                pnlAggregate.Enabled = False
                pnlGAgg.Enabled = False
                pnlGrpHdr.Enabled = False
                pnlFootnotes.Enabled = False
                pnlNotes.Enabled = False
                pnlDenominator.Enabled = False
                ' Only the first selected index is used because of Exit For. Indexes map to panels
                ' in a fixed order, 0 title through 11 notes; for example, selecting index 4
                ' enables only pnlContent and previews the DATAVALUE string.
                For i As Integer = 0 To lstTemplate.Items.Count - 1
                    If lstTemplate.Items(i).Selected = True Then
                        Select Case i
                            Case 0
                                Me.ucTbFormatTitle.PreviewText = DILanguage.GetLanguageString("TITLE")
                                Me.pnlTitle.Enabled = True
                                Me.pnlTitle.BringToFront()
                            Case 1
                                Me.ucTbFormatSubTitle.PreviewText = DILanguage.GetLanguageString("SUBTITLE")
                                Me.pnlSubTitle.Enabled = True
                                Me.pnlSubTitle.BringToFront()
                            Case 2
                                Me.ucTbFormatColHdr.PreviewText = DILanguage.GetLanguageString("COLUMNS")
                                Me.pnlColHdr.Enabled = True
                                Me.pnlColHdr.BringToFront()
                            Case 3
                                Me.ucTbFormatRowHdr.PreviewText = DILanguage.GetLanguageString("ROWS")
                                Me.pnlRowHdr.Enabled = True
                                Me.pnlRowHdr.BringToFront()
                            Case 4
                                Me.ucTbFormatDataValue.PreviewText = DILanguage.GetLanguageString("DATAVALUE")
                                Me.pnlContent.Enabled = True
                                Me.pnlContent.BringToFront()
                            Case 5
                                Me.ucTbFormatAggregate.PreviewText = DILanguage.GetLanguageString("AGGREGATE")
                                Me.pnlAggregate.Enabled = True
                                Me.pnlAggregate.BringToFront()
                            Case 6
                                Me.ucTbFormatGAgg.PreviewText = DILanguage.GetLanguageString("GROUP_AGGREGATE_FUNCTION")
                                Me.pnlGAgg.Enabled = True
                                Me.pnlGAgg.BringToFront()
                            Case 7
                                Me.ucTbFormatGrpHdr.PreviewText = DILanguage.GetLanguageString("CLASSIFICATION_ARRANGEMENT")
                                Me.pnlGrpHdr.Enabled = True
                                Me.pnlGrpHdr.BringToFront()
                            Case 8
                                Me.ucTbFormatLegend.PreviewText = DILanguage.GetLanguageString("LEGEND")
                                Me.pnlLegend.Enabled = True
                                Me.pnlLegend.BringToFront()
                            Case 9
                                Me.ucTbFormatFootnote.PreviewText = DILanguage.GetLanguageString("FOOTNOTES")
                                Me.pnlFootnotes.Enabled = True
                                Me.pnlFootnotes.BringToFront()
                            Case 10
                                Me.ucTbFormatDenominator.PreviewText = DILanguage.GetLanguageString("DENOMINATOR")
                                Me.pnlDenominator.Enabled = True
                                Me.pnlDenominator.BringToFront()
                            Case 11
                                Me.pnlNotes.BringToFront()
                                Me.pnlNotes.Enabled = True
                                Me.ucTbFormatNotes.PreviewText = DILanguage.GetLanguageString("NOTES_NOTES")
                        End Select

                        Exit For
                    End If
                Next
            Else
                ' In area-level mode, panels are matched by Tag rather than by index. An empty
                ' selection does nothing.
                If lstTemplate.SelectedItems.Count > 0 Then

                    For Each ctlName As Control In Me.pnlTemplateSettings.Controls
                        ' A panel in pnlTemplateSettings whose Tag equals the selected item's Tag
                        ' is treated as an RTLPanel. Exit Sub stops at the first match, so later
                        ' panels with the same Tag are ignored.
                        If (Not IsNothing(ctlName.Tag) AndAlso ctlName.Tag.ToString = lstTemplate.SelectedItems(0).Tag.ToString) Then
                            CType(ctlName, RTLPanel).BringToFront()
                            For Each ctlProperty As Control In CType(ctlName, RTLPanel).Controls
                                ' Only children tagged with the FORMAT prefix are cast to
                                ' ToolBarFormatControl, so other controls in the panel are left
                                ' untouched.
                                If (Not IsNothing(ctlProperty.Tag) AndAlso ctlProperty.Tag.ToString.StartsWith(FORMAT)) Then
                                    CType(ctlProperty, ToolBarFormatControl).PreviewText = lstTemplate.SelectedItems(0).Text
                                End If
                            Next
                            Exit Sub
                        End If
                    Next
                End If
            End If
        Catch ex As Exception
            ShowErrorMessage(ex)
        End Try
    End Sub
    ''' <summary>
    ''' The two alternate row colour buttons are usable only while alternate colouring is checked.
    ''' </summary>
    Private Sub chkAlternateColor_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkAlternateColor.CheckedChanged
        If chkAlternateColor.Checked = True Then
            Me.btnRowAlternateColor1.Enabled = True
            Me.btnRowAlternateColor2.Enabled = True
        Else
            Me.btnRowAlternateColor1.Enabled = False
            Me.btnRowAlternateColor2.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' The highlight colour button of the row header toolbar follows this checkbox, so a row back
    ''' colour can be picked only while it is checked.
    ''' </summary>
    Private Sub chkRowBackColor_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkRowBackColor.CheckedChanged
        If chkRowBackColor.Checked Then
            Me.ucTbFormatRowHdr.EnableFormattingButton(ToolBarFormatControl.FormatButtonType.HighlightColor)
        Else
            Me.ucTbFormatRowHdr.DisableFormattingButton(ToolBarFormatControl.FormatButtonType.HighlightColor)
        End If
    End Sub

    ''' <summary>
    ''' Same rule as for row headers, applied to the data value toolbar.
    ''' </summary>
    Private Sub chkDataValueBackColor_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkDataValueBackColor.CheckedChanged
        If chkDataValueBackColor.Checked Then
            Me.ucTbFormatDataValue.EnableFormattingButton(ToolBarFormatControl.FormatButtonType.HighlightColor)
        Else
            Me.ucTbFormatDataValue.DisableFormattingButton(ToolBarFormatControl.FormatButtonType.HighlightColor)
        End If
    End Sub
    Private Sub chkDecimalPoint_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkDecimalPoint.CheckedChanged
        Me.nudDecimalPoints.Enabled = Me.chkDecimalPoint.Checked
    End Sub

    ''' <summary>
    ''' With the range handler below, this keeps at least one of legend label and legend range
    ''' checked. Unchecking the last one re-checks the other, and the handler that fires from that
    ''' change finds one box checked and stops.
    ''' </summary>
    Private Sub chkLegendLabel_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkLegendLabel.CheckedChanged
        If Not Me.chkLegendLabel.Checked AndAlso Not Me.chkLegendRange.Checked Then
            Me.chkLegendRange.Checked = True
        End If
    End Sub

    Private Sub chkLegendRange_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkLegendRange.CheckedChanged
        If Not Me.chkLegendLabel.Checked AndAlso Not Me.chkLegendRange.Checked Then
            Me.chkLegendLabel.Checked = True
        End If
    End Sub

    ''' <summary>
    ''' Saves area-level formats. For each level name in the comma-split SecondryAreaLevels, it
    ''' finds the panel tagged LEVEL plus the name, reads the spinner tagged NUMERICUPDOWN plus the
    ''' name and the toolbar tagged FORMAT plus the name, and stores the result in
    ''' TemplateStyle.LevelFormat keyed by that name. For example, "2,3" looks for panels LEVEL+"2"
    ''' and LEVEL+"3".
    ''' </summary>
    Private Sub SaveLevelFormat()
        Try
            Dim oFontSetting As FontSetting
            Dim oLevelTemplateName() As String = DICommon.SplitString(TablePresentation.TableReport.AreaSelection.SecondryAreaLevels, ",")
            Dim levelRowHeight As Integer = 0
            For Index As Integer = 0 To oLevelTemplateName.Length - 1
                For Each ctlName As Control In Me.pnlTemplateSettings.Controls
                    If (Not IsNothing(ctlName.Tag) AndAlso ctlName.Tag.ToString = LEVEL + oLevelTemplateName(Index)) Then
                        For Each ctlProperty As Control In CType(ctlName, RTLPanel).Controls
                            If (Not IsNothing(ctlProperty.Tag) AndAlso ctlProperty.Tag.ToString = NUMERICUPDOWN + oLevelTemplateName(Index)) Then
                                levelRowHeight = Convert.ToInt32(CType(ctlProperty, NumericUpDown).Value)
                            ElseIf (Not IsNothing(ctlProperty.Tag) AndAlso ctlProperty.Tag.ToString = FORMAT + oLevelTemplateName(Index)) Then
                                ' The font, colours and alignment come from the format toolbar,
                                ' and the border settings are copied after construction.
                                oFontSetting = New FontSetting(CType(ctlProperty, ToolBarFormatControl).FontName, CType(ctlProperty, ToolBarFormatControl).FontStyle, _
                                                               CType(ctlProperty, ToolBarFormatControl).FontSize, _
                                                               CType(ctlProperty, ToolBarFormatControl).FontColor, CType(ctlProperty, ToolBarFormatControl).HighlightColor, _
                                                               CType(ctlProperty, ToolBarFormatControl).TextAlignment)
                                oFontSetting.BorderStyle = CType(ctlProperty, ToolBarFormatControl).CellBorderStyle
                                oFontSetting.BorderSize = CType(ctlProperty, ToolBarFormatControl).BorderSize
                                ' The border colour is stored as an HTML colour string through
                                ' ColorTranslator.ToHtml: a named colour gives its name, and any
                                ' other colour gives a #RRGGBB value.
                                oFontSetting.BorderColor = ColorTranslator.ToHtml(CType(ctlProperty, ToolBarFormatControl).BorderColor)
                            End If
                        Next
                        ' The row height is applied after all children are scanned, so the order
                        ' of the spinner and toolbar inside the panel does not matter.
                        oFontSetting.RowHeight = levelRowHeight
                        ' A level with no entry gets a new AreaLevelFormat. An existing entry
                        ' keeps its object and only has its FontSetting replaced.
                        If (IsNothing(TablePresentation.TemplateStyle.LevelFormat(oLevelTemplateName(Index)))) Then
                            TablePresentation.TemplateStyle.LevelFormat.Add(New AreaLevelFormat(oLevelTemplateName(Index), oFontSetting))
                        Else
                            TablePresentation.TemplateStyle.LevelFormat(oLevelTemplateName(Index)).FontSetting = oFontSetting
                        End If
                    End If
                Next
            Next
        Catch ex As Exception
            ShowErrorMessage(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Prepares the preview page: it makes sure the stock and Temp\Table folders exist, decides
    ''' through LoadNewExcel whether to regenerate, reuse the cache or keep the loaded workbook, and
    ''' then loads it and applies row and column headers.
    ''' </summary>
    Private Sub IntializeStep6()
        Me.Cursor = Cursors.WaitCursor
        Try

            If (Not Directory.Exists(gsFldrStock)) Then
                Directory.CreateDirectory(gsFldrStock)
            End If

            ' An open presentation regenerates only if TablePresentation no longer equals the
            ' snapshot. If there is no snapshot, generation is forced. If there is a snapshot but
            ' no open presentation, LoadNewExcel keeps its current value.
            If (Not IsNothing(TempTablePresentation) AndAlso gbPresentationOpen) Then
                LoadNewExcel = Not TablePresentation.Equals(TempTablePresentation)
            ElseIf IsNothing(TempTablePresentation) Then
                LoadNewExcel = True
            End If

            If Not Directory.Exists(Path.Combine(gsFldrStock, "Temp\Table\")) Then
                Directory.CreateDirectory(Path.Combine(gsFldrStock, "Temp\Table\"))
            End If
            If LoadNewExcel Then
                GenerateNewExcelFile()
            ElseIf Not gbPresentationOpen AndAlso Not LoadNewExcel Then

                ' When there is no open presentation and no change, the cached workbook is copied
                ' in as Table.xls. If the cache file is missing, the workbook is generated
                ' instead.
                If File.Exists(Path.Combine(msFldrCache, TableCache)) Then
                    ' Clearing Temp\Table first leaves only the one workbook in that folder.
                    DeleteDirectoryFiles(Path.Combine(gsFldrStock, "Temp\Table\"))
                    File.Copy(Path.Combine(msFldrCache, TableCache), Path.Combine(gsFldrStock, "Temp\Table\Table.xls"), True)
                    _ExcelFileName = TableCache
                Else
                    DeleteDirectoryFiles(Path.Combine(gsFldrStock, "Temp\Table\"))
                    GenerateNewExcelFile()
                End If
            End If

            If Not String.IsNullOrEmpty(_ExcelFileName) Then
                ' When a presentation is already open and unchanged, the workbook is loaded only
                ' on the first visit. LoadExcelAtfirstTimeOnly is then cleared, so later visits
                ' keep what the control already shows.
                If gbPresentationOpen And Not LoadNewExcel Then
                    If LoadExcelAtfirstTimeOnly = True Then
                        LoadSpreadsheetGear(_ExcelFileName)
                        LoadExcelAtfirstTimeOnly = False
                    End If
                Else
                    If _DbUserPreference.General.ShowExcel Then
                        LoadSpreadsheetGear(_ExcelFileName)
                    Else
                        LoadSpreadsheetGear(_ExcelFileName)
                    End If
                End If
                ' Resetting LoadNewExcel and marking the presentation open makes the next visit
                ' compare against the new snapshot instead of forcing generation again.
                LoadNewExcel = False
                gbPresentationOpen = True
            ElseIf String.IsNullOrEmpty(_ExcelFileName) Then
                ' GeneratePresentation returns no file name only when there is no data.
                MessageBoxControl.ShowMsg(DIMessage.MSG0005, Msg_IconType.Exclamation, Msg_ButtonType.OK, True)
            End If

            ' The headers are applied whether or not a workbook was loaded.
            ApplyRowAndColumnHeader(moSpreadsheet, DI5_ToolBar1)

            Me.Cursor = Cursors.Default
        Catch excp As COMException

            ' On an Excel interop failure, the Excel wrapper is closed and the current
            ' _ExcelFileName is reloaded into SpreadsheetGear. No message is shown.
            Me.Cursor = Cursors.Default
            goExcel.Close()
            If _DbUserPreference.General.ShowExcel Then
                LoadSpreadsheetGear(_ExcelFileName)
            Else
                LoadSpreadsheetGear(_ExcelFileName)
            End If
        Catch ex As Exception
            Me.Cursor = Cursors.Default
            ShowErrorMessage(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Repeats the cache-restore branch of IntializeStep6: it clears Temp\Table, copies the cached
    ''' workbook in as Table.xls and records TableCache as the file name.
    ''' </summary>
    Private Sub UploadFromCache()
        Try
            DeleteDirectoryFiles(Path.Combine(gsFldrStock, "Temp\Table\"))
            File.Copy(Path.Combine(msFldrCache, TableCache), Path.Combine(gsFldrStock, "Temp\Table\Table.xls"), True)
            _ExcelFileName = TableCache
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Deletes only the files directly in the folder; subfolders are left alone. Directory.GetFiles
    ''' throws if the folder does not exist, which is why IntializeStep6 creates Temp\Table before
    ''' calling this.
    ''' </summary>
    Private Sub DeleteDirectoryFiles(ByVal directoryPath As String)
        Dim sFilesName() As String = Directory.GetFiles(directoryPath)
        For Index As Integer = 0 To sFilesName.Length - 1
            File.Delete(sFilesName(Index))
        Next
    End Sub

    ''' <summary>
    ''' Closes any workbook open in Excel so the file can be overwritten, then generates the table
    ''' workbook. An empty file name means there is no data, and in that case nothing is cached and
    ''' the snapshot is unchanged.
    ''' </summary>
    Private Sub GenerateNewExcelFile()
        If Not IsNothing(goExcel) AndAlso Not IsNothing(goExcel.ExcelApp) Then
            goExcel.CloseWorkbook()
        End If
        ' gsFldrStock is joined by plain concatenation here, so it must already end with a path
        ' separator for the file to land in Temp\Table.
        _ExcelFileName = TablePresentation.GeneratePresentation(gsFldrStock + "Temp\Table")
        Me.DI5_ToolBar1.Buttons(62).Enabled = TablePresentation.IsAllowAutoFit
        If Not String.IsNullOrEmpty(_ExcelFileName) Then
            If Not Directory.Exists(msFldrCache) Then
                Directory.CreateDirectory(msFldrCache)
            End If
            ' After a successful generation, the cache holds both the workbook and the serialized
            ' presentation. The clone stored next becomes the snapshot that IntializeStep6
            ' compares with Equals.
            File.Copy(Path.Combine(gsFldrStock, "Temp\Table\" & _ExcelFileName), Path.Combine(msFldrCache, TableCache), True)
            TablePresentation.Save(Path.Combine(msFldrCache, SERIALIZE_TABLE_CACHE), False)
            TempTablePresentation = CType(TablePresentation.Clone, GaltaRio.Lib.DI_LibBAL.UI.Presentations.Table.TablePresentation)

        End If
    End Sub
    ''' <summary>
    ''' Embeds the Excel application window in pnlExcel and opens the workbook from Temp\Table under
    ''' the en-US culture. The caller's culture is restored afterwards.
    ''' </summary>
    Private Sub LoadExcel(ByVal excelfilename As String)
        Dim curCulture As CultureInfo = Thread.CurrentThread.CurrentCulture
        Thread.CurrentThread.CurrentCulture = New CultureInfo("en-US")
        goExcel.SetExcelToForeground()
        goExcel.SetAppSize(pnlExcel)
        goExcel.SetParent(pnlExcel.Handle.ToInt32)
        mxlBook = goExcel.ExcelApp.Workbooks.Open(gsFldrStock & "temp\table\" & excelfilename)

        pnlExcel.Visible = True

        goExcel.ExcelApp.Visible = True

        ' The size is set again once Excel is visible, so the window fills pnlExcel.
        goExcel.SetAppSize(pnlExcel)
        Thread.CurrentThread.CurrentCulture = curCulture
    End Sub

    ''' <summary>
    ''' Replaces the workbook shown in moSpreadsheet while holding its lock and using the en-US
    ''' culture. The Finally block releases the lock and restores the culture even when opening
    ''' fails.
    ''' </summary>
    Private Sub LoadSpreadsheetGear(ByVal excelfilename As String)
        Dim curCulture As CultureInfo = Thread.CurrentThread.CurrentCulture
        Thread.CurrentThread.CurrentCulture = New CultureInfo("en-US")
        moSpreadsheet.GetLock()
        Try
        ' The previous workbook is closed before the new one is assigned.
        If Not IsNothing(moSpreadsheet.ActiveWorkbook) Then
            moSpreadsheet.ActiveWorkbook.Close()

        End If

        moSpreadsheet.Visible = True

        ' A name with a directory part is opened as given. A bare name such as "Table.xls"
        ' resolves to gsFldrStock & "Temp\Table\Table.xls".
        If Not String.IsNullOrEmpty(Path.GetDirectoryName(excelfilename)) Then
            moSpreadsheet.ActiveWorkbook = SpreadsheetGear.Factory.GetWorkbook(excelfilename)
        Else
            moSpreadsheet.ActiveWorkbook = SpreadsheetGear.Factory.GetWorkbook(gsFldrStock & "Temp\Table\" & excelfilename)
        End If
        Try
            ' Worksheet protection is removed with a fixed password. Any failure is ignored, so a
            ' sheet that is unprotected or protected differently still loads.
            moSpreadsheet.ActiveWorksheet.Unprotect("galtario")
        Catch ex As Exception
        End Try

        ' Only shapes are displayed for drawing objects.
        moSpreadsheet.ActiveWorkbook.DisplayDrawingObjects = SpreadsheetGear.DisplayDrawingObjects.DisplayShapes
        Finally
            moSpreadsheet.ReleaseLock()
            Thread.CurrentThread.CurrentCulture = curCulture
        End Try
    End Sub


    ''' <summary>
    ''' Starts the folder dialog at the last saved location, or at the gallery folder when none is
    ''' set. That fallback is written back to gsLastSavedPresentationLocation even if the dialog is
    ''' cancelled.
    ''' </summary>
    Private Sub btnBrowse_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnBrowse.Click
        Dim OBrowse As FolderBrowserDialog
        OBrowse = New FolderBrowserDialog
        OBrowse.ShowNewFolderButton = True
        If String.IsNullOrEmpty(gsLastSavedPresentationLocation) Then
            gsLastSavedPresentationLocation = gsFldrGall
        End If
        OBrowse.SelectedPath = gsLastSavedPresentationLocation
        If OBrowse.ShowDialog = Windows.Forms.DialogResult.OK Then
            Me.txtGalleryLocation.Text = OBrowse.SelectedPath
        End If
        OBrowse = Nothing
    End Sub

    ''' <summary>
    ''' Save and SaveAs enable the location, browse button and file name and pre-fill the last
    ''' location. Open disables them and clears the name. Any other mode changes no controls, and
    ''' mbProcessedStep7 is set for every mode.
    ''' </summary>
    Private Sub InitiateStep7()
        Select Case _WizardMode
            Case Presentation.WizardMode.Save, Presentation.WizardMode.SaveAs
                If Not Directory.Exists(gsFldrGall) Then
                    Directory.CreateDirectory(gsFldrGall)
                End If
                If Not String.IsNullOrEmpty(gsLastSavedPresentationLocation) Then
                    Me.txtGalleryLocation.Text = gsLastSavedPresentationLocation
                Else
                    Me.txtGalleryLocation.Text = gsFldrGall
                End If
                Me.txtGalleryLocation.Enabled = True
                Me.btnBrowse.Enabled = True

                Me.txtFileName.Focus()
                Me.txtFileName.Enabled = True
                LoadGalleryFiles()

            Case Presentation.WizardMode.Open
                Me.txtGalleryLocation.Enabled = False
                Me.txtFileName.Text = ""
                Me.txtFileName.Enabled = False
                Me.btnBrowse.Enabled = False
                LoadGalleryFiles()
        End Select
        mbProcessedStep7 = True
    End Sub

    ''' <summary>
    ''' Lists the .xls files in gsFldrGall, not in the folder typed in txtGalleryLocation, by name
    ''' without extension. Items are appended without clearing the list first. On Windows, a
    ''' three-letter extension pattern such as *.xls also matches .xlsx files.
    ''' </summary>
    Private Sub LoadGalleryFiles()
        Dim sFldrPath As String = gsFldrGall, sFileName As String = ""

        Dim di As New DirectoryInfo(sFldrPath)
        Dim fi As FileInfo

        Dim aryFi() As FileInfo = di.GetFiles("*.xls")

        For Each fi In aryFi
            sFileName = Path.GetFileNameWithoutExtension(fi.Name)
            Me.lstFiles.Items.Add(sFileName)
        Next
    End Sub

    ''' <summary>
    ''' On page 7, Enter acts as Finish. SuppressKeyPress stops the key from reaching KeyPress and
    ''' the text box.
    ''' </summary>
    Private Sub txtFileName_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtFileName.KeyDown
        If miPgNumber = 7 AndAlso e.KeyData = Keys.Enter Then
            DI5_NavigationBar1_DINav_Finish_Clicked()
            e.SuppressKeyPress = True
        End If
    End Sub

    ''' <summary>
    ''' Typed characters that are not allowed in the file name are swallowed by setting Handled. Any
    ''' character that is not listed exits early and is accepted: for example, "a" is typed and "?"
    ''' is dropped.
    ''' </summary>
    Private Sub txtFileName_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtFileName.KeyPress
        Select Case e.KeyChar
            Case "["c, "]"c, "."c
            Case "\"c
            Case "/"c
            Case "*"c
            Case """"c
            Case "?"c
            Case "|"c
            Case "<"c
            Case ">"c
            Case ":"c
            Case "#"c
            Case Else
                Exit Sub
        End Select
        e.Handled = True
    End Sub

    ''' <summary>
    ''' Builds two status panels, one that springs to fill space and one centred at 60% of the form
    ''' width. The Double width is rounded to Integer, so a 1001-pixel form gives 600.6, which
    ''' becomes 601.
    ''' </summary>
    Private Sub InitializeStatusBar()
        Dim StatusText As New StatusBarPanel
        Dim StatusArea As New StatusBarPanel
        StatusText.AutoSize = StatusBarPanelAutoSize.Spring
        StatusArea.Alignment = HorizontalAlignment.Center
        StatusArea.Width = Me.Width * 0.6

    End Sub

    ''' <summary>
    ''' Returns False and shows a message when the row count is above the user's table limit or is
    ''' zero, and returns True otherwise. With a limit of 5000, 5001 rows gives MSG0527, 0 rows
    ''' gives MSG0005, and 5000 rows passes.
    ''' </summary>
    Private Function CheckTableDataLimits() As Boolean
        If (TablePresentation.PresentationDataRowCount > goUserPreference.DataView.TablePresentationLimit) Then
            MessageBoxControl.ShowMsg(DIMessage.MSG0527, Msg_IconType.Exclamation, Msg_ButtonType.OK, True)
            Return False
        ElseIf (TablePresentation.PresentationDataRowCount = 0) Then
            MessageBoxControl.ShowMsg(DIMessage.MSG0005, Msg_IconType.Exclamation, Msg_ButtonType.OK, True)
            Return False
        End If
        Return True

    End Function


End Class
