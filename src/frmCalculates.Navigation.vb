' Drives the calculation wizard form's step navigation and the indicator lists of its steps. Next,
' Previous and the nav bar's step selector move miWizardCurrentStep. Next and Previous set
' mbValidation before setting diprop_SelectedItem, and FormSelection_Changed, when it finds the
' flag set, only clears it and lays out the panels. A forward jump through the selector validates
' each earlier step in turn with NavigationValidation. Each wizard type has its own pair of
' available and selected list views, chosen by meWizardType and, for Percent, by the current step;
' the tags of the selected items are kept in miSelNId, or in miSelNId2 on Percent's second step,
' so a selection survives its list being rebuilt. Finish saves the open workbook, exports the
' user's selection into a temporary Access database, inserts the new records from the data-entry
' file into it and copies it to the path the user chose.
Imports System.Data.OleDb
Imports GaltaRio.Lib.DI_LibSDMX.Utility
Imports GaltaRio.Lib.DI_LibBAL

Imports System.Xml
Imports GaltaRio.Lib.DI_LibSDMX.DataStructureSDMX
Imports GaltaRio.Lib.DI_LibSDMX.Utility.XmlUtility


Imports System.Data.SqlClient
Imports GaltaRio.Lib.DI_LibDAL.Connection

Imports Infragistics.Win.UltraWinGrid
Imports GaltaRio.Lib.DI_LibSDMX

Imports GaltaRio.Lib.DI_LibBAL.UI.ExcelAddIn

Imports GaltaRio.Lib.DI_LibSDMX.Utility.Commen
Imports Microsoft.Office.Interop
Imports GaltaRio.Lib.DI_LibBAL.UI.Calculates.Calculate
Imports GaltaRio.Lib.DI_LibBAL.UI.Calculates.Common

