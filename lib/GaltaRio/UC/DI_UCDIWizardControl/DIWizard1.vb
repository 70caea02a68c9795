Imports System.IO
Imports GaltaRio.Lib.DI_LibBAL.Utility
Imports GaltaRio.Lib.DI_LibBAL.Utility.Search
Imports GaltaRio.Lib.DI_LibBAL.UI.DataViewPage
Imports GaltaRio.Lib.DI_LibBAL.UI.UserPreference
Imports GaltaRio.Lib.DI_LibDAL.Connection
Imports GaltaRio.Lib.DI_LibDAL.Queries
Imports GaltaRio.Lib.DI_LibExcel
Imports GaltaRio.UC.Common
Imports GaltaRio.UC.DI_UCDISelectionControl
Imports GaltaRio.UC.DI_UCGraphPreviewControl
Imports GaltaRio.UC.DI_UCMapPreviewControl
Imports GaltaRio.UC.DI_UCTablePreviewControl
Imports GaltaRio.UC.DI_UCTreeControl
Imports GaltaRio.UC.DI_UCTreeSelectionControl

Namespace GaltaRio.UC.DI_UCDIWizardControl

    ''' <summary>
    ''' The data wizard: the user picks indicators (a word narrows the tree), areas and time
    ''' periods step by step, then sees the data with its table, graph and map previews, and opens
    ''' one of them in its wizard. The wizard works on its own copy of the preferences (UserPreference).
    ''' </summary>
    Public Class DIWizard1
        Inherits UserControl

        Public Event AboutUsInvoke(ByVal sender As Object, ByVal e As EventArgs)
        Public Event DatabaseBrowserInvoke(ByVal sender As Object, ByVal e As EventArgs)
        Public Event GalleryInvoke(ByVal sender As Object, ByVal e As EventArgs)
        Public Event InvokeDITour(ByVal sender As Object, ByVal e As EventArgs)
        Public Event ReportInvoke(ByVal sender As Object, ByVal e As EventArgs)
        Public Event LaunchDataWizardEvent()
        Public Event LaunchGalleryEvent(ByVal Keywords As String)
        Public Event LaunchTablePresentation(ByVal TablePreview As TablePreviewControl)
        Public Event LaunchGraphPresentation(ByVal GraphPreview As GraphPreviewControl)
        Public Event LaunchMapPresentation(ByVal MapPreview As MapPreviewControl)

        ''' <summary>
        ''' DATA_STEP is the index of the data tab. The constructor adds the three selection tabs
        ''' first, at indexes 0 to 2, so the data tab added after them lands at 3. Back/Next
        ''' navigation and the data refresh both key off this value.
        ''' </summary>
        Private Const DATA_STEP As Integer = 3
        ' The columns of the data the grid shows, in this order.
        Private Shared ReadOnly msDataColumns() As String = {"TimePeriod", "Area_Name", "Indicator_Name", "Data_Value", "Unit_Name", "Subgroup_Val", "IC_Name"}

        ''' <summary>
        ''' Used only when the user's preferences have ShowExcel set; LoadDIWizardControl passes it
        ''' to the graph preview only in that case.
        ''' </summary>
        Public Property MsExcel As clsExcel
        ''' <summary>
        ''' DbConnection and DbQueries must be set before LoadDIWizardControl runs. That method
        ''' hands them to the step controls and previews, and SpatialMapFolder reads the database
        ''' name from DbConnection.
        ''' </summary>
        Public Property DbConnection As DIConnection
        Public Property DbQueries As DIQueries
        Public Property LastUsedGalleryLocation As String = String.Empty

        ''' <summary>
        ''' The same instance is passed to the three step controls and to DIDataView in ShowData. So
        ''' the selection the step controls keep in it is what the data step reads. It must be set
        ''' before LoadDIWizardControl, which dereferences it.
        ''' </summary>
        Private moUserPreference As UserPreference
        ''' <summary>
        ''' Stays Nothing until the data tab is first shown. The preview click handlers check it so
        ''' that clicks before then launch nothing.
        ''' </summary>
        Private moDataView As DIDataView
        ''' <summary>
        ''' Set by LoadDIWizardControl to the parent of the graph template folder. The Temp, Format
        ''' and Map paths are all built from it, so it is empty until that load.
        ''' </summary>
        Private msStockFolder As String = String.Empty

        Private ReadOnly pnlLinks As New FlowLayoutPanel
        ''' <summary>
        ''' Each link's key does two jobs: it is the language lookup key, and it is the value
        ''' Link_Clicked switches on. A new key needs a matching Case there.
        ''' </summary>
        Private ReadOnly moLinks As New Dictionary(Of LinkLabel, String)
        Private WithEvents txtKeywords As New TextBox
        Private WithEvents btnGallerySearch As New Button
        Private WithEvents tabSteps As New TabControl
        Private WithEvents txtIndicatorSearch As New TextBox
        Private WithEvents btnIndicatorSearch As New Button
        Private ReadOnly tscIndicator As New TreeSelectionControl
        Private ReadOnly tscArea As New TreeSelectionControl
        Private ReadOnly dscTime As New DISelectionControl
        Private ReadOnly lblRecords As New Label
        Private ReadOnly dgvData As New DataGridView
        Private WithEvents ctlTablePreview As New TablePreviewControl
        Private WithEvents ctlGraphPreview As New GraphPreviewControl
        Private WithEvents ctlMapPreview As New MapPreviewControl
        Private WithEvents btnBack As New Button
        Private WithEvents btnNext As New Button

        Public Sub New()
            pnlLinks.Dock = DockStyle.Top
            pnlLinks.AutoSize = True
            For Each sKey As String In New String() {"DATABASE", "GALLERY", "REPORTS", "TOUR", "ABOUT"}
                Dim lnkItem As New LinkLabel With {.AutoSize = True, .Margin = New Padding(6, 8, 6, 3)}
                AddHandler lnkItem.LinkClicked, AddressOf Link_Clicked
                moLinks.Add(lnkItem, sKey)
                pnlLinks.Controls.Add(lnkItem)
            Next
            txtKeywords.Width = 180
            btnGallerySearch.AutoSize = True
            ' The keyword box and the gallery search button join the link row after the five
            ' links, so they sit at its end.
            pnlLinks.Controls.AddRange(New Control() {txtKeywords, btnGallerySearch})

            Dim pnlSearch As New FlowLayoutPanel With {.Dock = DockStyle.Top, .AutoSize = True}
            txtIndicatorSearch.Width = 260
            btnIndicatorSearch.AutoSize = True
            pnlSearch.Controls.AddRange(New Control() {txtIndicatorSearch, btnIndicatorSearch})
            tscIndicator.TreeType = TreeType.IndicatorTreeControl
            tscArea.TreeType = TreeType.Area
            ' The array order fixes the tab indexes: indicator 0, area 1, time 2.
            ' ApplyLanguageSettings titles the tabs by these indexes.
            For Each ctlStep As Control In New Control() {tscIndicator, tscArea, dscTime}
                ctlStep.Dock = DockStyle.Fill
                tabSteps.TabPages.Add(New TabPage)
                tabSteps.TabPages(tabSteps.TabCount - 1).Controls.Add(ctlStep)
            Next
            ' The search panel is added after the tree. Docked Top, it therefore takes its strip
            ' first, and the fill-docked indicator tree takes the space below it.
            tabSteps.TabPages(0).Controls.Add(pnlSearch)

            Dim tlpPreviews As New TableLayoutPanel With {.Dock = DockStyle.Bottom, .Height = 220, .ColumnCount = 3, .RowCount = 1}
            For Each ctlPreview As Control In New Control() {ctlTablePreview, ctlGraphPreview, ctlMapPreview}
                ' Three columns of 33.3 percent give each preview an equal third of the strip's
                ' width.
                tlpPreviews.ColumnStyles.Add(New ColumnStyle(SizeType.Percent, 33.3!))
                ctlPreview.Dock = DockStyle.Fill
                tlpPreviews.Controls.Add(ctlPreview)
            Next
            lblRecords.Dock = DockStyle.Top
            lblRecords.Height = 24
            lblRecords.TextAlign = ContentAlignment.MiddleLeft
            dgvData.Dock = DockStyle.Fill
            dgvData.ReadOnly = True
            dgvData.AllowUserToAddRows = False
            dgvData.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.AllCells
            tabSteps.TabPages.Add(New TabPage)
            ' The grid is added first so it is docked last, filling whatever space the Top label
            ' and the Bottom preview strip leave.
            tabSteps.TabPages(DATA_STEP).Controls.AddRange(New Control() {dgvData, tlpPreviews, lblRecords})
            tabSteps.Dock = DockStyle.Fill

            Dim pnlButtons As New FlowLayoutPanel With {.Dock = DockStyle.Bottom, .AutoSize = True, .FlowDirection = FlowDirection.RightToLeft}
            btnNext.AutoSize = True
            btnBack.AutoSize = True
            pnlButtons.Controls.AddRange(New Control() {btnNext, btnBack})

            ' The same docking order applies here: the fill-docked tabs go in first, so the bottom
            ' buttons and top links claim their edges before the tabs fill the rest.
            Me.Controls.Add(tabSteps)
            Me.Controls.Add(pnlButtons)
            Me.Controls.Add(pnlLinks)
            ' Must run after all four tab pages exist, since ApplyLanguageSettings sets captions
            ' on TabPages 0 to 3 by index.
            ApplyLanguageSettings()
        End Sub

