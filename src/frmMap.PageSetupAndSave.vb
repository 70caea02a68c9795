' Handles the map form's inset toolbar, style-template editing and import, page setup, printing,
' saving, sidebar export and clipboard copy. The inset and template-edit actions first clear
' mb_Paint and call SetMapImage, so the picture box holds a still image while a modal
' frmGetFileName or popup frmMap dialog is open. Page setup moves from the active sheet into
' DiPresentationPageSetupControl1 and then into mo_Map through SetPageSetupInLibrary. The sheet is
' read through Excel automation when ShowExcel is set, and otherwise through workbookInterface
' under its lock. Save, sidebar and Excel clipboard actions all start from
' mo_Map.GeneratePresentation writing into the stock Temp folder.
#Region "Imports"

Imports System.IO
Imports System.Threading
Imports System.Globalization

Imports GaltaRio.Lib.DI_LibDAL.Connection
Imports GaltaRio.Lib.DI_LibBAL.Utility
Imports GaltaRio.Lib.DI_LibDAL.Queries
Imports GaltaRio.Lib.DI_LibBAL.UI.UserPreference
Imports GaltaRio.UC.DI_UCMessageBoxControl
Imports GaltaRio.Lib.DI_LibBAL.UI.Presentations.Map
Imports GaltaRio.Lib.DI_LibBAL.UI.Presentations.Common
Imports Presentation = GaltaRio.Lib.DI_LibBAL.UI.Presentations.Presentation

#End Region

Partial Public Class frmMap
    Inherits GaltaRio.UC.DI_UCRTLControl.RTLForm

