Imports GaltaRio.Lib.DI_LibBAL.Utility
Imports GaltaRio.Lib.DI_LibBAL.UI.Presentations

Partial Public Class frmGallery
    Inherits UC.DI_UCRTLControl.RTLForm

#Region " Windows Form Designer generated code "

#End Region

	
	Private Function ShowPPT() As Boolean
		Dim loGalleryPPTOption As frmGalleryPPTOption = Nothing
		Try
			Dim lsPPTFileName, lsPPTPresentationName As String

			loGalleryPPTOption = New frmGalleryPPTOption
			loGalleryPPTOption.ShowDialog()
			If loGalleryPPTOption.sOptionSel.Length = 0 Then Return False
			lsPPTFileName = loGalleryPPTOption.sFileName
			lsPPTPresentationName = loGalleryPPTOption.sOptionSel
			SetLabelPanel(lblPanPPTHeader, "", System.IO.Path.GetFileName(lsPPTFileName))
			loGalleryPPTOption.Dispose()
			loGalleryPPTOption = Nothing
			Me.Refresh()

			'Try opening power point
			moPPT = New clsPowerPoint(True)
			moPPT.LoadPowerPoint()
			' Embeds the PowerPoint window in pnlPPT.
			moPPT.SetParent(pnlPPT.Handle.ToInt32())
			pnlPPT.Visible = False
			Me.Refresh()
			'assure that the powerppoint application is visible
			moPPT.PowerPointApp.Visible = Microsoft.Office.Core.MsoTriState.msoTrue

			' A new file is saved straight away so the chosen path exists and later Save calls
			' write to it.
			If lsPPTPresentationName = "NEW" Then
				'User wants to create a new presentation
				mPptPresentation = moPPT.PowerPointApp.Presentations.Add
				mPptPresentation.SaveAs(lsPPTFileName, PowerPoint.PpSaveAsFileType.ppSaveAsPresentation)
			Else
				'Open the selected present in PPT
				moPPT.PowerPointApp.Visible = Microsoft.Office.Core.MsoTriState.msoTrue
				mPptPresentation = moPPT.PowerPointApp.Presentations.Open(lsPPTFileName)
			End If
			Return True
		Catch ex As Exception
			ShowErrorMessage(ex)
			Return False
		Finally
			If Not IsNothing(loGalleryPPTOption) Then loGalleryPPTOption.Dispose()
		End Try
	End Function

	Private Sub CreateNewPresentation()
		Dim obj As Object
		Try
			If moPPT.PowerPointApp.Presentations.Count > 0 Then
				If moPPT.PowerPointApp.Visible = Microsoft.Office.Core.MsoTriState.msoFalse Then
					moPPT.Close()
					' An invisible PowerPoint with open presentations is closed and the user is
					' asked again. Errors in this method are swallowed.
					If ShowPPT() = False Then Exit Sub
					obj = mPptPresentation.Slides.Add(mPptPresentation.Slides.Count + 1, PowerPoint.PpSlideLayout.ppLayoutBlank)
				Else
					mPptPresentation = moPPT.PowerPointApp.ActivePresentation
				End If

			Else
				mPptPresentation = moPPT.PowerPointApp.Presentations.Add
			End If

		Catch ex As Exception
			ShowErrorMessage(ex)
		End Try
	End Sub


#Region " Windows Form Designer generated code "
	

#End Region

