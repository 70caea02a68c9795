' Handles the table form's sort list, its format templates, page setup and output. Mouse clicks on
' the sort list flip an item's sort direction in TablePresentation.Fields.Sort and redraw the
' table. The template handlers create, edit, save or import a StyleTemplate, and the create and
' edit paths open a second frmTable1 on the same TablePresentation, with a clone kept for Cancel.
' Page setup is read from the active worksheet into the setup control and then copied into
' TablePresentation. The save, sidebar and clipboard paths bracket worksheet and file work with
' moSpreadsheet.GetLock/ReleaseLock or a temporary en-US culture, and most of them set miPgNumber
' back to 6.
Imports System.Globalization
Imports System.Threading
Imports System.Windows.Forms
Imports GaltaRio.Lib.DI_LibBAL
Imports GaltaRio.Lib.DI_LibBAL.Utility
Imports GaltaRio.Lib.DI_LibBAL.Utility.DICommon
Imports GaltaRio.Lib.DI_LibBAL.Connection
Imports GaltaRio.Lib.DI_LibBAL.UI
Imports GaltaRio.Lib.DI_LibBAL.UI.Presentations
Imports GaltaRio.Lib.DI_LibBAL.UI.Presentations.Table
Imports GaltaRio.Lib.DI_LibBAL.UI.Presentations.Common
Imports GaltaRio.Lib.DI_LibDAL
Imports GaltaRio.Lib.DI_LibDAL.Connection
Imports GaltaRio.Lib.DI_LibBAL.UI.Forms
Imports GaltaRio.Lib.DI_LibBAL.UI.UserControls
Imports GaltaRio.Lib.DI_LibBAL.UI.Wizards
Imports GaltaRio.UC
Imports GaltaRio.UC.DI_UCMessageBoxControl
Imports System.IO
Imports System.IO.Path
Imports GaltaRio.Lib.DI_LibBAL.UI.Forms.MapForms

Partial Public Class frmTable1
   Inherits GaltaRio.UC.DI_UCRTLControl.RTLForm

#Region "Methods"