Partial Public Class frmCalculates
    Inherits GaltaRio.UC.DI_UCRTLControl.RTLForm

    ''' <summary>
    ''' Joins the Tag of every item in the current wizard type's first-step selected list, each
    ''' followed by a comma. For example, items tagged "12_3" and "15" give "12_3,15,", keeping the
    ''' trailing comma.
    ''' </summary>
    Private Function GetSelId() As String
        Dim strSelId As String = ""
        Dim oExcelListview As ListView
        Select Case meWizardType
            Case WizardType.Percent : oExcelListview = lv1_1_Selected
            Case WizardType.HundredMinus : oExcelListview = lv2_1_Selected
            Case WizardType.CompositeIndex : oExcelListview = lv3_1_Selected
            Case WizardType.SubTotal : oExcelListview = lv4_1_Selected
            Case WizardType.MultiFactor : oExcelListview = lv5_1_Selected
        End Select
        For i As Integer = 0 To oExcelListview.Items.Count - 1
            strSelId += oExcelListview.Items(i).Tag.ToString & ","
        Next
        Return strSelId
    End Function

    Private Sub DI5_NavBar_DINav_Cancel_Clicked() Handles DI5_NavBar.DINav_Cancel_Clicked
        Me.Close()
    End Sub

    ''' <summary>
    ''' Steps back one step but never below step 1. Any workbook open in the Excel application is
    ''' closed before the nav bar moves.
    ''' </summary>
    Private Sub DI5_NavBar_DINav_Previous_Clicked() Handles DI5_NavBar.DINav_Previous_Clicked
        If miWizardCurrentStep > 1 Then

            miWizardCurrentStep -= 1
            ' Set before diprop_SelectedItem changes, so FormSelection_Changed treats the change
            ' as already handled: it only resets the flag and lays out the panels, without
            ' validating.
            mbValidation = True

            If Not IsNothing(goExcel) Then
                If Not IsNothing(goExcel.ExcelApp) Then
                    goExcel.CloseWorkbook()
                End If
            End If

            DI5_NavBar.diprop_SelectedItem = miWizardCurrentStep
        End If
    End Sub

    ''' <summary>
    ''' Moves forward only when the current step is below the last and NavigationValidation(-1)
    ''' accepts it. Otherwise the step and the nav bar stay as they are.
    ''' </summary>
    Private Sub DI5_NavBar_DINav_Next_Clicked() Handles DI5_NavBar.DINav_Next_Clicked
        If miWizardCurrentStep < miWizardTotalStep Then
            If NavigationValidation(-1) Then
                miWizardCurrentStep += 1
                mbValidation = True
                DI5_NavBar.diprop_SelectedItem = miWizardCurrentStep
            End If
        End If
    End Sub

    ''' <summary>
    ''' On the last step, asks for an Access file to save into. It then exports the user's selection
    ''' to a temporary database in the stock folder's Temp subfolder, named after the chosen file,
    ''' inserts the data-entry records into it and copies it over the chosen file. The form closes
    ''' in every case, even when no file was chosen or the last step was not reached.
    ''' </summary>
    Private Sub DI5_NavBar_DINav_Finish_Clicked() Handles DI5_NavBar.DINav_Finish_Clicked
        Dim SaveDBName_FullName As String
        Dim goFolder As String
        If miWizardCurrentStep = miWizardTotalStep Then

            With goFrmMain.SaveFileDialog1
                .FileName = ""
                .OverwritePrompt = True
                .CheckPathExists = True
                .AddExtension = True
                .Filter = "Microsoft Access(*.mdb)|*.mdb"
                ' The dialog opens in the folder where a database was last saved, or in the data
                ' folder when none has been saved yet.
                If String.IsNullOrEmpty(gsFldrLastBrowsedDatabase) Then
                    .InitialDirectory = gsFldrData
                Else
                    .InitialDirectory = gsFldrLastBrowsedDatabase
                End If

                .ShowDialog()
                SaveDBName_FullName = .FileName
            End With

            ' FileName is cleared before ShowDialog, so it stays empty when the dialog is
            ' cancelled and nothing is exported.
            If SaveDBName_FullName.Length > 0 Then
                'For Removing focus grom Top of the File
                Me.Refresh()
                Cursor = Cursors.WaitCursor
                ' Remembered as the starting folder for the next Finish dialog.
                gsFldrLastBrowsedDatabase = System.IO.Path.GetDirectoryName(SaveDBName_FullName)

                If Not System.IO.Directory.Exists(gsFldrStock & "Temp") Then
                    System.IO.Directory.CreateDirectory(gsFldrStock & "Temp")
                End If

                SetLocalProgressbar(moStatusBar.progressBar, 0, 13)
                ' The Temp path of the chosen name without its extension. For a chosen Results.mdb
                ' this is Temp\Results, and ExportDatabase is given Temp\Results.mdb.
                goFolder = System.IO.Path.Combine(System.IO.Path.Combine(gsFldrStock, "Temp"), System.IO.Path.GetFileNameWithoutExtension(SaveDBName_FullName))
                Call GaltaRio.Lib.DI_LibBAL.Export.DIExport.ExportDatabase(goUserPreference.UserSelection, goDIConnection, goDIQueries, False, goFolder & ".mdb", System.IO.Path.Combine(gsFldrStock, "Temp"))
                ' Gives goFolder the ".mdb" extension that ExportDatabase was given, so the
                ' attribute change and the insert below act on the exported file.
                If goFolder.EndsWith(".mdb") = True Then

                Else
                    goFolder = goFolder & ".mdb"
                End If
                ' Normal attributes clear any read-only flag on the exported copy before records
                ' are written into it.
                Call System.IO.File.SetAttributes(goFolder, System.IO.FileAttributes.Normal)
                moStatusBar.progressBar.Visible = True
                If goFolder.Length > 0 Then
                    Dim bInsertOk As Boolean = False
                    Try
                        ' The open workbook is saved before InsertNewRecords reads msTempDEFile.
                        ' Excel saves it when the user shows Excel; otherwise the embedded
                        ' spreadsheet control saves it, if it has a workbook.
                        If goUserPreference.General.ShowExcel = True Then
                            CType(goExcel.ExcelApp, Excel.Application).ActiveWorkbook.Save()
                        Else
                            If IsNothing(moSpreadsheet.ActiveWorkbook) Then
                            Else
                                Call moSpreadsheet.GetLock()
                                moSpreadsheet.ActiveWorkbook.Save()
                                Call moSpreadsheet.ReleaseLock()
                            End If
                        End If
                        ' bInsertOk becomes True only when both the save and the insert finish
                        ' without an exception. Any exception is shown with its stack trace, and
                        ' the chosen file is then left untouched.
                        Call InsertNewRecords(msTempDEFile, goFolder, "<database-password>")
                        bInsertOk = True

                    Catch ex As Exception
                        MessageBox.Show(ex.Message & ex.StackTrace)
                    End Try
                    If bInsertOk Then
                    Try
                        ' The chosen file is deleted and replaced by the temporary database. An
                        ' IOException here, such as the file being in use, shows the
                        ' database-locked message instead.
                        If (System.IO.File.Exists(SaveDBName_FullName)) Then
                            System.IO.File.Delete(SaveDBName_FullName)
                        End If
                        System.IO.File.Copy(goFolder, SaveDBName_FullName, True)
                    Catch exIO As IO.IOException
                        GaltaRio.UC.DI_UCMessageBoxControl.MessageBoxControl.ShowMsg(GaltaRio.UC.DI_UCMessageBoxControl.DIMessage.MsgUI_R5_DatabaseLocked, GaltaRio.UC.DI_UCMessageBoxControl.Msg_IconType.MsgIcon_Information, GaltaRio.UC.DI_UCMessageBoxControl.Msg_ButtonType.MsgBtn_OK)
                    End Try
                    End If

                End If

                ' Once a file was chosen, the Excel workbook and application are closed whatever
                ' the insert's outcome, when an Excel application is present.
                If IsNothing(goExcel) OrElse IsNothing(goExcel.ExcelApp) = True Then
                Else
                    goExcel.CloseWorkbook()
                    goExcel.CloseExcelApplication(goFrmMain.pnlExcelParent.Handle)
                End If
                Cursor = Cursors.Default

                moStatusBar.progressBar.Visible = False
                moStatusBar.progressBar1.Visible = False
            End If
        End If
        Me.Close()
    End Sub

    ''' <summary>
    ''' Runs when the nav bar's selected step changes, with the step number as text. A move back
    ''' needs no validation. A move forward validates every step from 1 up to the one before the
    ''' target and stops at the first that fails, selecting that step.
    ''' </summary>
    Private Sub DI5_NavBar_DINav_FormSelection_Changed(ByVal sFormName As String) Handles DI5_NavBar.DINav_FormSelection_Changed
        Dim iCurrStep As Integer = miWizardCurrentStep
        ' Changes are ignored until the form has loaded.
        If mbFormLoad = True Then
            If Not mbValidation Then

                ' Selecting the step that is already current does nothing.
                If CInt(sFormName) = miWizardCurrentStep Then
                    Exit Sub
                End If

                If CInt(sFormName) < miWizardCurrentStep Then
                    ' Leaving either of the last two steps closes the open Excel workbook.
                    If miWizardCurrentStep = miWizardTotalStep Or miWizardCurrentStep = miWizardTotalStep - 1 Then
                        If Not IsNothing(goExcel) Then
                            If Not IsNothing(goExcel.ExcelApp) Then
                                goExcel.CloseWorkbook()
                            End If
                        End If
                    End If
                    miWizardCurrentStep = CInt(sFormName)
                    Call SetPanels()
                    Exit Sub
                Else
                    ' While the flag is set, a re-entry into this handler skips validation and
                    ' only resets the flag and lays out the panels.
                    mbValidation = True
                    ' miWizardCurrentStep is moved to each earlier step so NavigationValidation
                    ' checks that step, while iCurrStep passes the step the user started from. For
                    ' a jump from step 1 to step 3, steps 1 and 2 are validated, then step 3 is
                    ' shown.
                    For i As Integer = 1 To CInt(sFormName) - 1
                        miWizardCurrentStep = i
                        If NavigationValidation(iCurrStep) = False Then
                            DI5_NavBar.diprop_SelectedItem = miWizardCurrentStep.ToString
                            Call SetPanels()
                            mbValidation = False
                            Exit Sub
                        End If
                    Next
                    miWizardCurrentStep = CInt(sFormName)
                    Call SetPanels()
                    mbValidation = False
                End If
            Else
                ' The change came from Next or Previous, so the flag is cleared and the new step
                ' is laid out.
                mbValidation = False
                Call SetPanels()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Fills the current step's available list with the indicators of the user's selection, or
    ''' indicator and subgroup pairs when mbShowSubgroup is set. It puts back into the selected list
    ''' each item whose tag is already in miSelNId, or in miSelNId2 on Percent's step 2. The stored
    ''' tag list is then rebuilt from the selected list, so tags that are no longer available are
    ''' dropped.
    ''' </summary>
    Private Sub SetListView()
        Dim oAvailableLV As ListView, oSelectedLV As ListView

        Dim oXMLDoc As XmlDocument = GetLanguageFile()
        Dim pstrSelectString As String
        Select Case meWizardType
            Case WizardType.Percent
                If miWizardCurrentStep = 1 Then
                    oAvailableLV = lv1_1_Available
                    oSelectedLV = lv1_1_Selected
                ElseIf miWizardCurrentStep = 2 Then
                    oAvailableLV = lv1_2_Available
                    oSelectedLV = lv1_2_Selected
                End If
            Case WizardType.HundredMinus
                oAvailableLV = lv2_1_Available
                oSelectedLV = lv2_1_Selected
            Case WizardType.CompositeIndex
                oAvailableLV = lv3_1_Available
                oSelectedLV = lv3_1_Selected
            Case WizardType.SubTotal
                oAvailableLV = lv4_1_Available
                oSelectedLV = lv4_1_Selected

                ' Subtotal also builds its level list with check boxes, which uses the same
                ' two-column half-width layout.
                lv4_2_Level.View = View.Details  ' Change to Details View
                lv4_2_Level.FullRowSelect = True ' Select entire row and not only first column
                lv4_2_Level.CheckBoxes = True
                lv4_2_Level.Columns.Clear()
                ' The level list gets two columns, level and level name, splitting the list width
                ' in half, with check boxes on its rows.
                lv4_2_Level.Columns.Add(GetLngStringValue(oXMLDoc, "LEVEL"), CInt(lv4_2_Level.Width * 0.5), System.Windows.Forms.HorizontalAlignment.Left)
                lv4_2_Level.Columns.Add(GetLngStringValue(oXMLDoc, "LEVEL_NAME"), CInt(lv4_2_Level.Width * 0.5 - 10), System.Windows.Forms.HorizontalAlignment.Left)
            Case WizardType.MultiFactor
                oAvailableLV = lv5_1_Available
                oSelectedLV = lv5_1_Selected
        End Select

        Call SetSelectedCount()

        oAvailableLV.View = View.Details  ' Change to Details View
        oAvailableLV.FullRowSelect = True

        oSelectedLV.View = View.Details  ' Change to Details View
        oSelectedLV.FullRowSelect = True

        oAvailableLV.Columns.Clear()
        oSelectedLV.Columns.Clear()

        ' With subgroups the two columns split the width in half, the second 10 pixels narrower: a
        ' 300-pixel list gets 150 and 140. Both lists take their widths from the available list.
        If mbShowSubgroup = True Then
            oAvailableLV.Columns.Add(GetLngStringValue(oXMLDoc, "INDICATOR"), CInt(oAvailableLV.Width * 0.5), System.Windows.Forms.HorizontalAlignment.Left)
            oAvailableLV.Columns.Add(GetLngStringValue(oXMLDoc, "SUBGROUP"), CInt(oAvailableLV.Width * 0.5 - 10), System.Windows.Forms.HorizontalAlignment.Left)

            oSelectedLV.Columns.Add(GetLngStringValue(oXMLDoc, "INDICATOR"), CInt(oAvailableLV.Width * 0.5), System.Windows.Forms.HorizontalAlignment.Left)
            oSelectedLV.Columns.Add(GetLngStringValue(oXMLDoc, "SUBGROUP"), CInt(oAvailableLV.Width * 0.5 - 10), System.Windows.Forms.HorizontalAlignment.Left)
        Else
            oAvailableLV.Columns.Add(GetLngStringValue(oXMLDoc, "INDICATOR"), oAvailableLV.Width - 10, System.Windows.Forms.HorizontalAlignment.Left)
            oSelectedLV.Columns.Add(GetLngStringValue(oXMLDoc, "INDICATOR"), oAvailableLV.Width - 10, System.Windows.Forms.HorizontalAlignment.Left)
        End If
        oAvailableLV.Items.Clear()
        oSelectedLV.Items.Clear()
        ' Get selected node recordset
        pstrSelectString = String.Empty
        ' The query is built from the user's selection and the server type. With mbShowSubgroup
        ' its rows also carry Subgroup_Val_NId and Subgroup_Val, which are read below.
        pstrSelectString = goDIQueries.Calculates.Indicator_Subgroup_Selected(mbShowSubgroup, goUserPreference.UserSelection, goUserPreference.Database.SelectedConnectionDetail.ServerType)

        Dim dvInd As DataView = goDIConnection.ExecuteDataTable(pstrSelectString).DefaultView
        If Not IsNothing(dvInd) Then
            For Each drv As DataRowView In dvInd
                Dim oItem As New ListViewItem(drv.Item("Indicator_Name").ToString)
                oItem.ImageIndex = 0
                ' Global indicators and subgroups are drawn in the user's global colour, given as
                ' an HTML colour string, only when that preference is on.
                If CBool(drv.Item("Indicator_Global")) = True AndAlso goUserPreference.General.ShowGlobalColor = True Then
                    oItem.SubItems(0).ForeColor = System.Drawing.ColorTranslator.FromHtml(goUserPreference.General.GlobalColor)
                End If

                If mbShowSubgroup = True Then
                    ' The tag is "indicator_subgroup", for example "12_3"; without subgroups it is
                    ' just the indicator NId. These tags fill miSelNId and miSelNId2 and are
                    ' joined by GetSelId.
                    oItem.Tag = drv.Item("Indicator_NId").ToString & "_" & drv.Item("Subgroup_Val_NId").ToString
                    oItem.SubItems.Add(drv.Item("Subgroup_Val").ToString)
                    If CBool(drv.Item("Subgroup_Val_Global")) = True AndAlso goUserPreference.General.ShowGlobalColor = True Then
                        oItem.SubItems(1).ForeColor = System.Drawing.ColorTranslator.FromHtml(goUserPreference.General.GlobalColor)
                    End If
                    oAvailableLV.Items.Add(oItem)
                Else
                    oItem.Tag = drv.Item("Indicator_NId").ToString
                    oAvailableLV.Items.Add(oItem)
                End If

                ' Percent's second step keeps its own selection in miSelNId2, separate from the
                ' first step's miSelNId.
                If meWizardType = WizardType.Percent And miWizardCurrentStep = 2 Then
                    If miSelNId2.Contains(oItem.Tag.ToString()) Then
                        ' A ListViewItem can belong to only one list, so the selected list gets a
                        ' clone of the available item.
                        oSelectedLV.Items.Add(oItem.Clone())
                    End If
                Else
                    ' Update selected listview with selected id list already stored in 
                    If miSelNId.Contains(oItem.Tag.ToString()) Then oSelectedLV.Items.Add(oItem.Clone())
                End If

                oItem = Nothing
            Next


        End If

        ' Rebuilding from the list keeps the stored tags in step with what is actually shown as
        ' selected.
        If meWizardType = WizardType.Percent And miWizardCurrentStep = 2 Then ' For String percent
            miSelNId2.Clear()

            For Each oItem As ListViewItem In oSelectedLV.Items
                miSelNId2.Add(oItem.Tag.ToString)
            Next

        Else
            ' Clear selected node id arraylist before re-populating
            miSelNId.Clear()

            For Each oItem As ListViewItem In oSelectedLV.Items
                miSelNId.Add(oItem.Tag.ToString)
            Next
        End If


        Call SetAvailableCount()
        Call SetSelectedCount()

        oXMLDoc = Nothing
    End Sub

    ''' <summary>
    ''' Copies the highlighted available items into the selected list, skipping tags that are
    ''' already selected. For HundredMinus, TransformUnit and SubTotal only one operand is kept: the
    ''' selection is cleared and only the first highlighted item is taken.
    ''' </summary>
    Private Sub AddSelectedListItem()
        Dim oAvailableLV As ListView, oSelectedLV As ListView
        Dim oItem As ListViewItem

        Select Case meWizardType

            Case WizardType.Percent
                If miWizardCurrentStep = 1 Then
                    oAvailableLV = lv1_1_Available
                    oSelectedLV = lv1_1_Selected
                ElseIf miWizardCurrentStep = 2 Then
                    oAvailableLV = lv1_2_Available
                    oSelectedLV = lv1_2_Selected
                End If
            Case WizardType.HundredMinus
                oAvailableLV = lv2_1_Available
                oSelectedLV = lv2_1_Selected
            Case WizardType.CompositeIndex
                oAvailableLV = lv3_1_Available
                oSelectedLV = lv3_1_Selected
            Case WizardType.SubTotal
                oAvailableLV = lv4_1_Available
                oSelectedLV = lv4_1_Selected
            Case WizardType.MultiFactor
                oAvailableLV = lv5_1_Available
                oSelectedLV = lv5_1_Selected

        End Select

        For Each oItem In oAvailableLV.SelectedItems
            If meWizardType = WizardType.Percent And miWizardCurrentStep = 2 Then ' For String percent
                If Not miSelNId2.Contains(oItem.Tag.ToString()) Then
                    oSelectedLV.Items.Add(oItem.Clone())
                    miSelNId2.Add(oItem.Tag.ToString)

                End If
            ElseIf meWizardType = WizardType.HundredMinus Or meWizardType = WizardType.TransformUnit Or meWizardType = WizardType.SubTotal Then
                oSelectedLV.Items.Clear()
                miSelNId.Clear()
                oSelectedLV.Items.Add(oItem.Clone())
                miSelNId.Add(oItem.Tag.ToString)
                Exit For
            Else
                If Not miSelNId.Contains(oItem.Tag.ToString()) Then
                    oSelectedLV.Items.Add(oItem.Clone())
                    miSelNId.Add(oItem.Tag.ToString)
                End If
            End If
        Next

        Call SetSelectedCount()
        oItem = Nothing
    End Sub

    ''' <summary>
    ''' Removes each highlighted item from the selected list and its tag from the stored tag list of
    ''' the current step.
    ''' </summary>
    Private Sub RemoveSelectedListItem()
        Dim oSelectedLV As ListView
        Dim oItem As ListViewItem

        Select Case meWizardType
            Case WizardType.Percent
                If miWizardCurrentStep = 1 Then
                    oSelectedLV = lv1_1_Selected
                ElseIf miWizardCurrentStep = 2 Then
                    oSelectedLV = lv1_2_Selected
                End If

            Case WizardType.HundredMinus : oSelectedLV = lv2_1_Selected
            Case WizardType.CompositeIndex : oSelectedLV = lv3_1_Selected
            Case WizardType.SubTotal : oSelectedLV = lv4_1_Selected
            Case WizardType.MultiFactor : oSelectedLV = lv5_1_Selected
        End Select

        For Each oItem In oSelectedLV.SelectedItems
            If meWizardType = WizardType.Percent And miWizardCurrentStep = 2 Then ' For String percent
                If miSelNId2.Contains(oItem.Tag.ToString()) Then miSelNId2.Remove(oItem.Tag.ToString)
            Else
                If miSelNId.Contains(oItem.Tag.ToString()) Then miSelNId.Remove(oItem.Tag.ToString)
            End If
            oSelectedLV.Items.Remove(oItem)
        Next
        oItem = Nothing

        Call SetSelectedCount()
    End Sub

    ''' <summary>
    ''' Shows the count of available items, or an empty count text when the list is empty.
    ''' </summary>
    Private Sub SetAvailableCount()
        Dim oAvailableLV As ListView, oLabelPanel As UC.DI_UCLabelPanelControl.DI5_LabelPanel

        Select Case meWizardType
            Case WizardType.Percent
                If miWizardCurrentStep = 1 Then
                    oAvailableLV = lv1_1_Available
                    oLabelPanel = lbl1_1_AvailableCount
                ElseIf miWizardCurrentStep = 2 Then
                    oAvailableLV = lv1_2_Available
                    oLabelPanel = lbl1_2_AvailableCount
                End If
            Case WizardType.HundredMinus : oAvailableLV = lv2_1_Available : oLabelPanel = lbl2_1_AvailableCount
            Case WizardType.CompositeIndex : oAvailableLV = lv3_1_Available : oLabelPanel = lbl3_1_AvailableCount
            Case WizardType.SubTotal : oAvailableLV = lv4_1_Available : oLabelPanel = lbl4_1_AvailableCount
            Case WizardType.MultiFactor : oAvailableLV = lv5_1_Available : oLabelPanel = lbl5_1_AvailableCount
            Case WizardType.QuadCalculations : oAvailableLV = lv6_1_Available : oLabelPanel = lbl6_1_AvailableCount
        End Select

        If oAvailableLV.Items.Count > 0 Then
            SetLabelPanel(oLabelPanel, "AVAILABLE", oAvailableLV.Items.Count)
        Else
            SetLabelPanel(oLabelPanel, "AVAILABLE", "")
        End If
    End Sub

    ''' <summary>
    ''' Shows the selected count and enables Next only when at least one item is selected, so Next
    ''' cannot leave a step with an empty selection.
    ''' </summary>
    Private Sub SetSelectedCount()
        Dim oSelectedLV As ListView, oLabelPanel As UC.DI_UCLabelPanelControl.DI5_LabelPanel

        Select Case meWizardType
            Case WizardType.Percent
                If miWizardCurrentStep = 1 Then
                    oSelectedLV = lv1_1_Selected
                    oLabelPanel = lbl1_1_SelectedCount
                ElseIf miWizardCurrentStep = 2 Then
                    oSelectedLV = lv1_2_Selected
                    oLabelPanel = lbl1_2_SelectedCount
                End If
            Case WizardType.HundredMinus : oSelectedLV = lv2_1_Selected : oLabelPanel = lbl2_1_SelectedCount
            Case WizardType.CompositeIndex : oSelectedLV = lv3_1_Selected : oLabelPanel = lbl3_1_SelectedCount
            Case WizardType.SubTotal : oSelectedLV = lv4_1_Selected : oLabelPanel = lbl4_1_SelectedCount
            Case WizardType.MultiFactor : oSelectedLV = lv5_1_Selected : oLabelPanel = lbl5_1_SelectedCount
        End Select

        If oSelectedLV.Items.Count > 0 Then
            SetLabelPanel(oLabelPanel, "SELECTED", oSelectedLV.Items.Count)
            DI5_NavBar.EnableButton(UC.DI_UCNavigationBarControl.DI5_NavigationBar.ButtonType.btnNext)
        Else
            SetLabelPanel(oLabelPanel, "SELECTED", 0)
            DI5_NavBar.DisableButton(UC.DI_UCNavigationBarControl.DI5_NavigationBar.ButtonType.btnNext)
        End If
    End Sub

#Region "Column Header Click"

    ''' <summary>
    ''' A header click on any of these lists sorts that list by the clicked column.
    ''' </summary>
    Private Sub ColumnHeaderClick(ByVal sender As Object, ByVal e As ColumnClickEventArgs) Handles lv1_2_Available.ColumnClick, lv1_2_Selected.ColumnClick, lv1_1_Available.ColumnClick, lv1_1_Selected.ColumnClick, lv2_1_Available.ColumnClick, lv2_1_Selected.ColumnClick, lv3_1_Available.ColumnClick, lv3_1_Selected.ColumnClick, lv4_1_Available.ColumnClick, lv4_1_Selected.ColumnClick, lv5_1_Available.ColumnClick, lv5_1_Selected.ColumnClick, lv6_1_Available.ColumnClick
        ApplyColumnSort(CType(sender, ListView), e.Column)
    End Sub