#Region "Power Point"

	Private Sub CopyPres()
		Dim boolTitle As Boolean = False
		Dim boolFlag As Boolean = False
		Dim loExcelPresType As Presentation.PresentationType
		Dim lSelected As ArrayList
		Dim liCount As Integer
		Dim lstrPresFile As String
		Dim excsht As Object

		Try
			' Closing first makes Workbooks(1) below the workbook that LoadPresentation just
			' opened.
			If IsNothing(goExcel) = False AndAlso IsNothing(goExcel.ExcelApp) = False AndAlso goExcel.ExcelApp.Workbooks.Count > 0 Then goExcel.CloseWorkbook()
			lSelected = GetSelectedPresentaion()
			If lSelected.Count > 0 Then ShowProgressBar()
			Dim i As Integer
			For liCount = 0 To lSelected.Count - 1

				' Entries that do not end in .xls are skipped but still count towards progress.
				lstrPresFile = lSelected.Item(liCount).ToString
				If lstrPresFile.ToLower.EndsWith(".xls") Then
					If Len(Trim(lstrPresFile)) > 0 Then
						LoadPresentation(lstrPresFile)

						'Added for injection
						loExcelPresType = Presentation.GetPresentationType(lstrPresFile)
						excsht = goExcel.ExcelApp.Workbooks(1)
						excsht.Sheets(1).Select()
						With excsht

							Select Case loExcelPresType
								Case Presentation.PresentationType.ChartPres
									If goExcel.ExcelApp.Charts.Count > 0 Then goExcel.ExcelApp.Charts(1).Select()
									Try
										' If no chart is active, the first embedded chart object
										' is activated instead.
										If goExcel.ExcelApp.ActiveChart Is Nothing And goExcel.ExcelApp.ActiveSheet.chartobjects.count > 0 Then
											goExcel.ExcelApp.ActiveSheet.chartObjects(1).activate()
										End If
										If goExcel.ExcelApp.ActiveChart Is Nothing = False Then
											goExcel.ExcelApp.ActiveChart.ChartArea.Select()
											goExcel.ExcelApp.ActiveChart.ChartArea.Copy()
											Me.InsertSlide_PasteClipboard(Presentation.PresentationType.ChartPres)
										End If
									Catch exc As Exception
										ShowErrorMessage(exc)
										' Only this item is abandoned; the batch goes on with the next file.
									End Try

								Case Presentation.PresentationType.GenericPres

									Call SelectAllOnSheet()
									Me.InsertSlide_PasteClipboard(Presentation.PresentationType.GenericPres)

								Case Presentation.PresentationType.MapPres
									Try
										Dim objMap As GaltaRio.Lib.DI_LibBAL.UI.Presentations.Map.Map = GaltaRio.Lib.DI_LibBAL.UI.Presentations.Map.Map.LoadFromSerializeText(Presentation.GetSerializedPresentationText(lSelected(liCount), Presentation.PresentationType.MapPres, goUserPreference.General.ShowExcel))

										Me.InsetHeight = 0
										Dim bIsInset As Boolean = False
										Dim bIsTheme As Boolean = False

										' Kept in a field so InsertSlide_PasteClipboard can
										' recognise the last shape as the theme.
										Me.iTotShapes = goExcel.ExcelApp.ActiveSheet.Shapes.count
										For i = 1 To Me.iTotShapes

											' Shapes are fetched by the names "Picture 1" to
											' "Picture N", where N is the sheet's shape count. A
											' gap in that numbering throws, and the catch below
											' abandons the rest of this map.
											goExcel.ExcelApp.ActiveSheet.Shapes("Picture " & i).Select()
											goExcel.ExcelApp.Selection.Copy()

											' Shape 1 starts a new slide. Shape 2 falls through
											' with both flags False and is pasted onto the same
											' slide. Shapes 3 to Insets.Count*2+2 are treated as
											' insets; for example, 2 insets give shapes 3 to 6.
											' The flags are not reset per shape, so bIsInset stays
											' True past that range unless the map has themes.
											If i = 1 Then

												Me.InsertSlide_PasteClipboard(Presentation.PresentationType.MapPres, True)

											ElseIf i > 2 AndAlso objMap.Insets.Count > 0 AndAlso i <= ((objMap.Insets.Count * 2) + 2) Then

												'This might be inset -> If the map has any insets
												bIsInset = True

											Else

												If i > 2 AndAlso objMap.Themes.Count > 0 Then
													bIsInset = False
													bIsTheme = True
												End If

											End If


											' Odd inset shapes are copied but not pasted. Only
											' MapShapeCount advances, so the count in
											' InsertSlide_PasteClipboard still reaches iTotShapes
											' on the last shape.
											If i > 2 AndAlso bIsInset AndAlso i Mod 2 = 1 Then

												Me.MapShapeCount = Me.MapShapeCount + 1

											ElseIf i > 2 AndAlso bIsInset AndAlso i Mod 2 = 0 Then

												' Proceed to insert slide... this is the first item for inset which is map title
												Me.InsertSlide_PasteClipboard(Presentation.PresentationType.MapPres, False, bIsTheme, bIsInset)

											ElseIf Not bIsInset Then

												Me.InsertSlide_PasteClipboard(Presentation.PresentationType.MapPres, False, bIsTheme, bIsInset)

											End If

										Next

									Catch exc As Exception
										ShowErrorMessage(exc)
									End Try



								Case Presentation.PresentationType.TablePres
									Try

										Call SelectAllOnSheet()
										Me.InsertSlide_PasteClipboard(Presentation.PresentationType.TablePres)

									Catch exc As Exception
										ShowErrorMessage(exc)
									End Try
							End Select

							If IsNothing(goExcel) = False AndAlso IsNothing(goExcel.ExcelApp) = False AndAlso goExcel.ExcelApp.Workbooks.Count > 0 Then goExcel.CloseWorkbook()
						End With
					End If
				End If
				' The counters are reset per file so one map's layout does not carry into the
				' next.
				Me.MapShapeCount = 0
				Me.LegendWidth = 0
				Me.InsetHeight = 0

				'Added for progressive bar
				Me.ProgressControl.Row2.Text = (DILanguage.GetLanguageString("COPY_TO_POWERPOINT") + " " + (liCount + 1).ToString() + " \ " + lSelected.Count.ToString())
				Me.ProgressControl.Row3.Text = System.IO.Path.GetFileName(lstrPresFile)
				' For example, item 2 of 3 gives 66.67, which CInt rounds to 67.
				Me.ProgressControl.SetProgressBarValue(CInt(CDbl(liCount + 1) / lSelected.Count * 100))
				Me.ProgressControl.Refresh()
				Application.DoEvents()

			Next
			'Show presentations in RichEdit Control

			If Me.GalleryView = GalleryPresentationView.ClassicView Then
				Call Me.ShowPresentation(Me.msCurrentFileName)

			Else
				goExcel.CloseExcelApplication(goFrmMain.pnlExcelParent.Handle.ToInt32())

			End If

		Catch ex As Exception
			ShowErrorMessage(ex)
		End Try
		If Not IsNothing(Me.ProgressControl) Then
			Try
				Me.ProgressControl.HideProgressbar()
				Me.ProgressControl.Hide()
				Me.ProgressControl.Close()
			Catch ex As Exception
				' Ignore any errors because it may be already closed
			End Try
		End If
	End Sub

	Private Sub CopyPres(ByVal SelectedPresentation As String)
		Dim ExcelPresType As Presentation.PresentationType

		Dim m As Integer

		Try

			If IsNothing(goExcel) = False AndAlso IsNothing(goExcel.ExcelApp) = False AndAlso goExcel.ExcelApp.Workbooks.Count > 0 Then goExcel.CloseWorkbook()

			If SelectedPresentation.ToLower.EndsWith(".xls") Then
				If Len(Trim(SelectedPresentation)) > 0 Then
					LoadPresentation(SelectedPresentation)

					'Added for injection
					ExcelPresType = Presentation.GetPresentationType(SelectedPresentation)

					Select Case ExcelPresType
						Case Presentation.PresentationType.ChartPres
							Try
								If goExcel.ExcelApp.ActiveChart Is Nothing And goExcel.ExcelApp.ActiveSheet.chartobjects.count > 0 Then
									goExcel.ExcelApp.ActiveSheet.chartObjects(1).activate()
								End If
								If goExcel.ExcelApp.ActiveChart Is Nothing = False Then
									goExcel.ExcelApp.ActiveChart.ChartArea.Select()
									goExcel.ExcelApp.ActiveChart.ChartArea.Copy()
									Me.InsertSlide_PasteClipboard(Presentation.PresentationType.ChartPres)
								End If
							Catch exc As Exception
								ShowErrorMessage(exc)
								Exit Sub
							End Try

						Case Presentation.PresentationType.GenericPres

							Call SelectAllOnSheet()
							Me.InsertSlide_PasteClipboard(Presentation.PresentationType.GenericPres)

						Case Presentation.PresentationType.MapPres
							Try
								Dim iTot As Integer

								iTot = goExcel.ExcelApp.ActiveSheet.Shapes.count
								For m = 1 To iTot
									goExcel.ExcelApp.ActiveSheet.Shapes("Picture " & m).Select()
									goExcel.ExcelApp.Selection.Copy()
									If m = 1 Then
										Me.InsertSlide_PasteClipboard(Presentation.PresentationType.MapPres, True)
									Else
										Me.InsertSlide_PasteClipboard(Presentation.PresentationType.MapPres, False)
									End If

								Next m
							Catch exc As Exception
								ShowErrorMessage(exc)
							End Try


						Case Presentation.PresentationType.TablePres
							Try
								Call SelectAllOnSheet()
								Me.InsertSlide_PasteClipboard(Presentation.PresentationType.TablePres)
							Catch exc As Exception
								ShowErrorMessage(exc)
							End Try

					End Select
					If IsNothing(goExcel) = False AndAlso IsNothing(goExcel.ExcelApp) = False AndAlso goExcel.ExcelApp.Workbooks.Count > 0 Then goExcel.CloseWorkbook()
				End If
			End If
			Call ShowPresentation(Me.msCurrentFileName)
		Catch exc As Exception
			ShowErrorMessage(exc)
		End Try
	End Sub

	Private Sub InsertSlide_PasteClipboard(ByVal presentationType As Presentation.PresentationType, Optional ByVal bNewSlide As Boolean = True, Optional ByVal isMapLegendObject As Boolean = False, Optional ByVal isMapInsetObject As Boolean = False)
		Dim obj As Object

		Try
			If IsNothing(moPPT) Then
				' While moPPT is Nothing, a cancelled dialog skips only this paste, and the next
				' call asks again.
				If ShowPPT() = False Then Exit Sub
			ElseIf moPPT.PowerPointApp.Presentations.Count > 0 Then
				' Distorting the code to add module of copy image to powerpoint for each item
				mPptPresentation = moPPT.PowerPointApp.ActivePresentation
				Try
					' If predefined selected design is applied on slide and then on pasting clipboard image gets pasted into title
					' Because it is applied on title by defaut
					' Solution is to select design object and insert image
					' Added try and catch block to avoid any error if this deo not work
					moPPT.PowerPointApp.ActiveWindow.Selection.SlideRange.Shapes.Item(1).Select()
				Catch exc As Exception

				End Try
			Else
				Me.CreateNewPresentation()
			End If
			' With bNewSlide False there is no new slide, so the paste lands on the last slide;
			' this is how legends, insets and themes join their map.
			If bNewSlide Then obj = mPptPresentation.Slides.Add(mPptPresentation.Slides.Count + 1, PowerPoint.PpSlideLayout.ppLayoutBlank)
			' Paste goes to the slide shown in the active window, so the last slide must be shown
			' first.
			moPPT.PowerPointApp.ActiveWindow.View.GotoSlide(mPptPresentation.Slides.Count)
			moPPT.PowerPointApp.ActiveWindow.View.Paste()

			' Handle positioning of image when map legend and inset joins map picture
			If presentationType = Presentation.PresentationType.MapPres Then

				' MapShapeCount chooses the position. Count 1 places the map at the top left and
				' count 2 is left where it was pasted. Count 3 places the first legend or inset, a
				' count equal to iTotShapes places the theme, and other counts place further
				' legends and insets.
				MapShapeCount = MapShapeCount + 1

				If MapShapeCount = 1 Then

					moPPT.PowerPointApp.ActiveWindow.Selection.ShapeRange.Left = 3
					moPPT.PowerPointApp.ActiveWindow.Selection.ShapeRange.Top = 0

				ElseIf MapShapeCount = 2 Then

					' This is a map title object

				ElseIf MapShapeCount = 3 Then

					If isMapLegendObject Then
						' First object of map is legend

						moPPT.PowerPointApp.ActiveWindow.Selection.ShapeRange.Left = 3
						moPPT.PowerPointApp.ActiveWindow.Selection.ShapeRange.Top = 420

						' LegendWidth keeps the right edge (left plus width) of the last legend, and
						' the next legend starts at LegendWidth + 3. For example, a legend at 3 with
						' width 100 gives 103, so the next is placed at 106; if that one is 80 wide,
						' LegendWidth becomes 106 + 80 = 186.
						LegendWidth = (moPPT.PowerPointApp.ActiveWindow.Selection.ShapeRange.Left + moPPT.PowerPointApp.ActiveWindow.Selection.ShapeRange.Width)

					ElseIf isMapInsetObject Then

						moPPT.PowerPointApp.ActiveWindow.Selection.ShapeRange.Left = 640
						moPPT.PowerPointApp.ActiveWindow.Selection.ShapeRange.Top = InsetHeight

						' Insets stack downward at left 640 with a 20-point gap. For example, a
						' 150-high inset at top 0 puts the next at top 170.
						InsetHeight = InsetHeight + (moPPT.PowerPointApp.ActiveWindow.Selection.ShapeRange.Height + 20)

					End If


				ElseIf MapShapeCount = iTotShapes Then

					' Last shape - Map Theme
					moPPT.PowerPointApp.ActiveWindow.Selection.ShapeRange.Left = 10
					' iTotShapes is set only by the batch CopyPres, so this branch depends on that
					' loop having run first.
					moPPT.PowerPointApp.ActiveWindow.Selection.ShapeRange.Top = 530

				Else

					If isMapLegendObject Then

						moPPT.PowerPointApp.ActiveWindow.Selection.ShapeRange.Left = LegendWidth + 3
						moPPT.PowerPointApp.ActiveWindow.Selection.ShapeRange.Top = 420

						LegendWidth = (moPPT.PowerPointApp.ActiveWindow.Selection.ShapeRange.Left + moPPT.PowerPointApp.ActiveWindow.Selection.ShapeRange.Width)

					ElseIf isMapInsetObject Then

						moPPT.PowerPointApp.ActiveWindow.Selection.ShapeRange.Left = 640
						moPPT.PowerPointApp.ActiveWindow.Selection.ShapeRange.Top = InsetHeight

						InsetHeight = InsetHeight + (moPPT.PowerPointApp.ActiveWindow.Selection.ShapeRange.Height + 20)

					End If


				End If
			Else
				' Any non-map paste clears the layout counters, so the next map starts again at
				' count 1.
				MapShapeCount = 0
				LegendWidth = 0
				InsetHeight = 0
			End If


			'Added For Bugzilla. If mht file contain ole objects then it stays in the clipboard which causes error for the second time, so it is emptied now.
			System.Windows.Forms.Clipboard.SetDataObject(New System.Windows.Forms.DataObject(""))
		Catch exc As Exception
			' Any failure is reported, the active presentation is saved if there is one, and only
			' this item is dropped; the caller goes on with the next one.
			ShowErrorMessage(exc)
			If Not IsNothing(moPPT) AndAlso moPPT.PowerPointApp.Presentations.Count > 0 Then CType(moPPT.PowerPointApp.ActivePresentation, PowerPoint.Presentation).Save()
			Exit Sub
		End Try
	End Sub

#End Region

End Class
