' Runs the table form's toolbar, print settings, left panel and report-layout saving. Toolbar
' clicks toggle a setting on TablePresentation, mirror it on the button's Checked state and set
' miPgNumber to the wizard step to rebuild. UpdatePresentation then regenerates the table through
' IntializeStep6, and UpdateSteps reloads the step that miPgNumber selects. Every change to the
' SpreadsheetGear view runs between GetLock and ReleaseLock on that view. The title and border
' button opens a second frmTable1 that edits the same TablePresentation, and its ParentRef lets it
' load the regenerated table into this form's spreadsheet. TempStyleTemplate holds a copy of the
' current style that UpdateTemplate reads back.
Imports GaltaRio.Lib.DI_LibBAL.UI
Imports GaltaRio.Lib.DI_LibBAL.UI.Presentations
Imports GaltaRio.Lib.DI_LibBAL.UI.Connection
Imports GaltaRio.Lib.DI_LibBAL.UI.UserPreference
Imports GaltaRio.Lib.DI_LibBAL.UI.Presentations.Common.TableGraph
Imports GaltaRio.Lib.DI_LibBAL.UI.Presentations.Common
Imports GaltaRio.Lib.DI_LibDAL.Connection
Imports GaltaRio.Lib.DI_LibDAL.Queries
Imports GaltaRio.Lib.DI_LibDAL
Imports GaltaRio.Lib.DI_LibSpreadsheet
Imports GaltaRio.Lib.DI_LibBAL
Imports GaltaRio.Lib.DI_LibExcel

Imports GaltaRio.Lib.DI_LibBAL.UI.ExcelAddInUtilities
Imports GaltaRio.Lib.DI_LibBAL.Utility
Imports System.Threading
Imports Microsoft.Win32
Imports GaltaRio.Lib.DI_LibDAL.Utility

Imports GaltaRio.Lib.DI_LibBAL.UI.Common
Imports GaltaRio.Lib.DI_LibSdmx.Localization

Partial Public Class frmTable1
    Inherits GaltaRio.UC.DI_UCRTLControl.RTLForm

	Private Enum SaveMode
		Save
		SaveAs
	End Enum

	Public Enum SelectionReportType
		DataView
		DataBase
		ReportSelection
		SavedSelection
		OpenSelection
	End Enum

    ''' <summary>
    ''' SingleStepMode is the mode given to the popup copy of this form that the title and border
    ''' button opens.
    ''' </summary>
    Public Enum TablePresentationMode
        WizardMode
        SingleStepMode
	End Enum

#Region "Print Settings Methods"
	''' <summary>
	''' Copies the page-setup control's values onto the active worksheet, optionally shows a print
	''' preview, and then calls SetPageSetupInLibrary. Any exception is swallowed by the outer Try,
	''' so a failure anywhere also skips SetPageSetupInLibrary.
	''' </summary>
	Private Sub ApplyPrintSettings(ByVal ShowPreview As Boolean)
		Try
			Dim PageSetUp As SpreadsheetGear.IPageSetup
			Me.moSpreadsheet.GetLock()
			Try
			PageSetUp = moSpreadsheet.ActiveWorksheet.PageSetup
			' A size of 0 leaves the worksheet's current paper size unchanged.
			If Not DiPresentationPageSetupControl1.DIPageSetupSize = 0 Then
				PageSetUp.PaperSize = DiPresentationPageSetupControl1.DIPageSetupSize
			End If
			If DiPresentationPageSetupControl1.PageOrientation = UC.DI_UCPresentationPageSetupControl.Orientation.Landscape Then
				PageSetUp.Orientation = SpreadsheetGear.PageOrientation.Landscape
			Else
				PageSetUp.Orientation = SpreadsheetGear.PageOrientation.Portrait
			End If

			PageSetUp.FitToPages = DiPresentationPageSetupControl1.FitToPage

			' The preview runs while the lock is held, and the Finally releases the lock even if
			' the preview throws.
			If ShowPreview = True Then
				Me.moSpreadsheet.PrintPreview()
			End If
			Finally
			Me.moSpreadsheet.ReleaseLock()
			End Try

			' This call runs only after the lock has been released and only if every earlier step
			' succeeded.
			SetPageSetupInLibrary()
		Catch ex As Exception
		End Try
	End Sub

	''' <summary>
	''' Handles both expanding the print section and resizing the page-setup control. Scrolling the
	''' sender into view keeps the grown content visible in the left panel. The sender must be a
	''' Control or the cast throws.
	''' </summary>
	Private Sub xptbsPrint_Expanded(ByVal sender As Object, ByVal e As System.EventArgs) Handles xptbsPrint.Expanded, DiPresentationPageSetupControl1.Resize
        If Not sender Is Nothing Then
            pnlLeft.ScrollControlIntoView(CType(sender, Control))
        End If
	End Sub

