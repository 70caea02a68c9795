' Lets the map wizard preview, print-configure and save the generated map presentation.
' IntializeStep4 builds a temporary workbook in the stock Temp folder and loads it into one of two
' viewers, chosen by the ShowExcel preference: embedded Excel through goExcel, or the
' SpreadsheetGear workbookInterface. ApplyPrintSettings then copies the page setup control's
' values into whichever viewer is active. SaveMap asks for a target and format; image and KMZ
' exports go straight through mo_Map, while a gallery .xls is regenerated into Temp and handed to
' SavePresentation. SavePresentation copies it out, registers it in the gallery database when that
' exists, writes a thumbnail and raises the save events.
Imports System.IO
Imports GaltaRio.Lib.DI_LibBAL.UI.Presentations.Map
Imports GaltaRio.Lib.DI_LibBAL.UI.Presentations
Imports GaltaRio.Lib.DI_LibBAL.UI.Presentations.Common
Imports GaltaRio.Lib.DI_LibBAL.Utility
Imports GaltaRio.Lib.DI_LibBAL
Imports GaltaRio.Lib.DI_LibDAL.Connection
Imports GaltaRio.Lib.DI_LibDAL.Queries
Imports GaltaRio.UC.DI_UCMessageBoxControl
Imports GaltaRio.Lib.DI_LibBAL.UI.UserPreference
Imports GaltaRio.Lib.DI_LibBAL.DISystem
Imports GaltaRio.Lib.DI_LibExcel
Partial Public Class frmMap
    Inherits UC.DI_UCRTLControl.RTLForm

    Private Enum EarthBrowser
        WorldWind
        GoogleEarth
    End Enum

    'This enumeration can be user configurable settings
    Private Enum LayerType
        ''' <summary>
        ''' Members take the values 0 to 3 in declaration order.
        ''' </summary>
        BaseLayer
        FeatureLayer
        CustomLayer
        CFL
    End Enum

    Private Enum MapAction
        Pointer
        ZoomToRectangle
        ZoomIn
        ZoomOut
        Pan
        Info
        SelectShape
        LabelNudging
        ''' <summary>
        ''' Each alias below takes the value of the action it names, so it matches the same Case
        ''' branch; for example Identify, Information and Info all equal 5, counting from Pointer at
        ''' 0.
        ''' </summary>
        Buffer
        ' Other names the code uses for the same actions.
        None = Pointer
        RubberZoom = ZoomToRectangle
        PanMode = Pan
        Information = Info
        Identify = Info
        SelectLayer = SelectShape
        [Select] = SelectShape
        NudgeLabel = LabelNudging
    End Enum