#End Region

#Region "Item Button Click"

    ''' <summary>
    ''' Double-clicking an available list and every select-highlighted button add the highlighted
    ''' items through AddSelectedListItem.
    ''' </summary>
    Private Sub btnSelectHighlighted_Click(ByVal sender As Object, ByVal e As EventArgs) Handles lv1_2_Available.DoubleClick, lv1_1_Available.DoubleClick, lv2_1_Available.DoubleClick, lv3_1_Available.DoubleClick, lv4_1_Available.DoubleClick, lv5_1_Available.DoubleClick, btn5_1_SelectHighlighted.Click, btn4_1_SelectHighlighted.Click, btn3_1_SelectHighlighted.Click, btn2_1_SelectHighlighted.Click, btn1_2_SelectHighlighted.Click, btn1_1_SelectHighlighted.Click
        AddSelectedListItem()
    End Sub

    ''' <summary>
    ''' Adds every available item whose tag is not yet selected, the same way for every wizard type,
    ''' then updates the selected count and the Next button.
    ''' </summary>
    Private Sub btnSelectAll_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btn5_1_SelectAll.Click, btn4_1_SelectAll.Click, btn3_1_SelectAll.Click, btn2_1_SelectAll.Click, btn1_2_SelectAll.Click, btn1_1_SelectAll.Click
        Dim oAvailableLV As ListView, oSelectedLV As ListView
        Dim oItem As ListViewItem

        Select Case meWizardType
            Case WizardType.Percent
                If miWizardCurrentStep = 1 Then
                    oAvailableLV = lv1_1_Available
                    oSelectedLV = lv1_1_Selected
                ElseIf miWizardCurrentStep = 2 Then
                    oAvailableLV = lv1_2_Available
                    oSelectedLV = lv1_2_Selected
                End If
            Case WizardType.HundredMinus
                oAvailableLV = lv2_1_Available
                oSelectedLV = lv2_1_Selected
            Case WizardType.CompositeIndex
                oAvailableLV = lv3_1_Available
                oSelectedLV = lv3_1_Selected
            Case WizardType.SubTotal
                oAvailableLV = lv4_1_Available
                oSelectedLV = lv4_1_Selected
            Case WizardType.MultiFactor
                oAvailableLV = lv5_1_Available
                oSelectedLV = lv5_1_Selected
        End Select

        For Each oItem In oAvailableLV.Items
            If meWizardType = WizardType.Percent And miWizardCurrentStep = 2 Then ' For String percent
                If Not miSelNId2.Contains(oItem.Tag.ToString()) Then
                    oSelectedLV.Items.Add(oItem.Clone())
                    miSelNId2.Add(oItem.Tag.ToString)
                End If
            Else
                If Not miSelNId.Contains(oItem.Tag.ToString()) Then
                    oSelectedLV.Items.Add(oItem.Clone())
                    miSelNId.Add(oItem.Tag.ToString)
                End If
            End If
        Next

        Call SetSelectedCount()
        oItem = Nothing
    End Sub

    Private Sub btnRemoveHighlighted_Click(ByVal sender As Object, ByVal e As EventArgs) Handles lv1_2_Selected.DoubleClick, lv1_1_Selected.DoubleClick, lv2_1_Selected.DoubleClick, lv3_1_Selected.DoubleClick, lv4_1_Selected.DoubleClick, lv5_1_Selected.DoubleClick, btn5_1_RemoveHighlighted.Click, btn4_1_RemoveHighlighted.Click, btn3_1_RemoveHighlighted.Click, btn2_1_RemoveHighlighted.Click, btn1_2_RemoveHighlighted.Click, btn1_1_RemoveHighlighted.Click
        RemoveSelectedListItem()
    End Sub

    ''' <summary>
    ''' Clears the stored tags of the current step, then its selected list, and updates the count
    ''' and the Next button.
    ''' </summary>
    Private Sub btnRemoveAll_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btn5_1_RemoveAll.Click, btn4_1_RemoveAll.Click, btn3_1_RemoveAll.Click, btn2_1_RemoveAll.Click, btn1_1_RemoveAll.Click, btn1_2_RemoveAll.Click
        If meWizardType = WizardType.Percent And miWizardCurrentStep = 2 Then ' For String percent
            miSelNId2.Clear()
        Else
            miSelNId.Clear()
        End If

        Select Case meWizardType
            Case WizardType.Percent
                If miWizardCurrentStep = 1 Then
                    lv1_1_Selected.Items.Clear()
                ElseIf miWizardCurrentStep = 2 Then
                    lv1_2_Selected.Items.Clear()
                End If
            Case WizardType.HundredMinus : lv2_1_Selected.Items.Clear()
            Case WizardType.CompositeIndex : lv3_1_Selected.Items.Clear()
            Case WizardType.SubTotal : lv4_1_Selected.Items.Clear()

            Case WizardType.MultiFactor : lv5_1_Selected.Items.Clear()

        End Select


        Call SetSelectedCount()
    End Sub