#Region " Properties "

        ''' <summary>
        ''' The wizard's preferences: setting them keeps a copy, so the selection made in the wizard
        ''' stays apart from the program's until the owner copies it back.
        ''' </summary>
        Public Property UserPreference() As UserPreference
            Get
                Return moUserPreference
            End Get
            Set(ByVal value As UserPreference)
                ' A Nothing value is kept as Nothing rather than cloned.
                moUserPreference = If(value Is Nothing, Nothing, CType(value.Clone(), UserPreference))
            End Set
        End Property

        ''' <summary>The data view the wizard built.</summary>
        Public ReadOnly Property DbDataview() As DIDataView
            Get
                Return moDataView
            End Get
        End Property

#End Region

        ''' <summary>
        ''' Fills the selection steps from the database; graphTemplateFolder is the Graph folder of
        ''' the stock folder, whose Temp folder the previews work in.
        ''' </summary>
        Public Sub LoadDIWizardControl(ByVal startupPath As String, ByVal graphTemplateFolder As String)
            ' Trailing separators are trimmed first so that GetDirectoryName returns the parent of
            ' the Graph folder rather than the Graph folder itself. For example, "C:\Stock\Graph\"
            ' becomes "C:\Stock\Graph" and then "C:\Stock".
            msStockFolder = Path.GetDirectoryName(graphTemplateFolder.TrimEnd(Path.DirectorySeparatorChar, Path.AltDirectorySeparatorChar))
            Dim sTempFolder As String = Path.Combine(msStockFolder, "Temp")
            tscIndicator.LoadTreeSelectionControl(DbConnection, DbQueries, DILanguage.LanguageFilePath, sTempFolder, moUserPreference)
            tscArea.LoadTreeSelectionControl(DbConnection, DbQueries, DILanguage.LanguageFilePath, sTempFolder, moUserPreference)
            dscTime.LoadDISelectionControl(Global.GaltaRio.Lib.DI_LibBAL.Controls.DISelectionBAL.DISelectionType.TimePeriodScreen, moUserPreference, DbConnection, DbQueries, False)

            ' Each preview works in its own subfolder of Temp and takes its record limit from the
            ' preferences. The table preview is given its current on-screen size.
            ctlTablePreview.LoadTablePreviewControl(Path.Combine(sTempFolder, "Table"), True, moUserPreference.DataView.TablePreviewLimit, String.Empty, ctlTablePreview.Size)
            ' ShowExcel picks between two templates in graphTemplateFolder. With it set,
            ' GraphExcelTemplate.xls is used; otherwise GraphNonExcelTemplate.xls.
            ctlGraphPreview.TemplateFilePath = Path.Combine(graphTemplateFolder, If(moUserPreference.General.ShowExcel, "GraphExcelTemplate.xls", "GraphNonExcelTemplate.xls"))
            If moUserPreference.General.ShowExcel Then ctlGraphPreview.GraphExcel = MsExcel
            ctlGraphPreview.LoadGraphPreviewControl(Path.Combine(sTempFolder, "Graph"), True, moUserPreference.DataView.GraphPreviewLimit, Path.Combine(msStockFolder, "Format"), String.Empty, ctlGraphPreview.Size, moUserPreference.General.ShowExcel)
            ctlMapPreview.DIBFolderPath = Path.Combine(startupPath, DICommon.DefaultFolder.DIBMapFolder)
            ' The spatial map folder depends on the open database's name, so the wizard must be
            ' reloaded after the database changes.
            ctlMapPreview.LoadMapPreviewControl(sTempFolder, SpatialMapFolder(), Path.Combine(msStockFolder, Path.Combine("Map", "Custom Feature Layers")), DILanguage.LanguageFilePath)
            For Each ctlPreview As PreviewPanel In New PreviewPanel() {ctlTablePreview, ctlGraphPreview, ctlMapPreview}
                ctlPreview.DisplaySaveButton = False
            Next
            ' Setting SelectedIndex to 0 raises no SelectedIndexChanged when the tab is already 0.
            ' ShowStepButtons is therefore called directly to set the buttons.
            tabSteps.SelectedIndex = 0
            ShowStepButtons()
        End Sub

        Private Sub ApplyLanguageSettings()
            Me.RightToLeft = If(DILanguage.IsRTL, System.Windows.Forms.RightToLeft.Yes, System.Windows.Forms.RightToLeft.No)
            For Each oLink As KeyValuePair(Of LinkLabel, String) In moLinks
                ' The fallback text keeps the key's first letter and lowercases the rest:
                ' "DATABASE" gives "Database" and "TOUR" gives "Tour".
                oLink.Key.Text = CommonUtility.LanguageText(oLink.Value, oLink.Value.Substring(0, 1) & oLink.Value.Substring(1).ToLower())
            Next
            btnGallerySearch.Text = CommonUtility.LanguageText("SEARCH_GALLERY", "Search the gallery")
            btnIndicatorSearch.Text = CommonUtility.LanguageText("SEARCH", "Search")
            tabSteps.TabPages(0).Text = "1. " & CommonUtility.LanguageText("INDICATOR", "Indicator")
            tabSteps.TabPages(1).Text = "2. " & CommonUtility.LanguageText("AREA", "Area")
            tabSteps.TabPages(2).Text = "3. " & CommonUtility.LanguageText("TIMEPERIOD", "Time period")
            tabSteps.TabPages(DATA_STEP).Text = "4. " & CommonUtility.LanguageText("DATA", "Data")
            btnBack.Text = CommonUtility.LanguageText("BACK", "< Back")
            btnNext.Text = CommonUtility.LanguageText("NEXT", "Next >")
        End Sub

#Region " Steps "

        Private Sub btnBack_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnBack.Click
            If tabSteps.SelectedIndex > 0 Then tabSteps.SelectedIndex -= 1
        End Sub

        Private Sub btnNext_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnNext.Click
            If tabSteps.SelectedIndex < DATA_STEP Then tabSteps.SelectedIndex += 1
        End Sub

        ''' <summary>
        ''' Every arrival on the data tab rebuilds the data and previews, whether by Next or by
        ''' clicking the tab header. Leaving the tab and coming back rebuilds them again.
        ''' </summary>
        Private Sub tabSteps_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles tabSteps.SelectedIndexChanged
            ShowStepButtons()
            If tabSteps.SelectedIndex = DATA_STEP Then ShowData()
        End Sub

        Private Sub ShowStepButtons()
            ' Back is disabled on the first step and Next on the data step, matching the guards in
            ' their click handlers.
            btnBack.Enabled = tabSteps.SelectedIndex > 0
            btnNext.Enabled = tabSteps.SelectedIndex < DATA_STEP
        End Sub

        ''' <summary>A word of the indicator names narrows the indicator tree to the indicators that have it.</summary>
        Private Sub btnIndicatorSearch_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnIndicatorSearch.Click
            ' A blank search reloads the full indicator tree, undoing an earlier narrowing. It
            ' uses the same Temp folder as LoadDIWizardControl.
            If txtIndicatorSearch.Text.Trim().Length = 0 Then
                tscIndicator.LoadTreeSelectionControl(DbConnection, DbQueries, DILanguage.LanguageFilePath, Path.Combine(msStockFolder, "Temp"), moUserPreference)
            Else
                ' The free-text search runs against the open database; only its indicator NIds are
                ' passed to the tree.
                Dim oSearch As New FreeText(DbConnection, DbQueries)
                oSearch.Search(txtIndicatorSearch.Text)
                tscIndicator.SetSearchResults(oSearch.IndicatorNIds)
            End If
        End Sub

        Private Sub txtIndicatorSearch_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles txtIndicatorSearch.KeyDown
            If e.KeyCode = Keys.Enter Then
                ' Suppressing the key press keeps the Enter keystroke from reaching the TextBox
                ' after the search runs.
                e.SuppressKeyPress = True
                btnIndicatorSearch_Click(btnIndicatorSearch, EventArgs.Empty)
            End If
        End Sub

        ''' <summary>The data of the selection, its first page in the grid, and the three previews.</summary>
        Private Sub ShowData()
            ' The Finally block restores this cursor on every exit, including the early Exit Sub
            ' when there are no records and any exception from building the view.
            Dim oCursor As Cursor = Me.Cursor
            Me.Cursor = Cursors.WaitCursor
            Try
                ' Set on every entry to the data step, whether or not the selection tabs were
                ' touched since the last visit.
                moUserPreference.UserSelection.UserSelectionChanged = True
                moDataView = New DIDataView(moUserPreference, DbConnection, DbQueries, String.Empty, String.Empty)
                lblRecords.Text = moDataView.GetRecordCountCaption()
                ' Only the first page of the data is bound to the grid; the record count caption
                ' above covers the whole selection.
                Dim dvPage As DataView = moDataView.GetPageData(1)
                dgvData.DataSource = dvPage
                ' Columns not listed in msDataColumns are hidden. Visible ones are ordered by
                ' their array position and take their header from the DataTable column's caption;
                ' for example, "Area_Name" gets DisplayIndex 1.
                For Each oColumn As DataGridViewColumn In dgvData.Columns
                    oColumn.Visible = Array.IndexOf(msDataColumns, oColumn.DataPropertyName) >= 0
                    If oColumn.Visible Then
                        oColumn.DisplayIndex = Array.IndexOf(msDataColumns, oColumn.DataPropertyName)
                        oColumn.HeaderText = dvPage.Table.Columns(oColumn.DataPropertyName).Caption
                    End If
                Next
                ' All previews are cleared first, so an empty or failing new selection never
                ' leaves pictures from the previous one.
                For Each ctlPreview As PreviewPanel In New PreviewPanel() {ctlTablePreview, ctlGraphPreview, ctlMapPreview}
                    ctlPreview.Clear()
                Next
                ' With zero records the grid and count still update, but the previews stay
                ' cleared.
                If moDataView.PresentationRecordCount = 0 Then Exit Sub
                ctlMapPreview.ShowLoaderImage()
                Try
                    ctlMapPreview.SetMapPreview(moDataView, DbConnection, DbQueries, moUserPreference)
                Catch ex As Exception
                    ctlMapPreview.Clear()
                End Try
                ' The graph is drawn only when the record count is within the limit. With a limit
                ' of 500, 800 records show the dummy image, while exactly 500 records draw the
                ' graph.
                If moUserPreference.DataView.GraphPreviewLimit < moDataView.PresentationRecordCount Then
                    ctlGraphPreview.ShowDummyImage()
                Else
                    Try
                        ctlGraphPreview.SetGraphPreview(moDataView, DbConnection, DbQueries, moUserPreference)
                    Catch ex As Exception
                        ctlGraphPreview.Clear()
                    End Try
                End If
            Finally
                Me.Cursor = oCursor
            End Try
        End Sub

        ''' <summary>The table preview follows the map preview, as on the data view page.</summary>
        Private Sub ctlMapPreview_PreviewGenerated(ByVal sender As Object) Handles ctlMapPreview.PreviewGenerated
            Try
                ' A failing table preview is cleared instead of letting the exception reach the
                ' preview's event.
                ctlTablePreview.SetTablePreview(moDataView, DbConnection, DbQueries, moUserPreference, Path.Combine(msStockFolder, "Format"))
            Catch ex As Exception
                ctlTablePreview.Clear()
            End Try
        End Sub

        ''' <summary>Folder of the shape files extracted from the open database, as the program names it.</summary>
        Private Function SpatialMapFolder() As String
            ' For a stock folder "C:\Stock" and database "C:\Data\Sample.mdb", this gives
            ' "C:\Stock\Map\SpatialMaps\Sample".
            Return Path.Combine(Path.Combine(Path.Combine(msStockFolder, "Map"), "SpatialMaps"), Path.GetFileNameWithoutExtension(DbConnection.ConnectionStringParameters.DbName))
        End Function

#End Region

#Region " Launchers "

        ''' <summary>
        ''' The normal click and the full-mode click raise the same launch. The preview control
        ''' itself is passed so the owner receives the preview as shown.
        ''' </summary>
        Private Sub ctlTablePreview_Clicked(ByVal sender As Object) Handles ctlTablePreview.Clicked, ctlTablePreview.FullMode_Clicked
            If moDataView IsNot Nothing Then RaiseEvent LaunchTablePresentation(ctlTablePreview)
        End Sub

        Private Sub ctlGraphPreview_Clicked(ByVal sender As Object) Handles ctlGraphPreview.Clicked, ctlGraphPreview.FullMode_Clicked
            If moDataView IsNot Nothing Then RaiseEvent LaunchGraphPresentation(ctlGraphPreview)
        End Sub

        Private Sub ctlMapPreview_Clicked(ByVal sender As Object) Handles ctlMapPreview.Clicked, ctlMapPreview.FullModeClicked
            If moDataView IsNot Nothing Then RaiseEvent LaunchMapPresentation(ctlMapPreview)
        End Sub

        Private Sub Link_Clicked(ByVal sender As Object, ByVal e As LinkLabelLinkClickedEventArgs)
            ' The sender is one of the links registered in the constructor, so its key is always
            ' in moLinks.
            Select Case moLinks(CType(sender, LinkLabel))
                Case "DATABASE" : RaiseEvent DatabaseBrowserInvoke(Me, EventArgs.Empty)
                Case "GALLERY" : RaiseEvent GalleryInvoke(Me, EventArgs.Empty)
                Case "REPORTS" : RaiseEvent ReportInvoke(Me, EventArgs.Empty)
                Case "TOUR" : RaiseEvent InvokeDITour(Me, EventArgs.Empty)
                Case "ABOUT" : RaiseEvent AboutUsInvoke(Me, EventArgs.Empty)
            End Select
        End Sub

        Private Sub btnGallerySearch_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnGallerySearch.Click
            ' The keywords are trimmed and may be an empty string; the owner receives them as is.
            RaiseEvent LaunchGalleryEvent(txtKeywords.Text.Trim())
        End Sub

#End Region

    End Class

End Namespace