#Region "Private Subs and Functions"

    ''' <summary>
    ''' Both viewer branches write the same page setup control values: a paper size of 0 leaves the
    ''' current size alone, the orientation picks portrait or landscape, and the fit flag applies.
    ''' Any exception in the whole method is swallowed, so a failed print setup never interrupts the
    ''' wizard step that called it.
    ''' </summary>
    Private Sub ApplyPrintSettings(ByVal ShowPreview As Boolean)
        Try
            If _DbUserPreference.General.ShowExcel Then
                ' Paper size has its own Try so that a rejected size still lets the orientation,
                ' fit and preview steps run.
                Try
                    If Me.DiPresentationPageSetupControl1.DIPageSetupSize <> 0 Then
                        goExcel.ExcelApp.ActiveSheet.PageSetup.PaperSize = Me.DiPresentationPageSetupControl1.DIPageSetupSize
                    End If
                Catch ex As Exception

                End Try

                ' On the embedded Excel path, an orientation value of 0 selects portrait and any
                ' other value selects landscape.
                If Me.DiPresentationPageSetupControl1.PageOrientation = 0 Then
                    goExcel.ExcelApp.ActiveSheet.PageSetup.Orientation = Excel.XlPageOrientation.xlPortrait
                Else
                    goExcel.ExcelApp.ActiveSheet.PageSetup.Orientation = Excel.XlPageOrientation.xlLandscape
                End If

                ' Excel uses fit-to-pages only when Zoom is False, so all three properties are set
                ' together; when FitToPage is off, the sheet's existing fit settings are left as
                ' they are.
                If Me.DiPresentationPageSetupControl1.FitToPage Then
                    goExcel.ExcelApp.ActiveSheet.PageSetup.FitToPagesWide = 1
                    goExcel.ExcelApp.ActiveSheet.PageSetup.FitToPagesTall = 1
                    goExcel.ExcelApp.ActiveSheet.PageSetup.Zoom = False
                End If
                If ShowPreview Then
                    goExcel.ExcelApp.ActiveWindow.SelectedSheets.PrintPreview()
                End If
            Else
                ' The SpreadsheetGear workbook must be locked while its page setup is read or
                ' written; the Finally releases the lock even if a property set or the preview
                ' throws.
                Me.workbookInterface.GetLock()
                Try
                Dim pageSetup As SpreadsheetGear.IPageSetup = Me.workbookInterface.ActiveWorksheet.PageSetup
                If Me.DiPresentationPageSetupControl1.DIPageSetupSize <> 0 Then
                    pageSetup.PaperSize = CType(Me.DiPresentationPageSetupControl1.DIPageSetupSize, SpreadsheetGear.PaperSize)
                End If
                If Me.DiPresentationPageSetupControl1.PageOrientation = UC.DI_UCPresentationPageSetupControl.Orientation.Portrait Then
                    pageSetup.Orientation = SpreadsheetGear.PageOrientation.Portrait
                Else
                    pageSetup.Orientation = SpreadsheetGear.PageOrientation.Landscape
                End If
                ' Unlike the Excel branch, this assigns the flag both ways, so clearing FitToPage
                ' also turns fitting off here.
                pageSetup.FitToPages = Me.DiPresentationPageSetupControl1.FitToPage
                If ShowPreview Then
                    Me.workbookInterface.PrintPreview()
                End If
                Finally
                Me.workbookInterface.ReleaseLock()
                End Try
            End If
            Me.Refresh()
            ' Runs after either branch, so the values are passed on whichever viewer was used.
            SetPageSetupInLibrary()
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' filepath is only assigned by the gallery (.xls) branch when the final name is free; the
    ''' check at the end uses that to decide whether a presentation is generated and saved, so
    ''' image, KMZ and cancelled saves never reach SavePresentation.
    ''' </summary>
    Private Sub SaveMap()
        Dim filepath As String
        Dim pptFilepath As String
        Dim activeTheme As Theme
        Dim presentationPath As String

        'Gallery files are saved in some pre-defined location set by application
        'But the user doesnt select which location, Gallery files will be stored at
        If Not String.IsNullOrEmpty(gsLastSavedPresentationLocation) Then
            Me.SaveDlg.InitialDirectory = gsLastSavedPresentationLocation
        Else
            Me.SaveDlg.InitialDirectory = gsFldrGall
        End If
        Me.SaveDlg.Filter = "Gallery(*.xls)|*.xls|PNG(*.png)|*.png|JPEG(*.jpg)|*.jpg|Google MAP(*.kmz)|*.kmz|Google MAP With Legend(*.kmz)|*.kmz"
        Me.SaveDlg.FilterIndex = 0
        ' With no earlier save, an English database gets a default name from the active theme, or
        ' from the map title when there is none, plus " - Map". Other languages get plain "Map",
        ' which is also written into txtPresentation.
        If String.IsNullOrEmpty(Me.PresentationSavedFileName) Then
            If mo_Map.UserPreference.Database.DatabaseLanguage.ToLower = "_en" Then
                activeTheme = mo_Map.Themes.GetActiveTheme
                If Not IsNothing(activeTheme) Then
                    Me.SaveDlg.FileName = DICommon.GetValidFileName(activeTheme.Name) + " - Map"
                Else
                    Me.SaveDlg.FileName = DICommon.GetValidFileName(mo_Map.Title) + " - Map"
                End If
            Else
                Me.SaveDlg.FileName = "Map"
                Me.txtPresentation.Text = "Map"
            End If

        Else
            ' After a save, the previous file's base name is offered again.
            Me.SaveDlg.FileName = Path.GetFileNameWithoutExtension(Me.PresentationSavedFileName)
        End If
        Me.SetMapImage()
        Me.SaveDlg.AddExtension = False
        If Me.SaveDlg.ShowDialog() = Windows.Forms.DialogResult.OK Then
            ' SaveFileDialog.FilterIndex is 1-based, so 1 to 5 follow the order of the filter
            ' string: Gallery, PNG, JPEG, KMZ, KMZ with legend.
            Select Case Me.SaveDlg.FilterIndex
                Case 1
                    If Not Me.SaveDlg.FileName.EndsWith(".xls") Then Me.SaveDlg.FileName = Me.SaveDlg.FileName + ".xls"
                    'Delete old xls file is already exists
                    If File.Exists(Me.SaveDlg.FileName) Then

                        Try
                            File.Delete(Me.SaveDlg.FileName)

                        Catch
                        End Try

                    End If
                    ' For example "Sales" becomes "Sales.xls"; if Presentation.GetPresentationType
                    ' does not report Map for that path, it becomes "Sales - Map.xls" in the same
                    ' folder.
                    If Not Presentation.GetPresentationType(Me.SaveDlg.FileName) = Presentation.PresentationType.Map Then
                        Me.SaveDlg.FileName = Path.Combine(Path.GetDirectoryName(Me.SaveDlg.FileName), Path.GetFileNameWithoutExtension(Me.SaveDlg.FileName) + " - Map" + Path.GetExtension(Me.SaveDlg.FileName))
                    End If
                    If Me.SaveDlg.FileName.ToLower = "Map.xls".ToLower Then
                        Me.SaveDlg.FileName = Path.Combine(Path.GetDirectoryName(Me.SaveDlg.FileName), Path.GetFileNameWithoutExtension(Me.SaveDlg.FileName) + " - Map" + Path.GetExtension(Me.SaveDlg.FileName))
                    End If

                    ' An existing file under the final name ends the gallery save with an error
                    ' message; filepath stays empty, so nothing is generated or copied.
                    If File.Exists(Me.SaveDlg.FileName) Then
                        GaltaRio.UC.DI_UCMessageBoxControl.MessageBoxControl.ShowMsg(DIMessage.MSG0303, Msg_IconType.MsgIcon_Error, Msg_ButtonType.MsgButton_OK)
                    Else
                        filepath = Path.Combine(Path.GetDirectoryName(Me.SaveDlg.FileName), Path.GetFileNameWithoutExtension(Me.SaveDlg.FileName) + Path.GetExtension(Me.SaveDlg.FileName))
                    End If
                Case 2
                    If Not Me.SaveDlg.FileName.EndsWith(".png") Then Me.SaveDlg.FileName = Me.SaveDlg.FileName + ".png"
                    ' Image exports render the map at the page setup control's custom size.
                    ' GetMapImage takes the folder, the base name and the format separately, so
                    ' the extension added above is split off again.
                    mo_Map.Width = Me.DiPresentationPageSetupControl1.CustomSize.Width
                    mo_Map.Height = Me.DiPresentationPageSetupControl1.CustomSize.Height
                    mo_Map.GetMapImage(Path.GetDirectoryName(Me.SaveDlg.FileName), Path.GetFileNameWithoutExtension(Me.SaveDlg.FileName), "png", True)
                Case 3
                    If Not Me.SaveDlg.FileName.EndsWith(".jpg") Then Me.SaveDlg.FileName = Me.SaveDlg.FileName + ".jpg"
                    mo_Map.Width = Me.DiPresentationPageSetupControl1.CustomSize.Width
                    mo_Map.Height = Me.DiPresentationPageSetupControl1.CustomSize.Height
                    mo_Map.GetMapImage(Path.GetDirectoryName(Me.SaveDlg.FileName), Path.GetFileNameWithoutExtension(Me.SaveDlg.FileName), "jpg", True)
                Case 4
                    If Not Me.SaveDlg.FileName.EndsWith(".kmz") Then Me.SaveDlg.FileName = Me.SaveDlg.FileName + ".kmz"
                    ' The third argument selects the legend variant (True only for filter 5); the
                    ' stock Temp folder is passed as the working folder.
                    mo_Map.Save(Me.SaveDlg.FileName, GoogleMapFileType.KMZ, False, gsFldrStock & "Temp")
                Case 5 ' kmz with legend
                    If Not Me.SaveDlg.FileName.EndsWith(".kmz") Then Me.SaveDlg.FileName = Me.SaveDlg.FileName + ".kmz"
                    mo_Map.Save(Me.SaveDlg.FileName, GoogleMapFileType.KMZ, True, gsFldrStock & "Temp")
            End Select
            'Save last user selected location
            gsLastSavedPresentationLocation = Path.GetDirectoryName(Me.SaveDlg.FileName)
        End If

        If Not String.IsNullOrEmpty(filepath) Then
            ' A fresh temporary presentation is built for the save instead of reusing the one
            ' shown in the viewer.
            presentationPath = mo_Map.GeneratePresentation(gsFldrStock & "Temp")


            SavePresentation(presentationPath, filepath)
            SetMapFormTitle()
        End If
    End Sub

    ''' <summary>
    ''' Shared by the Print and Format sections and by resizes of the page setup control, so
    ''' whichever of them changed is scrolled into view inside pnlLegend.
    ''' </summary>
    Private Sub xptbsPrint_Expanded(ByVal sender As Object, ByVal e As System.EventArgs) Handles xptbsPrint.Expanded, xptbsFormat.Expanded, DiPresentationPageSetupControl1.Resize
        If Not sender Is Nothing Then
            pnlLegend.ScrollControlIntoView(sender)
        End If
    End Sub

    'Set properties of ProgressBar Control
    Private Sub SetLocalProgressbar(ByVal oPrgBar As ProgressBar, ByVal iMinVal As Integer, ByVal iMaxVal As Integer)
        ' Only shows the bar and sets its range; Value is left as it is.
        With oPrgBar
            .Visible = True
            .Minimum = iMinVal
            .Maximum = iMaxVal
        End With
    End Sub

    Private Sub gbExcel_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles gbExcel.Resize
        ' Only the embedded Excel window needs to follow the group box size; the SpreadsheetGear
        ' viewer is not resized here.
        If Not IsNothing(mo_Map) AndAlso mo_Map.UserPreference.General.ShowExcel AndAlso Not IsNothing(goExcel) Then
            goExcel.SetAppSize(Me.gbExcel)
        End If
    End Sub

    ''' <summary>
    ''' Creates the stock folder if needed, generates the temporary presentation, closes any open
    ''' Excel workbook and loads the new file into the viewer chosen by ShowExcel. Print settings
    ''' are then applied without a preview. msExcelPath keeps the temp path on success and is
    ''' cleared when an exception occurs.
    ''' </summary>
    Private Sub IntializeStep4()
        Try
            Dim sExeclPath As String = ""

            'If stock folder not found then create the stock folder
            If Not Directory.Exists(gsFldrStock) Then
                Directory.CreateDirectory(gsFldrStock)
            End If

            mo_Map.UserPreference.General.ShowExcel = (mo_Map.UserPreference.General.ShowExcel)

            'generate temp graphic preview presentation 
            'and delete temp file after presentation is generated
            sExeclPath = mo_Map.GeneratePresentation(gsFldrStock + "Temp")

            'Close any previously opened workbook
            If Not IsNothing(goExcel) AndAlso Not IsNothing(goExcel.ExcelApp) Then
                goExcel.CloseWorkbook()
            End If

            'Load the newly generated tempory presentation into the container
            If sExeclPath.Length Then
                If mo_Map.UserPreference.General.ShowExcel Then
                    LoadExcel(sExeclPath)
                Else
                    Me.workbookInterface.Visible = True
                    DisplayWorkbook(sExeclPath)
                End If
                ' Print settings can only be applied once a workbook is loaded, so this follows
                ' the load.
                ApplyPrintSettings(False)
                Me.moStatusBar.progressBar.Visible = False
                Me.moStatusBar.progressBar1.Visible = False


            Else
                MessageBoxControl.ShowMsg(DIMessage.MSG0022, Msg_IconType.MsgIcon_Error, Msg_ButtonType.MsgButton_OK, True)
                Me.Close()
                Exit Sub
            End If
            'set path of temp excel file
            msExcelPath = sExeclPath
        Catch ex As Exception
            'Do not show any error message if step2 loading is cancelled by user
            msExcelPath = ""
        End Try
    End Sub

    ''' <summary>
    ''' Excel is kept hidden while the workbook opens and its window is reparented into gbExcel and
    ''' sized. It becomes visible only once it sits inside the group box.
    ''' </summary>
    Private Sub LoadExcel(ByVal xlsFileNameWPath As String)
        'Open excel file in container
        goExcel.SetExcelToForeground()
        goExcel.ExcelApp.Visible = False

        goExcel.ExcelApp.Workbooks.Open(xlsFileNameWPath)

        goExcel.SetParent(gbExcel.Handle.ToInt32)

        'Adjust size of workbook as per container change size
        goExcel.SetAppSize(Me.gbExcel)
        goExcel.ExcelApp.Visible = True

    End Sub

    ''' <summary>
    ''' Closes the workbook currently shown before loading the new file, and turns on shape display
    ''' for the new one. Load errors are ignored, and the Finally always releases the lock taken at
    ''' the start.
    ''' </summary>
    Private Sub DisplayWorkbook(ByVal xlsFileNameWPath As String)
        Try
            Me.workbookInterface.GetLock()

            If Not IsNothing(Me.workbookInterface.ActiveWorkbook) Then
                Me.workbookInterface.ActiveWorkbook.Close()
            End If
            Me.workbookInterface.ActiveWorkbook = SpreadsheetGear.Factory.GetWorkbook(xlsFileNameWPath)
            Me.workbookInterface.ActiveWorkbook.DisplayDrawingObjects = SpreadsheetGear.DisplayDrawingObjects.DisplayShapes
        Catch
        Finally
            Me.workbookInterface.ReleaseLock()
        End Try
    End Sub

    Private Sub btnGallery_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnGallery.Click
        ' The gallery folder is a fallback; when it is used it also becomes the remembered save
        ' location for later dialogs.
        If String.IsNullOrEmpty(gsLastSavedPresentationLocation) Then
            gsLastSavedPresentationLocation = msGalleryPath
        End If
        Me.FolderDlg.SelectedPath = gsLastSavedPresentationLocation
        ' Any result other than Cancel is accepted, and the list is reloaded from the chosen
        ' folder.
        If Not Me.FolderDlg.ShowDialog() = Windows.Forms.DialogResult.Cancel Then
            Me.txtGallery.Text = Me.FolderDlg.SelectedPath
            LoadGalleryFiles(Me.FolderDlg.SelectedPath)
        End If
    End Sub

    ''' <summary>
    ''' Lists bare file names, not paths, from the top level of the folder. In .NET a three-letter
    ''' extension pattern like "*.xls" also matches longer extensions such as .xlsx.
    ''' </summary>
    Private Sub LoadGalleryFiles(ByVal GalleryPath As String)
        Dim fil As System.IO.FileInfo
        Dim sFile As String = ""
        Dim galleryDir As System.IO.DirectoryInfo
        galleryDir = New System.IO.DirectoryInfo(GalleryPath)
        Me.lstGallery.Items.Clear()

        'check for Map files 
        For Each fil In galleryDir.GetFiles("*.xls")
            Me.lstGallery.Items.Add(fil.Name)
        Next
    End Sub


    Private Sub txtPresentation_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtPresentation.KeyDown
        If e.KeyCode = Keys.Enter Then
            DI5_NavBar_DINav_Finish_Clicked()
        End If
    End Sub

    Private Sub txtPresentation_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtPresentation.KeyPress
        Select Case e.KeyChar
            ' Setting Handled drops the keystroke, so none of these characters can be typed: those
            ' Windows forbids in file names, plus the brackets, dot and hash.
            Case ("["c), ("]"c), ("."c), _
                 ("\"c), ("/"c), ("*"c), _
                 (""""c), ("?"c), _
                 ("|"c), ("<"c), (">"c), _
                 (":"c), _
                 "#"c
                e.Handled = True
        End Select
    End Sub

    ''' <summary>
    ''' Takes the temporary workbook path and the user's output path. It writes the output file
    ''' first, then optionally registers it in the gallery database, then builds a thumbnail, then
    ''' raises a save event. Steps after the copy catch their own errors, so a thumbnail failure
    ''' does not undo a completed save.
    ''' </summary>
    Private Sub SavePresentation(ByVal TempFilePath As String, ByVal PresentationOutputFilePath As String)
        Dim iPresentationId As Integer = -1
        ' Runs first so the identifiers are updated before the selection sheet is written into the
        ' workbook.
        mo_Map.UserPreference.UserSelection.UpdateGIdsFromNIds(_DbConnection, _DbQuery)
        Try
            ' The embedded Excel workbook is closed before the temporary file is modified. A
            ' failure here or in InsertSelectionSheet is only written to the console, and the copy
            ' still proceeds.
            If Not IsNothing(goExcel) AndAlso Not IsNothing(goExcel.ExcelApp) Then
                goExcel.CloseWorkbook()
            End If

            Presentation.InsertSelectionSheet(mo_Map, TempFilePath, Presentation.PresentationType.Map)

        Catch ex As Exception
            Console.Write(ex.Message)
        End Try
        ' Overwrites any file at the output path. The saved name is then remembered, so the next
        ' SaveMap offers the same base name.
        File.Copy(TempFilePath, PresentationOutputFilePath, True)
        PresentationSavedFileName = PresentationOutputFilePath

        ' The presentation is registered only when the gallery database exists; otherwise
        ' iPresentationId stays -1 and that value reaches RefreshEditedPresentation.
        If File.Exists(Path.Combine(gsFldrSystem, "GalleryPresentation.mdb")) Then
            Dim oDBBuild As New Gallery.Search.DBBuild.GalleryDBBuild(Path.Combine(gsFldrSystem, "GalleryPresentation.mdb"))
            iPresentationId = oDBBuild.AddPresentationToGalleryDatabase(Presentation.PresentationType.Map, "", "", mo_Map.DIDataView.GetPresentationData().ToTable, PresentationOutputFilePath)
        End If
        Try
            txtGallery.Text = Path.GetDirectoryName(PresentationOutputFilePath)
            If File.Exists(Path.Combine(txtGallery.Text, Path.GetFileNameWithoutExtension(PresentationOutputFilePath) + Thumbnail_Extension)) Then File.Delete(Path.Combine(txtGallery.Text, Path.GetFileNameWithoutExtension(PresentationOutputFilePath) + Thumbnail_Extension))
            ' The thumbnail keeps the map's aspect ratio inside ThumbnailImageSize. For a 200x150
            ' thumbnail, an 800x400 map (ratio 2) gives 200x75, and a 300x600 map (ratio 0.5)
            ' gives 100x150. mo_Map keeps these dimensions after the method returns.
            Dim widthByHeight As Single = 1
            widthByHeight = Me.Map.Width / Me.Map.Height
            mo_Map.Width = goAdaptation.Presentation.ThumbnailImageSize.Width
            mo_Map.Height = goAdaptation.Presentation.ThumbnailImageSize.Height
            If widthByHeight > 1 Then
                mo_Map.Height = (goAdaptation.Presentation.ThumbnailImageSize.Height / widthByHeight)
            Else
                mo_Map.Width = goAdaptation.Presentation.ThumbnailImageSize.Width * widthByHeight

            End If
            If goUserPreference.General.ShowExcel Then
                ' The thread culture is en-US only for the Excel image call; the Finally restores
                ' the previous culture even if that call throws.
                Dim OldCultureInfo As System.Globalization.CultureInfo = Threading.Thread.CurrentThread.CurrentCulture
                Threading.Thread.CurrentThread.CurrentCulture = New System.Globalization.CultureInfo("en-US")
                Try
                Using thumbnailImage As System.Drawing.Image = clsExcel.GetPresentationImage(PresentationOutputFilePath, clsExcel.PresentationType.MAP, System.Drawing.Imaging.ImageFormat.Jpeg, New Size(mo_Map.Width, mo_Map.Height))
                If Not IsNothing(thumbnailImage) Then
                    txtGallery.Text = Path.GetDirectoryName(PresentationOutputFilePath)
                    If File.Exists(Path.Combine(txtGallery.Text, Path.GetFileNameWithoutExtension(PresentationOutputFilePath) + Thumbnail_Extension)) Then File.Delete(Path.Combine(txtGallery.Text, Path.GetFileNameWithoutExtension(PresentationOutputFilePath) + Thumbnail_Extension))
                    thumbnailImage.Save(Path.Combine(txtGallery.Text, Path.GetFileNameWithoutExtension(PresentationOutputFilePath) + Thumbnail_Extension))
                End If
                End Using
                Finally
                Threading.Thread.CurrentThread.CurrentCulture = OldCultureInfo
                End Try
            Else
                ' Without Excel, the thumbnail is rendered from the map itself as a jpg in the
                ' output folder, under the output file's base name.
                mo_Map.GetMapImage(Me.txtGallery.Text, Path.GetFileNameWithoutExtension(PresentationOutputFilePath), "jpg", True)
            End If
        Catch ex As Exception

        End Try
        Try
            ' Outside report mode only Presentation_Saved is raised. In report mode, a report name
            ' that is already set is replaced by the output path without extension, and the
            ' gallery id (or -1) is passed along with the path.
            If Not WizardMode = Presentation.WizardMode.Report Then
                RaiseEvent Presentation_Saved()
            Else
                If Not String.IsNullOrEmpty(_ReportName) Then _ReportName = Path.Combine(Path.GetDirectoryName(PresentationOutputFilePath), Path.GetFileNameWithoutExtension(PresentationOutputFilePath))
                RaiseEvent RefreshEditedPresentation(iPresentationId, PresentationOutputFilePath)
            End If
        Catch ex As Exception

        End Try
    End Sub


    Private Sub btnPopupOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
        Handles btnPopupOK.Click
        ' Apply runs first so its preserved copies are stored; setting DialogResult then closes
        ' the modal form.
        btnPopupApply_Click(Me.btnPopupApply, New System.EventArgs)
        Me.DialogResult = Windows.Forms.DialogResult.OK
    End Sub

    Private Sub btnPopupApply_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
        Handles btnPopupApply.Click
        ' Applying stores clones in MainfrmMap, which become the state that Cancel restores. After
        ' an Apply, Cancel only reverts to the last applied themes or template.
        MainfrmMap.SetMapImage()

        ' Check which panel is currently visible
        If (pnlStep1.Visible = True) Then
            ' theme panel selected
            Dim tmpTheme As [Lib].DI_LibBAL.UI.Presentations.Map.Themes = GetThemesClone()
            ' If original map ini was successfully loaded, then only we need to worry about saving the current style
            If Not IsNothing(tmpTheme) Then
                MainfrmMap.ThemePreserved = tmpTheme
            End If

        ElseIf (pnlStep2.Visible = True) Then
            ' template panel selected.
            SavePref(mo_Map.TemplateStyleName)

            ' Stores a clone, so later edits to mo_Map's template do not change the stored copy.
            Dim tmpTemplate As StyleTemplate = mo_Map.TemplateStyle.Clone
            If Not IsNothing(tmpTemplate) Then
                MainfrmMap.TemplatePreserved = tmpTemplate
            End If
        End If

    End Sub

    ''' <summary>
    ''' Only the visible step is rolled back: Step 1 restores the themes and Step 2 the template,
    ''' each from the copy saved by the last Apply.
    ''' </summary>
    Private Sub btnPopupCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
        Handles btnPopupCancel.Click
        ' We need to rollback the changes done to Themes and Template, if any
        If (pnlStep1.Visible = True) Then
            ' theme changes.
            mo_Map.Themes = MainfrmMap.ThemePreserved
        ElseIf (pnlStep2.Visible = True) Then
            ' template changes.
            mo_Map.TemplateStyle = MainfrmMap.TemplatePreserved
        End If

        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

#End Region

End Class
