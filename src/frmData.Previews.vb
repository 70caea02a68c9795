' Marks grid cells that have notes or footnotes, passes the selected data NIds and the notes
' filter settings to the comments viewer, sizes the notes and preview panes, and drives the table,
' graph and map previews. Comment state is handed over in one of two ways. In Comments exchange
' mode it goes through XML files in the data admin exchange folder (temp_Notes.xml, DX_Pref.xml),
' followed by a message from goFrmMain. Otherwise it is set directly on CommentsControl1. Previews
' are chained: DIDataView_PagingProgress sets mbFullDataViewGenerated and calls ResetPreview,
' which starts the map preview, and MapPreviewControl_PreviewGenerated then builds the table
' preview.
Option Explicit On

Imports GaltaRio.Lib.DI_LibBAL.Utility
Imports GaltaRio.Lib.DI_LibBAL.Connection
Imports GaltaRio.Lib.DI_LibDAL.Connection
Imports GaltaRio.Lib.DI_LibDAL.Queries
Imports GaltaRio.UC.DI_UCToolbarControl
Imports GaltaRio.Lib.DI_LibBAL.UI.Grid
Imports GaltaRio.Lib.DI_LibBAL.UI.Presentations
Imports GaltaRio.Lib.DI_LibBAL.UI
Imports GaltaRio.UC.DI_UCCommentsControl
Imports Infragistics.Win.UltraWinGrid
Imports DI5_INIFile
Imports System.Windows.Forms
Imports GaltaRio.Lib.DI_LibBAL

