' Handles the graph wizard's side bar: creating, editing, saving and importing graph style
' templates, page setup, printing, saving to the sidebar and copying the graph image to the
' clipboard. Each action works on whichever spreadsheet host is active. When the ShowExcel
' preference is set, that host is the Excel instance in goExcel. Otherwise it is the
' SpreadsheetGear workbook in moSpreadsheet, which is locked while it is read or written. Format
' actions open a second frmGraphWizard in single-step mode and hand it this form's
' GraphPresentation, while TempGraphPresentation and TempStyleTemplate keep cloned snapshots that
' are used to put the appearance back after a cancel. Page settings move from the host sheet into
' DiPresentationPageSetupControl1 and from there into GraphPresentation.TablePresentation through
' SetPageSetupInLibrary.
Imports GaltaRio.Lib.DI_LibBAL.Utility
Imports GaltaRio.Lib.DI_LibBAL.UI.Presentations
Imports GaltaRio.Lib.DI_LibBAL.UI.Presentations.Thematic
Imports GaltaRio.Lib.DI_LibBAL.UI.Printing
Imports GaltaRio.Lib.DI_LibBAL.UI.Presentations.Table
Imports GaltaRio.Lib.DI_LibBAL.UI
Imports GaltaRio.Lib.DI_LibBAL.UI.Presentations.Graph
Imports GaltaRio.Lib.DI_LibBAL.UI.Presentations.Common
Imports GaltaRio.Lib
Imports GaltaRio.Lib.DI_LibExcel
Imports GaltaRio.UC
Imports GaltaRio.UC.DI_UCMessageBoxControl

Partial Public Class frmGraphWizard
    Inherits GaltaRio.UC.DI_UCRTLControl.RTLForm