#End Region

#Region "ToolBar"
   
    ''' <summary>
    ''' Every case changes one setting and records in miPgNumber which step UpdateSteps must reload.
    ''' Afterwards, all buttons except TitleBorderColor and AutoFitColumns re-clone the style and
    ''' call UpdatePresentation. miPgNumber is then set to 6 on every click, whatever the case set.
    ''' </summary>
    Private Sub DI5_ToolBar1_ButtonClicked(ByVal ButtonType As UC.DI_UCToolbarControl.ButtonTypes) Handles DI5_ToolBar1.ButtonClicked
		Dim frmTablePopup As frmTable1
		
		Select Case ButtonType

			Case UC.DI_UCToolbarControl.ButtonTypes.SuppresDuplicateRows
                If TablePresentation.IsSuppressDuplicateRows Then
                    TablePresentation.IsSuppressDuplicateRows = False
						Me.DI5_ToolBar1.Buttons(UC.DI_UCToolbarControl.ButtonTypes.SuppresDuplicateRows).Checked = False
					Else
                        TablePresentation.IsSuppressDuplicateRows = True
						Me.DI5_ToolBar1.Buttons(UC.DI_UCToolbarControl.ButtonTypes.SuppresDuplicateRows).Checked = True
				End If

				' Step 1 makes UpdateSteps refill the sort list and reload the table steps.
				Me.miPgNumber = 1

			Case UC.DI_UCToolbarControl.ButtonTypes.SuppressDuplicatesColumns
                If TablePresentation.IsSuppressDuplicateColumns Then
                    TablePresentation.IsSuppressDuplicateColumns = False
						Me.DI5_ToolBar1.Buttons(UC.DI_UCToolbarControl.ButtonTypes.SuppressDuplicatesColumns).Checked = False
					Else
                        TablePresentation.IsSuppressDuplicateColumns = True
						Me.DI5_ToolBar1.Buttons(UC.DI_UCToolbarControl.ButtonTypes.SuppressDuplicatesColumns).Checked = True
				End If

				Me.miPgNumber = 1

			Case UC.DI_UCToolbarControl.ButtonTypes.AutoFitColumns
				' Autofit works on the saved workbook file, not on the live view. DIExcel opens
				' the file at FullName, autofits and saves it, and then the view is reloaded from
				' that same file. The last column argument leaves out the trailing extra columns:
				' for example, 12 columns with 2 extra passes 10.
				Dim oDIExcel As New UC.DI_UCExcelControl.DIExcel(moSpreadsheet.ActiveWorkbook.FullName)
                ' The start-row argument is 0 only when the title and subtitle are both empty and
                ' their rows are hidden; in every other case it is 3.
                If Me.TablePresentation.Title = String.Empty AndAlso Me.TablePresentation.Subtitle = String.Empty AndAlso TablePresentation.HideTitleSubtitleRows Then
					oDIExcel.AutoFitColumns(0, 0, 0, Me.TablePresentation.TableXLS.Rows.Count, Me.TablePresentation.TableXLS.Columns.Count - TablePresentation.ExtraColumnCount)
				Else
					oDIExcel.AutoFitColumns(0, 3, 0, Me.TablePresentation.TableXLS.Rows.Count, Me.TablePresentation.TableXLS.Columns.Count - TablePresentation.ExtraColumnCount)
				End If

				oDIExcel.Save()

				' Reloading is needed for the view to show the widths written to the file. Heading
				' visibility is then reapplied from TablePresentation to the reloaded view.
				Me.LoadSpreadsheetGear(moSpreadsheet.ActiveWorkbook.FullName)
				Me.ApplyRowAndColumnHeader(moSpreadsheet, DI5_ToolBar1)

			Case UC.DI_UCToolbarControl.ButtonTypes.RemoveNotesColumn
                If TablePresentation.TemplateStyle.Footnotes.Show Then
                    TablePresentation.TemplateStyle.Footnotes.Show = False
						DI5_ToolBar1.Buttons(UC.DI_UCToolbarControl.ButtonTypes.RemoveNotesColumn).Checked = False
					Else
                        TablePresentation.TemplateStyle.Footnotes.Show = True
						DI5_ToolBar1.Buttons(UC.DI_UCToolbarControl.ButtonTypes.RemoveNotesColumn).Checked = True
				End If
                ' Keeps TempStyleTemplate equal to the style after the toggle, because
                ' UpdateTemplate copies the show and inline flags back from it.
                TempStyleTemplate = TablePresentation.TemplateStyle.Clone
				miPgNumber = 5

			Case UC.DI_UCToolbarControl.ButtonTypes.RemoveCommentsColumn
                If TablePresentation.TemplateStyle.Comments.Show Then
                    TablePresentation.TemplateStyle.Comments.Show = False
						DI5_ToolBar1.Buttons(UC.DI_UCToolbarControl.ButtonTypes.RemoveCommentsColumn).Checked = False
					Else
                        TablePresentation.TemplateStyle.Comments.Show = True
						DI5_ToolBar1.Buttons(UC.DI_UCToolbarControl.ButtonTypes.RemoveCommentsColumn).Checked = True
				End If
                TempStyleTemplate = TablePresentation.TemplateStyle.Clone
				miPgNumber = 5

			Case UC.DI_UCToolbarControl.ButtonTypes.RemoveMultipliersColumn
                If TablePresentation.TemplateStyle.Denominator.Show Then
                    TablePresentation.TemplateStyle.Denominator.Show = False
						Me.DI5_ToolBar1.Buttons(UC.DI_UCToolbarControl.ButtonTypes.RemoveMultipliersColumn).Checked = False
					Else
                        TablePresentation.TemplateStyle.Denominator.Show = True
						Me.DI5_ToolBar1.Buttons(UC.DI_UCToolbarControl.ButtonTypes.RemoveMultipliersColumn).Checked = True
				End If
                TempStyleTemplate = TablePresentation.TemplateStyle.Clone
				miPgNumber = 5

			' This case changes only the view and leaves miPgNumber as it was. After any earlier
			' click that value is 6, and UpdateSteps has no case for 6.
			Case UC.DI_UCToolbarControl.ButtonTypes.ShowHideRowColumnHeaders
                If TablePresentation.ShowRowColumnHeader Then
                    moSpreadsheet.GetLock()
                    moSpreadsheet.ActiveWorksheetWindowInfo.DisplayHeadings = False
                    moSpreadsheet.ReleaseLock()
                    DI5_ToolBar1.Buttons(UC.DI_UCToolbarControl.ButtonTypes.ShowHideRowColumnHeaders).Checked = False
                    TablePresentation.ShowRowColumnHeader = False
                Else
                    moSpreadsheet.GetLock()
                    moSpreadsheet.ActiveWorksheetWindowInfo.DisplayHeadings = True
                    moSpreadsheet.ReleaseLock()
                    DI5_ToolBar1.Buttons(UC.DI_UCToolbarControl.ButtonTypes.ShowHideRowColumnHeaders).Checked = True
                    TablePresentation.ShowRowColumnHeader = True
                End If

			' FlipColumns rotates with RotateViewClockwise and RotateColumns with RotateView, and
			' both rebuild from step 1.
			Case UC.DI_UCToolbarControl.ButtonTypes.FlipColumns
				miPgNumber = 1
				TablePresentation.RotateViewClockwise()

			Case UC.DI_UCToolbarControl.ButtonTypes.RotateColumns
				miPgNumber = 1
				TablePresentation.RotateView()

			' Opens a modal copy of this form that receives the live TablePresentation, so its
			' edits land directly on this form's presentation. A clone taken beforehand is kept in
			' TempPopupTablePresentation so a cancel can roll those edits back.
			Case UC.DI_UCToolbarControl.ButtonTypes.TitleBorderColor
				miPgNumber = 3

				frmTablePopup = New frmTable1
				' The clone is taken before the popup gets the live presentation, so it holds the
				' state to return to.
				frmTablePopup.TempPopupTablePresentation = TablePresentation.Clone
                frmTablePopup.PresentationMode = TablePresentationMode.SingleStepMode
                frmTablePopup.TablePresentation = TablePresentation
                frmTablePopup.WizardMode = WizardMode.UpdateMode
                frmTablePopup.miPgNumber = 3
                frmTablePopup.DbConnection = _DbConnection
                frmTablePopup.DbQuery = _DbQuery
                frmTablePopup.DbUserPreference = _DbUserPreference
                frmTablePopup.ApplyCustomSize = True
                frmTablePopup.ParentRef = Me
				' Any result other than Cancel counts as accepting the popup's edits.
				If (frmTablePopup.ShowDialog <> Windows.Forms.DialogResult.Cancel) Then
					Me.Refresh()

					miPgNumber = 3
					UpdatePresentation()
				Else
					Try
                        ' Rolls back after a cancel. The arrangement table is cleared, and the
                        ' row, column and sort field lists are refilled from the clone. Errors
                        ' here are swallowed, so the property restores below still run.
                        TablePresentation.ColumnArrangementTable.Rows.Clear()
                        TablePresentation.ColumnArrangementTable.Columns.Clear()

                        TablePresentation.Fields.Rows.RemoveRange(0, TablePresentation.Fields.Rows.Count)
                        For Each Field As Field In frmTablePopup.TempPopupTablePresentation.Fields.Rows
                            TablePresentation.Fields.Rows.Add(Field)
                        Next
                        TablePresentation.Fields.Columns.RemoveRange(0, TablePresentation.Fields.Columns.Count)
                        For Each Field As Field In frmTablePopup.TempPopupTablePresentation.Fields.Columns
                            TablePresentation.Fields.Columns.Add(Field)
                        Next
                        TablePresentation.Fields.Sort.RemoveRange(0, TablePresentation.Fields.Sort.Count)
                        For Each Field As Field In frmTablePopup.TempPopupTablePresentation.Fields.Sort
                            TablePresentation.Fields.Sort.Add(Field)
                        Next

                    Catch ex As Exception

                    End Try
                    ' These assignments sit outside the Try, so they run even when the list
                    ' restore fails.
                    TablePresentation.LstAggregateFunction = frmTablePopup.TempPopupTablePresentation.LstAggregateFunction
                    TablePresentation.AggregateOn = frmTablePopup.TempPopupTablePresentation.AggregateOn
                    TablePresentation.SuppressDuplicate = frmTablePopup.TempPopupTablePresentation.SuppressDuplicate
                    TablePresentation.SelectedColumnArrangement = frmTablePopup.TempPopupTablePresentation.SelectedColumnArrangement
                    TablePresentation.SelectedIndicatorClassification = frmTablePopup.TempPopupTablePresentation.SelectedIndicatorClassification
                    TablePresentation.ColumnArrangementTable = frmTablePopup.TempPopupTablePresentation.ColumnArrangementTable
                    TablePresentation.ClassificationValuesTable = frmTablePopup.TempPopupTablePresentation.ClassificationValuesTable
                    TablePresentation.IndicatorClassification = frmTablePopup.TempPopupTablePresentation.IndicatorClassification
                    TablePresentation.IndicatorClassificationLevel = frmTablePopup.TempPopupTablePresentation.IndicatorClassificationLevel
                    TablePresentation.SelectedNodes = frmTablePopup.TempPopupTablePresentation.SelectedNodes

				End If
				' The popup's TempPopupTablePresentation has already been read in both branches by
				' this point, which is why Dispose can come here.
				frmTablePopup.Dispose()

				System.GC.Collect()
		End Select

		' TitleBorderColor has already updated or rolled back, and AutoFitColumns has reloaded
		' from file, so both skip the generic refresh.
		If ButtonType <> UC.DI_UCToolbarControl.ButtonTypes.TitleBorderColor And ButtonType <> UC.DI_UCToolbarControl.ButtonTypes.AutoFitColumns Then
            TempStyleTemplate = TablePresentation.TemplateStyle.Clone
			UpdatePresentation()
		End If
		' Go in the configuration panel in the final step, so that the user is able to change the opton,
		' Because after the update in the present 
		miPgNumber = 6
	End Sub

    ''' <summary>
    ''' Sets each of the five toggle buttons from the current TablePresentation flags without
    ''' changing any flag, and then applies heading visibility. Unlike the click handler, it starts
    ''' no presentation update.
    ''' </summary>
    Private Sub ApplyCheckedStatus()
        If (TablePresentation.IsSuppressDuplicateRows) Then
            DI5_ToolBar1.Buttons(UC.DI_UCToolbarControl.ButtonTypes.SuppresDuplicateRows).Checked = True
        Else
            DI5_ToolBar1.Buttons(UC.DI_UCToolbarControl.ButtonTypes.SuppresDuplicateRows).Checked = False
        End If
        If (TablePresentation.IsSuppressDuplicateColumns) Then
            DI5_ToolBar1.Buttons(UC.DI_UCToolbarControl.ButtonTypes.SuppressDuplicatesColumns).Checked = True
        Else
            DI5_ToolBar1.Buttons(UC.DI_UCToolbarControl.ButtonTypes.SuppressDuplicatesColumns).Checked = False
        End If

        If (TablePresentation.TemplateStyle.Footnotes.Show) Then
            DI5_ToolBar1.Buttons(UC.DI_UCToolbarControl.ButtonTypes.RemoveNotesColumn).Checked = True
        Else
            DI5_ToolBar1.Buttons(UC.DI_UCToolbarControl.ButtonTypes.RemoveNotesColumn).Checked = False
        End If

        If (TablePresentation.TemplateStyle.Comments.Show) Then
            DI5_ToolBar1.Buttons(UC.DI_UCToolbarControl.ButtonTypes.RemoveCommentsColumn).Checked = True
        Else
            DI5_ToolBar1.Buttons(UC.DI_UCToolbarControl.ButtonTypes.RemoveCommentsColumn).Checked = False
        End If

        If (TablePresentation.TemplateStyle.Denominator.Show) Then
            DI5_ToolBar1.Buttons(UC.DI_UCToolbarControl.ButtonTypes.RemoveMultipliersColumn).Checked = True
        Else
            DI5_ToolBar1.Buttons(UC.DI_UCToolbarControl.ButtonTypes.RemoveMultipliersColumn).Checked = False
        End If

        ApplyRowAndColumnHeader(moSpreadsheet, DI5_ToolBar1)

	End Sub

    ''' <summary>
    ''' The view and toolbar are parameters so that LoadParentSpreadsheetGear can apply the heading
    ''' state to the parent form's controls. Any exception is swallowed.
    ''' </summary>
    Private Sub ApplyRowAndColumnHeader(ByVal workBook As SpreadsheetGear.Windows.Forms.WorkbookView, ByVal toolbar As UC.DI_UCToolbarControl.ToolBarControl)
        Try
            If TablePresentation.ShowRowColumnHeader Then
                workBook.GetLock()
                workBook.ActiveWorksheetWindowInfo.DisplayHeadings = True
                workBook.ReleaseLock()
                toolbar.Buttons(UC.DI_UCToolbarControl.ButtonTypes.ShowHideRowColumnHeaders).Checked = True
            Else
                workBook.GetLock()
                workBook.ActiveWorksheetWindowInfo.DisplayHeadings = False
                workBook.ReleaseLock()
                toolbar.Buttons(UC.DI_UCToolbarControl.ButtonTypes.ShowHideRowColumnHeaders).Checked = False
            End If
        Catch ex As Exception
        End Try
    End Sub