#Region "Sort"
   ''' <summary>
   ''' A press counts as a sort click only when an item is under the pointer and X is at least 20.
   ''' For the same X range, the selected item's checked state and index are stored in
   ''' SortItemCheckedValue and SortItemCheckedIndex, and the ItemChecked handler is detached while
   ''' they are read. All errors are ignored.
   ''' </summary>
   Private Sub lvwSort_MouseUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lvwSort.MouseUp
      Try
         Dim ColumnIndex As Integer
         Dim HitTestInfo As ListViewHitTestInfo
         Dim SortStatus As Boolean

         HitTestInfo = lvwSort.HitTest(e.Location)

         If (Not IsNothing(HitTestInfo.Item)) AndAlso e.X >= 20 Then

            SortStatus = True
         Else

            SortStatus = False
         End If

         If SortStatus = True Then
            ' Under Mono a click on the order icon neither selects the item nor gives its sub-item;
            ' the list has one column.
            HitTestInfo.Item.Selected = True
            ' If no sub-item is hit, as under Mono, the column is taken as 0, so the click still
            ' reaches the sort-column test in SetElementSortOrder.
            ColumnIndex = If(HitTestInfo.SubItem Is Nothing, 0, HitTestInfo.Item.SubItems.IndexOf(HitTestInfo.SubItem))
            SetElementSortOrder(ColumnIndex, e.X)
         End If

         If (e.X >= 20) Then 'Suppress event in case switching selected items
            RemoveHandler lvwSort.ItemChecked, AddressOf lvwSort_ItemChecked
            If lvwSort.SelectedItems.Count > 0 Then
               SortItemCheckedValue = lvwSort.SelectedItems(0).Checked
               SortItemCheckedIndex = lvwSort.SelectedItems(0).Index
            End If
            AddHandler lvwSort.ItemChecked, AddressOf lvwSort_ItemChecked
         End If

      Catch Ex As Exception
      End Try

   End Sub

   ''' <summary>
   ''' Flips the direction only for column 0, for X from 24 to 35 inclusive, and only if the
   ''' selected item is checked. For example, X = 30 on a checked item showing image 10 sets image 9
   ''' and Asc. X = 40, or an unchecked item, changes nothing.
   ''' </summary>
   Private Sub SetElementSortOrder(ByVal ColumnIndex As Integer, ByVal location As Integer)  'This function will be called when user clicks on column 1 of listview i.e. Sort column
      Try
         'User is clicking to change sort order.  This should change the element sort order.
         If (ColumnIndex = 0) AndAlso ((location >= 24) And (location <= 35)) Then
            If lvwSort.SelectedItems.Count > 0 Then
               'Skip this sorting if the user has just set sort on agg column in order to set it disabled
               SuppressCheckedEvents = True

               If lvwSort.SelectedItems(0).Checked Then
                  ' Image 9 marks ascending and 10 descending (FillSort). The item index is used
                  ' directly as the index into Fields.Sort, so the list view order must match Sort
                  ' order.
                  If lvwSort.SelectedItems(0).ImageIndex = 10 Then
                     'asc
                     lvwSort.SelectedItems(0).ImageIndex = 9
                     TablePresentation.Fields.Sort.Item(lvwSort.SelectedItems(0).Index).SortType = TableGraph.OrderType.Asc

                  Else
                     'desc
                     lvwSort.SelectedItems(0).ImageIndex = 10
                     TablePresentation.Fields.Sort.Item(lvwSort.SelectedItems(0).Index).SortType = TableGraph.OrderType.Desc
                  End If

                  ' The table is redrawn only when a direction actually changed;
                  ' SuppressCheckedEvents is still True while this runs.
                  UpdatePresentation()
               End If

               SuppressCheckedEvents = False
            End If

         End If
      Catch ex As Exception
         ' Cleared here as well, so a failure while toggling does not leave later check events
         ' suppressed.
         SuppressCheckedEvents = False
      End Try
   End Sub

   ''' <summary>
   ''' Moves the aggregate field to the top of the sort list when aggregation is on, the field is
   ''' not "NONE", and it is not already first (names compared case-insensitively). Sort(0) is read
   ''' only after the first two tests pass. FillSort rebuilds the list view so that item indices
   ''' again match Sort positions, which SetElementSortOrder relies on.
   ''' </summary>
   Private Sub MoveAggregateItemOnTop()
      If (TablePresentation.AggregateOn And (TablePresentation.AggregateFieldID <> "NONE")) AndAlso _
          (TablePresentation.AggregateFieldID.ToLower <> TablePresentation.Fields.Sort(0).FieldID.ToLower) Then

         TablePresentation.Fields.Sort.MoveToTop(TablePresentation.Fields.All(TablePresentation.AggregateFieldID))
         FillSort()
      End If
   End Sub

#End Region

#Region "Format Table Click"

   ''' <summary>
   ''' Creates a named template. An empty name from frmGetFileName does nothing. Otherwise the
   ''' current style is backed up, replaced by a new StyleTemplate, saved as &lt;name&gt;.xml in the
   ''' template folder and selected. A second frmTable1 then opens at page 5 to edit it.
   ''' </summary>
   Private Sub picFormatNew_Click(ByVal sender As Object, ByVal e As EventArgs) Handles picFormatNew.Click
      Dim objfrmGetFileName As New frmGetFileName
      objfrmGetFileName.ShowDialog()
      Dim FileName As String = objfrmGetFileName.sFileName
      objfrmGetFileName = Nothing

      If FileName.Length > 0 Then
         Dim frm1 As New frmTable1
         ' The backup kept on frm1 supplies the level formats that the check below may carry over.
         frm1.TempStyleTemplate = TablePresentation.TemplateStyle.Clone

         cmbTemplate.Items.Add(FileName)

         TablePresentation.TemplateStyle = New StyleTemplate

         UpdateTemplate()
         If Not String.IsNullOrEmpty(TablePresentation.TableReport.AreaSelection.SecondryAreaLevels) Then
            ' When secondary area levels are set and the new style has a different number of level
            ' formats, the previous level formats are kept.
            If TablePresentation.TemplateStyle.LevelFormat.Count <> frm1.TempStyleTemplate.LevelFormat.Count Then
               TablePresentation.TemplateStyle.LevelFormat = frm1.TempStyleTemplate.LevelFormat
            End If
         End If
         ' For example, the name "Blue" is written as Blue.xml inside msTemplateFolder.
         TablePresentation.TemplateStyle.SaveStyleTemplate(Path.Combine(msTemplateFolder, FileName + ".xml"), TablePresentation.TemplateStyle)

         cmbTemplate.SelectedIndex = cmbTemplate.Items.Count - 1
         TablePresentation.TemplateFileName = FileName

         ' This clone is taken after the new template was saved and selected, so Cancel returns to
         ' the new template, not to the style that was in use before the click.
         frm1.TempPopupTablePresentation = TablePresentation.Clone
         frm1.DbConnection = _DbConnection
         frm1.DbQuery = _DbQuery
         frm1.DbUserPreference = _DbUserPreference
         frm1.PresentationMode = TablePresentationMode.SingleStepMode
         frm1.ExcelFileName = _ExcelFileName
         frm1._WizardMode = Presentation.WizardMode.Manual
         ' The child form edits this same TablePresentation object, so accepted changes are
         ' already present here when the dialog closes.
         frm1.TablePresentation = Me.TablePresentation
         frm1.miPgNumber = 5
         frm1.ApplyCustomSize = True
         frm1.ParentRef = Me

         ' Any result other than Cancel keeps the edits and refreshes TempStyleTemplate from them.
         ' Cancel copies the style and template name back from the clone.
         If frm1.ShowDialog <> Windows.Forms.DialogResult.Cancel Then
            Me.Refresh()
            miPgNumber = 5
            _ExcelFileName = frm1.ExcelFileName
            TempStyleTemplate = TablePresentation.TemplateStyle.Clone
            UpdatePresentation()
         Else
            Me.Refresh()
            _ExcelFileName = frm1.ExcelFileName
            TablePresentation.TemplateStyle = frm1.TempPopupTablePresentation.TemplateStyle
            TablePresentation.TemplateFileName = frm1.TempPopupTablePresentation.TemplateFileName
            TempStyleTemplate = TablePresentation.TemplateStyle.Clone
            UpdatePresentation()
         End If
         frm1.Dispose()
         System.GC.Collect()
         ApplyCheckedStatus()
         ' miPgNumber was 5 while the child ran and is set to 6 again here.
         miPgNumber = 6
      End If

   End Sub

   ''' <summary>
   ''' Opens a second frmTable1 at page 5 to edit the current template in place, with no new file.
   ''' Unlike the create path, Cancel restores style and template name from the clone without
   ''' refreshing or redrawing.
   ''' </summary>
   Private Sub picFormatEdit_Click(ByVal sender As Object, ByVal e As EventArgs) Handles picFormatEdit.Click
      Dim frm1 As New frmTable1
      frm1.TempPopupTablePresentation = TablePresentation.Clone
      frm1.TempStyleTemplate = TablePresentation.TemplateStyle.Clone
      frm1.PresentationMode = TablePresentationMode.SingleStepMode
      frm1.TablePresentation = Me.TablePresentation
      frm1._WizardMode = Presentation.WizardMode.Manual
      frm1.DbConnection = _DbConnection
      frm1.DbQuery = _DbQuery
      frm1.DbUserPreference = _DbUserPreference
      frm1.ExcelFileName = _ExcelFileName
      frm1.miPgNumber = 5
      frm1.ApplyCustomSize = True
      frm1.ParentRef = Me
      frm1.Select()
      Me.UpdateTemplate()
      frm1.StartPosition = FormStartPosition.CenterScreen
      If frm1.ShowDialog <> Windows.Forms.DialogResult.Cancel Then
         Me.Refresh()
         _ExcelFileName = frm1.ExcelFileName

         miPgNumber = 5
         TempStyleTemplate = TablePresentation.TemplateStyle.Clone
         UpdatePresentation()
      Else
         _ExcelFileName = frm1.ExcelFileName
         TablePresentation.TemplateStyle = frm1.TempPopupTablePresentation.TemplateStyle
         TablePresentation.TemplateFileName = frm1.TempPopupTablePresentation.TemplateFileName
         TempStyleTemplate = TablePresentation.TemplateStyle.Clone
      End If
      frm1.Dispose()
      System.GC.Collect()
      ApplyCheckedStatus()
      miPgNumber = 6

   End Sub

   ''' <summary>
   ''' Writes the current style to any chosen XML file; TemplateFileName and the template list are
   ''' left unchanged.
   ''' </summary>
   Private Sub picFormatSaveAs_Click(ByVal sender As Object, ByVal e As EventArgs) Handles picFormatSaveAs.Click
      dlgSaveAs.InitialDirectory = msTemplateFolder
      dlgSaveAs.Filter = "XML Files(*.xml)|*.xml"

      If dlgSaveAs.ShowDialog() = Windows.Forms.DialogResult.OK Then
         TablePresentation.TemplateStyle.SaveStyleTemplate(dlgSaveAs.FileName, TablePresentation.TemplateStyle)
      End If
   End Sub

   ''' <summary>
   ''' Imports the format of a saved table workbook. Only an .xls that GetPresentationType reports
   ''' as Table is read. Its TablePresentation is deserialized, its style is written into the
   ''' template folder under its own template name (replacing any file there), and it is read back
   ''' as the current style. Any exception shows Table_Open_Error.
   ''' </summary>
   Private Sub picFormatImport_Click(ByVal sender As Object, ByVal e As EventArgs) Handles picFormatImport.Click
      Try
         Dim serialzedStr As String
         Dim _temptblpres As TablePresentation

         dlgOpen.InitialDirectory = gsFldrGall
         dlgOpen.Filter = "Microsoft Excel Files(*.xls)|*.xls"
         dlgOpen.FileName = String.Empty
         If dlgOpen.ShowDialog <> Windows.Forms.DialogResult.OK OrElse _
             Presentation.GetPresentationType(dlgOpen.FileName) <> Presentation.PresentationType.Table Then
            Return
         End If
         serialzedStr = Presentation.GetSerializedPresentationText(dlgOpen.FileName, Presentation.PresentationType.Table)
         _temptblpres = TablePresentation.LoadFromSerializeText(serialzedStr)

         If Not IsNothing(_temptblpres) Then
            'Format table


            Dim templatePath As String = System.IO.Path.Combine(msTemplateFolder, _temptblpres.TemplateFileName & ".xml")
            ' A template name with parent-folder parts, such as "..\x", resolves outside
            ' msTemplateFolder and is refused.
            If Not IsInTemplateFolder(templatePath) Then
               MessageBoxControl.ShowMsg(DIMessage.Table_Open_Error, Msg_IconType.Inf_Icon, Msg_ButtonType.OK_Only, True)
               Return
            End If

            If IO.File.Exists(templatePath) Then
               IO.File.Delete(templatePath)
            End If
            ' The style in use before the import is kept here so that its level formats can be
            ' compared with the imported ones below.
            TempStyleTemplate = TablePresentation.TemplateStyle.Clone

            _temptblpres.TemplateStyle.SaveStyleTemplate(templatePath, _temptblpres.TemplateStyle)
            ' The style is loaded back from the file just written rather than taken from the
            ' deserialized object.
            TablePresentation.TemplateStyle = StyleTemplate.LoadStyleTemplate(templatePath)
            TablePresentation.TemplateFileName = _temptblpres.TemplateFileName

            If Not String.IsNullOrEmpty(TablePresentation.TableReport.AreaSelection.SecondryAreaLevels) Then
               If TablePresentation.TemplateStyle.LevelFormat.Count <> TempStyleTemplate.LevelFormat.Count Then
                  TablePresentation.TemplateStyle.LevelFormat = TempStyleTemplate.LevelFormat
               End If
            End If
            ' After the comparison, TempStyleTemplate tracks the imported style.
            TempStyleTemplate = TablePresentation.TemplateStyle.Clone
            LoadTemplateList()
            gbPresentationOpen = True
            IntializeStep6()

         Else
            MessageBoxControl.ShowMsg(DIMessage.Select_File_One_Table, Msg_IconType.Inf_Icon, Msg_ButtonType.OK_Only, True)
         End If
      Catch Ex As System.Exception
         MessageBoxControl.ShowMsg(DIMessage.Table_Open_Error, Msg_IconType.Inf_Icon, Msg_ButtonType.OK_Only, True)
         Return
      End Try

   End Sub

   ''' <summary>
   ''' Both paths are made absolute, and an empty template folder means the current directory. The
   ''' separator added to the base keeps a sibling folder from matching: for base C:\T, the file
   ''' C:\T2\a.xml is tested against "C:\T\" and fails, though it would pass against "C:\T". The
   ''' comparison ignores case.
   ''' </summary>
   Private Function IsInTemplateFolder(ByVal filePath As String) As Boolean
      Dim baseFolder As String = System.IO.Path.GetFullPath(If(String.IsNullOrEmpty(msTemplateFolder), ".", msTemplateFolder))
      If Not baseFolder.EndsWith(System.IO.Path.DirectorySeparatorChar.ToString()) Then
         baseFolder &= System.IO.Path.DirectorySeparatorChar
      End If
      Return System.IO.Path.GetFullPath(filePath).StartsWith(baseFolder, StringComparison.OrdinalIgnoreCase)
   End Function

#End Region

#Region "Page Setup"

   ''' <summary>
   ''' Fills the page setup control from the active worksheet while holding the spreadsheet lock.
   ''' The lock is released before the values are copied into TablePresentation and the control
   ''' reloads. Errors are ignored.
   ''' </summary>
   Private Sub LoadPageSetup()
      Try
         moSpreadsheet.GetLock()

         DiPresentationPageSetupControl1.FitToPage = moSpreadsheet.ActiveWorksheet.PageSetup.FitToPages
         With moSpreadsheet.ActiveWorksheet.PageSetup
            ' The page size is always Custom. Its size, which pictures saved as PNG or JPEG take,
            ' starts at the table's own size (points at 96 pixels to the inch).
            DiPresentationPageSetupControl1.PageSize = DI_UCPresentationPageSetupControl.DIPageSize.Custom
            ' Points are turned into pixels by 96/72: a used range of 360 by 180 points gives a
            ' custom size of 480 by 240.
            DiPresentationPageSetupControl1.CustomSize = New Size(CInt(moSpreadsheet.ActiveWorksheet.UsedRange.Width * 96 / 72), CInt(moSpreadsheet.ActiveWorksheet.UsedRange.Height * 96 / 72))
            ' Any orientation other than Landscape is shown as Portrait.
            If .Orientation = SpreadsheetGear.PageOrientation.Landscape Then
               DiPresentationPageSetupControl1.PageOrientation = DI_UCPresentationPageSetupControl.Orientation.Landscape
            Else
               DiPresentationPageSetupControl1.PageOrientation = DI_UCPresentationPageSetupControl.Orientation.Portrait
            End If
         End With
         moSpreadsheet.ReleaseLock()
         Me.SetPageSetupInLibrary()
         Me.DiPresentationPageSetupControl1.LoadDIPresentationPageSetupControl()
      Catch ex As Exception
      End Try
   End Sub

   Private Sub DiPresentationPageSetupControl1_PagePreviewEvent() Handles DiPresentationPageSetupControl1.PagePreviewEvent
      Try
         ApplyPrintSettings(True)
      Catch ex As Exception
      End Try
   End Sub

   ''' <summary>
   ''' Copies the control's settings into TablePresentation. The page size is stored as the enum's
   ''' name, for example "Custom", and the custom size is stored in the control's pixel units.
   ''' </summary>
   Private Sub SetPageSetupInLibrary()
      TablePresentation.PageSize = DiPresentationPageSetupControl1.PageSize.ToString
      TablePresentation.FitToPage = DiPresentationPageSetupControl1.FitToPage
      If DiPresentationPageSetupControl1.PageOrientation = UC.DI_UCPresentationPageSetupControl.Orientation.Landscape Then
         TablePresentation.Orientation = GaltaRio.Lib.DI_LibBAL.UI.Presentations.Table.Orientation.Landscape
      Else
         TablePresentation.Orientation = GaltaRio.Lib.DI_LibBAL.UI.Presentations.Table.Orientation.Portrait
      End If
      TablePresentation.CustomWidth = DiPresentationPageSetupControl1.CustomSize.Width
      TablePresentation.CustomHeight = DiPresentationPageSetupControl1.CustomSize.Height
   End Sub

