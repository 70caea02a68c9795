' Runs the indicator page: a tree selection control for choosing indicators, a bar of seven
' classification link labels, and a toolbar for opening databases, importing, exporting and
' searching. The tree, toolbar and labels are kept in step through the global goUserPreference
' object, which this form both reads and writes (classification type, dock orientation, IUS
' display, selected indicator NIds). Load only styles the screen. ActivateForm applies language
' text, shows the chosen classifications, sizes and configures the toolbar, then loads the tree
' with the global connection, queries and preferences. Exports are built from the tree's selected
' items, and the toolbar handler does nothing when none are selected.
#Region "Imports"
Imports System.Data
Imports System.Xml
Imports System.Windows.Forms

Imports GaltaRio.Lib.DI_LibDAL.Connection
Imports GaltaRio.Lib.DI_LibDAL.Utility
Imports GaltaRio.Lib.DI_LibDAL.Queries
Imports GaltaRio.Lib.DI_LibDAL.UserSelection
Imports GaltaRio.Lib.DI_LibBAL
Imports GaltaRio.Lib.DI_LibBAL.Controls
Imports GaltaRio.UC.Common
Imports GaltaRio.UC.DI_UCToolbarControl

#End Region

Partial Public Class frmIndicator
    Inherits UC.DI_UCRTLControl.RTLForm

#Region " Windows Form Designer generated code "

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()
        ' Mirroring is applied after InitializeComponent, so it acts on the controls the designer
        ' has just created.
        Me.Mirrored = GaltaRio.Lib.DI_LibBAL.Utility.DILanguage.IsRTL
    End Sub

    
#End Region

#Region "FORMLOAD AND MAIN INITIALIZE FUNCTION"

    Private Sub frmIndicator_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Styling runs first and the main window's list menu is attached second; the tree is not
        ' loaded here but in ActivateForm.
        Call CustomizeScreen()
        TreeSelectionControlIndicator.SetListMenu(goFrmMain.mnu_CtxSel)
    End Sub

#Region "List menus of the main window"
    ' frmMain's menu of selected lists calls these on the active page.
    Public Sub RemoveFromSelected(ByVal highlightedOnly As Boolean)
        ' Passes the flag straight to the tree, which decides whether only highlighted entries or
        ' the whole selected list is removed.
        TreeSelectionControlIndicator.RemoveFromSelected(highlightedOnly)
    End Sub

    Public Sub ShowInformation()
        TreeSelectionControlIndicator.ShowMetadataInfo()
    End Sub