#End Region

    ''' <summary>
    ''' Fills the left panel from the current TablePresentation: the theme colour checkbox, the sort
    ''' list and the page setup.
    ''' </summary>
    Private Sub LoadLeftPanel()
        ' In the lite setup, the save-to-sidebar link is disabled.
        If [Global].IsDILiteSetup Then lnlSaveToSidebar.Enabled = False

        ' The flag is raised only while chkThemeApplyColor is set from AddColor, which marks this
        ' as a change made by code.
        SuppressCheckedEvents = True

        chkThemeApplyColor.Checked = Me.TablePresentation.AddColor

        SuppressCheckedEvents = False
        FillSort()
		' Now intialize the left panel with default page setup
		If ApplySavedPrintSettings Then
            ' Saved print settings are pushed to the worksheet without a preview; otherwise
            ' LoadPageSetup fills the control.
            ApplyPrintSettings(False)
        Else
            LoadPageSetup()
        End If
    End Sub
#Region "Update the steps"
	Private Sub RtlSplitter1_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles RtlSplitter1.Paint
		SetControlGradientEffect(CType(sender, Control), GRAD_EffectFor.BARS, e)
	End Sub

	''' <summary>
	''' Reloads the step that miPgNumber names. The values 1, 2, 3 and 5 are handled; 4, 6 and any
	''' other value do nothing.
	''' </summary>
	Private Sub UpdateSteps()
		Select Case miPgNumber
			Case 1
				FillSort()
				miPgNumber = 1
				LoadTableSteps()

				gbPresentationOpen = True
			Case 2
                ' When AddColor is on, the legend panel is cleared and rebuilt by AddThemes. When
                ' it is off, the panel is only cleared and the checkbox is resynced.
                If TablePresentation.AddColor Then
                    Me.pnlThemeLegends.Controls.Clear()
                    Me.AddThemes()
                Else
                    Me.pnlThemeLegends.Controls.Clear()
                    Me.chkThemeApplyColor.Checked = Me.TablePresentation.AddColor
                End If

                miPgNumber = 2
				LoadTableSteps()

			Case 3
				' this is for update the print preview
				LoadTableSteps()

			Case 5
                ' For a TemplateFileName of "Default", this writes msTemplateFolder\Default.xml.
                TablePresentation.TemplateStyle.SaveStyleTemplate(System.IO.Path.Combine(msTemplateFolder, TablePresentation.TemplateFileName & ".xml"), TablePresentation.TemplateStyle)
				miPgNumber = 5
				LoadTableSteps()
		End Select
	End Sub


	''' <summary>
	''' Does nothing unless IsGenerateNewPresentation is set. IntializeStep6 runs before
	''' UpdateSteps, under a wait cursor.
	''' </summary>
	Private Sub UpdatePresentation()
        If IsGenerateNewPresentation Then
            Me.Cursor = Cursors.WaitCursor
            gbPresentationOpen = True
            IntializeStep6()

            UpdateSteps()
            Me.Cursor = Cursors.Default

			' When Excel is not shown, the form is refreshed first so that CaptureTableImage
			' captures the redrawn table.
			If _DbUserPreference.General.ShowExcel = False Then
				Me.Refresh()
				CaptureTableImage()
			End If
		End If
	End Sub

	Private Sub UpdateParentPresentation()
		Me.Cursor = Cursors.WaitCursor

		gbPresentationOpen = True

		LoadParentSpreadsheetGear()

		Me.Cursor = Cursors.Default

	End Sub

    ''' <summary>
    ''' Generates the presentation file under gsFldrStock Temp\Table and loads it into the parent
    ''' form's spreadsheet. It then copies the file to the cache as TableCache, serializes
    ''' TablePresentation to SERIALIZE_TABLE_CACHE and applies the heading state to the parent's
    ''' view and toolbar. All exceptions are swallowed.
    ''' </summary>
    Private Sub LoadParentSpreadsheetGear()
        Dim tempCulture As System.Globalization.CultureInfo
        Try
            _ExcelFileName = TablePresentation.GeneratePresentation(gsFldrStock & "Temp\Table")
            ' The current culture is saved before being switched to en-US for the load, and the
            ' Finally restores it along with releasing the lock.
            tempCulture = Thread.CurrentThread.CurrentCulture
            Me.ParentRef.moSpreadsheet.GetLock()
            Thread.CurrentThread.CurrentCulture = New System.Globalization.CultureInfo("en-US")
            Try
            If (Not IsNothing(Me.ParentRef.moSpreadsheet.ActiveWorkbook)) Then
                Me.ParentRef.moSpreadsheet.ActiveWorkbook.Close()
            End If

            Me.ParentRef.moSpreadsheet.Visible = True
            ' GeneratePresentation may return either a path or a bare name. A bare name such as
            ' "Table1.xls" is resolved to gsFldrStock & "Temp\Table\Table1.xls".
            If Not String.IsNullOrEmpty(System.IO.Path.GetDirectoryName(_ExcelFileName)) Then
                Me.ParentRef.moSpreadsheet.ActiveWorkbook = SpreadsheetGear.Factory.GetWorkbook(_ExcelFileName)
            Else
                Me.ParentRef.moSpreadsheet.ActiveWorkbook = SpreadsheetGear.Factory.GetWorkbook(gsFldrStock & "Temp\Table\" & _ExcelFileName)
            End If
            Me.ParentRef.moSpreadsheet.ActiveWorkbook.DisplayDrawingObjects = SpreadsheetGear.DisplayDrawingObjects.All

            Finally
            Me.ParentRef.moSpreadsheet.ReleaseLock()
            Thread.CurrentThread.CurrentCulture = tempCulture
            End Try
            ' Path.Combine returns _ExcelFileName unchanged when it is rooted, so the copy finds
            ' the file in either case. An existing cache file is overwritten.
            System.IO.File.Copy(System.IO.Path.Combine(System.IO.Path.Combine(gsFldrStock, "Temp\Table"), _ExcelFileName), System.IO.Path.Combine(msFldrCache, TableCache), True)

            Me.TablePresentation.Save(System.IO.Path.Combine(msFldrCache, SERIALIZE_TABLE_CACHE), False)
            Me.ApplyRowAndColumnHeader(Me.ParentRef.moSpreadsheet, Me.ParentRef.DI5_ToolBar1)
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Restores the show and inline flags from TempStyleTemplate. Each inline checkbox is then
    ''' enabled only while its parent option is checked, and otherwise is cleared and disabled.
    ''' </summary>
    Private Sub UpdateTemplate()
        TablePresentation.TemplateStyle.Footnotes.Show = TempStyleTemplate.Footnotes.Show
        TablePresentation.TemplateStyle.Footnotes.FontTemplate.Inline = TempStyleTemplate.Footnotes.FontTemplate.Inline
        TablePresentation.TemplateStyle.Comments.Show = TempStyleTemplate.Comments.Show
        TablePresentation.TemplateStyle.Comments.FontTemplate.Inline = TempStyleTemplate.Comments.FontTemplate.Inline
        TablePresentation.TemplateStyle.Denominator.Show = TempStyleTemplate.Denominator.Show

        If chkFootnotes.Checked Then
            chkFootnotesInLine.Enabled = True
        Else
            chkFootnotesInLine.Checked = False
            chkFootnotesInLine.Enabled = False
        End If

        If chkNotes.Checked Then
            chkNotesInline.Enabled = True
        Else
            chkNotesInline.Checked = False
            chkNotesInline.Enabled = False
        End If
    End Sub
#End Region

#Region "Left Panel Control"

    Private Sub picShowLeftPanel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles picShowLeftPanel.Click
        If pnlLeft.Visible Then
            pnlLeft.Visible = False
        Else
            pnlLeft.Visible = True
        End If
    End Sub

    ''' <summary>
    ''' The pan cursor shows the direction the click will move the panel, and the direction is
    ''' mirrored when the language is right-to-left.
    ''' </summary>
    Private Sub picShowLeftPanel_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles picShowLeftPanel.MouseMove
        If GaltaRio.Lib.DI_LibBAL.Utility.DILanguage.IsRTL Then
            If pnlLeft.Visible Then
                picShowLeftPanel.Cursor = Cursors.PanEast
            Else
                picShowLeftPanel.Cursor = Cursors.PanWest
            End If
        Else
            If pnlLeft.Visible Then
                picShowLeftPanel.Cursor = Cursors.PanWest
            Else
                picShowLeftPanel.Cursor = Cursors.PanEast
            End If
        End If
    End Sub
#End Region
#Region " .  Save  .                                                               "

    ''' <summary>
    ''' With _LaunchReportLayout set, the dialog edits the existing TableReport; otherwise it starts
    ''' a new report. It receives the current LevelFormat and, on OK, writes it back to the style.
    ''' </summary>
    Private Sub lnlSaveReportLayout_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lnlSaveReportLayout.LinkClicked
        Dim dlgReportLayout As New frmReportLayout

        dlgReportLayout.DBConnection = _DbConnection
        dlgReportLayout.DBQuery = _DbQuery

        If _LaunchReportLayout Then
            dlgReportLayout.ReportInfo = TablePresentation.TableReport
            dlgReportLayout.ReportMode = frmReportLayout.Mode.EditReport
        Else
            dlgReportLayout.ReportMode = frmReportLayout.Mode.NewReport
        End If

        dlgReportLayout.TablePresentation = Me.TablePresentation

        dlgReportLayout.ReportInfo.LevelFormat = TablePresentation.TemplateStyle.LevelFormat

        If dlgReportLayout.ShowDialog() = Windows.Forms.DialogResult.OK Then
            'save the template and report file
            TablePresentation.TemplateStyle.LevelFormat = dlgReportLayout.ReportInfo.LevelFormat
            TablePresentation.TableReport = dlgReportLayout.ReportInfo

            ' On OK, the report file goes to gsFldrReports under the dialog's ReportFileName, and
            ' the style template is rewritten as well. On Cancel nothing is saved, and the dialog
            ' is disposed either way.
            TablePresentation.Save(System.IO.Path.Combine([Global].gsFldrReports, dlgReportLayout.ReportInfo.ReportFileName), True)
            TablePresentation.TemplateStyle.SaveStyleTemplate(System.IO.Path.Combine(msTemplateFolder, TablePresentation.TemplateFileName & ".xml"), TablePresentation.TemplateStyle)
        End If
        dlgReportLayout.Dispose()
    End Sub
#End Region

#Region "Property to set the PresentationMode"
   

    ''' <summary>
    ''' The timer fires once and disables itself, then attaches the ItemChecked handler. Check
    ''' changes made to lvwSort before this tick are therefore never handled.
    ''' </summary>
    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        Timer1.Enabled = False
        AddHandler lvwSort.ItemChecked, AddressOf lvwSort_ItemChecked
    End Sub

#End Region
End Class