#End Region

#Region "Print/Save/SaveAs"
   ''' <summary>
   ''' Print settings are applied with False before printing; errors are not caught here.
   ''' </summary>
   Private Sub lnlPrint_LinkClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lnlPrint.LinkClicked
      ApplyPrintSettings(False)
      moSpreadsheet.Print(True)
   End Sub

   Private Sub lnlSave_LinkClicked(ByVal sender As Object, ByVal e As LinkLabelLinkClickedEventArgs) Handles lnlSave.LinkClicked
      Try
         ' The file dialog is shown only while the file has never been saved, in the form's
         ' current wizard mode; after that the save is silent.
         OpenSaveDialogue(Not IsFileSaved, SaveMode.Save, _WizardMode)
      Catch ex As Exception
      End Try
   End Sub

   Private Sub lnlSaveAs_LinkClicked(ByVal sender As Object, ByVal e As LinkLabelLinkClickedEventArgs) Handles lnlSaveAs.LinkClicked
      ' Save As always shows the dialog and always uses Manual mode.
      OpenSaveDialogue(True, SaveMode.SaveAs, Presentation.WizardMode.Manual)
   End Sub

   ''' <summary>
   ''' Publishes the workbook to the sidebar. For an English database ("_en", compared in lower
   ''' case), the name is title plus subtitle, or the title alone, passed through GetValidFileName
   ''' with " - Table" added. For example, "Births" and "Urban" give "Births Urban - Table". Any
   ''' other language, or no title, gives "Table".
   ''' </summary>
   Private Sub lnlSaveToSidebar_LinkClicked(ByVal sender As Object, ByVal e As LinkLabelLinkClickedEventArgs) Handles lnlSaveToSidebar.LinkClicked

      Dim oldCultureInfo As CultureInfo = Thread.CurrentThread.CurrentCulture
      Try
         Dim sfilename As String = String.Empty
         Dim stringFileName As String = String.Empty
         ' en-US is used while the file is built and restored in Finally, also after an error.
         Thread.CurrentThread.CurrentCulture = New System.Globalization.CultureInfo("en-US")
         If _DbUserPreference.Database.DatabaseLanguage.ToLower() = "_en" Then
            If Not String.IsNullOrEmpty(TablePresentation.Title) AndAlso Not String.IsNullOrEmpty(TablePresentation.Subtitle) Then
               sfilename = GetValidFileName(TablePresentation.Title & " " & TablePresentation.Subtitle) & " - Table"
            Else
               If Not String.IsNullOrEmpty(TablePresentation.Title) Then
                  sfilename = GetValidFileName(TablePresentation.Title) & " - Table"
               Else
                  sfilename = "Table"
               End If
            End If
         Else
            sfilename = "Table"
         End If
         ' The lock is held for all the file work and released by the inner Finally even when a
         ' step fails.
         moSpreadsheet.GetLock()
         Try
            stringFileName = moSpreadsheet.ActiveWorkbook.FullName
            'Insert UserSelection
            TablePresentation.UserPreference.UserSelection.UpdateGIdsFromNIds(_DbConnection, _DbQuery)
            ' The selection sheet is inserted into the workbook's file first, so the copy or the
            ' sidebar save is made from the file after this step.
            Presentation.InsertSelectionSheet(TablePresentation, stringFileName, Presentation.PresentationType.Table)
            If gbSidebarSpecialMode Then
               'Copy file with original name to presentation folder 
               Try

                  ' In special mode the name built above is replaced by the report name with ".xls"
                  ' in _PresentationPath. The copy overwrites any file there, and a failed copy is
                  ' shown.
                  sfilename = Path.Combine(_PresentationPath, Path.GetFileNameWithoutExtension(_ReportName) & ".xls")
                  File.Copy(stringFileName, sfilename, True)
               Catch ex As Exception
                  ' A failed copy is reported here and does not reach the outer handler.
                  ShowErrorMessage(ex)
               End Try
            Else
               'Save new file with new name to sidebar
               Presentation.SaveToSidebar(gsFldrSidebar, stringFileName, sfilename & ".xls", Presentation.PresentationType.Table)
               MessageBoxControl.ShowCustomMsg(DILanguage.GetLanguageString("DONE"), Msg_IconType.Inf_Icon, Msg_ButtonType.OK_Only, True)

            End If

         Finally
            moSpreadsheet.ReleaseLock()
         End Try
      Catch ex As Exception
         ShowErrorMessage(ex)
      Finally
         System.Threading.Thread.CurrentThread.CurrentCulture = oldCultureInfo
      End Try

   End Sub

   ''' <summary>
   ''' Renders the table from the workbook's file at the size of pnlStep6 under en-US and puts the
   ''' image on the clipboard. A Nothing image or any error leaves the clipboard untouched, and the
   ''' culture is restored in Finally.
   ''' </summary>
   Private Sub lnlCopyToClipBoard_LinkClicked(ByVal sender As Object, ByVal e As LinkLabelLinkClickedEventArgs) Handles lnlCopyToClipBoard.LinkClicked
      SetFocusonTableSheet()
      Dim FileName As String = moSpreadsheet.ActiveWorkbook.FullName
      Dim oldCultureInfo As CultureInfo = Thread.CurrentThread.CurrentCulture
      Try
         Thread.CurrentThread.CurrentCulture = New System.Globalization.CultureInfo("en-US")
         Dim bmpImages As Image
         bmpImages = TablePresentation.GetTableImage(FileName, New Size(pnlStep6.Size.Width, pnlStep6.Size.Height))
         If Not IsNothing(bmpImages) Then
            Clipboard.SetImage(bmpImages)
         End If
      Catch ex As Exception
      Finally
         System.Threading.Thread.CurrentThread.CurrentCulture = oldCultureInfo
      End Try

   End Sub


   ''' <summary>
   ''' Prepares dialog defaults, then either shows the dialog and saves by the chosen type, or
   ''' silently saves an already-saved file. For a manual, unsaved presentation, the folder is the
   ''' last-saved location (the gallery folder if none yet) and the name is built from the title, as
   ''' in the sidebar save. Otherwise, when a dialog is wanted, the folder is the gallery for an
   ''' .xml report or the report's own folder, and the name is the report's name. Errors other than
   ''' a too-long path are ignored.
   ''' </summary>
   Private Sub OpenSaveDialogue(ByVal openSavefileDialogue As Boolean, ByVal saveType As SaveMode, ByVal presentationWizardMode As Presentation.WizardMode)
      Try
         If presentationWizardMode = Presentation.WizardMode.Manual And Not IsFileSaved Then
            If String.IsNullOrEmpty(gsLastSavedPresentationLocation) Then
               gsLastSavedPresentationLocation = gsFldrGall
            End If
            dlgSaveAs.InitialDirectory = gsLastSavedPresentationLocation
            dlgSaveAs.Filter = "Gallery(*.xls)|*.xls|PNG(*.png)|*.png|JPEG(*.jpg)|*.jpg"
            dlgSaveAs.FilterIndex = 0
            If _DbUserPreference.Database.DatabaseLanguage.ToLower() = "_en" Then
               If Not String.IsNullOrEmpty(TablePresentation.Title) AndAlso Not String.IsNullOrEmpty(TablePresentation.Subtitle) Then
                  dlgSaveAs.FileName = GetValidFileName(TablePresentation.Title & " " & TablePresentation.Subtitle) & " - Table"
               Else
                  If Not String.IsNullOrEmpty(TablePresentation.Title) Then
                     dlgSaveAs.FileName = GetValidFileName(TablePresentation.Title) & " - Table"
                  Else
                     dlgSaveAs.FileName = "Table"
                  End If
               End If
            Else
               dlgSaveAs.FileName = "Table"
            End If
            ' The proposed name is passed with the target folder to GetValidLengthFileName.
            dlgSaveAs.FileName = GetValidLengthFileName(dlgSaveAs.InitialDirectory, dlgSaveAs.FileName, Presentation.PresentationType.Table)
         ElseIf openSavefileDialogue Then
            If GetExtension(_ReportName).ToLower = ".xml" Then
               dlgSaveAs.InitialDirectory = gsFldrGall
            Else
               dlgSaveAs.InitialDirectory = System.IO.Path.GetDirectoryName(_ReportName)
            End If
            dlgSaveAs.Filter = "Gallery(*.xls)|*.xls|PNG(*.png)|*.png|JPEG(*.jpg)|*.jpg"
            dlgSaveAs.FilterIndex = 0
            dlgSaveAs.FileName = GetFileNameWithoutExtension(_ReportName)
         End If
         dlgSaveAs.FileName = GetValidFileName(dlgSaveAs.FileName)

         ' The dialog appears only when asked for and in Manual mode. Otherwise, for example a
         ' Save on an already-saved file, the silent branch below runs.
         If openSavefileDialogue And presentationWizardMode = Presentation.WizardMode.Manual Then
            Try
               ' Extensions are added by hand from the chosen filter: 1 is .xls, 2 is .png, 3 is
               ' .jpg, in the Filter string's order. For example, "Report" with the PNG filter
               ' becomes "Report.png".
               dlgSaveAs.AddExtension = False
               If dlgSaveAs.ShowDialog() = DialogResult.OK Then
                  IsFileSavedInEditMode = True
                  If saveType = SaveMode.Save Then
                     ' Only Save updates the remembered folder; Save As leaves it unchanged.
                     gsLastSavedPresentationLocation = Path.GetDirectoryName(dlgSaveAs.FileName)
                  End If
                  Select Case dlgSaveAs.FilterIndex
                     Case 1
                        If Not (dlgSaveAs.FileName.EndsWith(".xls")) Then
                           dlgSaveAs.FileName = dlgSaveAs.FileName & ".xls"
                        End If
                        ' _PresentationPath is set first because SavePresentation builds renamed
                        ' or automatic-mode paths from it.
                        _PresentationPath = Path.GetDirectoryName(dlgSaveAs.FileName)
                        ' The report name, saved flag and window title change only when the save
                        ' succeeds.
                        If SavePresentation(dlgSaveAs.FileName, True) Then
                           _ReportName = dlgSaveAs.FileName
                           IsFileSaved = True
                           Me.Text = GetFileNameWithoutExtension(dlgSaveAs.FileName)
                        End If
                     Case 2
                        If Not (dlgSaveAs.FileName.EndsWith(".png")) Then
                           dlgSaveAs.FileName = dlgSaveAs.FileName & ".png"
                        End If
                        ' Image exports use the custom size from the page setup control, which
                        ' LoadPageSetup seeds from the table's size. They do not change
                        ' _ReportName or IsFileSaved.
                        Thumbnail_Extenstion = ".png"
                        CreateThumbnail(moSpreadsheet.ActiveWorkbook.FullName, dlgSaveAs.FileName, Drawing.Imaging.ImageFormat.Png, DiPresentationPageSetupControl1.CustomSize)
                     Case 3
                        If Not (dlgSaveAs.FileName.EndsWith(".jpg")) Then
                           dlgSaveAs.FileName = dlgSaveAs.FileName & ".jpg"
                        End If
                        Thumbnail_Extenstion = ".jpg"
                        CreateThumbnail(moSpreadsheet.ActiveWorkbook.FullName, dlgSaveAs.FileName, Drawing.Imaging.ImageFormat.Jpeg, DiPresentationPageSetupControl1.CustomSize)
                  End Select
               End If
            Catch pathException As PathTooLongException
               MessageBoxControl.ShowMsg(DIMessage.PATH_TOO_LONG, Msg_IconType.Err_Icon, Msg_ButtonType.OK_Only, True)
            End Try
         Else
            ' The silent save writes to the report's folder and name with .xls, so "Sales.xml"
            ' becomes "Sales.xls". It skips the duplicate check and raises PresentationSave unless
            ' the mode is Automatic.
            If IsFileSaved Then
               IsFileSavedInEditMode = True
               If SavePresentation(System.IO.Path.Combine(System.IO.Path.GetDirectoryName(_ReportName), System.IO.Path.GetFileNameWithoutExtension(_ReportName) & ".xls"), False) Then
                  If Not WizardMode = Presentation.WizardMode.Automatic Then
                     RaiseEvent PresentationSave()
                  End If
               End If
            End If
         End If

         miPgNumber = 6
      Catch ex As Exception
      End Try

   End Sub

   ''' <summary>
   ''' Returns True unless the duplicate check refuses the name or an exception occurs. If
   ''' GetPresentationType does not report Table for the path, " - table" is added to the name under
   ''' _PresentationPath and the duplicate check is turned off; for example, Pop.xls becomes Pop -
   ''' table.xls. In Automatic mode the file is always placed in _PresentationPath.
   ''' </summary>
   Private Function SavePresentation(ByVal presentationFileWithPath As String, ByVal checkDuplicacy As Boolean) As Boolean
      Dim bSaved As Boolean = True
      Try
         Dim fileNameWithPath As String = presentationFileWithPath
         If Not Presentation.GetPresentationType(presentationFileWithPath) = Presentation.PresentationType.Table Then
            fileNameWithPath = Path.Combine(_PresentationPath, GetFileNameWithoutExtension(presentationFileWithPath) & " - table" & GetExtension(presentationFileWithPath))
            checkDuplicacy = False
         End If
         If _WizardMode = Presentation.WizardMode.Automatic Then
            fileNameWithPath = Path.Combine(_PresentationPath, GetFileName(fileNameWithPath))
         End If
         ' The file is written when it was already saved, when the target does not exist, or when
         ' the duplicate check is off. An existing target with the check on shows a message and
         ' returns False.
         If (IsFileSaved) OrElse (Not File.Exists(fileNameWithPath) Or checkDuplicacy = False) Then
            SaveTablePresentation(fileNameWithPath, False, False)
            Presentation.InsertSelectionSheet(TablePresentation, fileNameWithPath, Presentation.PresentationType.Table)
            ' The shown workbook is read back with that sheet, so saving it again (an image export
            ' saves it first) keeps the selection.
            LoadSpreadsheetGear(fileNameWithPath)
         ElseIf checkDuplicacy = True Then
            MessageBoxControl.ShowMsg(DIMessage.File_Name_Already_Exists, Msg_IconType.Inf_Icon, Msg_ButtonType.OK_Only)
            bSaved = False
         End If


      Catch ex As Exception
         ShowErrorMessage(ex)
         bSaved = False
      End Try
      Return bSaved
   End Function

#End Region

#End Region


End Class
