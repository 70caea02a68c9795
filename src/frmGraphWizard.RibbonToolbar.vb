' Handles the graph wizard's ribbon toolbar: saving the graph as a gallery workbook or a PNG or
' JPEG image, applying page setup and print preview, and switching the chart type. Each action
' works either on a live Excel instance through goExcel, when ShowExcel is on, or on the
' SpreadsheetGear workbook moSpreadsheet, which is always held under its lock. Calls into Excel
' are wrapped in a switch of the thread culture to en-US, and the previous culture is restored in
' a Finally block. Workbook saves go through SavePresentation, which fills the wizard's name
' fields, runs the Finish handler and then reads IsFileSaved to learn the outcome. Chart buttons
' update GraphPresentation and, only in Default wizard mode, the user preference; afterwards the
' toolbar check state and the TempGraphPresentation snapshot are refreshed.
Option Strict Off
Option Explicit On 
Imports System
Imports System.Data
Imports System.IO
Imports System.Math
Imports System.Data.OleDb
Imports System.Threading
Imports System.Globalization
Imports System.Drawing
Imports GaltaRio.Lib.DI_LibBAL.UI.Presentations
Imports GaltaRio.Lib.DI_LibDAL.Utility
Imports GaltaRio.Lib.DI_LibBAL.Utility
Imports GaltaRio.Lib.DI_LibDAL.Connection
Imports GaltaRio.Lib.DI_LibBAL.Connection
Imports GaltaRio.Lib.DI_LibBAL.UI.Presentations.Graph
Imports GaltaRio.Lib.DI_LibExcel
Imports GaltaRio.UC.DI_UCToolbarControl
Imports GaltaRio.UC.DI_UCMessageBoxControl

Partial Public Class frmGraphWizard
    Inherits GaltaRio.UC.DI_UCRTLControl.RTLForm

    ''' <summary>
    ''' Raised after an existing presentation is saved again from the toolbar, but only when the
    ''' save succeeds and the wizard is not in import mode.
    ''' </summary>
    Public Event PresentationSave As GraphPresentationSaveDelegate

    ''' <summary>
    ''' Set True once the user confirms the Save As dialog, or when an already saved presentation is
    ''' saved again.
    ''' </summary>
    Private IsFileSavedInEditMode As Boolean
    Dim Thumbnail_Extension As String = ".jpg"
    ''' <summary>
    ''' Records that pie was the last chart type chosen. The column, line and strip buttons check it
    ''' so that series colours are applied again only once, on the first switch away from a pie
    ''' chart in Excel.
    ''' </summary>
    Private IsPieChart As Boolean

    ''' <summary>
    ''' Returns a full-size image of the active sheet's chart area, taken from the bitmap that Copy
    ''' places on the clipboard. It returns Nothing when no bitmap is there or when any step throws.
    ''' The clipboard is cleared on every exit, so whatever it held before this call is lost.
    ''' </summary>
    Private Shared Function ExtractFullImageForGraph(ByRef xlWorkBook As Excel.Workbook) As Image
        Dim iData As IDataObject
        Dim objImg As System.Drawing.Bitmap
        Dim oGraphics As Graphics
        Dim objThumbnail As Image = Nothing
        Dim Callback As System.Drawing.Image.GetThumbnailImageAbort
        Dim res As IntPtr
        Try
            ' The copy goes through the system clipboard, so this call needs a thread that may use
            ' the clipboard (an STA thread).
            xlWorkBook.ActiveSheet.ChartArea.Copy()
            iData = Clipboard.GetDataObject()
            ' if iData contains BitMap
            If iData.GetDataPresent(DataFormats.Bitmap) Then
                ' extract BitMap from Clipboard

                objImg = Clipboard.GetDataObject.GetData(DataFormats.Bitmap.ToString, True)
                oGraphics = Graphics.FromImage(objImg)
                Using clipImg As Image = Clipboard.GetDataObject.GetData(DataFormats.Bitmap.ToString, True)
                    oGraphics.DrawImage(clipImg, 0, 0)
                End Using
                ' A thumbnail at the bitmap's own width and height is a new image of the same
                ' size. It therefore stays usable after objImg is disposed in the Finally block.
                objThumbnail = objImg.GetThumbnailImage(objImg.Width, objImg.Height, Callback, res)

            End If
        Catch ex As Exception
            ' The error is not reported; the caller only receives Nothing.
            objThumbnail = Nothing
        Finally
            If oGraphics IsNot Nothing Then oGraphics.Dispose()
            If objImg IsNot Nothing Then objImg.Dispose()
            objImg = Nothing
            oGraphics = Nothing
            iData = Nothing
            Clipboard.Clear()
        End Try
        Return objThumbnail
    End Function