Partial Public Class frmData
	Inherits GaltaRio.UC.DI_UCRTLControl.RTLForm

	''' <summary>
	''' Height the notes pane opens to when a double-click on the splitter expands it from its
	''' minimum size.
	''' </summary>
	Private Const NOTES_DISPLAY_HEIGHT As Integer = 110         ' height of notes text box

	''' <summary>
	''' Sets each row's Data_Value icon from two facts: whether the row has notes among the page's
	''' data NIds, and whether its FootNote_NId is positive. Notes are only queried on MS Access
	''' connections. On any other server type dvNotes stays Nothing, every row takes the no-notes
	''' branch, and a cell ends up with either no image or the footnote-only image.
	''' </summary>
	Private Sub SetFootnoteCommentsImages()

		Try
			' An empty page id list means there is nothing to mark, so all cell images are left as
			' they were.
			If Not String.IsNullOrEmpty(msPageDataNIds) Then

				Dim sNotesSQL As String = goDIQueries.Notes.GetNotes_Data(String.Empty, msPageDataNIds, CheckedStatus.checked)


				Dim dvNotes As DataView = Nothing
				If goDIConnection.ConnectionStringParameters.ServerType = DIServerType.MSAccess Then
					' A failing notes query is swallowed and leaves dvNotes as Nothing, so the
					' loop still runs and applies only footnote-based images.
					Try
						dvNotes = goDIConnection.ExecuteDataTable(sNotesSQL).DefaultView
					Catch ex As Exception

					End Try
				End If

				For i As Integer = 0 To dgdata.Rows.Count - 1
					' One view is refiltered per row instead of issuing one query per row. After
					' filtering, Count tells whether this Data_NId has notes. The cell value is
					' spliced into the filter text, so it has to be numeric.
					If Not IsNothing(dvNotes) Then dvNotes.RowFilter = "Data_NId = " & dgdata.Rows(i).Cells("Data_NId").Value
					If Not IsNothing(dvNotes) AndAlso dvNotes.Count > 0 Then
						' CInt on a DBNull footnote cell throws; the outer Catch then shows the
						' error, and the rows after it keep their old images.
						If CInt(dgdata.Rows(i).Cells("FootNote_NId").Value) <= 0 Then
							dgdata.Rows(i).Cells("Data_Value").Appearance.Image = goFrmMain.imgLst_16x16.Images(20)
							dgdata.Rows(i).Cells("Data_Value").Appearance.ImageHAlign = Infragistics.Win.HAlign.Left
						ElseIf CInt(dgdata.Rows(i).Cells("FootNote_NId").Value) > 0 Then
							dgdata.Rows(i).Cells("Data_Value").Appearance.Image = goFrmMain.imgLst_16x16.Images(21)
							dgdata.Rows(i).Cells("Data_Value").Appearance.ImageHAlign = Infragistics.Win.HAlign.Left
						End If
					Else
						' Rows without notes or a footnote have their image cleared, so an icon
						' from an earlier pass does not remain.
						If CInt(dgdata.Rows(i).Cells("FootNote_NId").Value) <= 0 Then
							dgdata.Rows(i).Cells("Data_Value").Appearance.Image = Nothing
						ElseIf CInt(dgdata.Rows(i).Cells("FootNote_NId").Value) > 0 Then
							dgdata.Rows(i).Cells("Data_Value").Appearance.Image = goFrmMain.imgLst_16x16.Images(19)
						End If
					End If

				Next
			End If
		Catch ex As Exception
			ShowErrorMessage(ex)
		End Try
	End Sub

	''' <summary>
	''' Same marking as SetFootnoteCommentsImages, but the notes come from the caller's view and
	''' gbNotesInserted changes two things. Rows whose Selected cell is False are skipped and keep
	''' their image. Rows with no matching notes still get the notes icons. For example, with
	''' gbNotesInserted True, a selected row with FootNote_NId 3 and no matching notes gets
	''' Images(21), the same as a row that does have notes.
	''' </summary>
	Private Sub DisplayFilteredImages(ByVal dvNotesData As DataView)
		Try
			For i As Integer = 0 To dgdata.Rows.Count - 1
				' The empty Then branch is the skip. And (not AndAlso) evaluates the Selected cell
				' even when gbNotesInserted is False.
				If gbNotesInserted And dgdata.Rows(i).Cells("Selected").Value = False Then
				Else
					If Not IsNothing(dvNotesData) Then dvNotesData.RowFilter = "Data_NId = " & dgdata.Rows(i).Cells("Data_NId").Value
					If Not IsNothing(dvNotesData) AndAlso dvNotesData.Count > 0 Then
						If CInt(dgdata.Rows(i).Cells("FootNote_NId").Value) <= 0 Then
							dgdata.Rows(i).Cells("Data_Value").Appearance.Image = goFrmMain.imgLst_16x16.Images(20)
							dgdata.Rows(i).Cells("Data_Value").Appearance.ImageHAlign = Infragistics.Win.HAlign.Left
						ElseIf CInt(dgdata.Rows(i).Cells("FootNote_NId").Value) > 0 Then
							dgdata.Rows(i).Cells("Data_Value").Appearance.Image = goFrmMain.imgLst_16x16.Images(21)
							dgdata.Rows(i).Cells("Data_Value").Appearance.ImageHAlign = Infragistics.Win.HAlign.Left
						End If
					Else
						If CInt(dgdata.Rows(i).Cells("FootNote_NId").Value) <= 0 Then
							If gbNotesInserted = True Then
								dgdata.Rows(i).Cells("Data_Value").Appearance.Image = goFrmMain.imgLst_16x16.Images(20)
							Else
								dgdata.Rows(i).Cells("Data_Value").Appearance.Image = Nothing
							End If
						ElseIf CInt(dgdata.Rows(i).Cells("FootNote_NId").Value) > 0 Then
							If gbNotesInserted = True Then
								dgdata.Rows(i).Cells("Data_Value").Appearance.Image = goFrmMain.imgLst_16x16.Images(21)
							Else
								dgdata.Rows(i).Cells("Data_Value").Appearance.Image = goFrmMain.imgLst_16x16.Images(19)
							End If
						End If
					End If
				End If
			Next
		Catch ex As Exception
			ShowErrorMessage(ex)
		End Try
	End Sub

	''' <summary>
	''' Write current data nids to file for supplied Comments control state
	''' </summary>
	Private Sub WriteCommentsDataNIds(ByVal usemdtComments As Boolean)
		' Builds the data NId table handed to the comments viewer. It is either a copy of
		' mdtComments or a copy of the data view's filtered NIds without rows the user deleted.
		' Working on copies keeps the filtering below from touching the shared tables.
		Dim allDataNIds As New DataTable
		If usemdtComments Then
			allDataNIds = mdtComments.Copy
		Else
			allDataNIds = goDIDataView.FilteredDataNIds.Copy

			' DeletedDataNIds is spliced into a NOT IN list, so "5,9" yields "Data_NId NOT IN
			' (5,9)".
			If goUserPreference.UserSelection.DataViewFilters.DeletedDataNIds.Length > 0 Then
				'In case Deleted Rows having comments
				Dim dvDataNids As DataView = allDataNIds.DefaultView
				dvDataNids.RowFilter = "Data_NId NOT IN (" & goUserPreference.UserSelection.DataViewFilters.DeletedDataNIds & ")"
				' ToTable returns a new table holding only the rows that pass the filter, named
				' "Comments".
				allDataNIds = dvDataNids.ToTable("Comments")
			End If
		End If

		Try
			Dim filename As String = ""
			' In Comments exchange mode the file goes under the exchange folder read from da.xml
			' in the data admin path. Otherwise it goes to the stock Temp folder.
			If geDXType = DXType.Comments Then
				Dim dapath As String = DIRegistry.GetGaltaRioDataAdminPath()
				Dim ini As New DI5_INIFile.DI5_IniFileReader(dapath & "\da.xml")
				Dim exchangedir As String = ini.GetIniValue("locations", "exchange_folder")
				Dim exchangepath As String = System.IO.Path.Combine(dapath, exchangedir)
				filename = System.IO.Path.Combine(exchangepath, "bin\temp_Notes.xml")
			Else
				filename = System.IO.Path.Combine(gsFldrStock, "Temp\temp_Notes.xml")
			End If
			If Not IsNothing(allDataNIds) Then
				' DataTable.WriteXml throws when the table has no name, so an unnamed copy is
				' given "Comments".
				If String.IsNullOrEmpty(allDataNIds.TableName) Then allDataNIds.TableName = "Comments"
				allDataNIds.WriteXml(filename)

			Else
				' With no table, an existing file is emptied rather than deleted, so readers still
				' find it but get no ids.
				If System.IO.File.Exists(filename) Then
					System.IO.File.WriteAllText(filename, "")
				End If

			End If

		Catch ex As Exception
			ShowErrorMessage(ex)
		End Try
	End Sub

	''' <summary>
	''' Resets the notes selection, the notes filter settings, or both. In Comments exchange mode
	''' they live in DX_Pref.xml and the main form is messaged after the save. Otherwise they are
	''' set on CommentsControl1 and mirrored in the form's miComments, mbComments and msComments
	''' fields. Every exception is swallowed.
	''' </summary>
	Private Sub ClearCommentsDataNIdsAndFilterConditions(Optional ByVal clearDataNIds As Boolean = False, Optional ByVal clearFilterConditions As Boolean = False)
		Try
			If geDXType = DXType.Comments Then
				' The DX_Pref.xml path is computed once and cached in msDXPrefFilePath. SetDXPref
				' also assigns this field.
				If msDXPrefFilePath.Length = 0 Then
					Dim dapath As String = DIRegistry.GetGaltaRioDataAdminPath()
					Dim exchangedir As String = ""
					Dim ini As New DI5_INIFile.DI5_IniFileReader(dapath & "\da.xml")
					exchangedir = ini.GetIniValue("locations", "exchange_folder")
					msDXPrefFilePath = dapath & exchangedir & "bin\DX_Pref.xml"
				End If
				Dim oneDIINIData As New DI5_INIFile.DI5_IniFileReader(msDXPrefFilePath, True)
				If clearDataNIds Then
					oneDIINIData.SetIniValue("mru_notes_data", "datanid", "")
				End If

				If clearFilterConditions Then
					oneDIINIData.SetIniValue("mru_notes_data", "filtercondition", "0")
					oneDIINIData.SetIniValue("mru_notes_data", "isdataview", "True")
					oneDIINIData.SetIniValue("mru_notes_data", "withcomments", "True")
					oneDIINIData.SetIniValue("mru_notes_data", "classificationnid", "-1")
					oneDIINIData.SetIniValue("mru_notes_data", "notesnid", "-1")
					oneDIINIData.SetIniValue("mru_notes_data", "profile", "-1")
				End If
				' Save writes to OutputFilename, which is set to the file just read, so the
				' changes overwrite it in place.
				oneDIINIData.OutputFilename = msDXPrefFilePath
				oneDIINIData.Save()

				' The messages are sent only after Save, so anything they prompt to read
				' DX_Pref.xml sees the cleared values.
				If clearDataNIds Then
					goFrmMain.SendDataNidMessage()
				End If

				If clearFilterConditions Then
					goFrmMain.SendClearFilterMessage()
				End If
			Else
				If clearDataNIds Then
					CommentsControl1.di_prp_NIds = ""
				End If
				If clearFilterConditions Then
					CommentsControl1.di_prp_FilterCondition = 0
					CommentsControl1.di_prp_IsDataview = True
					CommentsControl1.di_prp_WithComments = False
					CommentsControl1.di_prp_ClassificationNId = "-1"
					CommentsControl1.di_prp_NoteNId = "-1"
					CommentsControl1.di_prp_ProfileNId = "-1"

					' Form-level copies kept in step with the control properties set above.
					miComments_FilterCondition = 0
					mbComments_IsDataView = True
					mbComments_WithComments = False

					msComments_NotesNId = "-1"
					msComments_ProfileNId = "-1"
					msComments_ClassificationNId = "-1"
				End If

			End If
		Catch ex As Exception
		End Try
	End Sub


	''' <summary>
	''' Set mru_notes in DX_Pref file
	''' </summary>
	''' <remarks></remarks>
	Private Sub SetDXPref()
		' Stores the active row's Data_NId, or the first row's when none is active, together with
		' the page id list in DX_Pref.xml, then messages the main form. An empty grid writes
		' nothing, but the message is still sent. Errors are swallowed.
		Try
			Dim dapath As String = DIRegistry.GetGaltaRioDataAdminPath()
			Dim exchangedir As String = ""
			Dim ini As New DI5_INIFile.DI5_IniFileReader(dapath & "\da.xml")
			exchangedir = ini.GetIniValue("locations", "exchange_folder")

			msDXPrefFilePath = dapath & exchangedir & "bin\DX_Pref.xml"
			If Not IsNothing(dgdata.ActiveRow) Then
				Dim oneDIINIData As New DI5_INIFile.DI5_IniFileReader(msDXPrefFilePath, True)
				oneDIINIData.SetIniValue("mru_notes_data", "datanid", CStr(dgdata.ActiveRow.Cells("Data_NId").Value))
				' Stores msPageDataNIds without its last character. If the list is empty,
				' Substring throws and the Catch skips both the save and the message.
				oneDIINIData.SetIniValue("mru_notes_data", "DVdatanid", msPageDataNIds.Substring(0, msPageDataNIds.Length - 1))
				oneDIINIData.OutputFilename = msDXPrefFilePath
				oneDIINIData.Save()
			Else
				If dgdata.Rows.Count > 0 Then
					Dim oneDIINIData As New DI5_INIFile.DI5_IniFileReader(msDXPrefFilePath, True)
					oneDIINIData.SetIniValue("mru_notes_data", "datanid", CStr(dgdata.Rows(0).Cells("Data_NId").Value))
					oneDIINIData.SetIniValue("mru_notes_data", "DVdatanid", msPageDataNIds.Substring(0, msPageDataNIds.Length - 1))
					oneDIINIData.OutputFilename = msDXPrefFilePath
					oneDIINIData.Save()
				End If
			End If
			goFrmMain.SendDataNidMessage()
		Catch ex As Exception
		End Try
	End Sub

	''' <summary>
	''' Toggles the notes pane between its minimum and NOTES_DISPLAY_HEIGHT. For example, with
	''' Height 600, Panel2MinSize 25 and a 4-pixel splitter, a distance of 571 counts as minimized
	''' and the click sets it to 490. Any other distance goes to 575.
	''' </summary>
	Private Sub SplitContainer1_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles SplitContainerData.DoubleClick
		If SplitContainerData.SplitterDistance + SplitContainerData.SplitterRectangle.Height = SplitContainerData.Height - SplitContainerData.Panel2MinSize Then
			SplitContainerData.SplitterDistance = SplitContainerData.Height - NOTES_DISPLAY_HEIGHT
		Else
			SplitContainerData.SplitterDistance = SplitContainerData.Height - SplitContainerData.Panel2MinSize
		End If
	End Sub

	''' <summary>
	''' Reloads the grid for a changed user selection. UserSelectionChanged is True only while
	''' ChangeView runs and is reset afterwards.
	''' </summary>
	Friend Sub UpdateDataContent()
		'This needs to be called to reset the toolbar activities 
		ApplyLanguageSettings()

		goUserPreference.UserSelection.UserSelectionChanged = True
		' Existing filters survive the reload through NewDataPreserveFilter; otherwise a plain
		' NewData load is used.
		If goUserPreference.UserSelection.DataViewFilters.FilterExists(True) Then
			ChangeView(GetDataAction.NewDataPreserveFilter)
		Else
			ChangeView(GetDataAction.NewData)
		End If
		goUserPreference.UserSelection.UserSelectionChanged = False
	End Sub

	''' <summary>
	''' Reapplies language text, shows or hides the notes pane according to ShowComments, reloads
	''' the preview controls and redraws the grid from its current DataTable, or from Nothing when
	''' it has no source.
	''' </summary>
	Friend Sub UpdateLayout()
		Dim bShowComments As Boolean
		ApplyLanguageSettings()
		goDIDataView.ApplyLanguageSettings()
		bShowComments = goUserPreference.General.ShowComments
		If bShowComments = True Then
			' Turned on after the page was made: the pane opens as at load and reads its notes.
			If SplitContainerData.Panel2Collapsed Then
				SplitContainerData.Panel2Collapsed = False
				' Caps the distance at Height minus Panel2MinSize; with Height 400 and a minimum
				' of 25 it becomes 375 rather than 508.
				SplitContainerData.SplitterDistance = Math.Min(508, SplitContainerData.Height - SplitContainerData.Panel2MinSize)
				CommentsControl1.LoadCommentsControl(goDIConnection, goDIQueries, UC.DI_UCCommentsControl.Mode.FirstRow)
			End If
			SplitContainerData.Panel2Collapsed = False
		Else
			SplitContainerData.Panel2Collapsed = True
		End If
		InitializePreviewControls()
		If IsNothing(dgdata.DataSource) Then
			ShowData(Nothing)
		Else
			' The data source must be a DataTable; its DefaultView carries any current sort and
			' row filter into ShowData.
			ShowData(CType(dgdata.DataSource, DataTable).DefaultView)
		End If
	End Sub

	''' <summary>
	''' Points each preview control at its temp output folder and the gallery database. The graph
	''' and table controls also get their preview record limits from user preferences.
	''' </summary>
	Private Sub InitializePreviewControls()
		GraphPreviewControl.LoadGraphPreviewControl(gsFldrStock & "Temp/Graph", _
		  True, goUserPreference.DataView.GraphPreviewLimit, _
		  System.IO.Path.Combine(gsFldrStock, "Format"), _
		  System.IO.Path.Combine(gsFldrSystem, "GalleryPresentation.mdb"), _
		  goAdaptation.Presentation.ThumbnailImageSize, _
		  goUserPreference.General.ShowExcel)

		TablePreviewControl.LoadTablePreviewControl(gsFldrStock & "Temp/Table", _
		  True, goUserPreference.DataView.TablePreviewLimit, _
		  System.IO.Path.Combine(gsFldrSystem, "GalleryPresentation.mdb"), _
		  goAdaptation.Presentation.ThumbnailImageSize)

		MapPreviewControl.GalleryDatabaseFilePath = System.IO.Path.Combine(gsFldrSystem, "GalleryPresentation.mdb")
		MapPreviewControl.LoadMapPreviewControl(gsFldrStock & "Temp", GetSpatialMapFolder(goDIConnection), gsFldrStock & "Map\Custom Feature Layers", gsLanguageFilePath)
	End Sub

	''' <summary>
	''' Shows required presentation in Preview control
	''' </summary>
	''' <param name="presentationType"></param>
	''' <remarks></remarks>
	Friend Sub UpdatePreviews(ByVal presentationType As Presentation.PresentationType)
		' All three save buttons follow the ShowExcel preference.
		TablePreviewControl.DisplaySaveButton = goUserPreference.General.ShowExcel
		GraphPreviewControl.DisplaySaveButton = goUserPreference.General.ShowExcel
		MapPreviewControl.DisplaySaveButton = goUserPreference.General.ShowExcel

		Select Case presentationType
			Case Presentation.PresentationType.Table
				RegenrateGraphAfterTableGeneration = False
				TablePreviewControl.LoadTablePreviewControl(gsFldrStock & "Temp/Table", _
				 True, goUserPreference.DataView.TablePreviewLimit, _
				 System.IO.Path.Combine(gsFldrSystem, "GalleryPresentation.mdb"), _
				 goAdaptation.Presentation.ThumbnailImageSize)

				' The old table is cleared and the loader shown while SetTablePreview builds the
				' new one.
				TablePreviewControl.Clear()
				TablePreviewControl.ShowLoaderImage()
				TablePreviewControl.SetTablePreview(goDIDataView, goDIConnection, goDIQueries, goUserPreference, System.IO.Path.Combine(gsFldrStock, "Format"))

			Case Presentation.PresentationType.Graph
				GraphPreviewControl.Clear()
				GraphPreviewControl.ShowLoaderImage()

				' The Excel instance and template folder are only assigned when Excel is on;
				' otherwise the control keeps whatever it had.
				If goUserPreference.General.ShowExcel Then
					GraphPreviewControl.GraphExcel = goExcel
					GraphPreviewControl.ExcelTemplateFolder = gsGraphTemplatePath

				End If

				'Excel or Non Excel template
				If goUserPreference.General.ShowExcel Then
					GraphPreviewControl.TemplateFilePath = System.IO.Path.Combine(gsFldrGraphTemplate, "GraphExcelTemplate.xls")
				Else
					GraphPreviewControl.TemplateFilePath = System.IO.Path.Combine(gsFldrGraphTemplate, "GraphNonExcelTemplate.xls")
				End If

				GraphPreviewControl.LoadGraphPreviewControl(gsFldrStock & "Temp/Graph", True, goUserPreference.DataView.GraphPreviewLimit, _
				  System.IO.Path.Combine(gsFldrStock, "Format"), _
				  System.IO.Path.Combine(gsFldrSystem, "GalleryPresentation.mdb"), _
				  goAdaptation.Presentation.ThumbnailImageSize, _
				  goUserPreference.General.ShowExcel)

				' Above the limit no graph is built; for example, a limit of 500 with 800 records
				' shows the dummy image.
				If goUserPreference.DataView.GraphPreviewLimit < goDIDataView.RecordCount Then
					GraphPreviewControl.ShowDummyImage()
				Else
					GraphPreviewControl.SetGraphPreview(goDIDataView, goDIConnection, goDIQueries, goUserPreference)
				End If

		End Select
	End Sub

	''' <summary>
	''' Shows datagrid record count in a particular ratio of page executed to total pages
	''' </summary>
	''' <param name="PageExecuted"></param>
	''' <param name="TotalPages"></param>
	''' <remarks></remarks>
	Friend Sub DIDataView_PagingProgress(ByVal PageExecuted As Integer, ByVal TotalPages As Integer)
		' For example, 1200 records on page 2 of 5 shows "1200 (2 / 5)"; Refresh repaints the
		' label during paging.
		lblRecordCount.Text = goDIDataView.RecordCount & " (" & PageExecuted & " / " & TotalPages & ")"
		lblRecordCount.Refresh()
		' The flag is cleared on every call and set only when the last page arrives. The first of
		' several pages disables the sort and filter tools. Middle pages, such as 3 of 5, leave
		' the toolbar as it is.
		mbFullDataViewGenerated = False
		If PageExecuted = 1 And Not PageExecuted = TotalPages Then
			mbFullDataViewGenerated = False
			Me.SetToolbarIcons(False)
			EnableDisableGridSort()
		ElseIf PageExecuted = TotalPages Then
			mbFullDataViewGenerated = True

		ElseIf PageExecuted = 1 And TotalPages = 1 Then
			mbFullDataViewGenerated = True
		End If

		If mbFullDataViewGenerated Then
			Me.SetToolbarIcons(True)
		End If

		' Runs on every page, but previews are built only once the flag is True. Its
		' EnableDisableGridSort call turns header sorting back on at the last page.
		ResetPreview()
	End Sub

	Private Sub EnableDisableGridSort()
		Try
			' Header clicks sort only once all pages are loaded; before that a click selects the
			' column.
			If mbFullDataViewGenerated Then
				dgdata.DisplayLayout.Override.HeaderClickAction = Infragistics.Win.UltraWinGrid.HeaderClickAction.SortSingle
			Else
				dgdata.DisplayLayout.Override.HeaderClickAction = Infragistics.Win.UltraWinGrid.HeaderClickAction.Select
			End If
		Catch ex As Exception

		End Try
	End Sub
	''' <summary>
	''' The six sort and filter buttons are always switched on or off together.
	''' </summary>
	Private Sub SetToolbarIcons(ByVal enable As Boolean)
		With DI5_ToolBar1
			.Buttons(ButtonTypes.Filter).Enabled = enable
			.Buttons(ButtonTypes.SortAscending).Enabled = enable
			.Buttons(ButtonTypes.SortDescending).Enabled = enable
			.Buttons(ButtonTypes.SortRemove).Enabled = enable
			.Buttons(ButtonTypes.FilterByCellValue).Enabled = enable
			.Buttons(ButtonTypes.DataSorting).Enabled = enable
		End With
	End Sub

	Private Sub pnlPreview_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles pnlPreview.Resize
		' While the grid is maximized, the current grid height is kept in DataSplitterDistance.
		If MesureResizeDataGrid Then
			If DI5_ToolBar1.Buttons(ButtonTypes.MaximizeGrid).Checked Then
				DataSplitterDistance = dgdata.Height
			End If
		End If
	End Sub

	Private Sub SplitContainerDataAndPreview_SplitterMoved(ByVal sender As Object, ByVal e As System.Windows.Forms.SplitterEventArgs) Handles SplitContainerDataAndPreview.SplitterMoved
		Try
			' Moves made before the form finishes loading do not overwrite the saved preview
			' height.
			If mbFormLoaded Then
				goUserPreference.DataView.PreviewHeight = SplitContainerDataAndPreview.SplitterDistance
			End If
		Catch ex As Exception
		End Try
	End Sub

	Private Sub pnlPreviewSlider_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles pnlPreviewSlider.Click
		Try
			' When panel 2 is shrunk to the slider's height, it is restored to
			' PREVIEW_PANEL_HEIGHT; otherwise its height is remembered and it shrinks to the
			' slider. For example, with panel 2 at 200 and the slider at 20: 200 is stored and the
			' distance grows by 180, and the next click moves it back by 180.
			If SplitContainerDataAndPreview.Panel2.Height = pnlPreviewSlider.Height Then
				SplitContainerDataAndPreview.SplitterDistance = SplitContainerDataAndPreview.SplitterDistance - PREVIEW_PANEL_HEIGHT + SplitContainerDataAndPreview.Panel2.Height
			Else
				PREVIEW_PANEL_HEIGHT = SplitContainerDataAndPreview.Panel2.Height
				SplitContainerDataAndPreview.SplitterDistance = SplitContainerDataAndPreview.SplitterDistance + PREVIEW_PANEL_HEIGHT - pnlPreviewSlider.Height
			End If
		Catch ex As Exception

		End Try

	End Sub

	Private Sub pnlPreviewSlider_MouseHover(ByVal sender As Object, ByVal e As System.EventArgs) Handles pnlPreviewSlider.MouseHover
		Dim sImagesDir As String = System.IO.Path.Combine(gsFldrAdaptaionImages, "BottomPanel")

		Dim sImage As String = String.Empty
		' A panel shrunk to the slider shows the expand image; otherwise it shows the collapse
		' image.
		If SplitContainerDataAndPreview.Panel2.Height = pnlPreviewSlider.Height Then
			sImage = System.IO.Path.Combine(sImagesDir, "slider_expand_hover.png")
		Else
			sImage = System.IO.Path.Combine(sImagesDir, "slider_collapse_hover.png")
		End If

		If System.IO.File.Exists(sImage) Then
			Dim oldImage As System.Drawing.Image = pnlPreviewSlider.BackgroundImage
			pnlPreviewSlider.BackgroundImage = System.Drawing.Image.FromFile(sImage)
			' The replaced image is disposed, because Image.FromFile keeps its file locked until
			' disposal.
			If oldImage IsNot Nothing Then oldImage.Dispose()
		End If
	End Sub

	Private Sub pnlPreviewSlider_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles pnlPreviewSlider.MouseLeave
		Dim sImagesDir As String = System.IO.Path.Combine(gsFldrAdaptaionImages, "BottomPanel")

		Dim sImage As String = String.Empty
		' Same choice as on hover, but with the normal-state images.
		If SplitContainerDataAndPreview.Panel2.Height = pnlPreviewSlider.Height Then
			sImage = System.IO.Path.Combine(sImagesDir, "slider_expand_normal.png")
		Else
			sImage = System.IO.Path.Combine(sImagesDir, "slider_collapse_normal.png")
		End If

		If System.IO.File.Exists(sImage) Then
			Dim oldImage As System.Drawing.Image = pnlPreviewSlider.BackgroundImage
			pnlPreviewSlider.BackgroundImage = System.Drawing.Image.FromFile(sImage)
			If oldImage IsNot Nothing Then oldImage.Dispose()
		End If
	End Sub

	Private Sub ResetPreview()
		' Previews are rebuilt only when ShowPreview is on and all pages are loaded.
		' DefaultLegendColors needs at least four HTML colour strings.
		If goUserPreference.DataView.ShowPreview = True And mbFullDataViewGenerated = True Then
			MapPreviewControl.ShowLoaderImage()
			GraphPreviewControl.ShowLoaderImage()
			TablePreviewControl.ShowLoaderImage()

			MapPreviewControl.MapFirstColor = ColorTranslator.FromHtml(goUserPreference.Mapping.DefaultLegendColors(0))
			MapPreviewControl.MapSecondColor = ColorTranslator.FromHtml(goUserPreference.Mapping.DefaultLegendColors(1))
			MapPreviewControl.MapThirdColor = ColorTranslator.FromHtml(goUserPreference.Mapping.DefaultLegendColors(2))
			MapPreviewControl.MapFourthColor = ColorTranslator.FromHtml(goUserPreference.Mapping.DefaultLegendColors(3))

			'-- Set Disputed Boundries Map Folder Path
			MapPreviewControl.DIBFolderPath = DisputedBoundariesMapFolder

			Try
				' Only the map preview starts here; the table preview follows in
				' MapPreviewControl_PreviewGenerated. With no presentation records, all three
				' previews are cleared.
				If goDIDataView.PresentationRecordCount > 0 Then
					MapPreviewControl.SetMapPreview(goDIDataView, _
					 goDIConnection, goDIQueries, goUserPreference)

					MapPreviewControl.LastSavedPresentationLocation = gsLastSavedPresentationLocation
					MapPreviewControl.DisplaySaveButton = goUserPreference.General.ShowExcel

					' Over the graph limit the graph preview shows the dummy image and its Excel
					' file path is emptied.
					If goUserPreference.DataView.GraphPreviewLimit < goDIDataView.PresentationRecordCount Then
						GraphPreviewControl.ShowDummyImage()
						GraphPreviewControl.ExcelFilePath = String.Empty
					End If
				Else
					MapPreviewControl.Clear()
					TablePreviewControl.Clear()
					GraphPreviewControl.Clear()
				End If

			Catch ex As Exception

			End Try
		End If
		' Runs even when previews are off, so grid sorting always follows mbFullDataViewGenerated.
		EnableDisableGridSort()

	End Sub

	Private Sub MapPreviewControl_PreviewGenerated(ByVal sender As Object) Handles MapPreviewControl.PreviewGenerated

		Try
			' Builds the table preview once the map preview is done, or clears it when there are
			' no presentation records.
			If goDIDataView.PresentationRecordCount > 0 Then
				TablePreviewControl.DisplaySaveButton = goUserPreference.General.ShowExcel
				TablePreviewControl.LastSavedPresentationLocation = gsLastSavedPresentationLocation
				TablePreviewControl.SetTablePreview(goDIDataView, _
				  goDIConnection, goDIQueries, goUserPreference, System.IO.Path.Combine(gsFldrStock, "Format"))
			Else
				TablePreviewControl.Clear()
			End If
			'-- Below Code For Thematic Present from Sidebar
		Catch ex As Exception

		End Try
		' For a Thematic request from the sidebar, one simulated map click is made and the flag is
		' cleared, so it fires once.
		If gbSidebarSpecialMode = True AndAlso gsSidebarPresentationType = Presentation.PresentationType.Thematic Then
			MapPreviewControl_Clicked(Nothing)
			gbSidebarSpecialMode = False
		End If

	End Sub

End Class