#End Region

    Private Sub frmIndicator_GotFocus(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.GotFocus
        ' Passes focus on to the tree so keyboard input goes to the selection control rather than
        ' to the form itself.
        Me.TreeSelectionControlIndicator.Select()
    End Sub

#End Region

#Region "CLASSIFICATION"

    
    ''' <summary>
    ''' Every classification label is wired here, and the Tag on each label carries its
    ''' classification index.
    ''' </summary>
    Public Sub Classification_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles _
             lblSector.Click, lblGoal.Click, lblCF.Click, lblTheme.Click, lblSource.Click, lblConvention.Click, lblInstitution.Click

        ' All seven labels go back to the plain link colour before the clicked one is highlighted,
        ' so only one label ever shows the selection colour.
        Me.lblSector.ForeColor = System.Drawing.ColorTranslator.FromHtml(goAdaptation.Graphics.LinkColor)

        Me.lblGoal.ForeColor = System.Drawing.ColorTranslator.FromHtml(goAdaptation.Graphics.LinkColor)

        Me.lblCF.ForeColor = System.Drawing.ColorTranslator.FromHtml(goAdaptation.Graphics.LinkColor)

        Me.lblTheme.ForeColor = System.Drawing.ColorTranslator.FromHtml(goAdaptation.Graphics.LinkColor)

        Me.lblConvention.ForeColor = System.Drawing.ColorTranslator.FromHtml(goAdaptation.Graphics.LinkColor)

        Me.lblInstitution.ForeColor = System.Drawing.ColorTranslator.FromHtml(goAdaptation.Graphics.LinkColor)

        Me.lblSource.ForeColor = System.Drawing.ColorTranslator.FromHtml(goAdaptation.Graphics.LinkColor)

        ' The Tag is converted to Integer and then cast to ICType. A label whose Tag is Nothing
        ' gives 0 through CInt, which is the Sector index. For example, a Tag of "3" stores ICType
        ' 3, and HighlightClassification(3) then colours Theme.
        goUserPreference.Indicator.DefaultICType = CType(CInt(CType(sender, System.Windows.Forms.Label).Tag), ICType)
        ' The preference is written first and the tree is then given the same value, so
        ' ActivateForm restores this choice the next time the page is shown.
        Me.TreeSelectionControlIndicator.IndicatorClassificationType = goUserPreference.Indicator.DefaultICType

        'highlight lbl
        HighlightClassification(Convert.ToInt32(goUserPreference.Indicator.DefaultICType))

    End Sub

#End Region

#Region "TOOLBAR EVENTS"

    '' <summary>
    '' Toolbar Menu (Open Database, Export, Import, Metadata, Orientation, New Search)
    '' </summary>
    '' <param name="ButtonType"></param>
    '' <remarks></remarks>
    Friend Sub DI5_ToolBar1_ButtonClicked(ByVal ButtonType As UC.DI_UCToolbarControl.ButtonTypes) Handles DI5_ToolBar1.ButtonClicked

        ' Each case matches one toolbar button. Button types that have no case here are ignored.
        Select Case ButtonType

            Case ButtonTypes.DB
                ' Open DB
                Call ShowOpenDatabase()

            Case ButtonTypes.EXCELEXPORT
                'Excel Export
                If Me.TreeSelectionControlIndicator.SelectedNIds.Count = 0 Then
                    ' Nothing is exported when the tree has no selected items.
                    Exit Sub
                Else
                    ' The wait cursor wraps the export call and is set back to Default after it.
                    Me.Cursor = Cursors.WaitCursor
                    Call ExportData.ExportDataValue(GetDataViewForExport(), ExportData.DIExportType.PDF)

                    Me.Cursor = Cursors.Default
                End If

            Case ButtonTypes.IMPORTFILE
                ' Import File
                Dim sAsyncForm As New frmImport()
                ' The import dialog is modal. Refresh repaints this form once the dialog closes,
                ' and the dialog is then disposed.
                sAsyncForm.ShowDialog()
                Me.Refresh()

                sAsyncForm.Dispose()

            Case ButtonTypes.XMLEXPORT
                ' XML Export
                If Me.TreeSelectionControlIndicator.SelectedNIds.Count = 0 Then
                    Exit Sub
                Else
                    Dim objExportOptions As New frmExportOptions()
                    ' The options dialog opens with the indicator option already ticked.
                    objExportOptions.chkIndicator.Checked = True
                    objExportOptions.ShowDialog()
                    Me.Refresh()
                    ' A cancelled dialog skips every export branch; the dialog is still disposed
                    ' below.
                    If Not (objExportOptions.IsCanceled) Then
                        Me.Cursor = Cursors.WaitCursor
                        If objExportOptions.GetExportOption = ExportData.DIExportType.XML Then
                            ' XML export takes its indicator, area, time and source choices from
                            ' the four getters of the options dialog.
                            Call ExportData.Export_XML(objExportOptions.GetExportIndicatorOption, objExportOptions.GetExportAreaOption, objExportOptions.GetExportTimeOption, objExportOptions.GetExportSourceOption)
                        ElseIf objExportOptions.GetExportOption = ExportData.DIExportType.SDMX Then

                            ' Builds a comma-separated list of IUS NIds for the current selection.
                            Dim sIUSNids As String = ""

                            ' When ShowIUS is on, the stored IndicatorNIds already hold IUS NIds
                            ' and are used as they are.
                            If goUserPreference.UserSelection.ShowIUS = True Then
                                'IUS
                                sIUSNids = goUserPreference.UserSelection.IndicatorNIds
                            Else
                                'Indicator
                                Dim dtIUSs As DataView = goDIConnection.ExecuteDataTable(goDIQueries.IUS.GetIUSFromIndicator(goUserPreference.UserSelection.IndicatorNIds)).DefaultView

                                ' Otherwise the IUS rows for the selected indicators are fetched
                                ' and the first column of each row is joined with commas. For
                                ' example, rows 12, 15 and 20 give "12,15,20", and an empty result
                                ' leaves the string empty.
                                If Not (IsNothing(dtIUSs)) Then
                                    Dim i As Integer

                                    For i = 0 To dtIUSs.Count - 1
                                        If sIUSNids = "" Then
                                            sIUSNids = dtIUSs(i)(0)
                                        Else
                                            sIUSNids = sIUSNids & ("," & dtIUSs(i)(0))
                                        End If
                                    Next
                                End If
                            End If

                        Else
                            ' Any other chosen format is exported from the tree's selected items,
                            ' using the format picked in the dialog.
                            If Me.TreeSelectionControlIndicator.SelectedNIds.Count > 0 Then

                                Call ExportData.ExportDataValue(GetDataViewForExport(), objExportOptions.GetExportOption)
                            Else
                                Exit Sub
                            End If
                        End If

                        Me.Cursor = Cursors.Default
                    End If
                    objExportOptions.Dispose()
                End If
            Case ButtonTypes.METADATA
                'Metadata

                Call TreeSelectionControlIndicator.ShowMetadataInfo()
            ' Toggles the orientation: the preference and the tree's DockToHorizontal are flipped
            ' together, so they keep the same value. ActivateForm later reapplies the orientation
            ' from the preference.
            Case ButtonTypes.INDICATORORIENTATION
                ' Display value horizontaly and vertically in the treeview
                If goUserPreference.General.IndicatorDockHorizontal = False Then

                    goUserPreference.General.IndicatorDockHorizontal = True

                    Me.TreeSelectionControlIndicator.DockToHorizontal = True

                Else
                    goUserPreference.General.IndicatorDockHorizontal = False
                    Me.TreeSelectionControlIndicator.DockToHorizontal = False
                End If
            Case ButtonTypes.NEWSEARCH
                NewSearch()

        End Select

    End Sub

#End Region

#Region "Toolbar Search Free Text"
    Private Sub DI5_ToolBar1_FreeTextSearchChanged(ByVal indicatorNIds As String, ByVal areaNIds As String, ByVal timePeriodNIds As String, ByVal sourceNIds As String) Handles DI5_ToolBar1.FreeTextSearchChanged
        ' Only the indicator NIds from the search are used. An empty or whitespace-only result
        ' leaves the tree's current display unchanged.
        If Not String.IsNullOrEmpty(indicatorNIds.Trim) Then
            Me.TreeSelectionControlIndicator.SetSearchResults(indicatorNIds)
        End If
    End Sub
#End Region

#Region "Treeselection Methods Call Back Functions"
    ''' <summary>
    ''' Any change in the tree sets two global flags: the user selection is marked as changed and
    ''' the pivot column is marked for reset. This form never clears either flag.
    ''' </summary>
    Private Sub TreeSelectionControlIndicator_ItemChanged() Handles TreeSelectionControlIndicator.ItemChanged
        goUserPreference.UserSelection.UserSelectionChanged = True
        gbResetPivotColumn = True
    End Sub


    ''' <summary>
    ''' Keeps the toolbar's IUS toggle showing the same state as the tree.
    ''' </summary>
    Private Sub TreeSelectionControlIndicator_IUSStateChanged(ByVal showIUS As Boolean) Handles TreeSelectionControlIndicator.IUSStateChanged
        Me.DI5_ToolBar1.ShowIUS = showIUS
    End Sub
#End Region

#Region "Activate & Deactivate"
    ''' <summary>
    ''' Steps run in order: language text, visible classifications, toolbar size and options, tree
    ''' load, then classification type and orientation. The last two are set after
    ''' LoadTreeSelectionControl so that they act on the freshly loaded tree.
    ''' </summary>
    Public Sub ActivateForm(Optional ByVal bChangeData As Boolean = True)

        Call ApplyLanguageSettings()

        Call ShowClassifications()

        '1.  Toolbar Settings
        If goAdaptation.General.BigToolbar Then
            ' A big toolbar needs the taller top panel: 71 pixels against 54 for the normal
            ' toolbar. CustomizeScreen uses the same pair of heights.
            Me.pnlTop.Height = 71
        Else
            Me.pnlTop.Height = 54
        End If

         
        ' The toolbar's data-only and IUS options are copied from the preferences before
        ' SetToolBar configures its buttons.
        Me.DI5_ToolBar1.GetIndicatorWithData = goUserPreference.Indicator.ShowIndicatorWithData
        Me.DI5_ToolBar1.ShowIUS = goUserPreference.UserSelection.ShowIUS

        Call SetToolBar(Me.DI5_ToolBar1, TopPanelBAL.ButtonType.Search)

        ' Hide Search Icon in Tree
        Me.TreeSelectionControlIndicator.ShowSearchIcon = False

        Me.TreeSelectionControlIndicator.TreeType = UC.DI_UCTreeControl.TreeType.IndicatorTreeControl
        ' The tree is given the global connection, queries and preferences, the language file
        ' path, and a Temp folder under gsFldrStock.
        Call Me.TreeSelectionControlIndicator.LoadTreeSelectionControl(goDIConnection, goDIQueries, gsLanguageFilePath, gsFldrStock & "Temp", goUserPreference)

        Me.TreeSelectionControlIndicator.IndicatorClassificationType = goUserPreference.Indicator.DefaultICType
        If goUserPreference.General.IndicatorDockHorizontal = True Then
            Me.TreeSelectionControlIndicator.DockToHorizontal = True
        Else
            Me.TreeSelectionControlIndicator.DockToHorizontal = False
        End If
    End Sub

#End Region

#Region "Language Settings"
    Private Sub ApplyLanguageSettings()
        ' The font is applied outside the Try block, so it is set even when reading the language
        ' file fails.
        Call CommonUtility.ApplyFont(Me)

        ' Any exception while reading the language file ends the method without a message. Labels
        ' that were not reached keep their earlier text, and the tree's own language update is
        ' skipped.
        Try

            pnlClassification.Mirrored = gbRTL

            Dim oXmlFile As XmlDocument = GetLanguageFile()

            lblSector.Text = GetLngStringValue(oXmlFile, "SECTOR")
            lblGoal.Text = GetLngStringValue(oXmlFile, "GOAL")
            lblCF.Text = GetLngStringValue(oXmlFile, "CF")
            lblTheme.Text = GetLngStringValue(oXmlFile, "THEME")
            lblInstitution.Text = GetLngStringValue(oXmlFile, "INSTITUTION")
            lblConvention.Text = GetLngStringValue(oXmlFile, "CONVENTION")
            lblSource.Text = GetLngStringValue(oXmlFile, "SOURCE")

            ' Each separator label holds four spaces. Its width is the gap that
            ' ShowClassifications leaves between two visible classification labels.
            lblsepTheme.Text = "    "
            lblsepCF.Text = "    "
            lblsepConvention.Text = "    "
            lblsepGoal.Text = "    "
            lblsepInstitution.Text = "    "
            lblsepSource.Text = "    "

            oXmlFile = Nothing

            Call TreeSelectionControlIndicator.ApplyLanguageSettings()

        Catch ex As Exception
        End Try
    End Sub
#End Region

#Region "Screen Setting"
    ''' <summary>
    ''' Called only from Load. It sets the classification bar height, sizes the toolbar panel,
    ''' applies the gradients, puts every label in the link colour and then highlights the saved
    ''' classification type. The colour reset has to come before HighlightClassification, or it
    ''' would overwrite the highlight.
    ''' </summary>
    Private Sub CustomizeScreen()
        '1.  Classification settings
        pnlClassification.Height = 26

        'Toolbar Settings
        If goAdaptation.General.BigToolbar Then
            Me.pnlTop.Height = 71
        Else
            Me.pnlTop.Height = 54
        End If

        SetControlGradientEffect(pnlClassification, GRAD_EffectFor.BACKGROUND, Nothing)

        Me.lblSector.ForeColor = System.Drawing.ColorTranslator.FromHtml(goAdaptation.Graphics.LinkColor)

        Me.lblGoal.ForeColor = System.Drawing.ColorTranslator.FromHtml(goAdaptation.Graphics.LinkColor)

        Me.lblCF.ForeColor = System.Drawing.ColorTranslator.FromHtml(goAdaptation.Graphics.LinkColor)

        Me.lblTheme.ForeColor = System.Drawing.ColorTranslator.FromHtml(goAdaptation.Graphics.LinkColor)

        Me.lblConvention.ForeColor = System.Drawing.ColorTranslator.FromHtml(goAdaptation.Graphics.LinkColor)

        Me.lblInstitution.ForeColor = System.Drawing.ColorTranslator.FromHtml(goAdaptation.Graphics.LinkColor)

        Me.lblSource.ForeColor = System.Drawing.ColorTranslator.FromHtml(goAdaptation.Graphics.LinkColor)
        'toolbar bottom line color
        SetControlGradientEffect(PnlToolbarSeperator, GRAD_EffectFor.BOTTOM_LINE1, Nothing)

        HighlightClassification(Convert.ToInt32(goUserPreference.Indicator.DefaultICType))
    End Sub

#End Region

#Region "RELOAD SELECTIONS"
    ''' <summary>
    ''' Rebuilds the tree's selected list from the stored IndicatorNIds and clears the toolbar's
    ''' free-text search.
    ''' </summary>
    Sub ReloadSelections()

        Dim sNIds As String

        ' The selected list is cleared only when no NIds are stored. When NIds are stored, they
        ' are handed to the tree.
        If String.IsNullOrEmpty(goUserPreference.UserSelection.IndicatorNIds) Then
            Me.TreeSelectionControlIndicator.ClearAllSelectedItems()
        End If

        sNIds = goUserPreference.UserSelection.IndicatorNIds
        ' The tree's IUS button follows the stored ShowIUS preference.
        TreeSelectionControlIndicator.ShowIUSButton = goUserPreference.UserSelection.ShowIUS

        If Not String.IsNullOrEmpty(sNIds) Then
            Me.TreeSelectionControlIndicator.SetItemsIntoSelectedList(sNIds)
        End If

        ' Clear free text search
        Me.DI5_ToolBar1.ClearFreeTextSearch()

    End Sub
#End Region

#Region "Private Functions"


    ''' <summary>
    ''' Set Visibiity on module classication  ( Show/Hide )
    ''' </summary>


    Friend Sub ShowClassifications()

        ' Suspending layout lets all the visibility and position changes below be applied as one
        ' layout pass at ResumeLayout.
        Me.SuspendLayout()

        ' Despite its name, this flag stays True until any classification label has been shown. It
        ' decides whether a separator goes before the next label.
        Dim bSectorLabelHidden = True

        'set all classifications invisible first
        lblSector.Visible = False
        lblGoal.Visible = False
        lblsepGoal.Visible = False
        lblCF.Visible = False
        lblsepCF.Visible = False
        lblTheme.Visible = False
        lblsepTheme.Visible = False
        lblInstitution.Visible = False
        lblsepInstitution.Visible = False
        lblConvention.Visible = False
        lblsepConvention.Visible = False
        lblSource.Visible = False
        lblsepSource.Visible = False

        ' SelectedICType is a bit mask: 1 Sector, 2 Goal, 4 CF, 8 Theme, 16 Source, 32
        ' Institution, 64 Convention. The labels are tested in that order.
        If (goUserPreference.Indicator.SelectedICType And 1) = 1 Then
            lblSector.Visible = True
            bSectorLabelHidden = False
        End If

        ' In this first pass, a separator is shown only when its label's bit is set and some
        ' earlier label is already visible.
        lblsepGoal.Visible = IIf((goUserPreference.Indicator.SelectedICType And 2) = 2 AndAlso Not bSectorLabelHidden, True, False)
        If (goUserPreference.Indicator.SelectedICType And 2) = 2 Then
            lblGoal.Visible = True
            bSectorLabelHidden = False
        End If

        lblsepCF.Visible = IIf((goUserPreference.Indicator.SelectedICType And 4) = 4 AndAlso Not bSectorLabelHidden, True, False)
        If (goUserPreference.Indicator.SelectedICType And 4) = 4 Then
            lblCF.Visible = True
            bSectorLabelHidden = False
        End If

        lblsepTheme.Visible = IIf((goUserPreference.Indicator.SelectedICType And 8) = 8 AndAlso Not bSectorLabelHidden, True, False)
        If (goUserPreference.Indicator.SelectedICType And 8) = 8 Then
            lblTheme.Visible = True
            bSectorLabelHidden = False
        End If

        lblsepSource.Visible = IIf((goUserPreference.Indicator.SelectedICType And 16) = 16 AndAlso Not bSectorLabelHidden, True, False)
        If (goUserPreference.Indicator.SelectedICType And 16) = 16 Then
            lblSource.Visible = True
            bSectorLabelHidden = False
        End If

        lblsepInstitution.Visible = IIf((goUserPreference.Indicator.SelectedICType And 32) = 32 AndAlso Not bSectorLabelHidden, True, False)
        If (goUserPreference.Indicator.SelectedICType And 32) = 32 Then
            lblInstitution.Visible = True
            bSectorLabelHidden = False
        End If

        lblsepConvention.Visible = IIf((goUserPreference.Indicator.SelectedICType And 64) = 64 AndAlso Not bSectorLabelHidden, True, False)
        If (goUserPreference.Indicator.SelectedICType And 64) = 64 Then
            lblConvention.Visible = True
            bSectorLabelHidden = False
        End If

        ' The second pass lays out the visible labels from left to right. It starts from
        ' lblSector's position even when Sector is hidden.
        Dim CurrentVisibleLabel As System.Windows.Forms.Label = lblSector

        If (goUserPreference.Indicator.SelectedICType And 1) = 1 Then
            lblSector.Visible = True
        End If

        If (goUserPreference.Indicator.SelectedICType And 2) = 2 Then
            lblsepGoal.Visible = True
            ' Each separator starts at the right edge of the previous visible label, and its label
            ' follows right after the separator. For example, with Sector at Left 10 and Width 50
            ' and SelectedICType 5, the CF separator goes to 60. If that separator is 20 wide, CF
            ' goes to 80.
            lblsepGoal.Left = CurrentVisibleLabel.Left + CurrentVisibleLabel.Width
            lblGoal.Visible = True
            lblGoal.Left = lblsepGoal.Left + lblsepGoal.Width
            CurrentVisibleLabel = lblGoal
        End If

        If (goUserPreference.Indicator.SelectedICType And 4) = 4 Then
            lblsepCF.Visible = True
            lblsepCF.Left = CurrentVisibleLabel.Left + CurrentVisibleLabel.Width
            lblCF.Visible = True
            lblCF.Left = lblsepCF.Left + lblsepCF.Width
            CurrentVisibleLabel = lblCF
        End If

        If (goUserPreference.Indicator.SelectedICType And 8) = 8 Then
            lblsepTheme.Visible = True
            lblsepTheme.Left = CurrentVisibleLabel.Left + CurrentVisibleLabel.Width
            lblTheme.Visible = True
            lblTheme.Left = lblsepTheme.Left + lblsepTheme.Width
            CurrentVisibleLabel = lblTheme
        End If

        If (goUserPreference.Indicator.SelectedICType And 16) = 16 Then
            lblsepSource.Visible = True
            lblsepSource.Left = CurrentVisibleLabel.Left + CurrentVisibleLabel.Width
            lblSource.Visible = True
            lblSource.Left = lblsepSource.Left + lblsepSource.Width
            CurrentVisibleLabel = lblSource
        End If

        If (goUserPreference.Indicator.SelectedICType And 32) = 32 Then
            lblsepInstitution.Visible = True
            lblsepInstitution.Left = CurrentVisibleLabel.Left + CurrentVisibleLabel.Width
            lblInstitution.Visible = True
            lblInstitution.Left = lblsepInstitution.Left + lblsepInstitution.Width
            CurrentVisibleLabel = lblInstitution
        End If

        If (goUserPreference.Indicator.SelectedICType And 64) = 64 Then
            lblsepConvention.Visible = True
            lblsepConvention.Left = CurrentVisibleLabel.Left + CurrentVisibleLabel.Width
            lblConvention.Visible = True
            lblConvention.Left = lblsepConvention.Left + lblsepConvention.Width
            CurrentVisibleLabel = lblConvention
        End If

        Me.ResumeLayout()

    End Sub

    ''' <summary>
    ''' The index matches the label Tags and ICType values: 0 Sector, 1 Goal, 2 CF, 3 Theme, 4
    ''' Source, 5 Institution, 6 Convention. Any other value changes no colour.
    ''' </summary>
    Sub HighlightClassification(ByVal iTag As Integer)
        Select Case iTag
            Case 0
                'Sector
                Me.lblSector.ForeColor = System.Drawing.ColorTranslator.FromHtml(goAdaptation.Graphics.LinkSelectionColor)
            Case 1
                'Goal
                Me.lblGoal.ForeColor = System.Drawing.ColorTranslator.FromHtml(goAdaptation.Graphics.LinkSelectionColor)
            Case 2
                'CF
                Me.lblCF.ForeColor = System.Drawing.ColorTranslator.FromHtml(goAdaptation.Graphics.LinkSelectionColor)
            Case 3
                'Theme
                Me.lblTheme.ForeColor = System.Drawing.ColorTranslator.FromHtml(goAdaptation.Graphics.LinkSelectionColor)
            Case 4
                'Source
                Me.lblSource.ForeColor = System.Drawing.ColorTranslator.FromHtml(goAdaptation.Graphics.LinkSelectionColor)
            Case 5
                'Institution
                Me.lblInstitution.ForeColor = System.Drawing.ColorTranslator.FromHtml(goAdaptation.Graphics.LinkSelectionColor)
            Case 6
                'Convention
                Me.lblConvention.ForeColor = System.Drawing.ColorTranslator.FromHtml(goAdaptation.Graphics.LinkSelectionColor)
        End Select
    End Sub
#End Region

    ''' <summary>
    ''' Returns the default view of the tree's selected-items table, or Nothing when the tree
    ''' returns no table.
    ''' </summary>
    Private Function GetDataViewForExport() As DataView
        Dim oDV As DataView = Nothing
        Dim oDT As DataTable = Me.TreeSelectionControlIndicator.GetSelectedItemsDataTable

        If Not IsNothing(oDT) Then
            oDV = oDT.DefaultView
        End If

        Return oDV
    End Function
End Class