#Region "Public Functions"

    ''' <summary>
    ''' Picks the action by comparing the clicked button's Name with the add, edit and delete inset
    ''' buttons; any other button does nothing.
    ''' </summary>
    Private Sub tbInset_ButtonClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolBarButtonClickEventArgs) Handles tbInsets.ButtonClick
        Dim moInset As Inset
        Dim msTitle As String = String.Empty
        Dim osAdd As frmGetFileName
        Dim oInset As Inset
        Dim osEdit As frmGetFileName
        Dim sButtonPressed As String

        sButtonPressed = e.Button.Name

        ' Clears the selection and holds a still map image before the name dialog opens, so the
        ' modal dialog sits over a fixed picture.
        If sButtonPressed = Me.tbtnAddInset.Name Then
            Me.mo_Map.ClearSelection()
            Me.picMap.Refresh()
            mb_Paint = False
            SetMapImage()

            osAdd = New frmGetFileName
            With osAdd
                .CaptionVariable = "INSETS"
                ' Proposes the localized inset word followed by the next ordinal; with two insets
                ' already present the proposed name ends in 3.
                .sFileName = GetLngStringValue(GetLanguageFile(), "INSETS") & Me.mo_Map.Insets.Count + 1
                .ShowDialog()
            End With

            ' An empty name means the dialog was cleared or cancelled, so painting is simply
            ' turned back on.
            If osAdd.sFileName <> "" Then
                ' Insets are looked up by name, so a non-Nothing result means the name is already
                ' taken and the inset is not added.
                If Not IsNothing(Me.mo_Map.Insets.Item(osAdd.sFileName)) Then
                    MessageBoxControl.ShowMsg(DIMessage.Msg_OBJECTNAME_EXISTS, Msg_IconType.DIICON_EXCLAMATION, Msg_ButtonType.DIBUTTONS_OK)
                    mb_Paint = True
                Else
                    oInset = New Inset
                    With oInset
                        .Name = osAdd.sFileName
                        ' The new inset takes the extent currently shown, so the area the user is
                        ' looking at becomes the inset.
                        .Extent = Me.mo_Map.CurrentExtent
                    End With
                    Me.mo_Map.Insets.Add(oInset)
                    ' Count - 1 is the index of the inset just appended by Add; its image is
                    ' written to Temp as an emf named "Inset" plus the inset name, at the map's
                    ' current size.
                    Me.mo_Map.GetInsetImage(gsFldrStock & "Temp", "emf", CInt(Me.mo_Map.Width), CInt(Me.mo_Map.Height), Me.mo_Map.Insets.Count - 1, "Inset" & osAdd.sFileName)
                    SetInsetLegend()
                    ' Opens the inset panel so the new entry in the inset legend is visible.
                    If xptbsInsets.IsExpanded = False Then
                        Me.xptbsInsets.IsExpanded = True
                    End If
                    ' The main toolbar's buttons stay disabled after an inset is added; the delete
                    ' branch below is where they are enabled again.
                    EnableDI5_ToolBar1_AllButtons(False)
                End If
            Else
                mb_Paint = True
            End If
            osAdd.Dispose()
            Me.picMap.Refresh()

        ElseIf sButtonPressed = Me.tbtnEditInset.Name Then
            ' A negative SelIndex means no inset is selected, so edit does nothing.
            If Me.mo_Map.Insets.SelIndex >= 0 Then
                msTitle = Me.mo_Map.Insets.Item(Me.mo_Map.Insets.SelIndex).Name
                moInset = Me.mo_Map.Insets.Item(Me.mo_Map.Insets.SelIndex)

                If Not String.IsNullOrEmpty(msTitle) Then
                    Me.mo_Map.ClearSelection()
                    Me.picMap.Refresh()
                    mb_Paint = False
                    SetMapImage()

                    osEdit = New frmGetFileName
                    With osEdit
                        .CaptionVariable = "INSETS"
                        .sFileName = msTitle
                        .ShowDialog()
                    End With
                    ' Renames only when the dialog returns a non-empty name that differs from the
                    ' old one; otherwise the inset is left as it was.
                    If osEdit.sFileName <> "" AndAlso osEdit.sFileName <> msTitle Then
                        moInset.Name = osEdit.sFileName
                        SetInsetLegend()
                    End If
                End If
            End If
        ElseIf sButtonPressed = Me.tbtnDelInset.Name Then
            If Me.mo_Map.Insets.SelIndex >= 0 Then
                ' Deletion happens only when the user answers Yes to the confirmation.
                If MessageBoxControl.ShowMsg(DIMessage.Msg_CONFIRM_DELETEOBJECT, Msg_IconType.DIICON_QUESTION, Msg_ButtonType.DIBUTTONS_YESNO) = Msg_Buttons.DIBUTTON_YES Then
                    Me.mo_Map.Insets.RemoveAt(Me.mo_Map.Insets.SelIndex)
                    SetInsetLegend()
                    Me.DI5_ToolBar1.Enabled = True
                    EnableDI5_ToolBar1_AllButtons(True)
                    ' Dropping the still picture lets the live map paint again once mb_Paint is
                    ' True, after the map is reset to its full extent.
                    Me.picMap.Image.Dispose()
                    Me.picMap.Image = Nothing
                    Me.mb_Paint = True
                    mo_Map.SetFullExtent()
                    Me.picMap.Refresh()
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Collapsing shrinks the inset panel to 40 pixels and hides its toolbar; the Expanded handler
    ''' below restores 150 pixels and shows it.
    ''' </summary>
    Private Sub xptbsInset_Collapsed(ByVal sender As Object, ByVal e As System.EventArgs) Handles xptbsInsets.Collapsed
        Me.pnlInsets.Height = 40
        Me.tbInsets.Visible = False

    End Sub

    Private Sub xptbsInsets_Expanded(ByVal sender As Object, ByVal e As System.EventArgs) Handles xptbsInsets.Expanded
        Me.pnlInsets.Height = 150

        Me.tbInsets.Visible = True
    End Sub
    ''' <summary>
    ''' Opens a second frmMap as a fixed-size popup that shares this form's mo_Map object, starting
    ''' at step 2 with no wizard mode, so template changes made there apply directly to this map.
    ''' </summary>
    Private Sub btnFormatEdit_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnFormatEdit.Click
        mb_Paint = False
        SetMapImage()

        Dim omap As New frmMap
        omap.mo_Map = Me.mo_Map
        omap._WizardMode = Presentation.WizardMode.None
        omap.CurrentStep = 2
        omap.MainfrmMap = Me
        ' Keeps a clone of the current template in TemplatePreserved before the popup can change
        ' the shared template.
        TemplatePreserved = DirectCast(mo_Map.TemplateStyle.Clone(), StyleTemplate)
        omap.PopupMode = True

        omap.MinimizeBox = False
        omap.MaximizeBox = False
        omap.Width = 720
        omap.Height = 580
        omap.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog

        omap.Text = DILanguage.GetLanguageString("MAP") & " " & DILanguage.GetLanguageString("Template")

        ' Only on OK is the preference saved under the current template name and the theme legend
        ' redrawn; painting resumes either way.
        If omap.ShowDialog = Windows.Forms.DialogResult.OK Then
            SavePref(mo_Map.TemplateStyleName)
            SetThemeLegend()
        End If
        mb_Paint = True
        Me.picMap.Refresh()
        omap.Dispose()
    End Sub

    ''' <summary>
    ''' Asks for a template name, defaulting to the localized "NEW" text, and refuses a name whose
    ''' xml file already exists in the Format folder.
    ''' </summary>
    Private Sub btnFormatNew_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnFormatNew.Click
        Dim oGetFile As New frmGetFileName
        With oGetFile
            .CaptionVariable = "TEMPLATE"
            .sFileName = GetLngStringValue(GetLanguageFile(), "NEW")
            .ShowDialog()
        End With

        If oGetFile.sFileName <> "" Then
            If File.Exists(gsFldrStock & "Format\" & oGetFile.sFileName & ".xml") Then
                MessageBoxControl.ShowMsg(DIMessage.Msg_OBJECTNAME_EXISTS, Msg_IconType.DIICON_INFORMATION, Msg_ButtonType.DIBUTTONS_OK, True)
            Else
                ' The current template is written to the new file first; only then is the map
                ' given a fresh MAP template carrying the new name, which is opened in the editor.
                mo_Map.TemplateStyle.SaveStyleTemplate(Path.Combine(gsFldrStock & "Format", oGetFile.sFileName & ".xml"), mo_Map.TemplateStyle)
                mo_Map.TemplateStyle = New StyleTemplate(Presentation.PresentationType.MAP, False)
                mo_Map.TemplateStyleName = oGetFile.sFileName
                ' Calls the edit handler directly, so the same popup flow runs with a Nothing
                ' sender.
                btnFormatEdit_Click(Nothing, New EventArgs)
            End If
        End If
        oGetFile = Nothing
    End Sub

    ''' <summary>
    ''' Writes the current template to any path picked in the save dialog, which starts in the
    ''' Format folder and filters for xml files.
    ''' </summary>
    Private Sub btnFormatSaveAs_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnFormatSaveAs.Click
        Me.SaveDlg.InitialDirectory = gsFldrStock & "Format"
        Me.SaveDlg.Filter = "Template(*.xml)|*.xml"

        If SaveDlg.ShowDialog() = Windows.Forms.DialogResult.OK Then
            'save template
            mo_Map.TemplateStyle.SaveStyleTemplate(SaveDlg.FileName, mo_Map.TemplateStyle)
        End If
    End Sub

    ''' <summary>
    ''' Takes a template from a saved map presentation: the whole Map is rebuilt from the file's
    ''' serialized text using this form's connection and query, its TemplateStyle is applied, and
    ''' the temporary map is disposed.
    ''' </summary>
    Private Sub btnFormatImport_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnFormatImport.Click

        Dim oMap As Map
        Dim sPresentationSerializedText As String
        Try
            Me.OpenDlg.InitialDirectory = gsFldrGall
            Me.OpenDlg.Filter = "Presentation Files(*.xls)|*.xls"
            ' Because of AndAlso the file type is checked only after OK; a file that is not a MAP
            ' presentation is ignored without a message.
            If Me.OpenDlg.ShowDialog() = Windows.Forms.DialogResult.OK AndAlso Presentation.GetPresentationType(Me.OpenDlg.FileName) = Presentation.PresentationType.MAP Then
                sPresentationSerializedText = Presentation.GetSerializedPresentationText(Me.OpenDlg.FileName, Presentation.PresentationType.MAP)
                oMap = Map.LoadFromSerializeText(sPresentationSerializedText, Me._DbConnection, Me._DbQuery)
                If Not IsNothing(oMap) AndAlso Not IsNothing(oMap.TemplateStyle) Then
                    SetStyleTemplate(oMap.TemplateStyle)
                    oMap.Dispose()
                Else
                    MessageBoxControl.ShowMsg(DIMessage.Msg_ERROR_READING_TEMPLATE, Msg_IconType.DIICON_EXCLAMATION, Msg_ButtonType.DIBUTTONS_OK, True)
                End If
            End If

        Catch ex As Exception
            ' Any exception while reading or applying the file shows the same read-error message
            ' as a missing template.
            MessageBoxControl.ShowMsg(DIMessage.Msg_ERROR_READING_TEMPLATE, Msg_IconType.DIICON_EXCLAMATION, Msg_ButtonType.DIBUTTONS_OK, True)
            Exit Sub
        End Try
    End Sub

    ''' <summary>
    ''' Skips everything when ApplySavedPrintSettings is set; otherwise it copies fit-to-page and
    ''' orientation from the active sheet, forces a Custom page size equal to the thumbnail size,
    ''' then pushes the values into the map and reloads the control. Errors are swallowed.
    ''' </summary>
    Private Sub LoadPageSetup()
        Try
            If Not ApplySavedPrintSettings Then
                If _DbUserPreference.General.ShowExcel Then
                    Try
                        ' Fit to page means exactly one page wide and one tall; the inner Try lets
                        ' a failure here leave FitToPage unchanged and still go on to orientation.
                        If goExcel.ExcelApp.ActiveSheet.PageSetup.FitToPagesWide = 1 AndAlso goExcel.ExcelApp.ActiveSheet.PageSetup.FitToPagesTall = 1 Then
                            Me.DiPresentationPageSetupControl1.FitToPage = True
                        Else
                            Me.DiPresentationPageSetupControl1.FitToPage = False
                        End If
                    Catch ex As Exception
                    End Try

                    ' Excel orientation 1 is portrait and 2 is landscape; any other value leaves
                    ' the control's orientation unchanged.
                    If goExcel.ExcelApp.ActiveSheet.PageSetup.Orientation = 1 Then
                        Me.DiPresentationPageSetupControl1.PageOrientation = GaltaRio.UC.DI_UCPresentationPageSetupControl.Orientation.PORTRAIT
                    ElseIf goExcel.ExcelApp.ActiveSheet.PageSetup.Orientation = 2 Then
                        Me.DiPresentationPageSetupControl1.PageOrientation = GaltaRio.UC.DI_UCPresentationPageSetupControl.Orientation.LANDSCAPE
                    End If

                    Me.DiPresentationPageSetupControl1.PageSize = GaltaRio.UC.DI_UCPresentationPageSetupControl.DIPageSize.Custom
                    Me.DiPresentationPageSetupControl1.CustomSize = goAdaptation.Presentation.ThumbnailImageSize
                Else
                    ' The SpreadsheetGear workbook is read between GetLock and ReleaseLock.
                    Me.workbookInterface.GetLock()
                    Me.DiPresentationPageSetupControl1.FitToPage = Me.workbookInterface.ActiveWorksheet.PageSetup.FitToPages
                    Dim opageSetup As SpreadsheetGear.IPageSetup = Me.workbookInterface.ActiveWorksheet.PageSetup
                    Me.DiPresentationPageSetupControl1.PageSize = GaltaRio.UC.DI_UCPresentationPageSetupControl.DIPageSize.Custom

                    Me.DiPresentationPageSetupControl1.CustomSize = goAdaptation.Presentation.ThumbnailImageSize

                    ' Any orientation other than Portrait is treated as landscape.
                    If opageSetup.Orientation = SpreadsheetGear.PageOrientation.Portrait Then
                        Me.DiPresentationPageSetupControl1.PageOrientation = GaltaRio.UC.DI_UCPresentationPageSetupControl.Orientation.PORTRAIT
                    Else
                        Me.DiPresentationPageSetupControl1.PageOrientation = GaltaRio.UC.DI_UCPresentationPageSetupControl.Orientation.LANDSCAPE
                    End If
                    Me.workbookInterface.ReleaseLock()
                End If
                SetPageSetupInLibrary()
                Me.DiPresentationPageSetupControl1.LoadDIPresentationPageSetupControl()
            End If
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Copies the control's settings into mo_Map; PageSize is stored as the enum's name, for
    ''' example "Custom", and orientation is converted to the Table.Orientation enum. Nothing is
    ''' done when there is no map.
    ''' </summary>
    Private Sub SetPageSetupInLibrary()
        Try
            If Not IsNothing(Me.mo_Map) Then
                Me.mo_Map.PageSize = Me.DiPresentationPageSetupControl1.PageSize.ToString
                Me.mo_Map.FitToPage = Me.DiPresentationPageSetupControl1.FitToPage
                If Me.DiPresentationPageSetupControl1.PageOrientation = GaltaRio.UC.DI_UCPresentationPageSetupControl.Orientation.PORTRAIT Then
                    Me.mo_Map.Orientation = GaltaRio.Lib.DI_LibBAL.UI.Presentations.Table.Orientation.PORTRAIT
                Else
                    Me.mo_Map.Orientation = GaltaRio.Lib.DI_LibBAL.UI.Presentations.Table.Orientation.LANDSCAPE
                End If
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Shows the nav bar in place of the close panel, selects item "4", and applies print settings
    ''' in preview mode under en-US, restoring the caller's culture in Finally even if applying
    ''' fails.
    ''' </summary>
    Private Sub DiPresentationPageSetupControl1_PagePreviewEvent() Handles DiPresentationPageSetupControl1.PagePreviewEvent
        Try
            If Me.pnlBottomClose.Visible Then
                Me.DI5_NavBar.Visible = True
                Me.pnlBottomClose.Visible = False
            End If
            Me.DI5_NavBar.diprop_SelectedItem = "4"
            Dim oCurrentCulture As CultureInfo = Thread.CurrentThread.CurrentCulture
            Try
                Thread.CurrentThread.CurrentCulture = New CultureInfo("en-US")
                Me.ApplyPrintSettings(True)
            Catch
            Finally
                Thread.CurrentThread.CurrentCulture = oCurrentCulture
            End Try
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Like preview, but applies print settings outside the culture switch and then opens Excel's
    ''' built-in Print dialog or prints through workbookInterface; print errors are swallowed.
    ''' </summary>
    Private Sub lnlPrint_LinkClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lnlPrint.LinkClicked
        If Me.pnlBottomClose.Visible Then
            Me.DI5_NavBar.Visible = True
            Me.pnlBottomClose.Visible = False
        End If
        Me.DI5_NavBar.diprop_SelectedItem = "4"
        Me.ApplyPrintSettings(False)

        Dim oCurrentCulture As CultureInfo = Thread.CurrentThread.CurrentCulture
        Try
            'on print we convert the culture to en-US; this is required
            'since map is using excel functionality and will throw
            'exception if using international settings
            Thread.CurrentThread.CurrentCulture = New CultureInfo("en-US")
            If goUserPreference.General.ShowExcel Then
                Dim dialog As Excel.Dialog
                dialog = goExcel.ExcelApp.Dialogs.Item(Excel.XlBuiltInDialog.xlDialogPrint)
                dialog.Show()
            Else
                Me.workbookInterface.Print(True)
            End If
        Catch
        Finally
            Thread.CurrentThread.CurrentCulture = oCurrentCulture
        End Try

    End Sub

    ''' <summary>
    ''' Other wizard modes do nothing on Save.
    ''' </summary>
    Private Sub lnlSave_LinkClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lnlSave.LinkClicked
        Select Case Me._WizardMode

            Case Presentation.WizardMode.None, Presentation.WizardMode.Visualization
                ' With no file saved yet, Save behaves like Save As; otherwise the map is
                ' regenerated into Temp and saved over PresentationSavedFileName.
                If String.IsNullOrEmpty(PresentationSavedFileName) Then
                    SaveMap()
                Else
                    Dim sGeneratedMapFileName As String = Me.mo_Map.GeneratePresentation(gsFldrStock & "Temp")
                    SavePresentation(sGeneratedMapFileName, PresentationSavedFileName)
                End If

            Case Presentation.WizardMode.Quick
                Dim sPresentationPath As String = Me._PresentationPath
                ' Quick mode saves beside the report: report "Sales.xml" under presentation path P
                ' becomes P\Sales.xls.
                Dim sSelectionSheetFileName As String = System.IO.Path.Combine(sPresentationPath, System.IO.Path.GetFileNameWithoutExtension(Me._ReportName) & ".xls")

                If Not String.IsNullOrEmpty(sSelectionSheetFileName) Then
                    Dim sGeneratedMapFileName As String = Me.mo_Map.GeneratePresentation(gsFldrStock & "Temp")
                    Me.SavePresentation(sGeneratedMapFileName, sSelectionSheetFileName)
                    SetMapFormTitle()
                End If
        End Select
    End Sub

    Private Sub lnlSaveAS_LinkClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lnlSaveAs.LinkClicked
        SaveMap()
    End Sub

    ''' <summary>
    ''' Names the sidebar file from the active theme, else the map title, else plain "Map.xls"; a
    ''' theme named Population gives "Population - Map.xls" after GetValidFileName cleans it.
    ''' </summary>
    Private Sub lnlMoveToSidebar_LinkClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lnlMoveToSidebar.LinkClicked
        Dim oTheme As Theme = Me.mo_Map.Themes.GetActiveTheme()
        Dim sSidebarFileName As String
        If Not IsNothing(oTheme) Then
            sSidebarFileName = DICommon.GetValidFileName(oTheme.Name) & " - Map.xls"
        Else
            If Me.mo_Map.Title.Length > 0 Then
                sSidebarFileName = DICommon.GetValidFileName(Me.mo_Map.Title) & " - Map.xls"
            Else
                sSidebarFileName = "Map.xls"
            End If
        End If

        Dim sGeneratedMapFileName As String = Me.mo_Map.GeneratePresentation(gsFldrStock & "Temp")
        ' Ids are updated before InsertSelectionSheet so that call receives the map with refreshed
        ' ids.
        Me.mo_Map.UserPreference.UserSelection.UpdateGIdsFromNIds(Me._DbConnection, Me._DbQuery)

        Try
            ' Any open Excel workbook is closed before the generated file is changed.
            If Not IsNothing(goExcel) AndAlso Not IsNothing(goExcel.ExcelApp) Then
                goExcel.CloseWorkbook()
            End If

            Presentation.InsertSelectionSheet(Me.mo_Map, sGeneratedMapFileName, Presentation.PresentationType.MAP)

            ' Special mode copies the file over the report-named xls in PresentationPath, then
            ' resizes the map to 165 by 136 and writes "Preview" as a png there; the map keeps
            ' that size afterwards and failures are ignored.
            If gbSidebarSpecialMode Then
                'Move file to correct location and save a preview image.
                Try
                    sSidebarFileName = System.IO.Path.Combine(Me._PresentationPath, System.IO.Path.GetFileNameWithoutExtension(Me._ReportName) & ".xls")
                    System.IO.File.Copy(sGeneratedMapFileName, sSidebarFileName, True)
                    Me.mo_Map.Width = 165
                    Me.mo_Map.Height = 136
                    mo_Map.GetMapImage(_PresentationPath, System.IO.Path.GetFileNameWithoutExtension("Preview.png"), "png")
                Catch
                End Try
            Else
                'Save to sidebar in a normal way
                Presentation.SaveToSidebar(gsFldrSidebar, sGeneratedMapFileName, sSidebarFileName, Presentation.PresentationType.MAP)
                ' The done message is shown only on the normal sidebar path.
                MessageBoxControl.ShowCustomMsg(DILanguage.GetLanguageString("DONE"), Msg_IconType.DIICON_EXCLAMATION, Msg_ButtonType.DIBUTTONS_OK, True)
            End If
        Catch ex As Exception
            ' Failures here are only written to the console.
            Console.Write(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' In Excel mode the map is regenerated, reopened in Excel and copied from the sheet; otherwise
    ''' a composite PNG is rendered to Temp and placed on the clipboard.
    ''' </summary>
    Private Sub lnlCopyToClipBoard_LinkClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lnlCopyToClipBoard.LinkClicked

        Try
            If Me.mo_Map.UserPreference.General.ShowExcel Then
                Cursor = Cursors.WaitCursor

                'copy the map to clipboard
                Dim sMapFileName As String = Me.mo_Map.GeneratePresentation(gsFldrStock & "Temp")

                ' Length is used as a Boolean, so only a non-empty file name continues.
                If sMapFileName.Length Then
                    'close the excel and open it again to paste the
                    'map so that the map is always on top left corner
                    'if user has not clicked anywhere in between
                    If Not IsNothing(goExcel) AndAlso Not IsNothing(goExcel.ExcelApp) Then
                        goExcel.CloseWorkbook()
                    End If

                    LoadExcel(sMapFileName)

                    Dim objSh As Excel.Worksheet
                    objSh = CType(goExcel.ExcelApp.ActiveSheet, Excel.Worksheet)
                    Dim oShps As Excel.Shapes = objSh.Shapes
                    ' The shape with the highest index is deleted before the remaining shapes are
                    ' selected and copied.
                    oShps.Item(oShps.Count).Delete()
                    oShps.SelectAll()
                    goExcel.ExcelApp.Selection.Copy()

                    Cursor = Cursors.Default
                End If
            Else
                'get the temp folder path and imagename
                Dim dtNow As Date = System.DateTime.Now
                ' The current tick count gives each call its own image file name in Temp.
                Dim lNull As Long = dtNow.Ticks
                Dim sImageName As String = lNull.ToString()
                Dim smapFilePath As String = System.IO.Path.Combine(gsFldrStock & "Temp", sImageName) & ".png"

                Me.mo_Map.GetCompositeMapImage(gsFldrStock & "Temp", sImageName, "png", gsFldrStock & "Temp", True, String.Empty, True, True)

                'check file exists if not just return
                If File.Exists(smapFilePath) Then
                    'set the clipboard
                    Clipboard.SetImage(Image.FromFile(smapFilePath))
                Else
                    ' If rendering produced no file, the clipboard is left untouched.
                    Exit Sub
                End If
            End If
        Catch ex As Exception
        End Try
    End Sub

#End Region

End Class
