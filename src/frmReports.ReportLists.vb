' Builds and runs the three report tabs of the reports form. Table reports are .xml files and
' Excel reports are .xls files, both in the reports folder; custom report programs are .exe files
' under its "Custom Reports" subfolder, with their saved .xml settings. The list builders fill a
' dictionary from row ID to file path and add grid rows carrying the same ID, so every handler
' finds the chosen file through the grid's SelectedID. The toolbar handler branches on the button,
' then on the current tab, runs the dialog or file operation, and rebuilds the affected list so
' IDs match the folder again. Picking a program node in the custom tree fills the list of its
' settings files, and those are started as external processes.
Imports System.IO
Imports System.Xml
Imports GaltaRio.Lib.DI_LibSDMX
Imports GaltaRio.Lib.DI_LibDAL.Connection
Imports GaltaRio.Lib.DI_LibDAL.Queries
Imports GaltaRio.Lib.DI_LibBAL
Imports GaltaRio.Lib.DI_LibBAL.Utility
Imports GaltaRio.Lib.DI_LibBAL.UI
Imports GaltaRio.Lib.DI_LibBAL.UI.UserPreference
Imports GaltaRio.Lib.DI_LibBAL.UI.Presentations.Table
Imports GaltaRio.UC.DI_UCToolbarControl
Imports GaltaRio.UC.DI_UCMessageBoxControl
Imports GaltaRio.UC.Common
Imports GaltaRio.UC.DI_UCRTLControl

Partial Public Class frmReports
    Inherits RTLForm


#Region "Private Attribute"
#End Region

