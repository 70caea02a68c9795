' Main MDI shell window: it turns top panel and bottom panel events into navigation between child
' pages, which are found by name among the MDI children. Most of its decisions read or change
' shared global state: the open connection and queries (goDIConnection, goDIQueries), the user's
' indicator, area, time and source selection in goUserPreference.UserSelection, and the
' wizard-mode flag. Context menus on the child pages' list views are enabled by item count, then
' pass their commands to the active child through late-bound calls. When geDXType is Comments, the
' window sends numeric window messages to a companion process at each page change and reacts to a
' fixed range of messages in WndProc. Load sets up both panels and the window layout before it
' posts the registration offer.
Imports System.ComponentModel
Imports System.Runtime.InteropServices
Imports GaltaRio.Lib.DI_LibBAL.Controls.TopPanelBAL
Imports GaltaRio.Lib.DI_LibBAL.UI.UserPreference
Imports GaltaRio.Lib.DI_LibBAL
Imports GaltaRio.Lib.DI_LibBAL.Utility
Imports GaltaRio.Lib.DI_LibDAL.UserSelection
Imports System.IO
Imports GaltaRio.Lib.DI_LibDAL
Imports GaltaRio.Lib.DI_LibDAL.Structures
Imports GaltaRio.UC.DI_UCMessageBoxControl
Imports GaltaRio.Lib.DI_LibBAL.Utility.DICommon

