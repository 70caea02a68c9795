' Runs a report-settings wizard. It loads a saved table presentation from an XML file, lets the
' user revise its area, time period and source selections on up to three tab pages, then saves the
' result and returns OK. Load reads the file into TablePresentation, and every step reads and
' rewrites that object's UserPreference.UserSelection. ChangeStep is the only way the visible tab
' changes: it moves CurrentStep, and tcReport_SelectedIndexChanged loads the time periods or the
' source data when those steps are entered. Finish turns the grid and recommended-source choices
' into deleted-source filters, refreshes the NIds through a GId round trip, and writes the style
' template and the presentation.
Imports System.IO
Imports GaltaRio.Lib.DI_LibDAL.Connection
Imports GaltaRio.Lib.DI_LibDAL.Queries
Imports GaltaRio.Lib.DI_LibDAL.DataTypes
Imports GaltaRio.Lib.DI_LibBAL
Imports GaltaRio.Lib.DI_LibBAL.Utility
Imports GaltaRio.Lib.DI_LibBAL.UI.Presentations.Table
Imports GaltaRio.Lib.DI_LibBAL.UI.Presentations
Imports GaltaRio.Lib.DI_LibBAL.UI.UserPreference
Imports GaltaRio.Lib.DI_LibDAL.UserSelection
Imports GaltaRio.UC.DI_UCMessageBoxControl


Public Class frmReportSettings
    Inherits UC.DI_UCRTLControl.RTLForm
    Implements ILanguage

#Region " Windows Form Designer generated code "

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Mirrors the layout when the current language is right-to-left; it runs after
        ' InitializeComponent so the designer-created controls already exist.
        Mirrored = DILanguage.IsRTL
    End Sub

#End Region