#Region "Form Level Event"

    ''' <summary>
    ''' Tab index 0 is table reports (.xml), 1 is Excel reports (.xls) and 2 is custom report
    ''' programs. Every exception raised by an action is reported here.
    ''' </summary>
    Private Sub DI5_ToolBar1_ButtonClicked(ByVal ButtonType As GaltaRio.UC.DI_UCToolbarControl.ButtonTypes) Handles DI5_ToolBar1.ButtonClicked

        Try

            ' The tab index decides which list the button acts on; a button with no branch for the
            ' current tab does nothing there.
            Select Case ButtonType
                Case ButtonTypes.bbNew
                    ' New is only handled on the Excel tab; the list is rebuilt after the wizard
                    ' closes so a new .xls gets a row, and the toolbar is reset because the list
                    ' may have gone from empty to non-empty.
                    If RtlTCReports.SelectedIndex = 1 Then
                        Dim frmAdvanceReport1 As New frmAdvanceReport
                        frmAdvanceReport1.WizardType = frmAdvanceReport.ReportWizardType.NewReport
                        frmAdvanceReport1.ShowDialog()
                        SetAdvancedReportList()
                        SetReportToolbar()
                    End If


                Case ButtonTypes.bbEdit
                    If Me.RtlTCReports.SelectedIndex = 0 Then
                        ' No selection check is made here before EditReportLayout; the list is
                        ' rebuilt afterwards so changed or added .xml files show up.
                        EditReportLayout()
                        SetStandardReportList()

                    ElseIf RtlTCReports.SelectedIndex = 1 Then
                        ' SelectedID is the Integer key given to the row when the list was built,
                        ' so it is converted back to look up the path; the extension must equal
                        ' ".xls" exactly.
                        If Not String.IsNullOrEmpty(dgvAdvancedReport.SelectedID) AndAlso System.IO.Path.GetExtension(AdvancedReports(Convert.ToInt32(dgvAdvancedReport.SelectedID))) = ".xls" Then
                            Dim frmAdvanceReport1 As New frmAdvanceReport
                            frmAdvanceReport1.WizardType = frmAdvanceReport.ReportWizardType.EditReport
                            frmAdvanceReport1.ReportName = AdvancedReports(Convert.ToInt32(dgvAdvancedReport.SelectedID))
                            frmAdvanceReport1.ShowDialog()
                            SetAdvancedReportList()
                        Else
                            MessageBoxControl.ShowMsg(DIMessage.Msg_SelectReportToPerformAction, Msg_IconType.Warning, Msg_ButtonType.OK)
                        End If
                    End If

                Case ButtonTypes.bbSaveAs
                    If Me.RtlTCReports.SelectedIndex = 0 Then
                        Dim oTP As TablePresentation = Nothing

                        ' A Nothing result from Load means the file could not be read as a table
                        ' presentation, which leads to the cannot-open message rather than the
                        ' dialog.
                        If Not String.IsNullOrEmpty(Me.dgvStandardReport.SelectedID) AndAlso System.IO.Path.GetExtension(StandardReports(Convert.ToInt32(Me.dgvStandardReport.SelectedID))) = ".xml" Then
                            oTP = TablePresentation.Load(StandardReports(Convert.ToInt32(Me.dgvStandardReport.SelectedID)))

                            If Not IsNothing(oTP) Then
                                Dim frm As New frmReportLayout
                                ' The level format is stored on the template style, not on the
                                ' report info, so it is copied into the report info for the dialog
                                ' to edit and copied back only when the dialog returns OK.
                                frm.ReportInfo = oTP.TableReport
                                frm.ReportMode = frmReportLayout.Mode.SaveAsReport
                                frm.ReportInfo.LevelFormat = oTP.TemplateStyle.LevelFormat
                                If frm.ShowDialog() = DialogResult.OK Then
                                    oTP.TemplateStyle.LevelFormat = frm.ReportInfo.LevelFormat
                                    oTP.TableReport = frm.ReportInfo
                                    ' The copy is written to the reports folder under the file
                                    ' name chosen in the dialog; the list and toolbar are then
                                    ' rebuilt so the copy gets its own row and ID.
                                    oTP.Save(System.IO.Path.Combine(gsFldrReports, frm.ReportInfo.ReportFileName), True)
                                    SetStandardReportList()
                                    SetReportToolbar()
                                End If
                                ' The dialog is disposed whether it was accepted or cancelled.
                                frm.Dispose()
                            Else
                                MessageBoxControl.ShowMsg(DIMessage.MsgError_CannotOpenFile, Msg_IconType.Warning, Msg_ButtonType.OK)
                            End If
                        Else
                            MessageBoxControl.ShowMsg(DIMessage.Msg_SelectReportToPerformAction, Msg_IconType.Warning, Msg_ButtonType.OK)
                        End If


                    ElseIf RtlTCReports.SelectedIndex = 1 Then
                        If Not String.IsNullOrEmpty(dgvAdvancedReport.SelectedID) AndAlso System.IO.Path.GetExtension(AdvancedReports(Convert.ToInt32(dgvAdvancedReport.SelectedID))) = ".xls" Then

                            ' Save As for Excel reports is a plain file copy, with the dialog
                            ' starting in the reports folder and proposing the current file name;
                            ' an existing target is overwritten.
                            dlgSaveAs.InitialDirectory = gsFldrReports
                            dlgSaveAs.Filter = "Microsoft Excel Files(*.xls)|*.xls"
                            dlgSaveAs.FileName = System.IO.Path.GetFileName(AdvancedReports(Convert.ToInt32(dgvAdvancedReport.SelectedID)))
                            If dlgSaveAs.ShowDialog = DialogResult.OK Then
                                System.IO.File.Copy(AdvancedReports(Convert.ToInt32(dgvAdvancedReport.SelectedID)), dlgSaveAs.FileName, True)
                            End If
                            ' The list is rebuilt even when the dialog was cancelled.
                            SetAdvancedReportList()
                            SetReportToolbar()
                        Else
                            MessageBoxControl.ShowMsg(DIMessage.Msg_SelectReportToPerformAction, Msg_IconType.Warning, Msg_ButtonType.OK)
                        End If


                    End If

                Case ButtonTypes.bbDelete
                    If Me.RtlTCReports.SelectedIndex = 0 Then
                        ' Both the count and the SelectedID tests must pass, so an empty folder or
                        ' no selection gives the warning; the file is deleted only after the user
                        ' answers Yes.
                        If StandardReports.Count > 0 AndAlso Not String.IsNullOrEmpty(Me.dgvStandardReport.SelectedID) Then
                            If MessageBoxControl.ShowMsg(DIMessage.Msg_DeleteReport, Msg_IconType.Question, Msg_ButtonType.YesNo) = Msg_Buttons.Yes Then
                                System.IO.File.Delete(StandardReports(Convert.ToInt32(Me.dgvStandardReport.SelectedID)))
                                SetStandardReportList()
                                SetReportToolbar()
                            End If
                        Else
                            MessageBoxControl.ShowMsg(DIMessage.Msg_SelectReportToPerformAction, Msg_IconType.Warning, Msg_ButtonType.OK)
                        End If

                    ElseIf RtlTCReports.SelectedIndex = 1 Then

                        If AdvancedReports.Count > 0 AndAlso Not String.IsNullOrEmpty(dgvAdvancedReport.SelectedID) Then
                            If MessageBoxControl.ShowMsg(DIMessage.Msg_DeleteReport, Msg_IconType.Question, Msg_ButtonType.YesNo) = Msg_Buttons.Yes Then
                                System.IO.File.Delete(AdvancedReports(Convert.ToInt32(dgvAdvancedReport.SelectedID)))
                                SetAdvancedReportList()
                                SetReportToolbar()

                            End If
                        Else
                            MessageBoxControl.ShowMsg(DIMessage.Msg_SelectReportToPerformAction, Msg_IconType.Warning, Msg_ButtonType.OK)
                        End If
                    ElseIf RtlTCReports.SelectedIndex = 2 Then
                        ' Custom reports are deleted through DeleteCustomReport, which asks its
                        ' own confirmation and skips the "New" entry.
                        If lstCustomReportsList.SelectedItems.Count > 0 Then
                            DeleteCustomReport()
                            SetReportToolbar()
                        End If
                    End If

                Case ButtonTypes.bbRefresh
                    If RtlTCReports.SelectedIndex = 1 Then
                        If AdvancedReports.Count > 0 AndAlso Not String.IsNullOrEmpty(dgvAdvancedReport.SelectedID) Then
                            ' Refresh only runs for an .xls entry that also passes
                            ' CheckReportDatabaseForConnection; when either test fails, nothing
                            ' happens and no message is shown.
                            If System.IO.Path.GetExtension(AdvancedReports(Convert.ToInt32(dgvAdvancedReport.SelectedID))) = ".xls" AndAlso CheckReportDatabaseForConnection(AdvancedReports(Convert.ToInt32(dgvAdvancedReport.SelectedID))) Then
                                ' The refresh dialog gets the form's current connection, query and
                                ' user-preference objects and writes its output into the reports
                                ' folder.
                                Dim frmAdvanceReport1 As New frmPresentationRefresh
                                frmAdvanceReport1.DbConnection = Me._DbConnection
                                frmAdvanceReport1.DbQuery = Me._DbQuery
                                frmAdvanceReport1.DbUserPreference = Me._DbUserPreference
                                frmAdvanceReport1.FilePath = AdvancedReports(Convert.ToInt32(dgvAdvancedReport.SelectedID))
                                frmAdvanceReport1.OutputFolderPath = gsFldrReports
                                frmAdvanceReport1.RefreshFileType = ReplicateType.Report
                                frmAdvanceReport1.ShowDialog()
                                SetAdvancedReportList()
                            End If
                        End If
                    End If
                Case ButtonTypes.bbExportData
                    Dim rptType As String = ""
                    ' Export only runs when the ShowExcel preference is on, the custom tab is
                    ' current and at least one item is selected; GetReportType's result picks the
                    ' generator.
                    If goUserPreference.General.ShowExcel Then
                        If Me.RtlTCReports.SelectedIndex = 2 Then
                            If lstCustomReportsList.SelectedItems.Count <> 0 Then
                                rptType = GetReportType()
                                If (rptType Is vbNullString) Then
                                    Exit Sub
                                End If
                                Select Case rptType
                                    Case "CAP"
                                        GenerateXLSForCAP()
                                    Case "MDG"
                                        GenerateXLSForMDG()
                                    Case Else
                                        ' Any type other than "CAP" or "MDG" shows the cannot-open
                                        ' message.
                                        MessageBoxControl.ShowMsg(DIMessage.MsgError_CannotOpenFile, Msg_IconType.Warning, Msg_ButtonType.OK, True)
                                        Exit Sub
                                End Select

                            End If
                        End If
                    End If
            End Select

        Catch ex As Exception
            ' Any exception from the branches above ends here as a warning box with the exception
            ' text and the form caption as title.
            MessageBox.Show(ex.Message, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End Try

    End Sub

    ''' <summary>
    ''' OK runs the current tab's selection: a table report goes to ExecuteStandardReport, an Excel
    ''' file to RunApplication, and on the custom tab every selected item is launched.
    ''' </summary>
    Private Sub btnOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOk.Click
        If RtlTCReports.SelectedIndex = 0 Then
            If StandardReports.Count > 0 AndAlso Not String.IsNullOrEmpty(Me.dgvStandardReport.SelectedID) Then
                ExecuteStandardReport(StandardReports(Convert.ToInt32(Me.dgvStandardReport.SelectedID)))
            End If
        ElseIf RtlTCReports.SelectedIndex = 1 Then
            If AdvancedReports.Count > 0 AndAlso Not String.IsNullOrEmpty(dgvAdvancedReport.SelectedID) Then
                RunApplication(AdvancedReports(Convert.ToInt32(dgvAdvancedReport.SelectedID)))
            End If
        ElseIf RtlTCReports.SelectedIndex = 2 Then
            Call ExecuteCustomReport()
        End If

    End Sub


    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Double-clicking the custom list does the same as OK on that tab.
    ''' </summary>
    Private Sub lstCustomReportsList_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstCustomReportsList.DoubleClick
        ExecuteCustomReport()
    End Sub

    Private Sub trvReports_AfterSelect(ByVal sender As System.Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles trvCustomReports.AfterSelect
        Dim sRPT_TYPE As String = String.Empty
        sRPT_TYPE = e.Node.Text

        ' The root node has no parent and is ignored; a child's Tag holds its .exe path, which
        ' becomes the Tag of the "New" list item. The node text is kept in
        ' msLastSelectedReportType so the list can be rebuilt after a delete.
        If e.Node.Parent Is Nothing Then
        Else
            FillCustomReportsList(sRPT_TYPE, e.Node.Tag.ToString)
            SetReportToolbar()
            msLastSelectedReportType = sRPT_TYPE
        End If
    End Sub
#End Region

#Region "Private Method"
    ''' <summary>
    ''' The list is rebuilt from nothing: IDs 0, 1, 2 … follow the GetFiles order, and the
    ''' dictionary key equals the grid row ID. For example, with A.xml and B.xml, selecting B's row
    ''' gives SelectedID "1", which maps to B's path.
    ''' </summary>
    Private Sub SetStandardReportList()
        Dim iCount As Integer = 0
        StandardReports = New Dictionary(Of Integer, String)
        Me.dgvStandardReport.Clear()

        Try
            ' A file that loads as Nothing is still listed, with empty category and description,
            ' so it can be deleted. Any exception, such as a missing folder, is swallowed, and
            ' rows added before it stay.
            For Each fileName As String In System.IO.Directory.GetFiles(gsFldrReports, "*.xml")
                Dim FInfo As New FileInfo(fileName)
                Dim oTP As TablePresentation = TablePresentation.Load(fileName)
                StandardReports.Add(iCount, fileName)
                If Not IsNothing(oTP) Then
                    Me.dgvStandardReport.AddItem(iCount, oTP.TableReport.ReportCategory, System.IO.Path.GetFileNameWithoutExtension(fileName), oTP.TableReport.ReportDescription)
                Else
                    Me.dgvStandardReport.AddItem(iCount, String.Empty, System.IO.Path.GetFileNameWithoutExtension(fileName), String.Empty)
                End If
                iCount = iCount + 1
                oTP = Nothing
            Next

        Catch ex As Exception

        End Try

    End Sub
    ''' <summary>
    ''' There is no Try here, so a missing reports folder raises to the caller. The description
    ''' column is hidden because .xls rows carry no metadata. Row "0" is selected when any file
    ''' exists, so the toolbar has a target right away.
    ''' </summary>
    Private Sub SetAdvancedReportList()
        Dim iCount As Integer = 0

        AdvancedReports = New Dictionary(Of Integer, String)
        Me.dgvAdvancedReport.Clear()
        Me.dgvAdvancedReport.ShowDescriptionColumn = False
        For Each fileName As String In System.IO.Directory.GetFiles(gsFldrReports, "*.xls")
            Dim FInfo As New FileInfo(fileName)
            AdvancedReports.Add(iCount, fileName)
            Me.dgvAdvancedReport.AddItem(iCount, "", System.IO.Path.GetFileNameWithoutExtension(fileName), "")
            iCount = iCount + 1
        Next
        If AdvancedReports.Count > 0 Then
            Me.dgvAdvancedReport.SelectItem("0")
        End If
    End Sub
    Private Sub ApplyLanguageStrings()

        Dim xmlLangFile As XmlDocument

        xmlLangFile = GetLanguageFile()

        CommonUtility.ApplyFont(Me)

        ' gbRTL is converted to Integer and made non-negative, because True converts to -1.
        Dim iRTL As Integer = Math.Abs(CInt(gbRTL)) '<-- Is RTL.

        Me.RtlTCReports.Mirrored = gbRTL
        Me.pnlReportsBottom.Mirrored = gbRTL
        ' The top panel follows DILanguage.IsRTL, while the tab control and bottom panel follow
        ' gbRTL.
        Me.pnlTop.Mirrored = DILanguage.IsRTL


        ' The caption is a fixed literal and is not looked up in the language file.
        Me.Text = "di Reports"

        Dim Tip1 As New ToolTip
        With Tip1
            .SetToolTip(btnOk, GetLngStringValue(xmlLangFile, "OK"))
            .SetToolTip(btnCancel, GetLngStringValue(xmlLangFile, "CANCEL"))

        End With
        Me.tpStandard.Text = GetLngStringValue(xmlLangFile, "REPORT")
        Me.tpAdvanced.Text = GetLngStringValue(xmlLangFile, "ADVANCED_REPORTS")
        Me.tpCustom.Text = GetLngStringValue(xmlLangFile, "CST_REPORT")
        dgvStandardReport.NameColumnCaption = GetLngStringValue(xmlLangFile, "REPORT_NAME")
        dgvAdvancedReport.NameColumnCaption = GetLngStringValue(xmlLangFile, "REPORT_NAME")

        Tip1 = Nothing

        xmlLangFile = Nothing
    End Sub
    ''' <summary>
    ''' Item 0 is always a bold "New" entry whose Tag is the program path passed in; valid settings
    ''' files follow. ExecuteCustomReport and DeleteCustomReport tell that entry apart from settings
    ''' files by whether the Tag contains ".exe".
    ''' </summary>
    Private Sub FillCustomReportsList(ByVal ReportType As String, Optional ByVal filename As String = "")
        Me.lstCustomReportsList.Items.Clear()
        Dim Lang As XmlDocument = GetLanguageFile()

        Me.lstCustomReportsList.SmallImageList = goFrmMain.imgLst_16x16
        Dim liNewItem As New ListViewItem

        liNewItem.Text = GetLngStringValue(Lang, "NEW")
        liNewItem.Tag = filename
        liNewItem.ImageIndex = 0
        Me.lstCustomReportsList.Items.Add(liNewItem)
        Me.lstCustomReportsList.Items(0).Font = New Font(liNewItem.Font, FontStyle.Bold)

        ' The subfolder comes from the tree node text, so the settings of a program live in
        ' "Custom Reports\" plus the program's file name without extension; gsFldrReports is
        ' joined by plain concatenation, so it must already end in a separator.
        FillReportsXML(lstCustomReportsList, gsFldrReports + "Custom Reports\" & ReportType, "*.xml")
    End Sub
    Private Sub FormatListView()
        Dim xmlLangFile As XmlDocument
        xmlLangFile = GetLanguageFile()
        'applys specified style to clumn headers
        Me.lstCustomReportsList.FullRowSelect = True
        Me.lstCustomReportsList.HideSelection = False
        Me.lstCustomReportsList.HeaderStyle = ColumnHeaderStyle.None
        ' One column as wide as the list minus 10 pixels holds all item text, with headers hidden.
        Me.lstCustomReportsList.Columns.Add("", Me.lstCustomReportsList.Width - 10, HorizontalAlignment.Left)

        'clears up references
        xmlLangFile = Nothing

    End Sub

    Private Sub addTabStandardReports()
        ' The program tree is filled before the list view gets its column.
        FillCustomReportApplications(gsFldrReports + "Custom Reports", "*.exe")
        FormatListView()
    End Sub

    ''' <summary>
    ''' Adds one root node tagged "Reports" with a child for each file matching sFileType; each
    ''' child's Tag is its full path. The tree is not cleared first, so a second call adds a second
    ''' root.
    ''' </summary>
    Private Sub FillCustomReportApplications(ByVal sPath As String, ByVal sFileType As String)

        Dim tReports As TreeNode
        Dim tReport As TreeNode
        Dim liMainItem As ListViewItem

        Dim Lang As XmlDocument = GetLanguageFile()
        tReports = New TreeNode(GetLngStringValue(Lang, "REPORT"))
        tReports.Tag = "Reports"
        Me.trvCustomReports.Nodes.Add(tReports)
        ' Unlike FillReportsXML, the folder is not created here, so a missing folder raises an
        ' exception.
        For Each file As String In System.IO.Directory.GetFiles(sPath, sFileType)
            tReport = New TreeNode(System.IO.Path.GetFileNameWithoutExtension(file))
            tReport.Tag = file
            tReports.Nodes.Add(tReport)
        Next

        liMainItem = Nothing
    End Sub

    Private Sub FillReportsXML(ByVal lstbox As System.Windows.Forms.ListView, ByVal sPath As String, ByVal sFileType As String)

        Dim liMainItem As ListViewItem
        'checks if the directory with that type exist
        If Not Directory.Exists(sPath) Then
            Directory.CreateDirectory(sPath)
        End If

        For Each file As String In Directory.GetFiles(sPath, sFileType)
            ' Files that fail IsValidReport are left out of the list.
            If IsValidReport(file) Then
                liMainItem = New ListViewItem
                liMainItem.Text = System.IO.Path.GetFileNameWithoutExtension(file)
                liMainItem.Tag = file

                lstbox.Items.Add(liMainItem)
            End If
        Next

        'clears refernces
        liMainItem = Nothing

    End Sub

    ''' <summary>
    ''' Returns True only when at least one .exe exists in "Custom Reports"; a missing folder is
    ''' created and the result is False.
    ''' </summary>
    Private Function IsReportAvailable() As Boolean
        'checks if the directory with that type exists
        If Not Directory.Exists(gsFldrReports + "Custom Reports") Then
            Directory.CreateDirectory(gsFldrReports + "Custom Reports")
            Return False
        End If

        If Directory.GetFiles(gsFldrReports + "Custom Reports", "*.exe").Length <> 0 Then
            Return True
        Else
            Return False
        End If
    End Function
    Private Sub removeTabStandardReports()
        With Me.RtlTCReports
            ' Only the custom tab page is removed; the other two tabs stay.
            .Controls.Remove(Me.tpCustom)

        End With

    End Sub

    Public Sub ExecuteCustomReport()
        Try
            ' Preferences are written to Pref.xml in the system folder before any program starts,
            ' so the file on disk holds the current settings.
            goUserPreference.Save(System.IO.Path.Combine(gsFldrSystem, "Pref.xml"))

            Dim xmldataset As New DataSet
            For Each lvwItem As ListViewItem In lstCustomReportsList.SelectedItems
                ' A Tag containing ".exe" marks the "New" entry, which starts the program with
                ' only "/a" and the adaptation folder plus a trailing backslash.
                If lvwItem.Tag.ToString.Contains(".exe") = True Then
                    Dim p As New Process
                    Process.Start(CStr(lvwItem.Tag), (" /a " + (gsFldrAdaptation & "\")))
                Else
                    ' A settings file without TypeInfo or DatabaseInfo tables, or without rows,
                    ' throws and ends in the cannot-open message below.
                    xmldataset.ReadXml(lvwItem.Tag)
                    Dim sReportType As String = xmldataset.Tables("TypeInfo").Rows(0)("Type").ToString
                    Dim sDbLocation As String = xmldataset.Tables("DatabaseInfo").Rows(0)("dblocation").ToString
                    Dim sFileName As String = xmldataset.Tables("DatabaseInfo").Rows(0)("filename").ToString
                    ExecuteCustomReport(sReportType, CStr(lvwItem.Tag))
                End If
            Next
        Catch
            ' A failure on one item also stops the items after it, even if earlier programs have
            ' already started.
            MessageBoxControl.ShowMsg(DIMessage.MsgError_CannotOpenFile, Msg_IconType.Warning, Msg_ButtonType.OK, True)
        End Try
    End Sub

    ''' <summary>
    ''' Both known types start the program named by the selected tree node, with arguments "/a
    ''' &lt;adaptation folder&gt;\ /x "&lt;settings path&gt;"". The path is quoted so spaces
    ''' survive; for example, node "Tracker" and settings C:\R\x.xml start Tracker.exe with /x
    ''' "C:\R\x.xml". With no node selected, the property access throws to the caller's handler.
    ''' </summary>
    Private Sub ExecuteCustomReport(ByVal sReportname As String, ByVal sArg As String)
        Select Case sReportname
            Case "CAP"
                Dim p As New Process
                Process.Start(gsFldrReports & "Custom Reports\" & trvCustomReports.SelectedNode.Text & ".exe", "/a " & gsFldrAdaptation & "\ /x """ & sArg & """")
            Case "MDG"
                Dim p As New Process
                Process.Start(gsFldrReports & "Custom Reports\" & trvCustomReports.SelectedNode.Text & ".exe", "/a " & gsFldrAdaptation & "\ /x """ & sArg & """")
            Case Else
                MessageBoxControl.ShowMsg(DIMessage.MsgError_CannotOpenFile, Msg_IconType.Warning, Msg_ButtonType.OK, True)
                Exit Sub
        End Select
    End Sub

    Private Sub DeleteCustomReport()

        If lstCustomReportsList.SelectedItems.Count = 0 Then
            Exit Sub
        End If
        Dim liMainItem As ListViewItem
        Dim arlListViewItems As New ArrayList
        ' Add Array List of ListItem
        For Each liMainItem In lstCustomReportsList.SelectedItems
            If Not liMainItem.Tag.ToString.Contains(".exe") Then
                arlListViewItems.Add(liMainItem.Tag)
            End If
        Next

        If arlListViewItems.Count > 0 Then
            ' One confirmation covers all selected files, and a file already gone from disk is
            ' skipped instead of raising.
            If MessageBoxControl.ShowMsg(DIMessage.Msg_DeleteReport, Msg_IconType.Question, Msg_ButtonType.YesNo) = Msg_Buttons.Yes Then
                Dim X As Int32
                For X = 0 To arlListViewItems.Count - 1
                    If File.Exists(arlListViewItems.Item(X)) Then
                        File.Delete(arlListViewItems.Item(X))
                    End If
                Next

            End If
        End If

        ' The list is rebuilt from the remembered type and the selected node's program path; when
        ' no type has been remembered yet, the list is left as it is.
        If Not msLastSelectedReportType.Length = 0 Then
            FillCustomReportsList(msLastSelectedReportType, trvCustomReports.SelectedNode.Tag)
        End If
    End Sub
#End Region

End Class