''' <summary>
''' Every child page is located by its Name, so a child whose Name differs from the literal strings
''' used here is never shown, refreshed or messaged.
''' </summary>
Public Class frmMain
    Inherits GaltaRio.UC.DI_UCRTLControl.RTLForm

    ''' <summary>
    ''' Win32 SendMessage, used only by SendMessageToDXNotes to deliver a notes code as the message
    ''' number. Auto lets the runtime choose the ANSI or Unicode entry point, and the call blocks
    ''' until the target window has processed the message.
    ''' </summary>
    Declare Auto Function SendMessage Lib "User32.dll" ( _
                                    ByVal hWnd As IntPtr, _
                                    <MarshalAs(UnmanagedType.U4)> ByVal Msg As Integer, _
                                    ByVal wParam As Int32, _
                                    ByVal lParam As Int32) As IntPtr
    Dim mbMinimized As Boolean = False

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Both panels are loaded from the global folders and preference objects before resetForm runs,
    ''' because resetForm and the later registration offer both expect a fully built window.
    ''' </summary>
    Private Sub frmMain_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim sAutoCompleteFile As String
        sAutoCompleteFile = Path.Combine(gsFldrSystem, "AutoComplete.xml")

        TopPanelControl.LoadTopPanelControl(goDIConnection, goDIQueries, goUserPreference, gsFldrAdaptaionImages, gsFldrData, sAutoCompleteFile)

        ' Code for modularity
        BottomPanelControl.LoadBottomPanelControl(gsFldrAdaptaionImages, goAdaptation)

        ' If giDX_FrmWidth is still 0 at this point, resetForm only computes its widths and leaves
        ' the window as it is, because its docking branch requires a positive width.
        resetForm()
        ' Lets pending paint and layout messages run before the deferred registration call is
        ' queued.
        Application.DoEvents()


        ' The offer waits for the message loop, so the window is shown and maximised behind it.
        Me.BeginInvoke(New MethodInvoker(Sub() ProcessWorldwideRegistration(True)))

    End Sub

    Private Sub frmMain_Closing(ByVal sender As Object, ByVal e As CancelEventArgs) Handles MyBase.Closing
        ' Only OK goes ahead with the exit. Any other answer cancels the close and keeps the
        ' window open. When ExitApplication has already run (its Application.Exit closes this
        ' window too) there is nothing left to confirm.
        If bExitApplication OrElse (GaltaRio.UC.DI_UCMessageBoxControl.MessageBoxControl.ShowMsg(DIMessage.DIConfirmCloseApp _
         , Msg_IconType.Question, Msg_ButtonType.CancelOK) = Msg_Buttons.DIOK) Then
            ExitApplication()
        Else
            e.Cancel = True
        End If
    End Sub

    ''' <summary>
    ''' Only the active child is re-docked here; any other child gets DockStyle.Fill again when
    ''' ShowThisChildForm brings it forward. SuspendLayout and ResumeLayout make the dock change lay
    ''' out in a single pass.
    ''' </summary>
    Private Sub frmMain_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize

        Dim frmActive As Form = Me.ActiveMdiChild

        If Not (frmActive Is Nothing) Then
            frmActive.SuspendLayout()
            frmActive.Dock = DockStyle.Fill
            frmActive.ResumeLayout()
        End If
    End Sub

    ''' <summary>
    ''' The size is recorded only while giDX_FrmWidth is 0, so the first activation fixes the width
    ''' and height and later activations never overwrite them.
    ''' </summary>
    Private Sub frmMain_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Activated
        If giDX_FrmWidth = 0 Then
            giDX_FrmWidth = goFrmMain.Width
            giDX_FrmHeight = goFrmMain.Height
        End If
    End Sub

    ''' <summary>
    ''' Menus opened over anything other than a ListView return at once, and the items keep whatever
    ''' enabled state they had before.
    ''' </summary>
    Private Sub mnu_CtxAvl_Popup(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnu_CtxAvl.Popup

        ' Do not show context menu if no item is there in ListView

        Dim SourceControl As Object = CType(sender, ContextMenu).SourceControl
        If Not (TypeOf (SourceControl) Is ListView) Then
            Return
        End If

        If (
            CType(SourceControl, System.Windows.Forms.ListView).Items.Count() = 0
           ) Then
            For Each i As MenuItem In mnu_CtxAvl.MenuItems
                i.Enabled = False
            Next
        Else
            For Each i As MenuItem In mnu_CtxAvl.MenuItems
                i.Enabled = True
            Next
        End If

        ' This must run after the enable loop, because the loop would otherwise switch the
        ' information item back on for the time page.
        DisableMenuOptions(sender)
        ' The match ignores case. The recommended item appears only over the list named
        ' lstsourceavl and is hidden for every other list.
        If CType(sender, ContextMenu).SourceControl.Name.ToLower = "lstsourceavl" Then
            mnuSelectRecommended.Visible = True
        Else
            mnuSelectRecommended.Visible = False
        End If

    End Sub

    ''' <summary>
    ''' The action is chosen by the clicked item's Index in its parent menu, not by which handler
    ''' field fired, so reordering the menu's items changes which action runs. frm is typed Object,
    ''' so Add_All, Add_Highlighted, ShowInformation and ShowCount are resolved on the active child
    ''' at run time, and a child without the member throws MissingMemberException.
    ''' </summary>
    Private Sub ContextMenu_AvlList_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnu_CtxSelHighlighted.Click, mnu_CtxSelectAll.Click, mnu_CtxAvlInfo.Click
        ' Parent is the menu that holds the item; its SourceControl is the control the menu was
        ' opened over.
        Dim SourceControl As Object = CType(DirectCast(sender, MenuItem).Parent(), ContextMenu).SourceControl
        If Not (TypeOf (SourceControl) Is ListView) Then
            Return
        End If

        Dim oListView As ListView = CType(SourceControl, ListView)
        Dim frm As Object = goFrmMain.ActiveMdiChild


        Select Case CType(sender, MenuItem).Index
            Case 0
                frm.Add_All(Nothing, Nothing)
            Case 1
                frm.Add_Highlighted(Nothing, Nothing)
            Case 2
            Case 4
                frm.ShowInformation()
            Case 5
                ' The count text comes from the active form's ShowCount(True), not from the list
                ' view's own item count.
                MessageBoxControl.ShowMsg(frm.ShowCount(True), Msg_IconType.Information, Msg_ButtonType.OK, False)
        End Select

    End Sub
    ''' <summary>
    ''' Unlike the available list's popup, a source that is not a ListView does not return early
    ''' here: the enable loops are skipped, but DisableMenuOptions still runs.
    ''' </summary>
    Private Sub mnu_CtxSel_Popup(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnu_CtxSel.Popup
        ' Do not show context menu if no Item is there in ListView
        Dim SourceControl As Object = CType(sender, ContextMenu).SourceControl()
        If TypeOf (SourceControl) Is ListView Then
            If (
                CType(SourceControl, System.Windows.Forms.ListView).Items.Count() = 0
               ) Then
                For Each i As MenuItem In mnu_CtxSel.MenuItems
                    i.Enabled = False
                Next
            Else
                For Each i As MenuItem In mnu_CtxSel.MenuItems
                    i.Enabled = True
                Next
            End If
        End If
        DisableMenuOptions(sender)


    End Sub

    ''' <summary>
    ''' The same index dispatch applies: 0 calls RemoveFromSelected(False), 1 calls
    ''' RemoveFromSelected(True), 3 shows information and 4 shows a count.
    ''' </summary>
    Private Sub ContextMenu_SelList_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnu_CtxSelInfo.Click, mnu_CtxClearHighlighted.Click, mnu_CtxClearAll.Click

        Dim SourceControl As Object = CType(DirectCast(sender, MenuItem).Parent(), ContextMenu).SourceControl
        If Not (TypeOf (SourceControl) Is ListView) Then
            Return
        End If

        Dim oListView As ListView = CType(SourceControl, ListView)
        Dim frm As Object = goFrmMain.ActiveMdiChild
        Select Case CType(sender, MenuItem).Index
            Case 0
                ' Change done because User required a functionality to remove all the element specified in dimmed gray color even if the Selection Element form is closed

                frm.RemoveFromSelected(False)
            Case 1
                frm.RemoveFromSelected(True)
            Case 2
            Case 3
                frm.ShowInformation()
            Case 4
                ' The count shown here is read straight from the list view that opened the menu.
                MessageBoxControl.ShowMsg(oListView.Items.Count, Msg_IconType.Information, Msg_ButtonType.OK, False)
        End Select
    End Sub

    ''' <summary>
    ''' Acts only when no connection or no query object is present: the database button is selected,
    ''' the open dialog is shown, and the top panel is updated only if both objects exist
    ''' afterwards.
    ''' </summary>
    Friend Sub OpenDatabaseWindow()
        If IsNothing(goDIConnection) OrElse IsNothing(goDIQueries) Then
            TopPanelControl.SelectedButtonType = ButtonType.Database
            ShowOpenDatabase()
            If Not (IsNothing(goDIConnection)) And Not (IsNothing(goDIQueries)) Then
                TopPanelControl.UpdateDBConnectionDetails(goDIConnection, goDIQueries)
            End If
            Me.Cursor = Cursors.Default
        Else
        End If
    End Sub

    ''' <summary>
    ''' Any button except Database first makes sure a database is open, then maps to a page name. If
    ''' there is still no connection afterwards, the page is forced to frmHome, and navigation
    ''' happens only when the target differs from the active child.
    ''' </summary>
    Private Sub TopPanelControl_ButtonClicked(ByVal clickedButtonType As GaltaRio.Lib.DI_LibBAL.Controls.TopPanelBAL.ButtonType) Handles TopPanelControl.ButtonClicked

        Dim sPageName As String = String.Empty
        If clickedButtonType <> ButtonType.Database Then
            OpenDatabaseWindow()
        End If
        Select Case clickedButtonType
            Case ButtonType.Database
                sPageName = "frmHome"
                ' Going back to Database from wizard mode restores the top panel buttons and
                ' refills all four lists before the flag is cleared.
                If gbDIWizardMode Then
                    goFrmMain.ShowTopPanel()
                    RefillIndicatorAreaTimeSource(True, True, True, True)
                End If
                gbDIWizardMode = False
            Case ButtonType.Indicators
                sPageName = "frmIndicator"
            Case ButtonType.Area
                sPageName = "frmArea"
            Case ButtonType.Time
                sPageName = "frmTime"
            Case ButtonType.Source
                sPageName = "frmSource"
            Case ButtonType.DataView
                gbDIWizardMode = False
                Dim oUserSelection As GaltaRio.Lib.DI_LibDAL.UserSelection.UserSelection = goUserPreference.UserSelection
                ' The data view is refused only when all four selections are empty; the user is
                ' then sent to the indicator page instead.
                If String.IsNullOrEmpty(oUserSelection.IndicatorNIds) _
                        And (String.IsNullOrEmpty(oUserSelection.AreaNIds)) _
                        And (String.IsNullOrEmpty(oUserSelection.TimePeriodNIds)) _
                        And (String.IsNullOrEmpty(oUserSelection.SourceNIds)) Then
                    sPageName = "frmIndicator"
                    MessageBoxControl.ShowMsg(DIMessage.DISelectAtleastOneIndicatorAreaTimePeriod, Msg_IconType.Information, Msg_ButtonType.OK, True)
                    TopPanelControl.SelectedButtonType = ButtonType.Indicators

                Else
                    ' Example: indicators "1,2", areas "" and time "5" pass the all-empty test
                    ' above, but the empty area list triggers this prompt. On Cancel the method
                    ' exits before any navigation; on OK it goes on to frmData. Source is not part
                    ' of this check.
                    If goFrmMain.ActiveMdiChild.Name.ToLower <> "frmdata" Then
                        ' Leaving another page for the data view asks for confirmation when
                        ' indicator, area or time is empty. On Cancel the top panel is set back
                        ' to the current page and nothing else changes.
                        If (String.IsNullOrEmpty(oUserSelection.IndicatorNIds) OrElse String.IsNullOrEmpty(oUserSelection.AreaNIds) OrElse String.IsNullOrEmpty(oUserSelection.TimePeriodNIds)) Then
                            If (MessageBoxControl.ShowMsg(DIMessage.DISelectAtleastOneIndicatorAreaTimePeriodChangeView, Msg_IconType.Question, Msg_ButtonType.CancelOK, True) = Msg_Buttons.CANCEL) Then
                                Select Case goFrmMain.ActiveMdiChild.Name.ToLower
                                    Case "frmHome".ToLower
                                        TopPanelControl.SelectedButtonType = ButtonType.Database
                                    Case "frmIndicator".ToLower
                                        TopPanelControl.SelectedButtonType = ButtonType.Indicators
                                    Case "frmArea".ToLower
                                        TopPanelControl.SelectedButtonType = ButtonType.Area
                                    Case "frmTime".ToLower
                                        TopPanelControl.SelectedButtonType = ButtonType.Time
                                    Case "frmSource".ToLower
                                        TopPanelControl.SelectedButtonType = ButtonType.Source
                                End Select
                                Exit Sub
                            End If
                        End If
                    End If
                    ' Clearing the filters here as well as in ShowThisChildForm means a changed
                    ' selection never reaches the data page with filters from the earlier
                    ' selection.
                    If goUserPreference.UserSelection.UserSelectionChanged Then
                        goUserPreference.UserSelection.DataViewFilters.Reset()
                    End If

                    sPageName = "frmData"
                End If
                ' Only the local reference is cleared; the selection object itself stays in
                ' goUserPreference.
                oUserSelection = Nothing
            Case ButtonType.Gallery
                sPageName = "frmGallery"
            Case ButtonType.Reports
                sPageName = "frmReports"
        End Select

        If IsNothing(goDIConnection) OrElse IsNothing(goDIQueries) Then
            sPageName = "frmHome"
        End If

        ' Both names are compared in lower case. When the button points to the page already on
        ' screen, nothing is reloaded or re-queried.
        If (goFrmMain.ActiveMdiChild.Name.ToLower = sPageName.ToLower) Then
            'Do nothing
        Else
            ShowRequiredPage(sPageName)
        End If
    End Sub

    ''' <summary>
    ''' Empty info or an empty name ends the handler before the wait cursor is set. databaseInfo is
    ''' split on the literal "{[]}" token: for example, "1{[]}X" gives the parts "1" and "X", and X
    ''' is passed to ChangeDatabase as the offline database.
    ''' </summary>
    Private Sub TopPanelControl_DatabaseSelected(ByVal databaseInfo As String, ByVal databaseName As String) Handles TopPanelControl.DatabaseSelected
        'databaseInfo = Local/Offline->1{[]}<lv of goUserPreference.Database.RecentDatabaseDetails>
        'databaseInfo = Local/Offline->1{[]}<no of item in goUserPreference.Database.SelectedConnectionDetail.RecentDatabaseDetails>, to convert in online db
        'online: databaseInfo = Online{[]}<lv of goUserPreference.Database.OnlineDatabaseDetails >{[]}<lv of the connection's database selected from Online database window>

        If (String.IsNullOrEmpty(databaseInfo) OrElse String.IsNullOrEmpty(databaseName)) Then Return
        Me.Cursor = Cursors.WaitCursor

        Dim oDBInfo As String() = GaltaRio.Lib.DI_LibBAL.Utility.DICommon.SplitString(databaseInfo, "{[]}")
        Dim sOnlineConnection As String = String.Empty

        If (Not IsNothing(goUserPreference.Database.SelectedConnectionDetail)) Then
            ' The first part is a String compared with numbers, so VB converts it to a number; a
            ' non-numeric first part would throw InvalidCastException.
            If (oDBInfo(0) = 1 Or oDBInfo(0) = 5) Then ' If "Recent" DB is selected
                ChangeDatabase(DBLocation.offline, oDBInfo(1), "", "")
                ' ChangeDatabase reports a refused conversion or an invalid file through these
                ' globals. The handler then restores the cursor, clears only the cancel flag and
                ' skips the top panel update.
                If (gbUserCancelToConvertDB = True Or gbIsInvalidDBSelected = True) Then
                    Me.Cursor = Cursors.Default
                    gbUserCancelToConvertDB = False
                    Exit Sub
                End If
            Else
                ' The second part is an index into OnlineDatabaseDetails that supplies the
                ' connection string, and the third part names the database on that connection.
                sOnlineConnection = goUserPreference.Database.OnlineDatabaseDetails(CInt(oDBInfo(1))).Connection
                ChangeDatabase(DBLocation.online, databaseName, sOnlineConnection, oDBInfo(2))
            End If
        Else
            ' With no selected connection detail, only a three-part value is treated as online.
            ' Anything else is joined to gsFldrData by plain concatenation, so that folder value
            ' has to end with a path separator for the path to be valid.
            If (oDBInfo.Length = 3) Then
                sOnlineConnection = goUserPreference.Database.OnlineDatabaseDetails(CInt(oDBInfo(1))).Connection
                ChangeDatabase(DBLocation.online, databaseName, sOnlineConnection, oDBInfo(2))
            Else
                ' This code comes in picture when more db info are selected through More Clicked
                ChangeDatabase(DBLocation.offline, gsFldrData & databaseName, "", "")
            End If
        End If

        ' The panel is refreshed only when both the connection and the queries exist after the
        ' change.
        If Not (IsNothing(goDIConnection)) And Not (IsNothing(goDIQueries)) Then
            TopPanelControl.UpdateDBConnectionDetails(goDIConnection, goDIQueries)
        End If
        Me.Refresh()
        Me.Cursor = Cursors.Default

    End Sub

    ''' <summary>
    ''' A search needs an open database and at least one of indicator, area or time; a source list
    ''' on its own is rejected with the same message.
    ''' </summary>
    Private Sub TopPanelControl_FreeTextSearchChanged(ByVal indicatorNIds As String, ByVal areaNIds As String, ByVal timePeriodNIds As String, ByVal sourceNIds As String) Handles TopPanelControl.FreeTextSearchChanged
        If IsNothing(goDIConnection) OrElse IsNothing(goDIQueries) Then
            TopPanelControl.SelectedButtonType = ButtonType.Database
            ShowOpenDatabase()
            Exit Sub
        End If

        If String.IsNullOrEmpty(indicatorNIds) And String.IsNullOrEmpty(areaNIds) And String.IsNullOrEmpty(timePeriodNIds) Then
            MessageBoxControl.ShowMsg(DIMessage.DIMsgSelectDBBothIdTime, Msg_IconType.Information, Msg_ButtonType.OK, True)
            Exit Sub
        End If

        Me.Cursor = Cursors.WaitCursor

        ' All four selections are replaced, including source, so a search clears any earlier
        ' selection the user made on the list pages.
        goUserPreference.UserSelection.IndicatorNIds = indicatorNIds
        goUserPreference.UserSelection.AreaNIds = areaNIds
        goUserPreference.UserSelection.TimePeriodNIds = timePeriodNIds
        goUserPreference.UserSelection.SourceNIds = sourceNIds

        goUserPreference.UserSelection.DataViewFilters.Reset()
        RefillIndicatorAreaTimeSource(True, True, True, True)
        ' The flag is set before navigation so that ShowThisChildForm resets the filters and asks
        ' frmData for a new view, even if that page is already loaded.
        goUserPreference.UserSelection.UserSelectionChanged = True
        gbResetPivotColumn = True
        goFrmMain.ShowRequiredPage("frmData")
        Me.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' The open dialog is shown whether or not a database is already open; afterwards only the
    ''' connection is checked before the panel is updated.
    ''' </summary>
    Private Sub TopPanelControl_MoreClicked() Handles TopPanelControl.MoreClicked

        ShowOpenDatabase()

        If Not IsNothing(goDIConnection) Then
            TopPanelControl.UpdateDBConnectionDetails(goDIConnection, goDIQueries)
        End If
    End Sub

    ''' <summary>
    ''' A lookup that throws is ignored and leaves oButton as Nothing, so an unknown ID does
    ''' nothing.
    ''' </summary>
    Private Sub BottomPanelControl_ButtonClicked(ByVal buttonId As String) Handles BottomPanelControl.ButtonClicked
        Dim oButton As GaltaRio.Lib.DI_LibBAL.UI.UserPreference.Adaptation.BottomPanelButton = Nothing
        Try
            oButton = goAdaptation.BottomPanel.Buttons.Item("ID", buttonId)
        Catch ex As Exception
        End Try

        If Not IsNothing(oButton) Then
            Select Case oButton.Action
                Case GaltaRio.Lib.DI_LibBAL.UI.UserPreference.Adaptation.BottomPanelButton.ActionType.Application
                    ' Application paths are resolved against the startup folder and run only if
                    ' the file exists there.
                    If Not (String.IsNullOrEmpty(oButton.ActionInfo)) AndAlso IO.File.Exists(IO.Path.Combine(Application.StartupPath, oButton.ActionInfo)) Then
                        RunApplication(IO.Path.Combine(Application.StartupPath, oButton.ActionInfo))
                    End If

                Case GaltaRio.Lib.DI_LibBAL.UI.UserPreference.Adaptation.BottomPanelButton.ActionType.File

                    If Not String.IsNullOrEmpty(oButton.ActionInfo) Then
                        Dim actionPath As String = oButton.ActionInfo
                        If Not IsNothing(actionPath) AndAlso actionPath <> "" Then
                            If (actionPath.StartsWith("file://")) Then
                                RunApplication(IO.Path.Combine(gsFldrAdaptation, actionPath.Substring("file://".Length)))
                            Else
                                RunApplication(actionPath)
                            End If
                        End If
                    End If

                Case GaltaRio.Lib.DI_LibBAL.UI.UserPreference.Adaptation.BottomPanelButton.ActionType.Inbuilt
                    ' Inbuilt actions compare the button ID without regard to case; an ID matching
                    ' none of the three does nothing.
                    If (String.Compare(oButton.ID, "diAbout", True) = 0) Then
                        Dim ofrmAbout As New frmAbout()
                        ofrmAbout.ShowDialog()
                        ofrmAbout.Dispose()
                        ofrmAbout = Nothing
                    ElseIf (String.Compare(oButton.ID, "diSettings", True) = 0) Then
                        Dim ofrmProperties As Form = New frmProperties()
                        ofrmProperties.ShowDialog()
                    ElseIf (String.Compare(oButton.ID, "diDataWizard", True) = 0) Then
                        ShowDataWizard()
                    End If
            End Select
        End If
    End Sub

    ''' <summary>
    ''' Activating the form only reapplies the language texts, with mirroring allowed.
    ''' </summary>
    Public Sub ActivateForm()
        ApplyLanguageSettings()
    End Sub

    ' Discrption: SetUI text by User Choise language
    Public Sub ApplyLanguageSettings(Optional ByVal ApplyMirroring As Boolean = True)
        ' Mirroring can only be switched on here: once Mirrored is set, a later left-to-right
        ' language does not undo it, and passing ApplyMirroring as False skips the step entirely.
        ' Menu texts are then read from the language table by key.
        gbRTL = DILanguage.IsRTL
        ' A VB True converts to -1, so -gbRTL gives 1 for right-to-left and 0 otherwise, and Abs
        ' keeps that as 1 or 0.
        Dim iNegative As Integer = Math.Abs(-gbRTL) 'Convert boolean to integer
        TopPanelControl.ApplyLanguageSettings()
        If DILanguage.IsRTL AndAlso ApplyMirroring Then
            If Not Mirrored Then
                Mirrored = DILanguage.IsRTL
            End If
        End If

        mnuSelectRecommended.Text = DILanguage.GetLanguageString("SELECTRECOMMENDED")
        mnu_CtxAvlInfo.Text = DILanguage.GetLanguageString("INFORMATION")
        mnu_CtxSelInfo.Text = DILanguage.GetLanguageString("INFORMATION")
        mnu_CtxClearAll.Text = DILanguage.GetLanguageString("REMOVEALL")
        mnu_CtxSelectAll.Text = DILanguage.GetLanguageString("SELECTALL")
        mnu_CtxClearHighlighted.Text = DILanguage.GetLanguageString("REMOVEHIGHLIGHTED")
        mnu_CtxSelHighlighted.Text = DILanguage.GetLanguageString("SELECTHIGHLIGHTED")
    End Sub

    ''' <summary>
    ''' Gallery and reports go to their own routines before the wait cursor is set. Any other page
    ''' is shown directly if loaded, or preloaded first; then the matching top panel button is
    ''' selected and, in Comments mode, the notes process is told about the change. A name matching
    ''' no case only toggles the cursor.
    ''' </summary>
    Friend Sub ShowRequiredPage(ByVal sPageName As String)

        If sPageName.ToLower = "frmgallery".ToLower Then
            ShowGallery()
            Exit Sub
        ElseIf sPageName.ToLower = "frmReports".ToLower Then
            ShowReports()
            Exit Sub
        End If
        Me.Cursor = Cursors.WaitCursor

        Select Case sPageName.ToLower
            Case "frmHome".ToLower
                ' Judging from the calls in this method, PreloadForms' six flags pick the home,
                ' indicator, time, area, data and source pages, in that order.
                If IsFormLoaded("frmHome") Then
                    ShowThisChildForm("frmHome")
                Else
                    PreloadForms(True, False, False, False, False, False)
                    ShowThisChildForm("frmHome")
                End If
                TopPanelControl.SelectedButtonType = ButtonType.Database
                If geDXType = DXType.Comments Then
                    SendMessageToDXNotes(NOTES_TYPE.NOTDATA_VIEW)
                End If

            Case "frmIndicator".ToLower
                ' A loaded page is shown directly only outside wizard mode. In wizard mode the
                ' lists are refilled first, so the page reflects the selection the wizard built,
                ' and the mode is then cleared.
                If IsFormLoaded("frmIndicator") AndAlso (gbDIWizardMode = False) Then
                    ShowThisChildForm("frmIndicator")
                Else
                    If gbDIWizardMode Then
                        RefillIndicatorAreaTimeSource(True, True, True, True)
                        gbDIWizardMode = False
                        ShowThisChildForm("frmIndicator")
                    Else
                        PreloadForms(False, True, False, False, False, False)
                        ShowThisChildForm("frmIndicator")
                    End If
                End If
                TopPanelControl.SelectedButtonType = ButtonType.Indicators
                If geDXType = DXType.Comments Then
                    SendMessageToDXNotes(NOTES_TYPE.NOTDATA_VIEW)
                End If

            Case "frmArea".ToLower
                If IsFormLoaded("frmArea") AndAlso (gbDIWizardMode = False) Then
                    ShowThisChildForm("frmArea")
                Else
                    ' Here the inner branch tests IsFormLoaded instead of the wizard flag: the
                    ' refill path runs when the page is loaded and wizard mode is on, and an
                    ' unloaded page is preloaded whatever the flag.
                    If IsFormLoaded("frmArea") Then
                        RefillIndicatorAreaTimeSource(True, True, True, True)
                        gbDIWizardMode = False
                        ShowThisChildForm("frmArea")
                    Else
                        PreloadForms(False, False, False, True, False, False)
                        ShowThisChildForm("frmArea")
                    End If
                End If
                TopPanelControl.SelectedButtonType = ButtonType.Area
                If geDXType = DXType.Comments Then
                    SendMessageToDXNotes(NOTES_TYPE.NOTDATA_VIEW)
                End If

            Case "frmTime".ToLower
                If IsFormLoaded("frmTime") AndAlso (gbDIWizardMode = False) Then
                    ShowThisChildForm("frmTime")
                Else
                    If gbDIWizardMode Then
                        RefillIndicatorAreaTimeSource(True, True, True, True)
                        gbDIWizardMode = False
                        ShowThisChildForm("frmTime")
                    Else
                        PreloadForms(False, False, True, False, False, False)
                        ShowThisChildForm("frmTime")
                    End If
                End If
                TopPanelControl.SelectedButtonType = ButtonType.Time
                If geDXType = DXType.Comments Then
                    SendMessageToDXNotes(NOTES_TYPE.NOTDATA_VIEW)
                End If
            Case "frmSource".ToLower
                If IsFormLoaded("frmSource") AndAlso (gbDIWizardMode = False) Then
                    ShowThisChildForm("frmSource")
                Else
                    If gbDIWizardMode Then
                        RefillIndicatorAreaTimeSource(True, True, True, True)
                        gbDIWizardMode = False
                        ShowThisChildForm("frmSource")
                    Else
                        PreloadForms(False, False, False, False, False, True)
                        ShowThisChildForm("frmSource")
                    End If
                End If
                TopPanelControl.SelectedButtonType = ButtonType.Source
                If geDXType = DXType.Comments Then
                    SendMessageToDXNotes(NOTES_TYPE.NOTDATA_VIEW)
                End If
            Case "frmData".ToLower
                If IsFormLoaded("frmData") Then
                    ShowThisChildForm("frmData")
                Else
                    ' On the first load the selection is marked as changed, so ShowThisChildForm
                    ' clears the filters and builds a new data view straight away.
                    PreloadForms(False, False, False, False, True, False)
                    goUserPreference.UserSelection.UserSelectionChanged = True
                    ShowThisChildForm("frmData")
                End If
                ' In Comments mode the data page sends two notices, DATA_VIEWSTART before the top
                ' panel button changes and DATA_VIEW after it.
                If geDXType = DXType.Comments Then
                    SendMessageToDXNotes(NOTES_TYPE.DATA_VIEWSTART)
                End If
                TopPanelControl.SelectedButtonType = ButtonType.DataView
                If geDXType = DXType.Comments Then
                    SendMessageToDXNotes(NOTES_TYPE.DATA_VIEW)
                End If

        End Select

        Me.Cursor = Cursors.Default


    End Sub

    ''' <summary>
    ''' The match is exact and case-sensitive, unlike the lower-case comparisons in the navigation
    ''' code.
    ''' </summary>
    Private Function IsFormLoaded(ByVal sFrmName As String) As Boolean
        IsFormLoaded = False
        Dim sf As Form
        For Each sf In goFrmMain.MdiChildren
            If sf.Name = sFrmName Then
                IsFormLoaded = True
                Exit For
            End If
        Next
    End Function

    ''' <summary>
    ''' Only the first child with the given name is docked, brought forward and shown; an unknown
    ''' name does nothing. For frmData a set UserSelectionChanged flag clears the filters and
    ''' requests new data, and this method does not clear the flag itself.
    ''' </summary>
    Private Sub ShowThisChildForm(ByVal sFrmName As String)
        Dim sf As Form
        For Each sf In goFrmMain.MdiChildren
            If sf.Name = sFrmName Then

                sf.Dock = DockStyle.Fill
                If sf.Name = "frmData" Then
                    If goUserPreference.UserSelection.UserSelectionChanged = True Then
                        goUserPreference.UserSelection.DataViewFilters.Reset()
                        CType(sf, frmData).ChangeView(frmData.GetDataAction.NewData)
                    End If
                End If
                sf.BringToFront()
                sf.Show()
                Exit For
            End If
        Next
    End Sub

    ''' <summary>
    ''' The form is found from the control that opened the menu. Only frmTime, matched
    ''' case-sensitively, turns off both information items; other forms keep the states the popup
    ''' loop set.
    ''' </summary>
    Private Sub DisableMenuOptions(ByVal sender As Object)
        Dim oFrm As Form = CType(sender, ContextMenu).SourceControl.FindForm()
        Dim sFrmName As String = oFrm.Name
        Select Case sFrmName
            Case "frmTime"
                mnu_CtxAvlInfo.Enabled = False
                mnu_CtxSelInfo.Enabled = False
        End Select
    End Sub

    ''' <summary>
    ''' Example: with giDX_FrmWidth 1000 on a monitor wider than 1024, 1000 * 4 / 10 is 400 and
    ''' iWidth becomes 600; on a narrower monitor it becomes 700. The division is floating-point,
    ''' and the assignment rounds the result to an Integer.
    ''' </summary>
    Private Sub resetForm()
        Dim iWidth As Integer
        Dim sSize As Drawing.Size
        sSize = SystemInformation.PrimaryMonitorSize
        If sSize.Width > 1024 Then
            iWidth = giDX_FrmWidth * 4 / 10
        Else
            iWidth = giDX_FrmWidth * 3 / 10
        End If
        iWidth = giDX_FrmWidth - iWidth

        ' The window is arranged only when docking is on, the type is Comments and a width has
        ' been recorded.
        If (gbDX_DockWindow = True) Then
            If (geDXType = DXType.Comments) Then
                If (giDX_FrmWidth > 0) Then
                    Dim oProcesses() As Process = Process.GetProcessesByName(Process.GetCurrentProcess().ProcessName)
                    ' The first process sharing this executable's name is placed relative to this
                    ' form's handle, at twice the recorded width and half the recorded height; for
                    ' example, 800 by 600 gives 1600 by 300.
                    Win32Functions.SetWindowPos(oProcesses(0).MainWindowHandle, Me.Handle, 0, 0, giDX_FrmWidth * 2, giDX_FrmHeight / 2, 36)
                    ' The border is fixed and the control box removed, so the user cannot resize,
                    ' minimise, maximise or close the docked window from its title bar.
                    Me.FormBorderStyle = Windows.Forms.FormBorderStyle.FixedSingle
                    Me.MinimizeBox = False
                    Me.MaximizeBox = False
                    Me.ControlBox = False
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Public entry points that let other forms send the DATA_NID and CLEAR_FILTER notices.
    ''' </summary>
    Public Sub SendDataNidMessage()

        SendMessageToDXNotes(NOTES_TYPE.DATA_NID)


    End Sub

    Public Sub SendClearFilterMessage()

        SendMessageToDXNotes(NOTES_TYPE.CLEAR_FILTER)


    End Sub


    ''' <summary>
    ''' The enum value is used directly as the window message number. Every process with the given
    ''' name, except this one, gets the message at its main window, and each send waits for that
    ''' window to finish handling it.
    ''' </summary>
    Private Sub SendMessageToDXNotes(ByVal eMsgType As NOTES_TYPE)

        Dim iMsgCode As Integer = CType(eMsgType, Integer)
        Dim oCurrentProcess As Process = System.Diagnostics.Process.GetCurrentProcess()
        Dim oProcessesByName As Process() = Process.GetProcessesByName("DX Comments")
        If oProcessesByName.Length >= 1 Then
            For Each p As Process In oProcessesByName
                If Not (p.Id = oCurrentProcess.Id) Then
                    SendMessage(p.MainWindowHandle, iMsgCode, IntPtr.Zero, IntPtr.Zero)
                End If
            Next
        Else
            ' In Comments mode, every page change made with no companion process running shows
            ' this box.
            MessageBox.Show("No other running applications found.")
        End If
    End Sub

    ''' <summary>
    ''' Only in Comments mode, and only for message numbers 41251 to 41261, is any action taken;
    ''' within that range only 41253, 41256, 41260 and 41261 do something. Every message, handled or
    ''' not, still reaches the base WndProc afterwards.
    ''' </summary>
    Protected Overrides Sub WndProc(ByRef message As System.Windows.Forms.Message)

        If (geDXType = DXType.Comments) Then

            If message.Msg >= 41251 And message.Msg <= 41261 Then

                If message.Msg = 41253 Then

                    ' The flag changes before SetCommentsFilter runs on each data page; 41260
                    ' follows the same steps with the flag set to True.
                    gbNotesInserted = False
                    For i As Integer = 0 To goFrmMain.MdiChildren.Length - 1
                        If goFrmMain.MdiChildren(i).Name = "frmData" Then
                            CType(goFrmMain.MdiChildren(i), frmData).SetCommentsFilter()
                        End If
                    Next

                ElseIf message.Msg = 41260 Then

                    gbNotesInserted = True
                    For i As Integer = 0 To goFrmMain.MdiChildren.Length - 1
                        If goFrmMain.MdiChildren(i).Name = "frmData" Then
                            CType(goFrmMain.MdiChildren(i), frmData).SetCommentsFilter()
                        End If
                    Next

                ElseIf message.Msg = 41261 Then

                    ' Every child named frmData is reset to its original data view.
                    For i As Integer = 0 To goFrmMain.MdiChildren.Length - 1
                        If goFrmMain.MdiChildren(i).Name = "frmData" Then
                            CType(goFrmMain.MdiChildren(i), frmData).ResetOriginalDataView()
                        End If
                    Next

                ElseIf message.Msg = 41256 Then
                    ' The companion process can close this application by sending this message.
                    ExitApplication()

                End If


            End If

        End If
        MyBase.WndProc(message)
    End Sub

    ''' <summary>
    ''' The top panel stays visible; only its buttons are disabled, and ShowTopPanel, called when
    ''' leaving wizard mode, enables them again.
    ''' </summary>
    Public Sub HideTopPanel()
        TopPanelControl.ButtonEnabled = False
    End Sub

    Public Sub ShowTopPanel()
        TopPanelControl.ButtonEnabled = True
    End Sub

End Class