#Region " "

    ''' <summary>
    ''' Loaded in the Load handler from ReportFilenameWPath and shared by every step; it stays
    ''' Nothing when the file is missing or cannot be loaded.
    ''' </summary>
    Private TablePresentation As TablePresentation
    ''' <summary>
    ''' Filled by GetIUSSources with the recommended-source rows for the current selection plus a
    ''' Boolean Selected column whose default is True; AddSourceData, GetUniqueSources and
    ''' GetSourceNIds read it.
    ''' </summary>
    Private dtIUSSource As New DataTable

    ''' <summary>
    ''' Subfolder under gsFldrAdaptaionImages that holds the slider images used by the show/hide
    ''' picture.
    ''' </summary>
    Private Const BOTTOM_PANEL As String = "BottomPanel"

    ''' <summary>
    ''' Zero-based index of the current wizard step. The tab handlers force tcReport.SelectedIndex
    ''' back to it, so the tab shown always matches this value.
    ''' </summary>
    Private CurrentStep As Integer = 0
    ''' <summary>
    ''' Starts at 3 (Area, Time period, Source). Load lowers it to 2 when the Source tab is removed,
    ''' and ChangeStep uses it to decide where Next is disabled.
    ''' </summary>
    Private TotalSteps As Integer = 3
    ''' <summary>
    ''' Set by LoadTimePeriods to the value returned by UpdateTimePeriods; the area loaders declare
    ''' locals of the same name that hide this field.
    ''' </summary>
    Private RangeTimePeriodNIds As String = String.Empty
    ''' <summary>
    ''' True when the area tree is shown instead of the list. Load sets it to True and then calls
    ''' the toggle, which flips it to False, so the list view is what loads first.
    ''' </summary>
    Private AreaTreeView As Boolean = False

    Private _ReportFilenameWPath As String
    ''' <summary>
    ''' The connection, query and preference fields default to the globals. The setters below can
    ''' replace them, but only before the form is shown, because Load already uses them.
    ''' </summary>
    Private _DbConnection As DIConnection = goDIConnection
    Private _DbQuery As DIQueries = goDIQueries
    ''' <summary>
    ''' Finish replaces this with the report's own UserPreference, so after an OK result the caller
    ''' reads the edited preferences through DbUserPreference.
    ''' </summary>
    Private _DbUserPreference As UserPreference = goUserPreference

    ''' <summary>
    ''' Gets and Set ReportFilename with Path of xml file
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property ReportFilenameWPath() As String
        Set(ByVal Value As String)
           _ReportFilenameWPath = Value
        End Set
        Get
            Return _ReportFilenameWPath
        End Get
    End Property
    Public WriteOnly Property DbConnection() As DIConnection

        Set(ByVal Value As DIConnection)

            _DbConnection = Value

        End Set

    End Property

    Public WriteOnly Property DbQuery() As DIQueries

        Set(ByVal Value As DIQueries)

            _DbQuery = Value

        End Set

    End Property

    Public Property DbUserPreference() As UserPreference


        Set(ByVal Value As UserPreference)

            _DbUserPreference = Value

        End Set
        Get
            Return _DbUserPreference
        End Get

    End Property

    ''' <summary>
    ''' Public enum would be used to define the resource path id
    ''' </summary>
    ''' <remarks></remarks>
    Public Enum Button As Int32
        ''' <summary>
        ''' The two values are stored in picShowHideTimePeriods.Tag and compared by name. SHOW means
        ''' the excluded-time-periods box is visible and the collapse images are used.
        ''' </summary>
        SHOW
        HIDE
    End Enum

#End Region

#Region " Form Load Handler "

    Private Sub frmReportSettings_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim screenWidth, screenHeight, XAxis, YAxis As Integer
        Dim UserSelection As UserSelection = Nothing
        Dim DimOutofSourceGroup As Integer = 0
        ' Sizes the form to 80% of the primary screen and offsets it by 10% on each axis so it
        ' sits centred. For example, on 1920x1080 the form is 1536x864 at (192,108).
        screenWidth = Screen.PrimaryScreen.Bounds.Width - Screen.PrimaryScreen.Bounds.Width * 20 / 100
        screenHeight = Screen.PrimaryScreen.Bounds.Height - Screen.PrimaryScreen.Bounds.Height * 20 / 100
        XAxis = Screen.PrimaryScreen.Bounds.Width * 10 / 100
        YAxis = Screen.PrimaryScreen.Bounds.Height * 10 / 100
        Me.Size = New Size(screenWidth, screenHeight)
        Me.Location = New Point(XAxis, YAxis)
        ' Centres the slider picture across the new form width, for example (1536 - 40) / 2 = 748
        ' for a picture 40 pixels wide.
        picShowHideTimePeriods.Location = New Point(Convert.ToInt32((screenWidth - picShowHideTimePeriods.Width) / 2), picShowHideTimePeriods.Location.Y)
        ' Only an existing file with the ".xml" extension is opened; any other path shows MSG0261
        ' and closes the form.
        If File.Exists(ReportFilenameWPath) AndAlso Path.GetExtension(ReportFilenameWPath) = ".xml" Then
            TablePresentation = TablePresentation.Load(ReportFilenameWPath)
            If IsNothing(TablePresentation) Then
                'Drop close report window 
                MessageBoxControl.ShowMsg(DIMessage.MSG0261)
                ' Close does not end this method; ChangeStep at the end still runs.
                Me.Close()
            Else
                ' Must run before the exclusions are appended below, because it sets
                ' txtExcludedTimePeriods.Text to the EXCLUDE caption, which the appended lines
                ' follow.
                ApplyLanguageSettings()
                ' The clone is taken before UpdateNIdsFromGIds runs. The check below needs
                ' IndicatorNIds to be non-empty both on the refreshed selection and on this clone;
                ' otherwise MSG0262 is shown and the form closes.
                UserSelection = TablePresentation.UserPreference.UserSelection.Clone
                TablePresentation.UserPreference.UserSelection.UpdateNIdsFromGIds(_DbConnection, _DbQuery)
                If Not String.IsNullOrEmpty(TablePresentation.UserPreference.UserSelection.IndicatorNIds) AndAlso Not String.IsNullOrEmpty(UserSelection.IndicatorNIds) Then
                    TablePresentation.UserPreference.UserSelection.UpdateNIdsFromGIds(_DbConnection, _DbQuery)

                    ' Set to True so the toggle call flips it to False; that loads the list view
                    ' and captions the toggle label TREEVIEW.
                    AreaTreeView = True
                    lblTreeToggle_Click(Nothing, Nothing)

                    ' The excluded-time-periods box starts visible, so the slider begins in the
                    ' SHOW state.
                    picShowHideTimePeriods.Tag = Button.SHOW
                    ' The box only reports the saved setting: it is ticked when either MRD or
                    ' IsToMRD is set, and the user cannot change it here.
                    chkMRD.Enabled = False
                    If TablePresentation.TableReport.TimePeriodSelection.MRD Or TablePresentation.TableReport.TimePeriodSelection.IsToMRD Then
                        chkMRD.Checked = True
                    Else
                        chkMRD.Checked = False
                    End If


                    ' With no saved exclusions, the exclusion panel and box are hidden. Otherwise
                    ' the exclusions are shown in black on a new line under the caption.
                    If String.IsNullOrEmpty(TablePresentation.TableReport.TimePeriodSelection.ExcludeTimePeriods) Then
                        pnlExpandCollapse.Visible = False
                        txtExcludedTimePeriods.Visible = False
                    Else
                        txtExcludedTimePeriods.ForeColor = Color.Black
                        txtExcludedTimePeriods.Text &= vbCrLf & TablePresentation.TableReport.TimePeriodSelection.ExcludeTimePeriods
                    End If
                    ' With recommended sources, the Source tab is removed and TotalSteps drops to
                    ' 2, so ChangeStep disables Next on step 1 and the wizard ends at the time
                    ' periods.
                    If TablePresentation.TableReport.SourceSelection.UseRecommendedSources Then
                        tcReport.TabPages.Remove(tpSource)
                        TotalSteps -= 1
                    Else
                        ' Finish reads the left-out ranks or labels back from this control, also
                        ' when the Source step was never shown, so it starts with the saved ones.
                        DiRecommendedSourceUIControl1.UndoChanges(TablePresentation.UserPreference.UserSelection.DataViewFilters.DeletedRanks, TablePresentation.UserPreference.UserSelection.DataViewFilters.ShowRecommendedSourceByRank)
                    End If


                Else
                    'Drop close report window 
                    MessageBoxControl.ShowMsg(DIMessage.MSG0262)
                    Me.Close()
                End If

            End If
        Else
            MessageBoxControl.ShowMsg(DIMessage.MSG0261)

            Me.Close()
        End If
        ' Going back from step 0 keeps CurrentStep at 0. This call sets the first button state
        ' (Back disabled, Next and Finish enabled) and selects the Area tab.
        ChangeStep(True)
    End Sub

#End Region

#Region " ApplyLanguageSettings() implementation "

    ''' <summary>
    ''' Sets every caption from the language file, then lays out each toolbar row left to right with
    ''' a 10-pixel gap after the previous control's Right edge. Text must be set first because
    ''' translated captions change the widths. For example, if Select All ends at 80, Clear All
    ''' starts at 90.
    ''' </summary>
    Private Sub ApplyLanguageSettings() Implements Utility.ILanguage.ApplyLanguageSettings
        Dim spaceBetweenLabels As Integer = 10
        Dim reportToolTip As ToolTip

        'Form Level
        UC.Common.CommonUtility.ApplyFont(Me)
        Me.Text = DILanguage.GetLanguageString("REPORT")
        tpArea.Text = DILanguage.GetLanguageString("AREA")
        tpTimePeriod.Text = DILanguage.GetLanguageString("TIMEPERIOD")
        tpSource.Text = DILanguage.GetLanguageString("SOURCECOMMON")

        lblAreaSelectAll.Text = DILanguage.GetLanguageString("SELECTALL")
        lblAreaClearAll.Text = DILanguage.GetLanguageString("CLEARALL")
        lblAreaTreeToggle.Text = DILanguage.GetLanguageString("TREEVIEW")
        lblAreaMetadata.Text = DILanguage.GetLanguageString("META_DATA")
        chkShowDataExists.Text = DILanguage.GetLanguageString("SHOW_WHERE_DATA_EXISTS")
        lblAreaClearAll.Left = (lblAreaSelectAll.Right + spaceBetweenLabels)
        lblAreaTreeToggle.Left = (lblAreaClearAll.Right + spaceBetweenLabels)
        lblAreaMetadata.Left = (lblAreaTreeToggle.Right + spaceBetweenLabels)
        chkShowDataExists.Left = (lblAreaMetadata.Right + spaceBetweenLabels)

        lblTimePeriodSelectAll.Text = DILanguage.GetLanguageString("SELECTALL")
        lblTimePeriodClearAll.Text = DILanguage.GetLanguageString("CLEARALL")
        chkMRD.Text = DILanguage.GetLanguageString("MOSTRECENT")
        txtExcludedTimePeriods.Text = DILanguage.GetLanguageString("EXCLUDE")
        lblTimePeriodClearAll.Left = (lblTimePeriodSelectAll.Right + spaceBetweenLabels)
        chkMRD.Left = (lblTimePeriodClearAll.Right + spaceBetweenLabels)

        ' The wizard buttons carry their captions only as tooltips.
        reportToolTip = New ToolTip
        With reportToolTip
            .SetToolTip(btnCancel, DILanguage.GetLanguageString("CANCEL"))
            .SetToolTip(btnBack, DILanguage.GetLanguageString("BACK"))
            .SetToolTip(btnNext, DILanguage.GetLanguageString("NEXT"))
            .SetToolTip(btnFinish, DILanguage.GetLanguageString("FINISH"))
        End With

        ' Containers and custom list/tree controls are mirrored; the check boxes and the text box
        ' use RightToLeft instead.
        If DILanguage.IsRTL Then
            tcReport.Mirrored = True
            pnlReport.Mirrored = True
            pnlBottom.Mirrored = True

            tpArea.Mirrored = True
            pnlAreaToolbar.Mirrored = True
            chkShowDataExists.RightToLeft = RightToLeft.Yes
            lstArea.IsRTL = True
            trvArea.IsRTL = True
            tpTimePeriod.Mirrored = True
            pnlTimePeriodToolbar.Mirrored = True
            chkMRD.RightToLeft = RightToLeft.Yes
            lvwTimePeriod.IsRTL = True
            txtExcludedTimePeriods.RightToLeft = RightToLeft.Yes
            tpSource.Mirrored = True
            pnlSourceTop.Mirrored = True
        End If
    End Sub

#End Region

#Region "Wizard button Control "
    ''' <summary>
    ''' Event handler for cancel button.Used to close the wizard
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        ' Closing with Cancel skips every save step in Finish, so the file and DbUserPreference
        ' are left as they were.
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    ''' <summary>
    ''' Event Handler for Back button, Used to move back to previous steps of wizard
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub btnBack_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnBack.Click
        ' Back and Next only move the step; ChangeStep also loads the new step's data through the
        ' SelectedIndexChanged handler.
        ChangeStep(True)
    End Sub

    ''' <summary>
    ''' Event Handler for next button. Used to move ahead to the steps of wizard.
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub btnNext_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnNext.Click
        ChangeStep(False)
    End Sub

    ''' <summary>
    ''' Event Handler for finish button, Used to close and return the output through dialog result
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub btnFinish_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnFinish.Click
        ' Set when the selection carries the "-1" time-period marker before or after exclusions
        ' are applied, so the marker can be restored after the NIds are refreshed.
        Dim ClearAllTime As Boolean

        Try

            ClearAllTime = False
            TablePresentation.TableReport.AreaSelection.GetSubNationals(_DbConnection, _DbQuery, TablePresentation.UserPreference.UserSelection, TablePresentation.UserPreference.UserSelection.AreaNIds, TablePresentation.TableReport.AreaSelection.SecondryAreaLevels)
            ' In manual mode, the grid's unticked rows and the recommended-source control's
            ' deleted ranks or labels become the selection's filters. In recommended mode,
            ' GetSourceNIds records the deletions instead.
            If Not TablePresentation.TableReport.SourceSelection.UseRecommendedSources Then
                'get only deleted source by getting deselected NIds
                UpdateDeletedSourceNIds()
                UpdateDeletedRankAndLabels()
            Else
                GetSourceNIds()
            End If

            ' Stepping back changes tcReport.SelectedIndex whenever CurrentStep was above 0.
            ' Landing on step 1 reruns LoadTimePeriods, which rewrites TimePeriodNIds before the
            ' checks below.
            ChangeStep(True)

            If TablePresentation.UserPreference.UserSelection.TimePeriodNIds = "-1" Then
                ClearAllTime = True
            End If

            ' The GId round trip lets ExcludeTimePeriodsFromUserSelection work on the selection.
            ' Afterwards the NIds are rebuilt from GIds, and a "-1" seen at either check is
            ' written back so the refresh cannot replace it.
            TablePresentation.UserPreference.UserSelection.UpdateGIdsFromNIds(_DbConnection, _DbQuery)
            TablePresentation.TableReport.TimePeriodSelection.ExcludeTimePeriodsFromUserSelection(_DbConnection, _DbQuery, TablePresentation.UserPreference.UserSelection)
            If TablePresentation.UserPreference.UserSelection.TimePeriodNIds = "-1" Then
                ClearAllTime = True
            End If
            TablePresentation.UserPreference.UserSelection.UpdateNIdsFromGIds(_DbConnection, _DbQuery)
            If ClearAllTime Then
                TablePresentation.UserPreference.UserSelection.TimePeriodNIds = "-1"
            End If

            _DbUserPreference = TablePresentation.UserPreference
            ' The report's LevelFormat is copied into the template style before it is saved as
            ' Format\<TemplateFileName>.xml under gsFldrStock.
            TablePresentation.TemplateStyle.LevelFormat = TablePresentation.TableReport.LevelFormat
            TablePresentation.TemplateStyle.SaveStyleTemplate(Path.Combine(Path.Combine(gsFldrStock, "Format"), TablePresentation.TemplateFileName + ".xml"), TablePresentation.TemplateStyle)
            ' Path.Combine returns the second path unchanged when it is rooted. An absolute
            ' ReportFilenameWPath is therefore written in place, and only a relative one lands
            ' under gsFldrStock\temp.
            TablePresentation.Save(Path.Combine(gsFldrStock & "\temp", Me._ReportFilenameWPath), False)
            ' Reached only when every step above completes; an exception skips it and the form
            ' stays open.
            Me.DialogResult = Windows.Forms.DialogResult.OK
            Me.Close()
        Catch ex As Exception


        End Try

    End Sub

    ''' <summary>
    ''' Moves the wizard one step back or forward and updates the wizard buttons
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub ChangeStep(ByVal Back As Boolean)

        ' Moves CurrentStep one step, staying at 0 or below TotalSteps, then rebuilds the button
        ' state. With three steps, Back is off on step 0 and Next is off on step 2. With two
        ' steps, Next is already off on step 1. Finish stays enabled on every step.
        Try
            If Back Then
                If CurrentStep > 0 Then CurrentStep -= 1
            Else
                If CurrentStep < TotalSteps Then
                    CurrentStep += 1
                End If
            End If

            btnBack.Enabled = True
            btnNext.Enabled = True
            btnFinish.Enabled = True

            Select Case CurrentStep
                Case 0
                    btnBack.Enabled = False
                    If TotalSteps = 1 Then
                        btnNext.Enabled = False
                    End If
                Case 1
                    If TotalSteps = 2 Then
                        btnNext.Enabled = False
                    End If
                Case 2
                    btnNext.Enabled = False
            End Select

            ' Setting the index raises tcReport_SelectedIndexChanged, which loads the data for
            ' steps 1 and 2.
            tcReport.SelectedIndex = CurrentStep
        Catch ex As Exception

        End Try

    End Sub

    Private Sub tcReport_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles tcReport.KeyDown
        ' Arrow keys, clicks and double clicks on the tabs all snap back to CurrentStep, so only
        ' Back and Next can change the visible step.
        If (e.KeyData = Keys.Right) Or (e.KeyData = Keys.Left) Then
            tcReport.SelectedIndex = CurrentStep
        End If
    End Sub

    Private Sub tcReport_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles tcReport.MouseClick
        tcReport.SelectedIndex = CurrentStep
    End Sub

    Private Sub tcReport_MouseDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles tcReport.MouseDoubleClick
        tcReport.SelectedIndex = CurrentStep
    End Sub


    Private Sub tcReport_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tcReport.SelectedIndexChanged
        ' Re-asserts the step first so a tab change from any other source cannot stick. Step data
        ' is then reloaded each time the step is entered; step 0 is loaded by the area toggle
        ' instead.
        tcReport.SelectedIndex = CurrentStep

        If CurrentStep = 1 Then LoadTimePeriods()

        If CurrentStep = 2 Then
            ' Refreshes dtIUSSource, binds the grid when sources are shown by IUS, and loads the
            ' recommended-source control from the same selection.
            GetDataSource(TablePresentation.UserPreference.UserSelection.DataViewFilters.ShowSourceByIUS)
            AddSourceData()
            AddRecommendedSourceData()
        End If

    End Sub

#End Region

#Region "Area Tab Control"

    ''' <summary>
    ''' Load Area Listview 
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub LoadAreaListview()

        ' When the report has no ToTimePeriod, the time-period NIds and names are taken out of the
        ' selection while the area list loads. The NIds and names are put back afterwards only if
        ' the stashed NIds were non-empty.
        If Not IsNothing(TablePresentation) Then
            ' These locals hide the form-level RangeTimePeriodNIds field, so that field is not
            ' changed here.
            Dim RangeTimePeriodNIds As String
            Dim RangeTimePeriods As String
            RangeTimePeriodNIds = String.Empty
            RangeTimePeriods = String.Empty

            If String.IsNullOrEmpty(TablePresentation.TableReport.TimePeriodSelection.ToTimePeriod) Then
                RangeTimePeriodNIds = TablePresentation.UserPreference.UserSelection.TimePeriodNIds
                RangeTimePeriods = TablePresentation.UserPreference.UserSelection.TimePeriods
                TablePresentation.UserPreference.UserSelection.TimePeriodNIds = String.Empty
                TablePresentation.UserPreference.UserSelection.TimePeriods = String.Empty
            End If

            lstArea.EnableAreaLevelCombo = False
            lstArea.LanguageFileNameWPath = gsLanguageFilePath
            ' With Show where data exists ticked, the list is loaded with AutoFill on; unticking
            ' it reloads without.
            lstArea.AutoFill = chkShowDataExists.Checked
            lstArea.SortType = GaltaRio.Lib.DI_LibBAL.Controls.ListViewBAL.ListViewSortType.Ascending
            lstArea.TempFolderPath = Path.Combine(gsFldrStock, "Temp")


            ' The list shows areas at the report's primary area level, with the level combo
            ' disabled so the user cannot change it.
            lstArea.AreaLevel = TablePresentation.TableReport.AreaSelection.PrimaryAreaLevel

            'set global colors
            If _DbUserPreference.General.ShowGlobalColor Then
                lstArea.GlobalColor = Drawing.ColorTranslator.FromHtml(_DbUserPreference.General.GlobalColor)
            End If

            lstArea.LoadListViewControl(GaltaRio.Lib.DI_LibBAL.Controls.ListViewBAL.ListViewType.Area, _DbConnection, _DbQuery, True, TablePresentation.UserPreference)

            lstArea.ClearFilterString()
            lstArea.ShowSelectAllCheckBox = False
            If Not String.IsNullOrEmpty(RangeTimePeriodNIds) Then
                TablePresentation.UserPreference.UserSelection.TimePeriodNIds = RangeTimePeriodNIds
                TablePresentation.UserPreference.UserSelection.TimePeriods = RangeTimePeriods
            End If
        End If
    End Sub

    ''' <summary>
    ''' Used to Load Area Tree 
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub LoadAreaTree()

        ' Uses the same time-period stash and restore as LoadAreaListview. The tree uses check
        ' boxes, shows the user-selected areas, and gets the global colour whether or not
        ' ShowGlobalColor is set.
        Try

            Dim RangeTimePeriodNIds As String
            Dim RangeTimePeriods As String
            RangeTimePeriodNIds = String.Empty
            RangeTimePeriods = String.Empty

            If String.IsNullOrEmpty(TablePresentation.TableReport.TimePeriodSelection.ToTimePeriod) Then
                RangeTimePeriodNIds = TablePresentation.UserPreference.UserSelection.TimePeriodNIds
                RangeTimePeriods = TablePresentation.UserPreference.UserSelection.TimePeriods
                TablePresentation.UserPreference.UserSelection.TimePeriodNIds = String.Empty
                TablePresentation.UserPreference.UserSelection.TimePeriods = String.Empty
            End If

            trvArea.TreeType = UC.DI_UCTreeControl.TreeType.CheckBox
            trvArea.IsAutoFill = chkShowDataExists.Checked
            trvArea.IsRTL = DILanguage.IsRTL()
            trvArea.ShowAreaLevelSelector = True
            trvArea.DITreeControl.AreaTreeDisplay = UC.DI_UCTreeControl.TreeDisplayType.UserSelectedAreas
            trvArea.GlobalColor = Drawing.ColorTranslator.FromHtml(_DbUserPreference.General.GlobalColor)
            trvArea.LoadTreeSelectionControl(_DbConnection, _DbQuery, gsLanguageFilePath, Path.Combine(gsFldrStock, "Temp"), TablePresentation.UserPreference)
            ' Ticks the report's saved AreaNIds in the tree after it loads; any exception in this
            ' method is ignored.
            trvArea.SetItemsIntoSelectedList(TablePresentation.UserPreference.UserSelection.AreaNIds)


            If Not String.IsNullOrEmpty(RangeTimePeriodNIds) Then
                TablePresentation.UserPreference.UserSelection.TimePeriodNIds = RangeTimePeriodNIds
                TablePresentation.UserPreference.UserSelection.TimePeriods = RangeTimePeriods
            End If

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Event Handler for Select All Label used to select all the area items
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub lblSelectAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblAreaSelectAll.Click
        ' Select All and Clear All act on the list only; the toggle disables both labels while the
        ' tree is shown.
        lstArea.SelectAll()
    End Sub

    ''' <summary>
    ''' Event Handler for Deselect All Label Used to deselect all the area items 
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub lblClearAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblAreaClearAll.Click
        lstArea.DeselectAll()
    End Sub

    ''' <summary>
    ''' Event Handler for Tree Toggle Label Used to switch between the listview and treeview 
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub lblTreeToggle_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblAreaTreeToggle.Click

        ' Flips the mode and reloads the control it shows, so each switch rebuilds the list or
        ' tree from the current selection.
        AreaTreeView = Not AreaTreeView
        If AreaTreeView Then
            lblAreaTreeToggle.Text = DILanguage.GetLanguageString("LISTVIEW")
            lblAreaSelectAll.Enabled = False
            lblAreaClearAll.Enabled = False
            lstArea.Visible = False
            trvArea.Visible = True
            LoadAreaTree()
        Else
            lblAreaTreeToggle.Text = DILanguage.GetLanguageString("TREEVIEW")
            lblAreaSelectAll.Enabled = True
            lblAreaClearAll.Enabled = True
            lstArea.Visible = True
            trvArea.Visible = False
            LoadAreaListview()
        End If
    End Sub

    ''' <summary>
    ''' Event Handler for UI Label Metadata. Used to display the metadata 
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub lblMetadata_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblAreaMetadata.Click
        ' Shows metadata for whichever area control is currently visible.
        If AreaTreeView Then
            trvArea.ShowMetadataInfo()
        Else
            lstArea.ShowMetaDataInfo()
        End If
    End Sub

    ''' <summary>
    ''' Event Handler for UI CheckBox show where data exists. Used to display area where the data exists or not
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub chkShowDataExists_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkShowDataExists.CheckedChanged
        ' Reloads the visible area control so its AutoFill setting follows the check box.
        If AreaTreeView Then
            LoadAreaTree()
        Else
            LoadAreaListview()
        End If

    End Sub

#End Region

#Region "TimePeriod Tab Control"
    ''' <summary>
    ''' Used to load Timeperiods
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub LoadTimePeriods()
        ' UpdateTimePeriods returns a time-period NId string, which is kept in the form field.
        ' When it is non-empty, the list loads only those NIds, and the selection is then set to
        ' that string with empty names. A value of -1 is first written as "-1" with no names
        ' before the list loads.
        RangeTimePeriodNIds = TablePresentation.TableReport.TimePeriodSelection.UpdateTimePeriods(_DbConnection, _DbQuery, TablePresentation.UserPreference.UserSelection)
        lvwTimePeriod.LanguageFileNameWPath = gsLanguageFilePath
        lvwTimePeriod.AutoFill = True
        ' Sorted descending, with no time period ticked just because it is the only one.
        lvwTimePeriod.SortType = GaltaRio.Lib.DI_LibBAL.Controls.ListViewBAL.ListViewSortType.Descending
        lvwTimePeriod.CheckedIfSingleItemAvailable = False
        lvwTimePeriod.ShowSearchPanel = True
        lvwTimePeriod.TempFolderPath = Path.Combine(gsFldrStock, "Temp")

        'set global colors
        If _DbUserPreference.General.ShowGlobalColor Then
            lvwTimePeriod.GlobalColor = Drawing.ColorTranslator.FromHtml(_DbUserPreference.General.GlobalColor)
        End If

        If Not String.IsNullOrEmpty(RangeTimePeriodNIds) Then
            If RangeTimePeriodNIds = -1 Then
                TablePresentation.UserPreference.UserSelection.TimePeriodNIds = "-1"
                TablePresentation.UserPreference.UserSelection.TimePeriods = String.Empty
            End If
            lvwTimePeriod.LoadListViewControl(GaltaRio.Lib.DI_LibBAL.Controls.ListViewBAL.ListViewType.TimePeriod, _DbConnection, _DbQuery, True, TablePresentation.UserPreference, RangeTimePeriodNIds)
            TablePresentation.UserPreference.UserSelection.TimePeriodNIds = RangeTimePeriodNIds
            TablePresentation.UserPreference.UserSelection.TimePeriods = String.Empty
        Else
            lvwTimePeriod.LoadListViewControl(GaltaRio.Lib.DI_LibBAL.Controls.ListViewBAL.ListViewType.TimePeriod, _DbConnection, _DbQuery, True, TablePresentation.UserPreference)
        End If

        ' The list's own select-all and most-recent boxes are hidden; the toolbar labels and
        ' chkMRD sit above it instead.
        lvwTimePeriod.ClearFilterString()
        lvwTimePeriod.ShowSelectAllCheckBox = False
        lvwTimePeriod.ShowMostRecentTimeperiodCheckBox = False
    End Sub

    ''' <summary>
    ''' Event Handler for TimeperiodSelectAll label Used to select all items 
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub lblTimePeriodSelectAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblTimePeriodSelectAll.Click
        lvwTimePeriod.SelectAll()
    End Sub

    ''' <summary>
    ''' Event handler for Timeperiod Clear All Items
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub lblTimePeriodClearAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblTimePeriodClearAll.Click
        lvwTimePeriod.DeselectAll()
    End Sub

    Private Sub picShowHideTimePeriods_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles picShowHideTimePeriods.Click
        ' Toggles the Tag between SHOW and HIDE and shows the excluded-time-periods box only in
        ' the SHOW state.
        If picShowHideTimePeriods.Tag.ToString() = Button.SHOW.ToString() Then
            picShowHideTimePeriods.Tag = Button.HIDE
            txtExcludedTimePeriods.Visible = False
        Else
            picShowHideTimePeriods.Tag = Button.SHOW
            txtExcludedTimePeriods.Visible = True
        End If
    End Sub

    Private Sub picShowHideTimePeriods_MouseEnter(ByVal sender As Object, ByVal e As EventArgs) Handles picShowHideTimePeriods.MouseEnter
        ' Hover images follow the Tag: SHOW uses the collapse images and HIDE the expand ones.
        ' Each image is read from disk on every enter or leave, and a failed read keeps the
        ' previous image.
        Try
            If picShowHideTimePeriods.Tag.ToString() = Button.SHOW.ToString() Then
                picShowHideTimePeriods.Image = Image.FromFile(Path.Combine(gsFldrAdaptaionImages, BOTTOM_PANEL & "\slider_collapse_hover.png"))
            Else
                picShowHideTimePeriods.Image = Image.FromFile(Path.Combine(gsFldrAdaptaionImages, BOTTOM_PANEL & "\slider_expand_hover.png"))
            End If
        Catch ex As Exception

        End Try
    End Sub

    Private Sub picShowHideTimePeriods_MouseLeave(ByVal sender As Object, ByVal e As EventArgs) Handles picShowHideTimePeriods.MouseLeave
        Try
            If picShowHideTimePeriods.Tag.ToString() = Button.SHOW.ToString() Then
                picShowHideTimePeriods.Image = Image.FromFile(Path.Combine(gsFldrAdaptaionImages, BOTTOM_PANEL & "\slider_collapse_normal.png"))
            Else
                picShowHideTimePeriods.Image = Image.FromFile(Path.Combine(gsFldrAdaptaionImages, BOTTOM_PANEL & "\slider_expand_normal.png"))
            End If
        Catch ex As Exception

        End Try
    End Sub
#End Region

#Region "Source Tab Control"

    ''' <summary>
    ''' Builds dtIUSSource for the current selection. When ShowIUS is off, IndicatorNIds holds
    ''' indicator NIds, so they are expanded to their IUSNIds first. When ShowIUS is on,
    ''' IndicatorNIds is passed through as it is.
    ''' </summary>
    Private Sub GetIUSSources()
        Dim dtRecSrcNIdColumns As DataTable
        Dim DataReader As IDataReader
        Dim IndicatorCommaSeparatedNIds As String = String.Empty
        Dim IntegratedSources As String = String.Empty
        dtRecSrcNIdColumns = New DataTable
        Try
            If Not TablePresentation.UserPreference.UserSelection.ShowIUS Then
                'fetch integrate sources for each indicator
                DataReader = _DbConnection.ExecuteReader(_DbQuery.IUS.GetIUSFromIndicator(TablePresentation.UserPreference.UserSelection.IndicatorNIds))

                ' Builds the list with a leading comma that is stripped afterwards; for example,
                ' rows with IUSNId 4 and 7 give ",4,7" and then "4,7". With no rows the string
                ' stays empty.
                Do Until Not DataReader.Read()
                    IndicatorCommaSeparatedNIds &= "," & DataReader("IUSNId").ToString
                Loop

                DataReader.Close()

                If Not String.IsNullOrEmpty(IndicatorCommaSeparatedNIds) Then
                    IndicatorCommaSeparatedNIds = IndicatorCommaSeparatedNIds.Substring(1)
                End If

            Else
                IndicatorCommaSeparatedNIds = TablePresentation.UserPreference.UserSelection.IndicatorNIds
            End If

            dtIUSSource = New DataTable
            ' Queries recommended-source entries for the IUS, time period, area and source NIds of
            ' the selection. The merge adds the Boolean Selected column with a default of True,
            ' and AcceptChanges marks the result unchanged.
            dtIUSSource = _DbConnection.ExecuteDataTable(_DbQuery.RecommendedSources.GetForRecommendedSourceEntries(IndicatorCommaSeparatedNIds, TablePresentation.UserPreference.UserSelection.TimePeriodNIds, TablePresentation.UserPreference.UserSelection.AreaNIds, TablePresentation.UserPreference.UserSelection.SourceNIds))
            dtRecSrcNIdColumns.Columns.Add("Selected", Type.GetType("System.Boolean"))
            dtRecSrcNIdColumns.Columns("Selected").DefaultValue = True
            dtIUSSource.Merge(dtRecSrcNIdColumns)
            dtIUSSource.AcceptChanges()

        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Reloads dtIUSSource and reduces it to distinct rows over the ten listed columns, giving one
    ''' row per IUS and source pair for the grid. It returns Nothing if anything fails.
    ''' </summary>
    Private Function GetUniqueSources() As DataTable
        Dim dvSource As DataView
        Dim UniqueDataTable As DataTable = Nothing
        Try
            GetIUSSources()
            dvSource = dtIUSSource.DefaultView
            UniqueDataTable = dvSource.ToTable(True, "Indicator_Name", "Unit_Name", "Subgroup_Val", "IC_Name", "IUSNId", "IC_NId", "Indicator_Global", "Unit_Global", "Subgroup_Val_Global", "Selected")

        Catch ex As Exception

        End Try
        Return UniqueDataTable
    End Function

    ''' <summary>
    ''' Used at Finish when recommended sources are on. When sources were shown by IUS, it reloads
    ''' dtIUSSource and turns ShowSourceByIUS off before DICommon works out the deleted source NIds.
    ''' Those NIds are then appended, comma-separated, to any already stored.
    ''' </summary>
    Private Sub GetSourceNIds()
        Dim DeletedSourceNIds As String

        If TablePresentation.UserPreference.UserSelection.DataViewFilters.ShowSourceByIUS Then
            DeletedSourceNIds = String.Empty
            GetIUSSources()
            'set showsourcebyius=false
            TablePresentation.UserPreference.UserSelection.DataViewFilters.ShowSourceByIUS = False
            'get deleted source nids
            DeletedSourceNIds = DICommon.GetDeletedSourceNIds(TablePresentation.UserPreference.UserSelection, dtIUSSource)
            'append deleted source nids
            If Not String.IsNullOrEmpty(DeletedSourceNIds) Then
                If Not String.IsNullOrEmpty(TablePresentation.UserPreference.UserSelection.DataViewFilters.DeletedSourceNIds) Then
                    TablePresentation.UserPreference.UserSelection.DataViewFilters.DeletedSourceNIds &= "," & DeletedSourceNIds
                Else
                    TablePresentation.UserPreference.UserSelection.DataViewFilters.DeletedSourceNIds = DeletedSourceNIds
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Used to get datasource for dgsource
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub GetDataSource(ByVal showSourceByIUS As Boolean)

        ' Only refreshes dtIUSSource; binding the grid is left to AddSourceData.
        GetIUSSources()

    End Sub

    ''' <summary>
    ''' Used to add datasource for dgsource
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub AddSourceData()
        ' With no source rows, the grid is cleared, MSG0262 is shown as information, and the count
        ' label is left as it was.
        If Not IsNothing(dtIUSSource) AndAlso dtIUSSource.Rows.Count = 0 Then
            dgvSource.DataSource = Nothing
            MessageBoxControl.ShowMsg(DIMessage.MSG0262, Msg_IconType.msgInfo, Msg_ButtonType.Msg_Ok, True)
            Exit Sub
        End If

        dgvSource.RowHeadersVisible = False
        dgvSource.AllowUserToOrderColumns = True
        If TablePresentation.UserPreference.UserSelection.DataViewFilters.ShowSourceByIUS Then
            dgvSource.DataSource = Nothing
            ' GetUniqueSources queries again, so the grid holds a fresh distinct copy rather than
            ' dtIUSSource itself.
            dgvSource.DataSource = GetUniqueSources()
            ApplySourceGridStyle()
        End If
        ShowSrcCount()
    End Sub

    Private Sub AddRecommendedSourceData()
        ' Switches the control to grid mode and loads it from the current selection each time the
        ' Source step is entered.
        DiRecommendedSourceUIControl1.RecommendedSourceType = UC.DI_UCRecommendedSourceUIControl.RecommendedSourceType.GridBased
        DiRecommendedSourceUIControl1.LoadDIRecommendedSourceUIControl(TablePresentation.UserPreference.UserSelection, _DbConnection, _DbQuery)
    End Sub

    ''' <summary>
    ''' Reconciles the stored DeletedSourceNIds with the grid. Each row's key is the quoted
    ''' "'IUSNId_IC_NId'" string; for example, IUSNId 12 with IC_NId 3 gives "'12_3'". An unticked
    ''' row whose key is missing gets appended. A ticked row whose key is present gets removed, and
    ''' the list is rebuilt from what remains.
    ''' </summary>
    Private Sub UpdateDeletedSourceNIds()
        Dim sSourceNIds As String = String.Empty
        Dim strArr() As String
        Dim i As Integer = 0
        Dim newDataRow As DataRow
        Dim DeletedArray As String

        ' The grid has no rows to read until the Source step has found sources; until then the
        ' saved deletions stay as they are.
        If TablePresentation.UserPreference.UserSelection.DataViewFilters.ShowSourceByIUS AndAlso Not IsNothing(dgvSource.DataSource) Then
            For Each newDataRow In CType(dgvSource.DataSource, DataTable).Rows
                ' The list is split again for every row, so keys added or removed by earlier rows
                ' are already taken into account.
                strArr = DICommon.SplitString(TablePresentation.UserPreference.UserSelection.DataViewFilters.DeletedSourceNIds, ",")
                'find deletedSourceNId from newDataRow
                sSourceNIds = "'" & newDataRow("IUSNId").ToString() & "_" & newDataRow("IC_NId").ToString & "'"
                'get deleted source nids by their deletions
                If Not newDataRow("Selected") Then
                    'check for deleted Source NIds in the DeletedSourceNIds String
                    If Array.IndexOf(strArr, sSourceNIds) = -1 Then
                        If Not String.IsNullOrEmpty(TablePresentation.UserPreference.UserSelection.DataViewFilters.DeletedSourceNIds) Then
                            TablePresentation.UserPreference.UserSelection.DataViewFilters.DeletedSourceNIds &= "," & sSourceNIds
                        Else
                            TablePresentation.UserPreference.UserSelection.DataViewFilters.DeletedSourceNIds = sSourceNIds
                        End If
                    End If
                Else
                    If CBool(newDataRow("Selected")) Then
                        If Array.IndexOf(strArr, sSourceNIds) <> -1 Then
                            'this row was deleted and reselected
                            'remove it from deletedSourceNId variable
                            strArr(Array.IndexOf(strArr, sSourceNIds)) = String.Empty
                            TablePresentation.UserPreference.UserSelection.DataViewFilters.DeletedSourceNIds = String.Empty
                            'update updated deletedSourceNIds
                            For Each DeletedArray In strArr
                                If Not String.IsNullOrEmpty(DeletedArray) Then
                                    If Not String.IsNullOrEmpty(TablePresentation.UserPreference.UserSelection.DataViewFilters.DeletedSourceNIds) Then
                                        TablePresentation.UserPreference.UserSelection.DataViewFilters.DeletedSourceNIds &= "," & DeletedArray
                                    Else
                                        TablePresentation.UserPreference.UserSelection.DataViewFilters.DeletedSourceNIds = DeletedArray
                                    End If
                                End If
                            Next
                        End If
                    End If

                End If
                i += 1
            Next
        End If

    End Sub

    Private Sub UpdateDeletedRankAndLabels()

        ' DeletedRanks holds either labels or ranks, and ShowRecommendedSourceByRank records
        ' which: False for label-based deletions, True otherwise.
        If DiRecommendedSourceUIControl1.RecommendedSourceType = UC.DI_UCRecommendedSourceUIControl.RecommendedSourceType.LabelBased Then
            TablePresentation.UserPreference.UserSelection.DataViewFilters.DeletedRanks = DiRecommendedSourceUIControl1.DeletedLabels
            TablePresentation.UserPreference.UserSelection.DataViewFilters.ShowRecommendedSourceByRank = False
        Else
            TablePresentation.UserPreference.UserSelection.DataViewFilters.DeletedRanks = DiRecommendedSourceUIControl1.DeletedRanks
            TablePresentation.UserPreference.UserSelection.DataViewFilters.ShowRecommendedSourceByRank = True
        End If
    End Sub

    ''' <summary>
    ''' Used to show number of sources
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub ShowSrcCount()
        ' Shows the grid's row count next to the AVAILABLE caption, or no number when the grid is
        ' empty.
        If dgvSource.Rows.Count > 0 Then
            SetLabelPanel(lblSourceAvl, "AVAILABLE", dgvSource.Rows.Count)
        Else
            SetLabelPanel(lblSourceAvl, "AVAILABLE", "")
        End If
    End Sub

    ''' <summary>
    ''' Used to apply style for dgsource
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub ApplySourceGridStyle()

        Dim i As Integer
        Dim strName As String

        Try
            ' Fixes the display order: the tick box, indicator, unit, subgroup and source name
            ' come first and are visible, and the id and flag columns are hidden after them.
            ' Columns not named here keep their place.
            If TablePresentation.UserPreference.UserSelection.DataViewFilters.ShowSourceByIUS Then
                For i = 0 To dgvSource.Columns.Count - 1
                    strName = dgvSource.Columns.Item(i).Name
                    If strName = "Selected" Then
                        dgvSource.Columns.Item(i).Visible = True
                        dgvSource.Columns.Item(i).DisplayIndex = 0
                    ElseIf strName = "Indicator_Name" Then
                        dgvSource.Columns.Item(i).Visible = True
                        dgvSource.Columns.Item(i).DisplayIndex = 1
                    ElseIf strName = "Unit_Name" Then
                        dgvSource.Columns.Item(i).Visible = True
                        dgvSource.Columns.Item(i).DisplayIndex = 2
                    ElseIf strName = "Subgroup_Val" Then
                        dgvSource.Columns.Item(i).Visible = True
                        dgvSource.Columns.Item(i).DisplayIndex = 3
                    ElseIf strName = "IC_Name" Then
                        dgvSource.Columns.Item(i).Visible = True
                        dgvSource.Columns.Item(i).DisplayIndex = 4
                    ElseIf strName = "IUSNId" Then
                        dgvSource.Columns.Item(i).Visible = False
                        dgvSource.Columns.Item(i).DisplayIndex = 5
                    ElseIf strName = "IC_NId" Then
                        dgvSource.Columns.Item(i).Visible = False
                        dgvSource.Columns.Item(i).DisplayIndex = 6
                    ElseIf strName = "Indicator_Global" Then
                        dgvSource.Columns.Item(i).Visible = False
                        dgvSource.Columns.Item(i).DisplayIndex = 7
                    ElseIf strName = "Unit_Global" Then
                        dgvSource.Columns.Item(i).Visible = False
                        dgvSource.Columns.Item(i).DisplayIndex = 8
                    ElseIf strName = "Subgroup_Val_Global" Then
                        dgvSource.Columns.Item(i).Visible = False
                        dgvSource.Columns.Item(i).DisplayIndex = 9
                    ElseIf strName = "IC_Global" Then
                        dgvSource.Columns.Item(i).Visible = False
                        dgvSource.Columns.Item(i).DisplayIndex = 10
                    ElseIf strName = "IC_IUS_Order" Then
                        dgvSource.Columns.Item(i).Visible = False
                        dgvSource.Columns.Item(i).DisplayIndex = 11
                    ElseIf strName = "Data_NId" Then
                        dgvSource.Columns.Item(i).Visible = False
                        dgvSource.Columns.Item(i).DisplayIndex = 12
                    ElseIf strName = "TimePeriod_NId" Then
                        dgvSource.Columns.Item(i).Visible = False
                        dgvSource.Columns.Item(i).DisplayIndex = 13
                    ElseIf strName = "Area_NId" Then
                        dgvSource.Columns.Item(i).Visible = False
                        dgvSource.Columns.Item(i).DisplayIndex = 14
                    ElseIf strName = "Source_NId" Then
                        dgvSource.Columns.Item(i).Visible = False
                        dgvSource.Columns.Item(i).DisplayIndex = 15
                    Else

                    End If

                Next
            End If

            ' Widths are fractions of the grid width adding up to 99%; for a 1000-pixel grid they
            ' are 30, 300, 120, 140 and 400. Only the Selected column stays editable.
            If TablePresentation.UserPreference.UserSelection.DataViewFilters.ShowSourceByIUS Then
                dgvSource.Columns("Selected").HeaderText = String.Empty
                dgvSource.Columns("Selected").Width = CType(dgvSource.Width * 0.03, Integer)
                dgvSource.Columns("Selected").ReadOnly = False

                dgvSource.Columns("Indicator_Name").HeaderText = DILanguage.GetLanguageString("INDICATOR")
                dgvSource.Columns("Indicator_Name").Width = CType(dgvSource.Width * 0.3, Integer)
                dgvSource.Columns("Indicator_Name").ReadOnly = True

                dgvSource.Columns("Unit_Name").HeaderText = DILanguage.GetLanguageString("UNIT")
                dgvSource.Columns("Unit_Name").Width = CType(dgvSource.Width * 0.12, Integer)
                dgvSource.Columns("Unit_Name").ReadOnly = True

                dgvSource.Columns("Subgroup_Val").HeaderText = DILanguage.GetLanguageString("SUBGROUP")
                dgvSource.Columns("Subgroup_Val").Width = CType(dgvSource.Width * 0.14, Integer)
                dgvSource.Columns("Subgroup_Val").ReadOnly = True

                dgvSource.Columns("IC_Name").HeaderText = DILanguage.GetLanguageString("SOURCECOMMON")
                dgvSource.Columns("IC_Name").Width = CType(dgvSource.Width * 0.4, Integer)
                dgvSource.Columns("IC_Name").ReadOnly = True
            End If

            dgvSource.SelectionMode = DataGridViewSelectionMode.RowHeaderSelect
        Catch ex As Exception
            MsgBox(ex.Message())

        End Try
    End Sub

    ''' <summary>
    ''' Colours the name cells whose matching Global flag is true in the global colour. Outside IUS
    ''' mode only the source name column is checked, and any missing column or value is ignored.
    ''' </summary>
    Private Sub dgvSource_RowsAdded(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewRowsAddedEventArgs) Handles dgvSource.RowsAdded
        Dim myDataGridViewCellStyle As DataGridViewCellStyle

        Try
            myDataGridViewCellStyle = New DataGridViewCellStyle
            myDataGridViewCellStyle.ForeColor = Drawing.ColorTranslator.FromHtml(goUserPreference.General.GlobalColor)


            If TablePresentation.UserPreference.UserSelection.DataViewFilters.ShowSourceByIUS Then
                If CBool(dgvSource.Rows(e.RowIndex).Cells("Indicator_Global").Value) Then
                    dgvSource.Rows(e.RowIndex).Cells("Indicator_Name").Style = myDataGridViewCellStyle
                End If
                If CBool(dgvSource.Rows(e.RowIndex).Cells("Unit_Global").Value) Then
                    dgvSource.Rows(e.RowIndex).Cells("Unit_Name").Style = myDataGridViewCellStyle
                End If
                If CBool(dgvSource.Rows(e.RowIndex).Cells("Subgroup_Val_Global").Value) Then
                    dgvSource.Rows(e.RowIndex).Cells("Subgroup_Val").Style = myDataGridViewCellStyle
                End If
                If CBool(dgvSource.Rows(e.RowIndex).Cells("IC_Global").Value) Then
                    dgvSource.Rows(e.RowIndex).Cells("IC_Name").Style = myDataGridViewCellStyle
                End If
            Else
                If CBool(dgvSource.Rows(e.RowIndex).Cells("IC_Global").Value) Then
                    dgvSource.Rows(e.RowIndex).Cells("IC_Name").Style = myDataGridViewCellStyle
                End If
            End If
        Catch ex As Exception

        End Try

    End Sub

    Private Sub dgvSource_CellContentClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles dgvSource.CellContentClick
        Try
            ' Flips the Selected cell when its content is clicked; the column name is matched
            ' case-insensitively.
            If dgvSource.Columns(e.ColumnIndex).Name.ToLower() = "Selected".ToLower() Then
                If Convert.ToBoolean(dgvSource.Rows(e.RowIndex).Cells(e.ColumnIndex).Value) Then
                    dgvSource.Rows(e.RowIndex).Cells(e.ColumnIndex).Value = False
                Else
                    dgvSource.Rows(e.RowIndex).Cells(e.ColumnIndex).Value = True
                End If
            End If


        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Ticks every grid row again, then unticks the rows found in DeletedSourceNIds. Each entry is
    ''' split on "_" and its quotes removed, so "'12_3'" matches IUSNId 12 with IC_NId 3, the same
    ''' key format UpdateDeletedSourceNIds writes. A malformed entry ends the loop through the
    ''' catch.
    ''' </summary>
    Private Sub SetSelectedColumn()
        Dim DeletedSources() As String = DICommon.SplitString(TablePresentation.UserPreference.UserSelection.DataViewFilters.DeletedSourceNIds, ",")
        Dim DeletedIUSNId As Integer = 0
        Dim DeletedSourceNId As Integer = 0

        If TablePresentation.UserPreference.UserSelection.DataViewFilters.ShowSourceByIUS Then

            Try
                For Each dr As DataRow In CType(dgvSource.DataSource, DataTable).Rows
                    dr("Selected") = True
                    For Each Deletes As String In DeletedSources
                        DeletedIUSNId = DICommon.SplitString(Deletes, "_")(0).Replace("'", "")
                        DeletedSourceNId = DICommon.SplitString(Deletes, "_")(1).ToString.Replace("'", "")
                        If CInt(dr("IUSNId")) = DeletedIUSNId AndAlso CInt(dr("IC_NId")) = DeletedSourceNId Then
                            dr("Selected") = False
                            Exit For
                        End If
                    Next
                Next

            Catch ex As Exception

            End Try
        End If
    End Sub
#End Region

End Class