#End Region

#Region "Listview Drag N Drop"

    ''' <summary>
    ''' Starts a drag of the highlighted items of the available list.
    ''' </summary>
    Private Sub lv_Available_ItemDrag(ByVal sender As Object, ByVal e As ItemDragEventArgs) Handles lv1_1_Available.ItemDrag, lv1_2_Available.ItemDrag, lv2_1_Available.ItemDrag, lv3_1_Available.ItemDrag, lv4_1_Available.ItemDrag, lv5_1_Available.ItemDrag
        CType(sender, ListView).DoDragDrop(CType(sender, ListView).SelectedItems, DragDropEffects.All)
    End Sub

    ''' <summary>
    ''' Text data is copied when KeyState is 1 (left mouse button only) and moved under any other
    ''' key state. Any other data allows every effect.
    ''' </summary>
    Private Sub lv_Selected_DragEnter(ByVal sender As Object, ByVal e As DragEventArgs) Handles lv1_1_Selected.DragEnter, lv1_2_Selected.DragEnter, lv2_1_Selected.DragEnter, lv3_1_Selected.DragEnter, lv4_1_Selected.DragEnter, lv5_1_Selected.DragEnter
        If e.Data.GetDataPresent(DataFormats.Text) Then
            If e.KeyState = 1 Then
                e.Effect = DragDropEffects.Copy
            Else
                e.Effect = DragDropEffects.Move
            End If
        Else
            e.Effect = DragDropEffects.All
        End If
    End Sub

    ''' <summary>
    ''' The drop adds the available list's highlighted items through AddSelectedListItem rather than
    ''' reading the dragged data.
    ''' </summary>
    Private Sub lv_Selected_DragDrop(ByVal sender As Object, ByVal e As DragEventArgs) Handles lv1_1_Selected.DragDrop, lv1_2_Selected.DragDrop, lv2_1_Selected.DragDrop, lv3_1_Selected.DragDrop, lv4_1_Selected.DragDrop, lv5_1_Selected.DragDrop
        AddSelectedListItem()
    End Sub

#End Region

#Region "Listview KeyUp"

    ''' <summary>
    ''' Enter adds the highlighted items, and the A key highlights every item of the list.
    ''' </summary>
    Private Sub lv_Available_KeyUp(ByVal sender As Object, ByVal e As KeyEventArgs) Handles lv1_1_Available.KeyUp, lv1_2_Available.KeyUp, lv2_1_Available.KeyUp, lv3_1_Available.KeyUp, lv4_1_Available.KeyUp, lv5_1_Available.KeyUp
        Select Case e.KeyCode
            Case Keys.Enter : AddSelectedListItem()
            Case Keys.A
                With CType(sender, ListView)
                    For i As Integer = 0 To .Items.Count - 1
                        .Items(i).Selected = True
                    Next
                End With
        End Select
    End Sub

    ''' <summary>
    ''' Enter or Delete removes the highlighted items, and the A key highlights every item of the
    ''' list.
    ''' </summary>
    Private Sub lv_Selected_KeyUp(ByVal sender As Object, ByVal e As KeyEventArgs) Handles lv1_1_Selected.KeyUp, lv1_2_Selected.KeyUp, lv2_1_Selected.KeyUp, lv3_1_Selected.KeyUp, lv4_1_Selected.KeyUp, lv5_1_Selected.KeyUp
        Select Case e.KeyCode
            Case Keys.Enter, Keys.Delete : RemoveSelectedListItem()
            Case Keys.A
                With CType(sender, ListView)
                    For i As Integer = 0 To .Items.Count - 1
                        .Items(i).Selected = True
                    Next
                End With
        End Select
    End Sub

#End Region

End Class