#Region "Variables"

    ''' <summary>
    ''' Clone of GraphPresentation.GraphAppearence taken again after each format action and after an
    ''' import; a child wizard is given its own clone before it opens.
    ''' </summary>
    Private TempStyleTemplate As StyleTemplate

    ''' <summary>
    ''' Save passes the negation of this flag to OpenSaveDialogue, so while it is False, Save passes
    ''' True, the same value Save As always passes.
    ''' </summary>
    Dim IsFileSaved As Boolean

    ''' <summary>
    ''' Cleared by the page preview handler when ShowExcel is off, before print settings are
    ''' applied.
    ''' </summary>
    Private IsPreview As Boolean

    ''' <summary>
    ''' Set to Save or SaveAs by the save links just before OpenSaveDialogue is called.
    ''' </summary>
    Private FileSaveMode As SaveMode

    ''' <summary>
    ''' Target folder for the workbook copy made by the sidebar save when gbSidebarSpecialMode is
    ''' on.
    ''' </summary>
    Private _PresentationPath As String

    ''' <summary>
    ''' Taken from goDIConnection and goDIQueries when the form is built, handed to every child
    ''' wizard, and used to update selection GIds before a sidebar save.
    ''' </summary>
    Private _DbConnection As GaltaRio.Lib.DI_LibDAL.Connection.DIConnection = goDIConnection
    Private _DbQuery As GaltaRio.Lib.DI_LibDAL.Queries.DIQueries = goDIQueries

#End Region

    ''' <summary>
    ''' Set on each child wizard opened from the format side bar, pointing back to the form that
    ''' opened it.
    ''' </summary>
    Public ParentRef As frmGraphWizard

#Region "Side Bar Codes"
    ''' <summary>
    ''' Creates a named template: asks for a name, resets the appearance to a blank StyleTemplate,
    ''' saves it, then opens a child wizard in single-step mode to edit it.
    ''' </summary>
    Private Sub picFormatNew_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles picFormatNew.Click
        Try
            Dim frmGet As New frmGetFileName
            frmGet.ShowDialog()
            Dim lsTemplateName As String = frmGet.sFileName
            frmGet = Nothing

            ' An empty name skips everything, so no template file is written and no child opens.
            If lsTemplateName.Length > 0 Then
                Dim frmGrphWzrd As New frmGraphWizard

                ' The child's snapshot is taken before the reset below, so it holds the appearance
                ' as it was before this click.
                frmGrphWzrd.TempStyleTemplate = CType(GraphPresentation.GraphAppearence.Clone, StyleTemplate)

                GraphPresentation.GraphAppearence = New StyleTemplate

                LoadTemplateFile()
                UpdateTemplate()

                ' For a name "Blue" the file becomes GraphTemplateFolder\Blue.xml;
                ' SaveStyleTemplate writes the freshly loaded and updated appearance to it.
                GraphPresentation.GraphAppearence.SaveStyleTemplate(System.IO.Path.Combine(GraphTemplateFolder, lsTemplateName & ".xml"), GraphPresentation.GraphAppearence)
                GraphPresentation.TablePresentation.TemplateFileName = lsTemplateName
                frmGrphWzrd.PresentationMode = GraphPresentationMode.SingleStepMode
                frmGrphWzrd.GraphPresentation = GraphPresentation
                frmGrphWzrd._WizardMode = WizardMode.None
                frmGrphWzrd.ApplyCustomSize = True
                frmGrphWzrd._ExcelFileName = _ExcelFileName
                frmGrphWzrd.miPgNumber = -1
                frmGrphWzrd.ParentRef = Me
                frmGrphWzrd.DbConnection = _DbConnection
                frmGrphWzrd.DbUserPreference = _DbUserPreference
                frmGrphWzrd.DbQuery = _DbQuery
                frmGrphWzrd.ApplyFormat = TemplateComparison.ApplyWithoutCompare
                ' The child keeps this clone, taken before its dialog opens, as the state to
                ' return to if the user cancels.
                frmGrphWzrd.TempGraphPresentation = CType(GraphPresentation.Clone, GraphPresentation)


                ' Any result other than Cancel adopts the child's TempGraphPresentation and
                ' rebuilds the presentation with comparison turned back on.
                If Not frmGrphWzrd.ShowDialog = Windows.Forms.DialogResult.Cancel Then
                    ApplyFormat = TemplateComparison.ApplyWithCompare
                    TempGraphPresentation = frmGrphWzrd.TempGraphPresentation

                    UpdatePresentation()
                Else
                    ApplyFormat = TemplateComparison.ApplyWithCompare
                    TempGraphPresentation = CType(GraphPresentation.Clone, GraphPresentation)

                    ' On cancel the appearance is restored from the child's pre-dialog clone made
                    ' above, which undoes the child's edits.
                    GraphPresentation.GraphAppearence = frmGrphWzrd.TempGraphPresentation.GraphAppearence
                    GraphPresentation.TablePresentation.TemplateFileName = TempGraphPresentation.TablePresentation.TemplateFileName

                End If

                ' Both branches end by re-snapshotting the appearance so that later format actions
                ' start from the current state.
                TempStyleTemplate = CType(GraphPresentation.GraphAppearence.Clone, StyleTemplate)

                Me.Refresh()
                ApplyCustomSize = False

                ' The child is disposed before the collection is forced, so its resources can be
                ' reclaimed at once.
                frmGrphWzrd.Dispose()
                GC.Collect()
                miPgNumber = 2

            End If
        Catch ex As Exception
            ShowErrorMessage(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Edits the current template in a child wizard in single-step mode. The child gets this form's
    ''' GraphPresentation and its current TempGraphPresentation as its restore point.
    ''' </summary>
    Private Sub picFormatEdit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles picFormatEdit.Click

        Try

            Dim frmGrphWzrd As New frmGraphWizard
            frmGrphWzrd.TempStyleTemplate = CType(GraphPresentation.GraphAppearence.Clone, StyleTemplate)
            frmGrphWzrd.PresentationMode = GraphPresentationMode.SingleStepMode
            frmGrphWzrd.GraphPresentation = GraphPresentation
            frmGrphWzrd.TempGraphPresentation = TempGraphPresentation
            frmGrphWzrd._WizardMode = WizardMode.None
            frmGrphWzrd.ApplyCustomSize = True
            frmGrphWzrd._ExcelFileName = _ExcelFileName
            frmGrphWzrd.miPgNumber = -1
            frmGrphWzrd.ParentRef = Me
            frmGrphWzrd.DbConnection = _DbConnection
            frmGrphWzrd.DbUserPreference = _DbUserPreference
            frmGrphWzrd.DbQuery = _DbQuery
            frmGrphWzrd.ApplyFormat = TemplateComparison.ApplyWithoutCompare
            frmGrphWzrd.Select()
            ' The template is updated before the dialog opens, so the child starts from the
            ' current on-screen settings.
            UpdateTemplate()
            If Not frmGrphWzrd.ShowDialog = Windows.Forms.DialogResult.Cancel Then
                ' Accepting also adopts the child's Excel file name, because the child may have
                ' switched workbooks.
                _ExcelFileName = frmGrphWzrd._ExcelFileName
                ApplyFormat = TemplateComparison.ApplyWithCompare
                UpdatePresentation()

                TempGraphPresentation = CType(GraphPresentation.Clone, GraphPresentation)
            Else
                ApplyFormat = TemplateComparison.ApplyWithCompare
                frmGrphWzrd.ApplyFormat = TemplateComparison.ApplyWithCompare
                ' This field is replaced here, but the child still holds the old snapshot, so the
                ' next line reads the pre-dialog appearance rather than this new clone.
                TempGraphPresentation = CType(GraphPresentation.Clone, GraphPresentation)
                GraphPresentation.GraphAppearence = frmGrphWzrd.TempGraphPresentation.GraphAppearence
                GraphPresentation.TablePresentation.TemplateFileName = TempGraphPresentation.TablePresentation.TemplateFileName
            End If

            Me.Refresh()

            ' The snapshots are retaken after either branch, so TempGraphPresentation and
            ' TempStyleTemplate match the appearance now on screen.
            TempGraphPresentation = CType(GraphPresentation.Clone, GraphPresentation)

            TempStyleTemplate = CType(GraphPresentation.GraphAppearence.Clone, StyleTemplate)

            frmGrphWzrd.ApplyCustomSize = False

            frmGrphWzrd.Dispose()
            GC.Collect()
            miPgNumber = 2

        Catch ex As Exception
            ShowErrorMessage(ex)
        End Try

    End Sub

    ''' <summary>
    ''' Writes the current appearance as an XML template to a file the user picks, starting in the
    ''' template folder. Nothing is written if the dialog is not confirmed.
    ''' </summary>
    Private Sub picFormatSaveAs_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles picFormatSaveAs.Click
        dlgSaveAs.InitialDirectory = (GraphTemplateFolder)
        dlgSaveAs.Filter = "XML Files(*.xml)|*.xml"
        dlgSaveAs.FileName = String.Empty

        If dlgSaveAs.ShowDialog() = Windows.Forms.DialogResult.OK Then

            GraphPresentation.GraphAppearence.SaveStyleTemplate(dlgSaveAs.FileName, GraphPresentation.GraphAppearence)
        End If

    End Sub

    ''' <summary>
    ''' Imports a template from a saved graph workbook: the appearance stored in the file replaces
    ''' the template file of the same name in the template folder and is then applied to the open
    ''' graph.
    ''' </summary>
    Private Sub picFormatImport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles picFormatImport.Click


        Try
            dlgOpen.InitialDirectory = gsFldrGall
            dlgOpen.Filter = "Microsoft Excel Files(*.xls)|*.xls"
            dlgOpen.FileName = String.Empty

            ' AndAlso checks the presentation type only after OK; a file of any other type is
            ' ignored without a message.
            If dlgOpen.ShowDialog = Windows.Forms.DialogResult.OK AndAlso _
               Presentation.GetPresentationType(dlgOpen.FileName) = Presentation.PresentationType.Graph Then

                Dim lsSerializedText As String = Presentation.GetSerializedPresentationText(dlgOpen.FileName, Presentation.PresentationType.Graph, _DbUserPreference.General.ShowExcel)
                Dim loGraphPresentation As GraphPresentation = GraphPresentation.LoadFromSerializeText(lsSerializedText)

                ' The template name comes from the imported file, so the combined path must stay
                ' inside the template folder; a name that leaves it, or a file that yields no
                ' presentation, gets the MSG0363 warning.
                If Not IsNothing(loGraphPresentation) AndAlso _
                   IsInsideTemplateFolder(System.IO.Path.Combine(GraphTemplateFolder, loGraphPresentation.TablePresentation.TemplateFileName & ".xml")) Then

                    ' An existing template of the same name is deleted first, so the file is
                    ' rewritten from the imported settings.
                    If IO.File.Exists(System.IO.Path.Combine(GraphTemplateFolder, loGraphPresentation.TablePresentation.TemplateFileName & ".xml")) Then
                        IO.File.Delete(System.IO.Path.Combine(GraphTemplateFolder, loGraphPresentation.TablePresentation.TemplateFileName & ".xml"))
                    End If
                    loGraphPresentation.GraphAppearence.SaveStyleTemplate(System.IO.Path.Combine(GraphTemplateFolder, loGraphPresentation.TablePresentation.TemplateFileName & ".xml"), loGraphPresentation.TablePresentation.TemplateStyle)

                    ' The appearance is read back from the saved file, which makes the file the
                    ' source of what is shown and listed.
                    GraphPresentation.GraphAppearence = StyleTemplate.LoadStyleTemplate(System.IO.Path.Combine(GraphTemplateFolder, loGraphPresentation.TablePresentation.TemplateFileName & ".xml"))
                    GraphPresentation.TablePresentation.TemplateFileName = loGraphPresentation.TablePresentation.TemplateFileName

                    Me.LoadTemplateList()

                    ' TemplateStyle and TempStyleTemplate both get separate clones, so later edits
                    ' to the appearance do not change them.
                    GraphPresentation.TablePresentation.TemplateStyle = CType(GraphPresentation.GraphAppearence.Clone, StyleTemplate)

                    TempStyleTemplate = CType(GraphPresentation.GraphAppearence.Clone, StyleTemplate)

                    ' The template is applied through the active host: Excel formats and saves the
                    ' active workbook and reloads it, while SpreadsheetGear applies the template
                    ' to the workbook file and reloads that.
                    If _DbUserPreference.General.ShowExcel = True Then
                        Call clsExcel.ExcelChartFormatting(goExcel, GraphPresentation, False, goUserPreference.Chart.ChartType)
                        DirectCast(goExcel.ExcelApp.ActiveWorkbook, Excel._Workbook).Save()
                        LoadExcel()
                    Else
                        GraphPresentation.ApplyTemplate(moSpreadsheet.ActiveWorkbook.FullName)
                        LoadSpreadsheetGear(moSpreadsheet.ActiveWorkbook.FullName)
                    End If
                Else
                    MessageBoxControl.ShowMsg(DIMessage.MSG0363, Msg_IconType.ICO_WARNING)
                End If

            End If
        Catch ex As Exception
            ' Any failure during the import, including a path that cannot be resolved, shows the
            ' MSG0401 warning instead of the error details.
            MessageBoxControl.ShowMsg(DIMessage.MSG0401, Msg_IconType.ICO_WARNING)
        End Try

    End Sub

    ''' <summary>
    ''' Resolves both paths and checks that filePath lies under GraphTemplateFolder, ignoring case.
    ''' An empty folder falls back to the current directory.
    ''' </summary>
    Private Function IsInsideTemplateFolder(ByVal filePath As String) As Boolean
        Dim lsBase As String = System.IO.Path.GetFullPath(If(String.IsNullOrEmpty(GraphTemplateFolder), ".", GraphTemplateFolder))
        ' The trailing separator stops a sibling folder from matching: with base C:\T, the path
        ' C:\Temp\x.xml would otherwise pass, because it starts with C:\T.
        If Not lsBase.EndsWith(System.IO.Path.DirectorySeparatorChar.ToString()) Then
            lsBase &= System.IO.Path.DirectorySeparatorChar
        End If
        ' GetFullPath collapses ".." segments, so a folder C:\T with the name "..\x" resolves to
        ' C:\x.xml and fails the check.
        Return System.IO.Path.GetFullPath(filePath).StartsWith(lsBase, StringComparison.OrdinalIgnoreCase)
    End Function

    ''' <summary>
    ''' Copies the host sheet's page settings into the page setup control and the presentation,
    ''' unless saved print settings are to be applied; all errors are ignored.
    ''' </summary>
    Private Sub LoadPageSetup()

        Try
            If Not ApplySavedPrintSettings Then
                If _DbUserPreference.General.ShowExcel = True Then
                    Try
                        ' Fit to page counts as on only when the sheet fits exactly one page wide
                        ' and one page tall; if reading these values fails, FitToPage keeps its
                        ' current value.
                        If goExcel.ExcelApp.ActiveSheet.PageSetup.FitToPagesWide <> 1 OrElse _
                         goExcel.ExcelApp.ActiveSheet.PageSetup.FitToPagesTall <> 1 Then
                            DiPresentationPageSetupControl1.FitToPage = False
                        Else
                            DiPresentationPageSetupControl1.FitToPage = True
                        End If
                    Catch ex As Exception

                    End Try


                    ' Excel reports 1 for portrait and 2 for landscape; any other value leaves the
                    ' control's orientation as it was.
                    If goExcel.ExcelApp.ActiveSheet.PageSetup.Orientation = 1 Then
                        DiPresentationPageSetupControl1.PageOrientation = DI_UCPresentationPageSetupControl.Orientation.Portrait
                    ElseIf goExcel.ExcelApp.ActiveSheet.PageSetup.Orientation = 2 Then
                        DiPresentationPageSetupControl1.PageOrientation = DI_UCPresentationPageSetupControl.Orientation.Landscape
                    End If

                    ' The page size is always A4 and the custom size is always the thumbnail size,
                    ' whatever the sheet holds.
                    DiPresentationPageSetupControl1.PageSize = DI_UCPresentationPageSetupControl.DIPageSize.A4

                    DiPresentationPageSetupControl1.CustomSize = goAdaptation.Presentation.ThumbnailImageSize

                Else
                    moSpreadsheet.GetLock()
                    Try
                    Dim aPageSetup As SpreadsheetGear.IPageSetup
                    DiPresentationPageSetupControl1.FitToPage = moSpreadsheet.ActiveWorksheet.PageSetup.FitToPages
                    aPageSetup = moSpreadsheet.ActiveWorksheet.PageSetup
                    DiPresentationPageSetupControl1.PageSize = DI_UCPresentationPageSetupControl.DIPageSize.A4
                    DiPresentationPageSetupControl1.CustomSize = goAdaptation.Presentation.ThumbnailImageSize

                    ' Unlike the Excel path, any orientation other than Portrait maps to Landscape
                    ' here.
                    If aPageSetup.Orientation = SpreadsheetGear.PageOrientation.Portrait Then
                        DiPresentationPageSetupControl1.PageOrientation = DI_UCPresentationPageSetupControl.Orientation.Portrait
                    Else
                        DiPresentationPageSetupControl1.PageOrientation = DI_UCPresentationPageSetupControl.Orientation.Landscape
                    End If
                    Finally
                        moSpreadsheet.ReleaseLock()
                    End Try
                End If
                ' The settings are pushed into the presentation before the control reloads itself
                ' from its own values.
                SetPageSetupInLibrary()
                DiPresentationPageSetupControl1.LoadDIPresentationPageSetupControl()
            End If
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Copies the control's page settings into GraphPresentation.TablePresentation. The page size
    ''' is stored as its enum name and is copied only when DIPageSetupSize is non-zero; the other
    ''' values are always copied.
    ''' </summary>
    Private Sub SetPageSetupInLibrary()
        If DiPresentationPageSetupControl1.DIPageSetupSize <> 0 Then
            GraphPresentation.TablePresentation.PageSize = DiPresentationPageSetupControl1.PageSize.ToString()
        End If
        GraphPresentation.TablePresentation.FitToPage = DiPresentationPageSetupControl1.FitToPage

        If DiPresentationPageSetupControl1.PageOrientation = DI_UCPresentationPageSetupControl.Orientation.Portrait Then
            GraphPresentation.TablePresentation.Orientation = Table.Orientation.Portrait
        Else
            GraphPresentation.TablePresentation.Orientation = Table.Orientation.Landscape
        End If
        GraphPresentation.TablePresentation.CustomWidth = DiPresentationPageSetupControl1.CustomSize.Width
        GraphPresentation.TablePresentation.CustomHeight = DiPresentationPageSetupControl1.CustomSize.Height
    End Sub

    Private Sub DiPresentationPageSetupControl1_PagePreviewEvent() Handles DiPresentationPageSetupControl1.PagePreviewEvent
        Try
            ' This reads goUserPreference, while the other handlers read _DbUserPreference.
            If goUserPreference.General.ShowExcel = False Then
                IsPreview = False
            End If
            ApplyPrintSettings(True)
        Catch ex As Exception
        End Try
    End Sub
#End Region

#Region " Common Print Preview and Save Options "
    ''' <summary>
    ''' Applies the print settings, then opens Excel's built-in print dialog or SpreadsheetGear's
    ''' print. The thread culture is en-US for the whole call and is restored in Finally, even on
    ''' errors, which are ignored.
    ''' </summary>
    Private Sub lnlPrint_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lnlPrint.LinkClicked
        Dim culture As System.Globalization.CultureInfo = System.Threading.Thread.CurrentThread.CurrentCulture
        Try
            System.Threading.Thread.CurrentThread.CurrentCulture = New System.Globalization.CultureInfo("en-US")
            ApplyPrintSettings(False)
            If _DbUserPreference.General.ShowExcel Then
                With goExcel.ExcelApp.Dialogs(Excel.XlBuiltInDialog.xlDialogPrint)
                    .Show()
                End With
            Else
                moSpreadsheet.Print(True)
            End If

        Catch ex As Exception

        Finally
            System.Threading.Thread.CurrentThread.CurrentCulture = culture
        End Try
    End Sub

    Private Sub lnlSave_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lnlSave.LinkClicked

        Dim lePresentationMode As GraphPresentationMode
        lePresentationMode = _PresentationMode
        ' The presentation mode is forced to single-step only while OpenSaveDialogue runs, then
        ' restored to its earlier value.
        _PresentationMode = GraphPresentationMode.SingleStepMode

        FileSaveMode = SaveMode.Save

        OpenSaveDialogue(Not IsFileSaved, SaveMode.Save, _WizardMode)

        _PresentationMode = lePresentationMode


    End Sub
    Private Sub lnlSaveAs_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lnlSaveAs.LinkClicked

        Dim lePresentationMode As GraphPresentationMode
        lePresentationMode = _PresentationMode
        _PresentationMode = GraphPresentationMode.SingleStepMode

        FileSaveMode = SaveMode.SaveAs
        ' Save As always passes True and WizardMode.None, whatever the current wizard mode.
        OpenSaveDialogue(True, SaveMode.SaveAs, WizardMode.None)

        _PresentationMode = lePresentationMode
    End Sub

    ''' <summary>
    ''' Adds a selection sheet to the open workbook and, outside special mode, saves it to the
    ''' sidebar folder; in special mode the workbook is copied to _PresentationPath instead.
    ''' </summary>
    Private Sub lnlSlidebarSave_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lnlSlidebarSave.LinkClicked

        Dim culture As System.Globalization.CultureInfo = System.Threading.Thread.CurrentThread.CurrentCulture
        System.Threading.Thread.CurrentThread.CurrentCulture = New System.Globalization.CultureInfo("en-US")

        Try
            Dim lsFilePath As String = String.Empty
            Dim lsFileName As String = String.Empty

            ' Only the "_en" database language builds the name from the titles. For example, Title
            ' "Rates" and Subtitle "Urban" give GetValidFileName("Rates Urban") & " - " & GRAPH,
            ' and ".xls" is added below.
            If _DbUserPreference.Database.DatabaseLanguage.ToLower = "_en" Then
                If Not String.IsNullOrEmpty(GraphPresentation.TablePresentation.Title) AndAlso _
                    Not String.IsNullOrEmpty(GraphPresentation.TablePresentation.Subtitle) Then
                    lsFileName = DICommon.GetValidFileName(GraphPresentation.TablePresentation.Title & " " & GraphPresentation.TablePresentation.Subtitle) & " - " & GRAPH
                ElseIf Not String.IsNullOrEmpty(GraphPresentation.TablePresentation.Title) Then
                    lsFileName = DICommon.GetValidFileName(GraphPresentation.TablePresentation.Title) & " - " & GRAPH
                Else
                    lsFileName = GRAPH
                End If
            Else
                lsFileName = GRAPH
            End If

            lsFileName += ".xls"

            If _DbUserPreference.General.ShowExcel = True Then
                lsFilePath = CType(goExcel.ExcelApp.ActiveWorkbook, Excel._Workbook).FullName
                ' The selection sheet is inserted into the file at lsFilePath, so the workbook is
                ' saved and closed first and reopened afterwards, also when the insert fails.
                CType(goExcel.ExcelApp.ActiveWorkbook, Excel._Workbook).Close(True)

                Dim wb
                Try
                    ' Selection GIds are refreshed from NIds before the selection sheet is
                    ' written, so the sheet records current GIds.
                    GraphPresentation.TablePresentation.UserPreference.UserSelection.UpdateGIdsFromNIds(_DbConnection, _DbQuery)
                    Presentation.InsertSelectionSheet(GraphPresentation, lsFilePath, Presentation.PresentationType.Graph)
                Finally
                    wb = goExcel.ExcelApp.Workbooks.Open(lsFilePath)
                End Try
                ' The reopened workbook selects its chart sheets, when it has any, before it is
                ' saved again.
                If wb.Charts.Count > 0 Then
                    wb.Charts.Select()
                End If
                CType(goExcel.ExcelApp.ActiveWorkbook, Excel._Workbook).Save()

                If gbSidebarSpecialMode = False Then
                    Presentation.SaveToSidebar(gsFldrSidebar, lsFilePath, lsFileName, Presentation.PresentationType.Graph)
                    MessageBoxControl.ShowCustomMsg(DILanguage.GetLanguageString("DONE"), Msg_IconType.ICO_WARNING)
                End If

                ' Excel is docked back into pnlExcel and made visible, because the workbook was
                ' closed and reopened.
                goExcel.SetParent(Me.pnlExcel.Handle.ToInt32)
                goExcel.SetAppSize(Me.pnlExcel)
                goExcel.ExcelApp.Visible = True
            Else

                ' The SpreadsheetGear workbook stays locked while its path is read and the
                ' selection sheet and sidebar copy are written.
                moSpreadsheet.GetLock()
                Try
                lsFilePath = moSpreadsheet.ActiveWorkbook.FullName

                GraphPresentation.TablePresentation.UserPreference.UserSelection.UpdateGIdsFromNIds(_DbConnection, _DbQuery)
                Presentation.InsertSelectionSheet(GraphPresentation, lsFilePath, Presentation.PresentationType.Graph)
                If gbSidebarSpecialMode = False Then
                    Presentation.SaveToSidebar(gsFldrSidebar, lsFilePath, lsFileName, Presentation.PresentationType.Graph)
                    MessageBoxControl.ShowCustomMsg(DILanguage.GetLanguageString("DONE"), Msg_IconType.ICO_WARNING)
                End If
                Finally
                    moSpreadsheet.ReleaseLock()
                End Try

            End If


            ' Here lsFileName is rebuilt from _ReportName, so the name derived from the titles is
            ' not used for this copy.
            If gbSidebarSpecialMode = True Then

                Try
                    ' The copy goes to _PresentationPath, named after the report with an ".xls"
                    ' extension, and overwrites any existing file. A failed copy is shown; the
                    ' workbook shown may be that file itself, which is not copied onto itself.
                    lsFileName = System.IO.Path.Combine(_PresentationPath, System.IO.Path.GetFileNameWithoutExtension(_ReportName) & ".xls")
                    If System.IO.Path.GetFullPath(lsFilePath) <> System.IO.Path.GetFullPath(lsFileName) Then System.IO.File.Copy(lsFilePath, lsFileName, True)
                Catch ex As Exception
                    ShowErrorMessage(ex)
                End Try
            End If

        Catch ex As Exception
            ShowErrorMessage(ex)
        Finally
            System.Threading.Thread.CurrentThread.CurrentCulture = culture
        End Try

    End Sub


    ''' <summary>
    ''' Copies the graph image to the clipboard; errors are ignored and the captured culture is set
    ''' back afterwards.
    ''' </summary>
    Private Sub lnlCopyToClipBoard_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lnlCopyToClipBoard.LinkClicked

        Dim culture As System.Globalization.CultureInfo = System.Threading.Thread.CurrentThread.CurrentCulture
        Try
            GetPresentaionImageToClipBoard()
        Catch ex As Exception
        Finally
            System.Threading.Thread.CurrentThread.CurrentCulture = culture
        End Try
    End Sub

    ''' <summary>
    ''' Sizes the graph from the page setup control's custom size, then renders an image from the
    ''' active host and puts it on the clipboard. Failures leave the clipboard unchanged and raise
    ''' no message.
    ''' </summary>
    Private Sub GetPresentaionImageToClipBoard()

        Try
            Dim lsWorkBookName As String
            Dim lsSize As System.Drawing.Size = New System.Drawing.Size(0, 0)
            lsWorkBookName = String.Empty

            GraphPresentation.Width = DiPresentationPageSetupControl1.CustomSize.Width
            GraphPresentation.Height = DiPresentationPageSetupControl1.CustomSize.Height


            If _DbUserPreference.General.ShowExcel = True Then
                lsWorkBookName = CType(goExcel.ExcelApp.ActiveWorkbook, Excel._Workbook).FullName
                Dim loExcelWorkbook As Excel.Workbook = goExcel.ExcelApp.ActiveWorkbook
                Dim imgData As System.Drawing.Image = ExtractFullImageForGraph(loExcelWorkbook)
                ' With Excel, the clipboard is set only when an image was extracted; the
                ' SpreadsheetGear branch has no such check, and an exception from SetImage is
                ' swallowed by the Catch below.
                If Not IsNothing(imgData) Then
                    System.Windows.Forms.Clipboard.SetImage(imgData)
                End If
            Else
                lsWorkBookName = moSpreadsheet.ActiveWorkbook.FullName
                Dim imgData As System.Drawing.Image
                imgData = GraphPresentation.GenerateGraphImage(lsWorkBookName)
                System.Windows.Forms.Clipboard.SetImage(imgData)
            End If

        Catch ex As Exception
        End Try
    End Sub

#End Region


End Class