#Region "Ribbon Toolbar Handlers"

#Region "Open Save DialogBox"

    ''' <summary>
    ''' Either shows the Save As dialog or saves the current presentation again. The Excel chart
    ''' type is read back and the Excel workbook saved first, and if that step throws nothing else
    ''' happens. A confirmed dialog saves a gallery .xls through SavePresentation, or exports a PNG
    ''' or JPEG image. The resave path writes the .xls beside _ReportName. miPgNumber is 3 while the
    ''' save runs and is set back to 2 afterwards.
    ''' </summary>
    Private Sub OpenSaveDialogue(ByVal openSavefileDialogue As Boolean, ByVal saveType As SaveMode, ByVal presentationWizardMode As Presentation.WizardMode)
        Dim bSetFlagSuccess As Boolean = True
        Dim strActiveBookName As String = String.Empty
        Dim prevCulture As CultureInfo = Thread.CurrentThread.CurrentCulture

        ' A first save in Default mode starts in the last folder used for saving. On the very
        ' first save it falls back to gsFldrGall.
        If _WizardMode = GaltaRio.Lib.DI_LibBAL.UI.Presentations.Presentation.WizardMode.Default And IsFileSaved = False Then
            If String.IsNullOrEmpty([Global].gsLastSavedPresentationLocation) Then [Global].gsLastSavedPresentationLocation = [Global].gsFldrGall
            dlgSaveAs.InitialDirectory = [Global].gsLastSavedPresentationLocation
            dlgSaveAs.Filter = "Gallery(*.xls)|*.xls|PNG(*.png)|*.png|JPEG(*.jpg)|*.jpg"
            dlgSaveAs.FilterIndex = 0
            Try
                ' A name is built from the title only for the "_en" database language; every other
                ' language gets the plain GRAPH name. For example, Title "Pop" and Subtitle
                ' "Urban" give GetValidFileName("Pop Urban") & " - " & GRAPH.
                If _DbUserPreference.Database.DatabaseLanguage.ToLower() = "_en" Then

                    ' Both title and subtitle must be non-empty for the combined name. A title
                    ' without a subtitle falls to the next branch and uses the title alone.
                    If Not (String.IsNullOrEmpty(GraphPresentation.TablePresentation.Title) OrElse String.IsNullOrEmpty(GraphPresentation.TablePresentation.Subtitle)) Then
                        dlgSaveAs.FileName = DICommon.GetValidFileName(GraphPresentation.TablePresentation.Title & " " & GraphPresentation.TablePresentation.Subtitle) & " - " & GRAPH
                    ElseIf Not String.IsNullOrEmpty(GraphPresentation.TablePresentation.Title) Then
                        dlgSaveAs.FileName = DICommon.GetValidFileName(GraphPresentation.TablePresentation.Title) & " - " & GRAPH
                    Else
                        dlgSaveAs.FileName = GRAPH
                    End If
                Else
                    dlgSaveAs.FileName = GRAPH
                End If
                ' The suggested name is then adjusted to a length that fits the chosen folder. Any
                ' error in building the name is ignored, and whatever name was already set is
                ' kept.
                dlgSaveAs.FileName = DICommon.GetValidLengthFileName(dlgSaveAs.InitialDirectory, dlgSaveAs.FileName, GaltaRio.Lib.DI_LibBAL.UI.Presentations.Presentation.PresentationType.Graph)
            Catch ex As Exception
            End Try
        ElseIf bSetFlagSuccess Then
            ' An already saved presentation, or a wizard not in Default mode, reuses the existing
            ' report's folder and base name.
            dlgSaveAs.InitialDirectory = _PresentationPath
            dlgSaveAs.Filter = "Gallery(*.xls)|*.xls|PNG(*.png)|*.png|JPEG(*.jpg)|*.jpg"
            dlgSaveAs.FilterIndex = 0
            dlgSaveAs.FileName = Path.GetFileNameWithoutExtension(_ReportName)
        End If

        ' Add Chart Into Active workbook
        Try
            ' The chart type is read back from the Excel chart so that a type changed directly in
            ' Excel is kept. The user preference is updated only in Default mode.
            If _DbUserPreference.General.ShowExcel Then ' inserting in Excel Macro work sheet
                Thread.CurrentThread.CurrentCulture = New CultureInfo("en-US")
                mxlBook = goExcel.ExcelApp.Workbooks(1)
                mxlBook.Sheets(1).Select()
                goExcel.ExcelApp.Charts(1).Select()
                If _WizardMode = Presentation.WizardMode.Default Then
                    _DbUserPreference.Chart.ChartType = goExcel.ExcelApp.ActiveChart.ChartType
                End If
                GraphPresentation.TablePresentation.ChartType = goExcel.ExcelApp.ActiveChart.ChartType
                goExcel.ExcelApp.ActiveWorkbook.Save()
            End If
        Catch ex As Exception
            bSetFlagSuccess = False
        Finally
            Thread.CurrentThread.CurrentCulture = prevCulture
        End Try

        If bSetFlagSuccess Then
            miPgNumber = 3
            ' The dialog appears only when the caller asks for it and the wizard is in Default
            ' mode. Otherwise the resave branch runs, and it does anything only if the
            ' presentation was saved before.
            If openSavefileDialogue = True And presentationWizardMode = GaltaRio.Lib.DI_LibBAL.UI.Presentations.Presentation.WizardMode.Default Then
                dlgSaveAs.AddExtension = 0
                Try
                    ' Cancelling the dialog leaves every field unchanged.
                    If (dlgSaveAs.ShowDialog = Windows.Forms.DialogResult.OK) Then
                        IsFileSavedInEditMode = True

                        Try
                            Thread.CurrentThread.CurrentCulture = New CultureInfo("en-US")

                            If _DbUserPreference.General.ShowExcel Then
                                ' The active workbook's full name is the source the image exports
                                ' below are taken from.
                                strActiveBookName = goExcel.ExcelApp.ActiveWorkbook.FullName
                            Else
                                strActiveBookName = moSpreadsheet.ActiveWorkbook.FullName
                            End If
                        Catch ex As Exception
                        Finally
                            Thread.CurrentThread.CurrentCulture = prevCulture
                        End Try
                        If saveType = SaveMode.Save Then
                            ' Only SaveMode.Save records the chosen folder as the place to start
                            ' the next save.
                            [Global].gsLastSavedPresentationLocation = System.IO.Path.GetDirectoryName(dlgSaveAs.FileName)
                        End If
                        ' FilterIndex counts the filter string's entries from 1: 1 is gallery
                        ' .xls, 2 is PNG and 3 is JPEG. Only the gallery case updates _ReportName,
                        ' IsFileSaved and the form caption, and only when the save succeeds. The
                        ' image exports leave the saved state as it was.
                        Select Case dlgSaveAs.FilterIndex
                            Case 1
                                ' The extension is added only when it is missing. For example,
                                ' "Pop" becomes "Pop.xls", while "Pop.xls" is left unchanged.
                                If Not dlgSaveAs.FileName.EndsWith(".xls") Then
                                    dlgSaveAs.FileName += ".xls"
                                End If
                                _PresentationPath = Path.GetDirectoryName(dlgSaveAs.FileName)
                                Dim bSaveSuccess As Boolean = SavePresentation(dlgSaveAs.FileName, True)
                                If bSaveSuccess Then
                                    _ReportName = dlgSaveAs.FileName
                                    IsFileSaved = True
                                    Me.Text = Path.GetFileNameWithoutExtension(_ReportName)
                                End If
                            Case 2
                                Try
                                    Thread.CurrentThread.CurrentCulture = New CultureInfo("en-US")
                                    If Not dlgSaveAs.FileName.EndsWith(".png") Then
                                        dlgSaveAs.FileName += ".png"
                                    End If
                                    ' If reading the workbook name failed above, strActiveBookName
                                    ' is still empty here. Image export errors are shown to the
                                    ' user.
                                    CreateThumbnail(strActiveBookName, dlgSaveAs.FileName, System.Drawing.Imaging.ImageFormat.Png, 1, DiPresentationPageSetupControl1.CustomSize)
                                Catch ex As Exception
                                    ShowErrorMessage(ex)
                                Finally
                                    Thread.CurrentThread.CurrentCulture = prevCulture
                                End Try
                            Case 3
                                Try
                                    Thread.CurrentThread.CurrentCulture = New CultureInfo("en-US")
                                    If Not dlgSaveAs.FileName.EndsWith(".jpg") Then
                                        dlgSaveAs.FileName += ".jpg"
                                    End If
                                    ' Same export as the PNG case, with only the image format and
                                    ' the extension changed.
                                    CreateThumbnail(strActiveBookName, dlgSaveAs.FileName, System.Drawing.Imaging.ImageFormat.Jpeg, 1, DiPresentationPageSetupControl1.CustomSize)
                                Catch ex As Exception
                                    ShowErrorMessage(ex)
                                Finally
                                    Thread.CurrentThread.CurrentCulture = prevCulture
                                End Try

                        End Select
                    End If
                Catch ex As PathTooLongException
                    ' A chosen path that is too long shows a message instead of saving.
                    MessageBoxControl.ShowMsg(GaltaRio.UC.DI_UCMessageBoxControl.DIMessage.PathTooLong, Msg_IconType.mICritical, Msg_ButtonType.mBTOk, True)
                End Try
            Else
                If IsFileSaved = True Then
                    IsFileSavedInEditMode = True
                    ' The resave always targets an .xls file with the report's base name in the
                    ' report's folder, and skips the duplicate check. For example, _ReportName
                    ' "C:\G\Pop.png" is saved as "C:\G\Pop.xls".
                    Dim bSaveSuccess As Boolean = SavePresentation(Path.Combine(Path.GetDirectoryName(_ReportName), Path.GetFileNameWithoutExtension(_ReportName) & ".xls"), False)
                    If bSaveSuccess Then
                        If Not WizardMode = GaltaRio.Lib.DI_LibBAL.UI.Presentations.Presentation.WizardMode.ImportMode Then
                            RaiseEvent PresentationSave()
                        End If
                    End If
                End If
            End If
            miPgNumber = 2
        End If
    End Sub

    ''' <summary>
    ''' Returns False when an existing file blocks the save. A thrown exception is swallowed
    ''' and also returns False.
    ''' </summary>
    Private Function SavePresentation(ByVal presentationFileWithPath As String, ByVal checkDuplicacy As Boolean) As Boolean
        ' Starts as True, so a save that goes ahead is judged only by IsFileSaved after the Finish
        ' handler runs.
        Dim SaveSuccessful As Boolean = True
        Try
            Dim templateFileWithPath As String
            templateFileWithPath = presentationFileWithPath
            ' For a file that is not a graph presentation, the existence check uses a sibling name
            ' instead. For example, "Pop.xls" is checked as "Pop - Graph.xls" in
            ' _PresentationPath. Duplicate checking is then turned off.
            If Presentation.GetPresentationType(presentationFileWithPath) <> GaltaRio.Lib.DI_LibBAL.UI.Presentations.Presentation.PresentationType.Graph Then
                templateFileWithPath = Path.Combine(_PresentationPath, Path.GetFileNameWithoutExtension(presentationFileWithPath) & " - Graph" & Path.GetExtension(presentationFileWithPath))
                checkDuplicacy = False
            End If
            ' Outside Default mode only the file name is kept, and the file is always placed in
            ' _PresentationPath. For example, "D:\x\Pop.xls" becomes _PresentationPath\Pop.xls.
            If _WizardMode <> Presentation.WizardMode.Default Then
                presentationFileWithPath = Path.Combine(_PresentationPath, Path.GetFileName(presentationFileWithPath))
            End If

            ' The save goes ahead when the presentation was saved before, when the checked file
            ' does not exist, or when a duplicate check was requested. For example, take a
            ' non-graph file whose " - Graph" sibling already exists, with IsFileSaved False. It
            ' shows the "already exists" message and returns False.
            If IsFileSaved = True Or File.Exists(templateFileWithPath) = False Or checkDuplicacy = True Then
                ' The folder and base name are written to the wizard's location and name fields
                ' ahead of the finish step.
                txtGalleryLocation.Text = _PresentationPath
                txtFileName.Text = Path.GetFileNameWithoutExtension(presentationFileWithPath)
                Me.DI5_NavigationBar1_DINav_Finish_Clicked()
                ' The finish handler reports its own failures and leaves IsFileSaved False.
                SaveSuccessful = IsFileSaved
            Else
                If Not checkDuplicacy Then
                    GaltaRio.UC.DI_UCMessageBoxControl.MessageBoxControl.ShowMsg(GaltaRio.UC.DI_UCMessageBoxControl.DIMessage.PresentationFileAlreadyExists, Msg_IconType.mIInformation, Msg_ButtonType.mBTOk)
                    SaveSuccessful = False
                End If
            End If
        Catch ex As Exception
            SaveSuccessful = False
        End Try
        Return SaveSuccessful
    End Function
#End Region


#Region "Apply/Get.. Print Settings to/from Ribbon Toolbar"
    ''' <summary>
    ''' Copies paper size, orientation and fit-to-page from the page setup control onto the active
    ''' sheet of whichever engine is in use, and can show a print preview. It then refreshes the
    ''' form and stores the settings through SetPageSetupInLibrary. Any error ends the method
    ''' silently, and the culture is restored either way.
    ''' </summary>
    Private Sub ApplyPrintSettings(ByVal ShowPreview As Boolean)
        Dim prevCulture As CultureInfo = Thread.CurrentThread.CurrentCulture
        Try
            Thread.CurrentThread.CurrentCulture = New CultureInfo("en-US")
            If _DbUserPreference.General.ShowExcel Then
                Try
                    ' A size of 0 leaves the paper size as it is. In Excel a rejected size is
                    ' ignored, and the remaining settings are still applied.
                    If DiPresentationPageSetupControl1.DIPageSetupSize <> 0 Then
                        goExcel.ExcelApp.ActiveSheet.PageSetup.PaperSize = DiPresentationPageSetupControl1.DIPageSetupSize
                    End If
                Catch ex As Exception
                End Try
                If DiPresentationPageSetupControl1.PageOrientation = GaltaRio.UC.DI_UCPresentationPageSetupControl.Orientation.Portrait Then
                    goExcel.ExcelApp.ActiveSheet.PageSetup.Orientation = Excel.XlPageOrientation.xlPortrait
                Else
                    goExcel.ExcelApp.ActiveSheet.PageSetup.Orientation = Excel.XlPageOrientation.xlLandscape
                End If
                ' In Excel, fit-to-page sets one page wide and one page tall only when the option
                ' is on; turning it off changes nothing here. SpreadsheetGear below receives the
                ' flag in both cases.
                If DiPresentationPageSetupControl1.FitToPage Then
                    goExcel.ExcelApp.ActiveSheet.PageSetup.FitToPagesWide = 1
                    goExcel.ExcelApp.ActiveSheet.PageSetup.FitToPagesTall = 1
                End If
                If ShowPreview Then
                    goExcel.ExcelApp.ActiveWindow.SelectedSheets.PrintPreview()
                End If
            Else
                ' SpreadsheetGear access happens under the workbook lock. The lock is released in
                ' Finally even if the preview throws.
                moSpreadsheet.GetLock()
                Try
                Dim s As SpreadsheetGear.IPageSetup = moSpreadsheet.ActiveWorksheet.PageSetup
                If DiPresentationPageSetupControl1.DIPageSetupSize <> 0 Then
                    ' The control's size value is cast straight to SpreadsheetGear's PaperSize, so
                    ' both must use the same numbering.
                    s.PaperSize = CType(DiPresentationPageSetupControl1.DIPageSetupSize, SpreadsheetGear.PaperSize)
                End If
                If DiPresentationPageSetupControl1.PageOrientation = GaltaRio.UC.DI_UCPresentationPageSetupControl.Orientation.Landscape Then
                    s.Orientation = SpreadsheetGear.PageOrientation.Landscape
                Else
                    s.Orientation = SpreadsheetGear.PageOrientation.Portrait
                End If
                s.FitToPages = DiPresentationPageSetupControl1.FitToPage
                If ShowPreview Then
                    moSpreadsheet.PrintPreview()
                End If
                Finally
                moSpreadsheet.ReleaseLock()
                End Try
            End If
            Me.Refresh()
            SetPageSetupInLibrary()
        Catch ex As Exception

        Finally
            Thread.CurrentThread.CurrentCulture = prevCulture
        End Try
    End Sub
#End Region


#End Region

    ''' <summary>
    ''' First selects the first sheet and chart in the engine in use, ignoring any failure, and then
    ''' acts on the clicked button. After every button, including ones not handled below, the
    ''' toolbar check state is set from the presentation's chart type and a new clone of
    ''' GraphPresentation is stored.
    ''' </summary>
    Private Sub DI5_ToolBar1_ButtonClicked(ByVal ButtonType As GaltaRio.UC.DI_UCToolbarControl.ButtonTypes) Handles DI5_ToolBar1.ButtonClicked
        Dim prevCulture As CultureInfo = Thread.CurrentThread.CurrentCulture
        Try
            Thread.CurrentThread.CurrentCulture = New CultureInfo("en-US")
            If _DbUserPreference.General.ShowExcel Then ' inserting in Excel Macro work sheet
                ' Excel collections count from 1, while SpreadsheetGear's Sheets(0) below counts
                ' from 0; both select the first sheet.
                mxlBook = goExcel.ExcelApp.Workbooks(1)
                mxlBook.Sheets(1).Select()
                goExcel.ExcelApp.Charts(1).Select()
            Else
                moSpreadsheet.GetLock()
                Try
                    moSpreadsheet.ActiveWorkbook.Sheets(0).Select()
                Finally
                    moSpreadsheet.ReleaseLock()
                End Try
            End If
        Catch ex As Exception
        Finally
            Thread.CurrentThread.CurrentCulture = prevCulture
        End Try

        Select Case ButtonType
            Case GaltaRio.UC.DI_UCToolbarControl.ButtonTypes.GraphDataLabels
                ' This button toggles footnote visibility and always sets the footnotes to
                ' multi-line style. It then stores a copy of the appearance in TempStyleTemplate
                ' and rebuilds the whole presentation.
                If GraphPresentation.GraphAppearence.Footnotes.Show = True Then
                    GraphPresentation.GraphAppearence.Footnotes.Show = False
                Else
                    GraphPresentation.GraphAppearence.Footnotes.Show = True
                End If
                GraphPresentation.GraphAppearence.Footnotes.FontTemplate.GraphFootnoteInLine = GaltaRio.Lib.DI_LibBAL.UI.Presentations.FootNoteDisplayStyle.MultipleLine
                TempStyleTemplate = CType(GraphPresentation.GraphAppearence.Clone(), Common.StyleTemplate)
                ApplyFormat = TemplateComparison.ApplyWithoutCompare
                UpdatePresentation()

            Case GaltaRio.UC.DI_UCToolbarControl.ButtonTypes.GraphColumn
                ' With Excel shown, the Excel chart itself is changed here. This branch reads the
                ' global preference rather than _DbUserPreference.
                If [Global].goUserPreference.General.ShowExcel Then
                    Thread.CurrentThread.CurrentCulture = New CultureInfo("en-US")
                    goExcel.ExcelApp.ActiveChart.ChartArea.Select()
                    ' The same numeric code goes to the Excel chart, to the user preference
                    ' (Default mode only) and to the presentation, together with the
                    ' SpreadsheetGear type set beside it.
                    goExcel.ExcelApp.ActiveChart.ChartType = 51 'Clustered_Column; using default chart type 
                    ' Series colours are applied again only on the first switch away from a pie
                    ' chart.
                    If IsPieChart Then
                        clsExcel.SetSeriesColor(goExcel)
                        IsPieChart = False
                    End If
                    Thread.CurrentThread.CurrentCulture = prevCulture
                End If
                If _WizardMode = GaltaRio.Lib.DI_LibBAL.UI.Presentations.Presentation.WizardMode.Default Then
                    _DbUserPreference.Chart.ChartType = 51
                End If
                GraphPresentation.TablePresentation.ChartType = 51
                GraphPresentation.SpreadsheetGearChartType = SpreadsheetGear.Charts.ChartType.ColumnClustered
                ApplyFormat = TemplateComparison.ApplyWithoutCompare
                ' Without Excel, the SpreadsheetGear chart is changed in place and saved, and the
                ' presentation is not rebuilt.
                If _DbUserPreference.General.ShowExcel = False Then
                    UpdateChartType(GraphPresentation.SpreadsheetGearChartType)
                End If

            Case GaltaRio.UC.DI_UCToolbarControl.ButtonTypes.GraphLine
                ' Follows the same steps as the column button, with its own numeric code and
                ' SpreadsheetGear type.
                If [Global].goUserPreference.General.ShowExcel Then
                    Thread.CurrentThread.CurrentCulture = New CultureInfo("en-US")
                    goExcel.ExcelApp.ActiveChart.ChartArea.Select()
                    goExcel.ExcelApp.ActiveChart.ChartType = 57
                    If IsPieChart Then
                        clsExcel.SetSeriesColor(goExcel)
                        IsPieChart = False
                    End If
                    Thread.CurrentThread.CurrentCulture = prevCulture
                End If
                If _WizardMode = GaltaRio.Lib.DI_LibBAL.UI.Presentations.Presentation.WizardMode.Default Then
                    _DbUserPreference.Chart.ChartType = 57
                End If
                GraphPresentation.TablePresentation.ChartType = 57
                GraphPresentation.SpreadsheetGearChartType = SpreadsheetGear.Charts.ChartType.BarClustered
                ApplyFormat = TemplateComparison.ApplyWithoutCompare

                If _DbUserPreference.General.ShowExcel = False Then
                    UpdateChartType(GraphPresentation.SpreadsheetGearChartType)
                End If

            Case GaltaRio.UC.DI_UCToolbarControl.ButtonTypes.GraphStrip
                ' Follows the same steps as the column button, with its own numeric code and
                ' SpreadsheetGear type.
                If [Global].goUserPreference.General.ShowExcel Then
                    Thread.CurrentThread.CurrentCulture = New CultureInfo("en-US")
                    goExcel.ExcelApp.ActiveChart.ChartArea.Select()
                    goExcel.ExcelApp.ActiveChart.ChartType = 4
                    If IsPieChart Then
                        clsExcel.SetSeriesColor(goExcel)
                        IsPieChart = False
                    End If
                    Thread.CurrentThread.CurrentCulture = prevCulture
                End If
                If _WizardMode = GaltaRio.Lib.DI_LibBAL.UI.Presentations.Presentation.WizardMode.Default Then
                    _DbUserPreference.Chart.ChartType = 4
                End If
                GraphPresentation.TablePresentation.ChartType = 4
                GraphPresentation.SpreadsheetGearChartType = SpreadsheetGear.Charts.ChartType.Line
                ApplyFormat = TemplateComparison.ApplyWithoutCompare
                If _DbUserPreference.General.ShowExcel = False Then
                    UpdateChartType(GraphPresentation.SpreadsheetGearChartType)
                End If

            ' The pie button sets the chart type first, then calls MovetoXaxis and rebuilds. The
            ' Excel chart is recoloured last so that the pie colours land on the rebuilt chart.
            Case GaltaRio.UC.DI_UCToolbarControl.ButtonTypes.GraphPie
                Dim IsGraphActive As Boolean = False
                IsPieChart = True
                If _WizardMode = GaltaRio.Lib.DI_LibBAL.UI.Presentations.Presentation.WizardMode.Default Then
                    _DbUserPreference.Chart.ChartType = 5
                End If
                GraphPresentation.TablePresentation.ChartType = 5
                GraphPresentation.SpreadsheetGearChartType = SpreadsheetGear.Charts.ChartType.Pie
                ApplyFormat = TemplateComparison.ApplyWithoutCompare

                ' With Excel shown, a rebuild happens only when at least one column field exists.
                ' Without Excel, the presentation is always rebuilt.
                If GraphPresentation.TablePresentation.Fields.Columns.Count > 0 Then
                    IsGraphActive = True
                End If
                MovetoXaxis()
                If IsGraphActive Or _DbUserPreference.General.ShowExcel = False Then
                    UpdatePresentation() 'it will refresh graph if only thematics exists and columns = 0
                End If
                If [Global].goUserPreference.General.ShowExcel Then
                    Thread.CurrentThread.CurrentCulture = New CultureInfo("en-US")
                    goExcel.ExcelApp.ActiveChart.ChartArea.Select()
                    goExcel.ExcelApp.ActiveChart.ChartType = 5
                    ' PieChartColor receives the chart type from the global user preference, not
                    ' from the presentation.
                    clsExcel.PieChartColor(goExcel, [Global].goUserPreference.Chart.ChartType)
                    Thread.CurrentThread.CurrentCulture = prevCulture
                End If


        End Select

        SetToolbarChekedStatus(GraphPresentation.TablePresentation.ChartType)
        ' Because the snapshot is taken after every button, it always holds the state as of the
        ' most recent toolbar change.
        TempGraphPresentation = GraphPresentation.Clone  'store clone of graph presentation before finish
        Me.Focus()
    End Sub

    ''' <summary>
    ''' Takes the first shape on the active sheet as the chart. It throws if the sheet has no
    ''' shapes, and the lock is still released. The workbook is saved after each change.
    ''' </summary>
    Private Sub UpdateChartType(ByVal charttype As SpreadsheetGear.Charts.ChartType)
        moSpreadsheet.GetLock()
        Try
        Dim shapes As SpreadsheetGear.Shapes.IShapes = moSpreadsheet.ActiveWorksheet.Shapes
        Dim myChart As SpreadsheetGear.Charts.IChart
        ' The Shapes collection counts from 0, so this takes the first shape on the sheet whatever
        ' else the sheet holds.
        myChart = shapes(0).Chart
        myChart.ChartType = charttype
        moSpreadsheet.ActiveWorkbook.Save()
        Finally
            moSpreadsheet.ReleaseLock()
        End Try
    End Sub

End Class
