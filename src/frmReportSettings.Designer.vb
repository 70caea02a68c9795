<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmReportSettings
    Inherits UC.DI_UCRTLControl.RTLForm

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer. 
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim UserPreference1 As GaltaRio.Lib.DI_LibBAL.UI.UserPreference.UserPreference = New GaltaRio.Lib.DI_LibBAL.UI.UserPreference.UserPreference()
        Dim GraphPreference1 As GaltaRio.Lib.DI_LibBAL.UI.UserPreference.UserPreference.GraphPreference = New GaltaRio.Lib.DI_LibBAL.UI.UserPreference.UserPreference.GraphPreference()
        Dim DatabasePreference1 As GaltaRio.Lib.DI_LibBAL.UI.UserPreference.UserPreference.DatabasePreference = New GaltaRio.Lib.DI_LibBAL.UI.UserPreference.UserPreference.DatabasePreference()
        Dim DataviewPreference1 As GaltaRio.Lib.DI_LibBAL.UI.UserPreference.UserPreference.DataviewPreference = New GaltaRio.Lib.DI_LibBAL.UI.UserPreference.UserPreference.DataviewPreference()
        Dim GeneralPreference1 As GaltaRio.Lib.DI_LibBAL.UI.UserPreference.UserPreference.GeneralPreference = New GaltaRio.Lib.DI_LibBAL.UI.UserPreference.UserPreference.GeneralPreference()
        Dim IndicatorPreference1 As GaltaRio.Lib.DI_LibBAL.UI.UserPreference.UserPreference.IndicatorPreference = New GaltaRio.Lib.DI_LibBAL.UI.UserPreference.UserPreference.IndicatorPreference()
        Dim LanguagePreference1 As GaltaRio.Lib.DI_LibBAL.UI.UserPreference.UserPreference.LanguagePreference = New GaltaRio.Lib.DI_LibBAL.UI.UserPreference.UserPreference.LanguagePreference()
        Dim MapPrefernce1 As GaltaRio.Lib.DI_LibBAL.UI.UserPreference.UserPreference.MapPrefernce = New GaltaRio.Lib.DI_LibBAL.UI.UserPreference.UserPreference.MapPrefernce()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmReportSettings))
        Dim MruPreference1 As GaltaRio.Lib.DI_LibBAL.UI.UserPreference.UserPreference.MRUPreference = New GaltaRio.Lib.DI_LibBAL.UI.UserPreference.UserPreference.MRUPreference()
        Dim SoundPreference1 As GaltaRio.Lib.DI_LibBAL.UI.UserPreference.UserPreference.SoundPreference = New GaltaRio.Lib.DI_LibBAL.UI.UserPreference.UserPreference.SoundPreference()
        Dim UserSelection1 As GaltaRio.Lib.DI_LibDAL.UserSelection.UserSelection = New GaltaRio.Lib.DI_LibDAL.UserSelection.UserSelection()
        Dim DataViewFilters1 As GaltaRio.Lib.DI_LibDAL.UserSelection.DataViewFilters = New GaltaRio.Lib.DI_LibDAL.UserSelection.DataViewFilters()
        Dim DataValueFilter1 As GaltaRio.Lib.DI_LibDAL.UserSelection.DataValueFilter = New GaltaRio.Lib.DI_LibDAL.UserSelection.DataValueFilter()
        Dim UserPreference2 As GaltaRio.Lib.DI_LibBAL.UI.UserPreference.UserPreference = New GaltaRio.Lib.DI_LibBAL.UI.UserPreference.UserPreference()
        Dim GraphPreference2 As GaltaRio.Lib.DI_LibBAL.UI.UserPreference.UserPreference.GraphPreference = New GaltaRio.Lib.DI_LibBAL.UI.UserPreference.UserPreference.GraphPreference()
        Dim DatabasePreference2 As GaltaRio.Lib.DI_LibBAL.UI.UserPreference.UserPreference.DatabasePreference = New GaltaRio.Lib.DI_LibBAL.UI.UserPreference.UserPreference.DatabasePreference()
        Dim DataviewPreference2 As GaltaRio.Lib.DI_LibBAL.UI.UserPreference.UserPreference.DataviewPreference = New GaltaRio.Lib.DI_LibBAL.UI.UserPreference.UserPreference.DataviewPreference()
        Dim GeneralPreference2 As GaltaRio.Lib.DI_LibBAL.UI.UserPreference.UserPreference.GeneralPreference = New GaltaRio.Lib.DI_LibBAL.UI.UserPreference.UserPreference.GeneralPreference()
        Dim IndicatorPreference2 As GaltaRio.Lib.DI_LibBAL.UI.UserPreference.UserPreference.IndicatorPreference = New GaltaRio.Lib.DI_LibBAL.UI.UserPreference.UserPreference.IndicatorPreference()
        Dim LanguagePreference2 As GaltaRio.Lib.DI_LibBAL.UI.UserPreference.UserPreference.LanguagePreference = New GaltaRio.Lib.DI_LibBAL.UI.UserPreference.UserPreference.LanguagePreference()
        Dim MapPrefernce2 As GaltaRio.Lib.DI_LibBAL.UI.UserPreference.UserPreference.MapPrefernce = New GaltaRio.Lib.DI_LibBAL.UI.UserPreference.UserPreference.MapPrefernce()
        Dim MruPreference2 As GaltaRio.Lib.DI_LibBAL.UI.UserPreference.UserPreference.MRUPreference = New GaltaRio.Lib.DI_LibBAL.UI.UserPreference.UserPreference.MRUPreference()
        Dim SoundPreference2 As GaltaRio.Lib.DI_LibBAL.UI.UserPreference.UserPreference.SoundPreference = New GaltaRio.Lib.DI_LibBAL.UI.UserPreference.UserPreference.SoundPreference()
        Dim UserSelection2 As GaltaRio.Lib.DI_LibDAL.UserSelection.UserSelection = New GaltaRio.Lib.DI_LibDAL.UserSelection.UserSelection()
        Dim DataViewFilters2 As GaltaRio.Lib.DI_LibDAL.UserSelection.DataViewFilters = New GaltaRio.Lib.DI_LibDAL.UserSelection.DataViewFilters()
        Dim DataValueFilter2 As GaltaRio.Lib.DI_LibDAL.UserSelection.DataValueFilter = New GaltaRio.Lib.DI_LibDAL.UserSelection.DataValueFilter()
        Dim UserPreference3 As GaltaRio.Lib.DI_LibBAL.UI.UserPreference.UserPreference = New GaltaRio.Lib.DI_LibBAL.UI.UserPreference.UserPreference()
        Dim GraphPreference3 As GaltaRio.Lib.DI_LibBAL.UI.UserPreference.UserPreference.GraphPreference = New GaltaRio.Lib.DI_LibBAL.UI.UserPreference.UserPreference.GraphPreference()
        Dim DatabasePreference3 As GaltaRio.Lib.DI_LibBAL.UI.UserPreference.UserPreference.DatabasePreference = New GaltaRio.Lib.DI_LibBAL.UI.UserPreference.UserPreference.DatabasePreference()
        Dim DataviewPreference3 As GaltaRio.Lib.DI_LibBAL.UI.UserPreference.UserPreference.DataviewPreference = New GaltaRio.Lib.DI_LibBAL.UI.UserPreference.UserPreference.DataviewPreference()
        Dim GeneralPreference3 As GaltaRio.Lib.DI_LibBAL.UI.UserPreference.UserPreference.GeneralPreference = New GaltaRio.Lib.DI_LibBAL.UI.UserPreference.UserPreference.GeneralPreference()
        Dim IndicatorPreference3 As GaltaRio.Lib.DI_LibBAL.UI.UserPreference.UserPreference.IndicatorPreference = New GaltaRio.Lib.DI_LibBAL.UI.UserPreference.UserPreference.IndicatorPreference()
        Dim LanguagePreference3 As GaltaRio.Lib.DI_LibBAL.UI.UserPreference.UserPreference.LanguagePreference = New GaltaRio.Lib.DI_LibBAL.UI.UserPreference.UserPreference.LanguagePreference()
        Dim MapPrefernce3 As GaltaRio.Lib.DI_LibBAL.UI.UserPreference.UserPreference.MapPrefernce = New GaltaRio.Lib.DI_LibBAL.UI.UserPreference.UserPreference.MapPrefernce()
        Dim MruPreference3 As GaltaRio.Lib.DI_LibBAL.UI.UserPreference.UserPreference.MRUPreference = New GaltaRio.Lib.DI_LibBAL.UI.UserPreference.UserPreference.MRUPreference()
        Dim SoundPreference3 As GaltaRio.Lib.DI_LibBAL.UI.UserPreference.UserPreference.SoundPreference = New GaltaRio.Lib.DI_LibBAL.UI.UserPreference.UserPreference.SoundPreference()
        Dim UserSelection3 As GaltaRio.Lib.DI_LibDAL.UserSelection.UserSelection = New GaltaRio.Lib.DI_LibDAL.UserSelection.UserSelection()
        Dim DataViewFilters3 As GaltaRio.Lib.DI_LibDAL.UserSelection.DataViewFilters = New GaltaRio.Lib.DI_LibDAL.UserSelection.DataViewFilters()
        Dim DataValueFilter3 As GaltaRio.Lib.DI_LibDAL.UserSelection.DataValueFilter = New GaltaRio.Lib.DI_LibDAL.UserSelection.DataValueFilter()
        Me.pnlBottom = New GaltaRio.UC.DI_UCRTLControl.RTLPanel()
        Me.btnBack = New System.Windows.Forms.Button()
        Me.btnNext = New System.Windows.Forms.Button()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.btnFinish = New System.Windows.Forms.Button()
        Me.pnlReport = New GaltaRio.UC.DI_UCRTLControl.RTLPanel()
        Me.tcReport = New GaltaRio.UC.DI_UCRTLControl.RTLTabControl()
        Me.tpArea = New GaltaRio.UC.DI_UCRTLControl.RTLTabPage()
        Me.pnlAreaSelection = New GaltaRio.UC.DI_UCRTLControl.RTLPanel()
        Me.lstArea = New GaltaRio.UC.DI_UCListViewControl.ListViewControl()
        Me.trvArea = New GaltaRio.UC.DI_UCTreeSelectionControl.TreeSelectionControl()
        Me.pnlAreaToolbar = New GaltaRio.UC.DI_UCRTLControl.RTLPanel()
        Me.chkShowDataExists = New System.Windows.Forms.CheckBox()
        Me.lblAreaClearAll = New System.Windows.Forms.Label()
        Me.lblAreaTreeToggle = New System.Windows.Forms.Label()
        Me.lblAreaMetadata = New System.Windows.Forms.Label()
        Me.lblAreaSelectAll = New System.Windows.Forms.Label()
        Me.tpTimePeriod = New GaltaRio.UC.DI_UCRTLControl.RTLTabPage()
        Me.pnlTimeperiod = New GaltaRio.UC.DI_UCRTLControl.RTLPanel()
        Me.lvwTimePeriod = New GaltaRio.UC.DI_UCListViewControl.ListViewControl()
        Me.pnlTimePeriodToolbar = New GaltaRio.UC.DI_UCRTLControl.RTLPanel()
        Me.chkMRD = New System.Windows.Forms.CheckBox()
        Me.lblTimePeriodClearAll = New System.Windows.Forms.Label()
        Me.lblTimePeriodSelectAll = New System.Windows.Forms.Label()
        Me.pnlExpandCollapse = New GaltaRio.UC.DI_UCRTLControl.RTLPanel()
        Me.picShowHideTimePeriods = New System.Windows.Forms.PictureBox()
        Me.txtExcludedTimePeriods = New System.Windows.Forms.TextBox()
        Me.tpSource = New GaltaRio.UC.DI_UCRTLControl.RTLTabPage()
        Me.dgvSource = New System.Windows.Forms.DataGridView()
        Me.pnlSourceTop = New GaltaRio.UC.DI_UCRTLControl.RTLPanel()
        Me.lblSourceAvl = New GaltaRio.UC.DI_UCLabelPanelControl.DI5_LabelPanel()
        Me.DiRecommendedSourceUIControl1 = New GaltaRio.UC.DI_UCRecommendedSourceUIControl.DIRecommendedSourceUIControl()
        Me.pnlBottom.SuspendLayout()
        Me.pnlReport.SuspendLayout()
        Me.tcReport.SuspendLayout()
        Me.tpArea.SuspendLayout()
        Me.pnlAreaSelection.SuspendLayout()
        Me.pnlAreaToolbar.SuspendLayout()
        Me.tpTimePeriod.SuspendLayout()
        Me.pnlTimeperiod.SuspendLayout()
        Me.pnlTimePeriodToolbar.SuspendLayout()
        Me.pnlExpandCollapse.SuspendLayout()
        CType(Me.picShowHideTimePeriods, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tpSource.SuspendLayout()
        CType(Me.dgvSource, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlSourceTop.SuspendLayout()
        Me.SuspendLayout()
        '
        'pnlBottom
        '
        Me.pnlBottom.Controls.Add(Me.btnBack)
        Me.pnlBottom.Controls.Add(Me.btnNext)
        Me.pnlBottom.Controls.Add(Me.btnCancel)
        Me.pnlBottom.Controls.Add(Me.btnFinish)
        Me.pnlBottom.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pnlBottom.Location = New System.Drawing.Point(0, 589)
        Me.pnlBottom.Name = "pnlBottom"
        Me.pnlBottom.Size = New System.Drawing.Size(687, 38)
        Me.pnlBottom.TabIndex = 0
        '
        'btnBack
        '
        Me.btnBack.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnBack.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnBack.Location = New System.Drawing.Point(438, 9)
        Me.btnBack.Name = "btnBack"
        Me.btnBack.Size = New System.Drawing.Size(74, 21)
        Me.btnBack.TabIndex = 15
        Me.btnBack.Text = "Back"
        '
        'btnNext
        '
        Me.btnNext.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnNext.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnNext.Location = New System.Drawing.Point(518, 9)
        Me.btnNext.Name = "btnNext"
        Me.btnNext.Size = New System.Drawing.Size(74, 21)
        Me.btnNext.TabIndex = 14
        Me.btnNext.Text = "Next"
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCancel.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnCancel.Location = New System.Drawing.Point(358, 9)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(74, 21)
        Me.btnCancel.TabIndex = 13
        Me.btnCancel.Text = "Cancel"
        '
        'btnFinish
        '
        Me.btnFinish.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnFinish.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnFinish.Location = New System.Drawing.Point(601, 9)
        Me.btnFinish.Name = "btnFinish"
        Me.btnFinish.Size = New System.Drawing.Size(74, 21)
        Me.btnFinish.TabIndex = 12
        Me.btnFinish.Text = "Finish"
        '
        'pnlReport
        '
        Me.pnlReport.Controls.Add(Me.tcReport)
        Me.pnlReport.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlReport.Location = New System.Drawing.Point(0, 0)
        Me.pnlReport.Name = "pnlReport"
        Me.pnlReport.Size = New System.Drawing.Size(687, 627)
        Me.pnlReport.TabIndex = 0
        '
        'tcReport
        '
        Me.tcReport.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                        Or System.Windows.Forms.AnchorStyles.Left) _
                        Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tcReport.Controls.Add(Me.tpArea)
        Me.tcReport.Controls.Add(Me.tpTimePeriod)
        Me.tcReport.Controls.Add(Me.tpSource)
        Me.tcReport.Location = New System.Drawing.Point(12, 12)
        Me.tcReport.Name = "tcReport"
        Me.tcReport.SelectedIndex = 0
        Me.tcReport.Size = New System.Drawing.Size(663, 571)
        Me.tcReport.TabIndex = 0
        '
        'tpArea
        '
        Me.tpArea.Controls.Add(Me.pnlAreaSelection)
        Me.tpArea.Controls.Add(Me.pnlAreaToolbar)
        Me.tpArea.Location = New System.Drawing.Point(4, 22)
        Me.tpArea.Name = "tpArea"
        Me.tpArea.Padding = New System.Windows.Forms.Padding(3)
        Me.tpArea.Size = New System.Drawing.Size(655, 545)
        Me.tpArea.TabIndex = 0
        Me.tpArea.Text = "Area"
        Me.tpArea.UseVisualStyleBackColor = True
        '
        'pnlAreaSelection
        '
        Me.pnlAreaSelection.Controls.Add(Me.lstArea)
        Me.pnlAreaSelection.Controls.Add(Me.trvArea)
        Me.pnlAreaSelection.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlAreaSelection.Location = New System.Drawing.Point(3, 33)
        Me.pnlAreaSelection.Name = "pnlAreaSelection"
        Me.pnlAreaSelection.Size = New System.Drawing.Size(649, 509)
        Me.pnlAreaSelection.TabIndex = 1
        '
        'lstArea
        '
        Me.lstArea.AreaLevel = 1
        Me.lstArea.AutoSizeSearchPanel = False
        Me.lstArea.CheckedIfSingleItemAvailable = True
        GraphPreference1.ChartType = 51
        UserPreference1.Chart = GraphPreference1
        DatabasePreference1.DatabaseLanguage = "_en"
        DatabasePreference1.DefaultDbInfo = ""
        DatabasePreference1.SelectedConnectionDetail = Nothing
        DatabasePreference1.SelectedConnectionName = ""
        DatabasePreference1.SelectedDatasetName = ""
        DatabasePreference1.SelectedDatasetPrefix = ""
        DatabasePreference1.SelectedDbInfo = ""
        DatabasePreference1.SqlExpressInstanceName = "\sqlexpress"
        UserPreference1.Database = DatabasePreference1
        DataviewPreference1.AllowRowFiltering = False
        DataviewPreference1.DataValueAlignment = GaltaRio.Lib.DI_LibBAL.UI.UserPreference.UserPreference.Alignment.Right
        DataviewPreference1.DataviewAlternateColor = "#ECECFF"
        DataviewPreference1.DecimalPrecision = 2
        DataviewPreference1.DIWizardGraphPreviewLimit = 10000
        DataviewPreference1.DIWizardTablePreviewLimit = 20000
        DataviewPreference1.Fields = Nothing
        DataviewPreference1.GraphPresentationLimit = 20000
        DataviewPreference1.GraphPreviewLimit = 100
        DataviewPreference1.ICConventionGIds = ""
        DataviewPreference1.ICFields = ""
        DataviewPreference1.ICGoalGIds = ""
        DataviewPreference1.ICInstitutionalGIds = ""
        DataviewPreference1.ICSectorGIds = ""
        DataviewPreference1.ICSourceGIds = ""
        DataviewPreference1.ICThemeGIds = ""
        DataviewPreference1.MetadataAreaField = ""
        DataviewPreference1.MetadataIndicatorField = ""
        DataviewPreference1.MetadataSourceField = ""
        DataviewPreference1.PreviewHeight = 350
        DataviewPreference1.ShowDataviewAlternateColor = True
        DataviewPreference1.ShowPreview = True
        DataviewPreference1.SortFields = ""
        DataviewPreference1.TablePresentationLimit = 20000
        DataviewPreference1.TablePreviewLimit = 20000
        UserPreference1.DataView = DataviewPreference1
        GeneralPreference1.AdaptationPath = ""
        GeneralPreference1.AreaDockHorizontal = False
        GeneralPreference1.ClassicView = False
        GeneralPreference1.GlobalColor = "#243E94"
        GeneralPreference1.IndicatorDockHorizontal = False
        GeneralPreference1.LastGalleryLocation = ""
        GeneralPreference1.PageNumber = 1
        GeneralPreference1.PageSize = 1000
        GeneralPreference1.RecommendedSourceColor = "#D8E8FF"
        GeneralPreference1.ShowAutoSelectDialog = False
        GeneralPreference1.ShowComments = False
        GeneralPreference1.ShowExcel = True
        GeneralPreference1.ShowGlobalColor = True
        GeneralPreference1.ShowPresentationSaveDialog = True
        GeneralPreference1.ShowRecommendedSourceColor = True
        GeneralPreference1.SortAreaTreeByAreaId = True
        GeneralPreference1.SourceDockHorizontal = False
        UserPreference1.General = GeneralPreference1
        IndicatorPreference1.DefaultICType = GaltaRio.Lib.DI_LibDAL.Queries.ICType.Theme
        IndicatorPreference1.SelectedICType = CType(127, GaltaRio.Lib.DI_LibBAL.UI.UserPreference.UserPreference.ICTypes)
        IndicatorPreference1.ShowIndicatorWithData = False
        IndicatorPreference1.XMLSelectedICType = 127
        UserPreference1.Indicator = IndicatorPreference1
        LanguagePreference1.FontName = "Arial"
        LanguagePreference1.FontSize = 8
        LanguagePreference1.FontStyle = System.Drawing.FontStyle.Regular
        LanguagePreference1.InterfaceLanguage = "DI_English [en]"
        UserPreference1.Language = LanguagePreference1
        MapPrefernce1.DefaultLegendColors = CType(resources.GetObject("MapPrefernce4.DefaultLegendColors"), System.Collections.Generic.List(Of String))
        MapPrefernce1.WorldWindPath = "C:\Galtario\World Wind 1.3"
        UserPreference1.Mapping = MapPrefernce1
        MruPreference1.MRUDatabase = CType(resources.GetObject("MruPreference4.MRUDatabase"), System.Collections.Generic.List(Of String))
        MruPreference1.MRULanguage = CType(resources.GetObject("MruPreference4.MRULanguage"), System.Collections.Generic.List(Of String))
        UserPreference1.MRU = MruPreference1
        SoundPreference1.Mute = True
        SoundPreference1.SoundFile = "Default.wav"
        UserPreference1.Sound = SoundPreference1
        UserPreference1.UserPreferenceChanged = GaltaRio.Lib.DI_LibBAL.UI.UserPreference.UserPreference.AffectedDataview.CompleteRefresh
        UserSelection1.AreaIds = ""
        UserSelection1.AreaNIds = ""
        DataValueFilter1.FromDataValue = 0R
        DataValueFilter1.OpertorType = GaltaRio.Lib.DI_LibDAL.UserSelection.OpertorType.Equals
        DataValueFilter1.ToDataValue = 0R
        DataViewFilters1.DataValueFilter = DataValueFilter1
        DataViewFilters1.DeletedDataGIds = ""
        DataViewFilters1.DeletedDataNIds = ""
        DataViewFilters1.DeletedRanks = ""
        DataViewFilters1.DeletedSourceNames = ""
        DataViewFilters1.DeletedSourceNIds = ""
        DataViewFilters1.DeletedSubgroupGIds = ""
        DataViewFilters1.DeletedSubgroupNIds = ""
        DataViewFilters1.DeletedUnitGIds = ""
        DataViewFilters1.DeletedUnitNIds = ""
        DataViewFilters1.IndicatorDataValueFilters = CType(resources.GetObject("DataViewFilters4.IndicatorDataValueFilters"), GaltaRio.Lib.DI_LibDAL.UserSelection.IndicatorDataValueFilters)
        DataViewFilters1.MostRecentData = False
        DataViewFilters1.ShowRecommendedSourceByRank = True
        DataViewFilters1.ShowSourceByIUS = True
        DataViewFilters1.ShowSubgroupByIndicator = True
        DataViewFilters1.ShowUnitByIndicator = True
        DataViewFilters1.UltraWinGridAutoFilters = CType(resources.GetObject("DataViewFilters4.UltraWinGridAutoFilters"), GaltaRio.Lib.DI_LibDAL.UserSelection.UltraWinGridAutoFilters)
        UserSelection1.DataViewFilters = DataViewFilters1
        UserSelection1.ICGIds = ""
        UserSelection1.ICNIds = ""
        UserSelection1.IndicatorGIds = ""
        UserSelection1.IndicatorNIds = ""
        UserSelection1.ShowIUS = True
        UserSelection1.SourceNames = ""
        UserSelection1.SourceNIds = ""
        UserSelection1.SubgroupValGIds = ""
        UserSelection1.SubgroupValNIds = ""
        UserSelection1.TimePeriodNIds = ""
        UserSelection1.TimePeriods = ""
        UserSelection1.UnitGIds = ""
        UserSelection1.UnitNIds = ""
        UserSelection1.UserSelectionChanged = True
        UserPreference1.UserSelection = UserSelection1
        Me.lstArea.DIUserPreference = UserPreference1
        Me.lstArea.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lstArea.Enable = True
        Me.lstArea.EnableAreaLevelCombo = True
        Me.lstArea.FilterString = ""
        Me.lstArea.IndicatorDisplayType = GaltaRio.UC.DI_UCListViewControl.IndicatorDisplayType.Subgroup_and_Units_Separately
        Me.lstArea.ISSearchEnable = True
        Me.lstArea.ListType = GaltaRio.Lib.DI_LibBAL.Controls.ListViewBAL.ListViewType.Area
        Me.lstArea.Location = New System.Drawing.Point(0, 0)
        Me.lstArea.Name = "lstArea"
        Me.lstArea.ShowMostRecentTimeperiods = False
        Me.lstArea.ShowPlusMinus = False
        Me.lstArea.ShowSearchPanel = True
        Me.lstArea.Size = New System.Drawing.Size(649, 509)
        Me.lstArea.SortType = GaltaRio.Lib.DI_LibBAL.Controls.ListViewBAL.ListViewSortType.Ascending
        Me.lstArea.TabIndex = 0
        Me.lstArea.Visible = False
        '
        'trvArea
        '
        Me.trvArea.BackColor = System.Drawing.Color.Transparent
        Me.trvArea.Dock = System.Windows.Forms.DockStyle.Fill
        Me.trvArea.DockToHorizontal = False
        Me.trvArea.GlobalColor = System.Drawing.Color.FromArgb(CType(CType(36, Byte), Integer), CType(CType(62, Byte), Integer), CType(CType(148, Byte), Integer))
        Me.trvArea.IndicatorClassificationType = GaltaRio.Lib.DI_LibDAL.Queries.ICType.Theme
        Me.trvArea.IsAutoFill = False
        Me.trvArea.LinesPerPage = 50
        Me.trvArea.Location = New System.Drawing.Point(0, 0)
        Me.trvArea.Name = "trvArea"
        Me.trvArea.Paging = False
        Me.trvArea.ShowAreaLevelSelector = False
        Me.trvArea.ShowAreaMapForSelection = False
        Me.trvArea.ShowAutoSelector = True
        Me.trvArea.ShowIUSButton = False
        Me.trvArea.ShowSearchIcon = True
        Me.trvArea.Size = New System.Drawing.Size(649, 509)
        Me.trvArea.TabIndex = 1
        Me.trvArea.TempFolderPath = ""
        Me.trvArea.TreeType = GaltaRio.UC.DI_UCTreeControl.TreeType.CheckBox
        GraphPreference2.ChartType = 51
        UserPreference2.Chart = GraphPreference2
        DatabasePreference2.DatabaseLanguage = "_en"
        DatabasePreference2.DefaultDbInfo = ""
        DatabasePreference2.SelectedConnectionDetail = Nothing
        DatabasePreference2.SelectedConnectionName = ""
        DatabasePreference2.SelectedDatasetName = ""
        DatabasePreference2.SelectedDatasetPrefix = ""
        DatabasePreference2.SelectedDbInfo = ""
        DatabasePreference2.SqlExpressInstanceName = "\sqlexpress"
        UserPreference2.Database = DatabasePreference2
        DataviewPreference2.AllowRowFiltering = False
        DataviewPreference2.DataValueAlignment = GaltaRio.Lib.DI_LibBAL.UI.UserPreference.UserPreference.Alignment.Right
        DataviewPreference2.DataviewAlternateColor = "#ECECFF"
        DataviewPreference2.DecimalPrecision = 2
        DataviewPreference2.DIWizardGraphPreviewLimit = 10000
        DataviewPreference2.DIWizardTablePreviewLimit = 20000
        DataviewPreference2.Fields = Nothing
        DataviewPreference2.GraphPresentationLimit = 20000
        DataviewPreference2.GraphPreviewLimit = 100
        DataviewPreference2.ICConventionGIds = ""
        DataviewPreference2.ICFields = ""
        DataviewPreference2.ICGoalGIds = ""
        DataviewPreference2.ICInstitutionalGIds = ""
        DataviewPreference2.ICSectorGIds = ""
        DataviewPreference2.ICSourceGIds = ""
        DataviewPreference2.ICThemeGIds = ""
        DataviewPreference2.MetadataAreaField = ""
        DataviewPreference2.MetadataIndicatorField = ""
        DataviewPreference2.MetadataSourceField = ""
        DataviewPreference2.PreviewHeight = 350
        DataviewPreference2.ShowDataviewAlternateColor = True
        DataviewPreference2.ShowPreview = True
        DataviewPreference2.SortFields = ""
        DataviewPreference2.TablePresentationLimit = 20000
        DataviewPreference2.TablePreviewLimit = 20000
        UserPreference2.DataView = DataviewPreference2
        GeneralPreference2.AdaptationPath = ""
        GeneralPreference2.AreaDockHorizontal = False
        GeneralPreference2.ClassicView = False
        GeneralPreference2.GlobalColor = "#243E94"
        GeneralPreference2.IndicatorDockHorizontal = False
        GeneralPreference2.LastGalleryLocation = ""
        GeneralPreference2.PageNumber = 1
        GeneralPreference2.PageSize = 1000
        GeneralPreference2.RecommendedSourceColor = "#D8E8FF"
        GeneralPreference2.ShowAutoSelectDialog = False
        GeneralPreference2.ShowComments = False
        GeneralPreference2.ShowExcel = True
        GeneralPreference2.ShowGlobalColor = True
        GeneralPreference2.ShowPresentationSaveDialog = True
        GeneralPreference2.ShowRecommendedSourceColor = True
        GeneralPreference2.SortAreaTreeByAreaId = True
        GeneralPreference2.SourceDockHorizontal = False
        UserPreference2.General = GeneralPreference2
        IndicatorPreference2.DefaultICType = GaltaRio.Lib.DI_LibDAL.Queries.ICType.Theme
        IndicatorPreference2.SelectedICType = CType(127, GaltaRio.Lib.DI_LibBAL.UI.UserPreference.UserPreference.ICTypes)
        IndicatorPreference2.ShowIndicatorWithData = False
        IndicatorPreference2.XMLSelectedICType = 127
        UserPreference2.Indicator = IndicatorPreference2
        LanguagePreference2.FontName = "Arial"
        LanguagePreference2.FontSize = 8
        LanguagePreference2.FontStyle = System.Drawing.FontStyle.Regular
        LanguagePreference2.InterfaceLanguage = "DI_English [en]"
        UserPreference2.Language = LanguagePreference2
        MapPrefernce2.DefaultLegendColors = CType(resources.GetObject("MapPrefernce5.DefaultLegendColors"), System.Collections.Generic.List(Of String))
        MapPrefernce2.WorldWindPath = "C:\Galtario\World Wind 1.3"
        UserPreference2.Mapping = MapPrefernce2
        MruPreference2.MRUDatabase = CType(resources.GetObject("MruPreference5.MRUDatabase"), System.Collections.Generic.List(Of String))
        MruPreference2.MRULanguage = CType(resources.GetObject("MruPreference5.MRULanguage"), System.Collections.Generic.List(Of String))
        UserPreference2.MRU = MruPreference2
        SoundPreference2.Mute = True
        SoundPreference2.SoundFile = "Default.wav"
        UserPreference2.Sound = SoundPreference2
        UserPreference2.UserPreferenceChanged = GaltaRio.Lib.DI_LibBAL.UI.UserPreference.UserPreference.AffectedDataview.CompleteRefresh
        UserSelection2.AreaIds = ""
        UserSelection2.AreaNIds = ""
        DataValueFilter2.FromDataValue = 0R
        DataValueFilter2.OpertorType = GaltaRio.Lib.DI_LibDAL.UserSelection.OpertorType.Equals
        DataValueFilter2.ToDataValue = 0R
        DataViewFilters2.DataValueFilter = DataValueFilter2
        DataViewFilters2.DeletedDataGIds = ""
        DataViewFilters2.DeletedDataNIds = ""
        DataViewFilters2.DeletedRanks = ""
        DataViewFilters2.DeletedSourceNames = ""
        DataViewFilters2.DeletedSourceNIds = ""
        DataViewFilters2.DeletedSubgroupGIds = ""
        DataViewFilters2.DeletedSubgroupNIds = ""
        DataViewFilters2.DeletedUnitGIds = ""
        DataViewFilters2.DeletedUnitNIds = ""
        DataViewFilters2.IndicatorDataValueFilters = CType(resources.GetObject("DataViewFilters5.IndicatorDataValueFilters"), GaltaRio.Lib.DI_LibDAL.UserSelection.IndicatorDataValueFilters)
        DataViewFilters2.MostRecentData = False
        DataViewFilters2.ShowRecommendedSourceByRank = True
        DataViewFilters2.ShowSourceByIUS = True
        DataViewFilters2.ShowSubgroupByIndicator = True
        DataViewFilters2.ShowUnitByIndicator = True
        DataViewFilters2.UltraWinGridAutoFilters = CType(resources.GetObject("DataViewFilters5.UltraWinGridAutoFilters"), GaltaRio.Lib.DI_LibDAL.UserSelection.UltraWinGridAutoFilters)
        UserSelection2.DataViewFilters = DataViewFilters2
        UserSelection2.ICGIds = ""
        UserSelection2.ICNIds = ""
        UserSelection2.IndicatorGIds = ""
        UserSelection2.IndicatorNIds = ""
        UserSelection2.ShowIUS = True
        UserSelection2.SourceNames = ""
        UserSelection2.SourceNIds = ""
        UserSelection2.SubgroupValGIds = ""
        UserSelection2.SubgroupValNIds = ""
        UserSelection2.TimePeriodNIds = ""
        UserSelection2.TimePeriods = ""
        UserSelection2.UnitGIds = ""
        UserSelection2.UnitNIds = ""
        UserSelection2.UserSelectionChanged = True
        UserPreference2.UserSelection = UserSelection2
        Me.trvArea.UserPrefences = UserPreference2
        '
        'pnlAreaToolbar
        '
        Me.pnlAreaToolbar.BackColor = System.Drawing.Color.WhiteSmoke
        Me.pnlAreaToolbar.Controls.Add(Me.chkShowDataExists)
        Me.pnlAreaToolbar.Controls.Add(Me.lblAreaClearAll)
        Me.pnlAreaToolbar.Controls.Add(Me.lblAreaTreeToggle)
        Me.pnlAreaToolbar.Controls.Add(Me.lblAreaMetadata)
        Me.pnlAreaToolbar.Controls.Add(Me.lblAreaSelectAll)
        Me.pnlAreaToolbar.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlAreaToolbar.Location = New System.Drawing.Point(3, 3)
        Me.pnlAreaToolbar.Name = "pnlAreaToolbar"
        Me.pnlAreaToolbar.Size = New System.Drawing.Size(649, 30)
        Me.pnlAreaToolbar.TabIndex = 0
        '
        'chkShowDataExists
        '
        Me.chkShowDataExists.AutoSize = True
        Me.chkShowDataExists.BackColor = System.Drawing.Color.Transparent
        Me.chkShowDataExists.Checked = True
        Me.chkShowDataExists.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkShowDataExists.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkShowDataExists.ForeColor = System.Drawing.Color.Black
        Me.chkShowDataExists.Location = New System.Drawing.Point(312, 6)
        Me.chkShowDataExists.Name = "chkShowDataExists"
        Me.chkShowDataExists.Size = New System.Drawing.Size(140, 18)
        Me.chkShowDataExists.TabIndex = 10
        Me.chkShowDataExists.Text = "Show where data exist"
        Me.chkShowDataExists.UseVisualStyleBackColor = False
        '
        'lblAreaClearAll
        '
        Me.lblAreaClearAll.AutoSize = True
        Me.lblAreaClearAll.BackColor = System.Drawing.Color.Transparent
        Me.lblAreaClearAll.Cursor = System.Windows.Forms.Cursors.Hand
        Me.lblAreaClearAll.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblAreaClearAll.ForeColor = System.Drawing.Color.Black
        Me.lblAreaClearAll.Location = New System.Drawing.Point(69, 7)
        Me.lblAreaClearAll.Name = "lblAreaClearAll"
        Me.lblAreaClearAll.Size = New System.Drawing.Size(45, 14)
        Me.lblAreaClearAll.TabIndex = 9
        Me.lblAreaClearAll.Text = "Clear all"
        '
        'lblAreaTreeToggle
        '
        Me.lblAreaTreeToggle.AutoSize = True
        Me.lblAreaTreeToggle.BackColor = System.Drawing.Color.Transparent
        Me.lblAreaTreeToggle.Cursor = System.Windows.Forms.Cursors.Hand
        Me.lblAreaTreeToggle.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblAreaTreeToggle.ForeColor = System.Drawing.Color.Black
        Me.lblAreaTreeToggle.Location = New System.Drawing.Point(145, 7)
        Me.lblAreaTreeToggle.Name = "lblAreaTreeToggle"
        Me.lblAreaTreeToggle.Size = New System.Drawing.Size(56, 14)
        Me.lblAreaTreeToggle.TabIndex = 8
        Me.lblAreaTreeToggle.Text = "Tree view"
        '
        'lblAreaMetadata
        '
        Me.lblAreaMetadata.AutoSize = True
        Me.lblAreaMetadata.BackColor = System.Drawing.Color.Transparent
        Me.lblAreaMetadata.Cursor = System.Windows.Forms.Cursors.Hand
        Me.lblAreaMetadata.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblAreaMetadata.ForeColor = System.Drawing.Color.Black
        Me.lblAreaMetadata.Location = New System.Drawing.Point(225, 7)
        Me.lblAreaMetadata.Name = "lblAreaMetadata"
        Me.lblAreaMetadata.Size = New System.Drawing.Size(51, 14)
        Me.lblAreaMetadata.TabIndex = 7
        Me.lblAreaMetadata.Text = "Metadata"
        '
        'lblAreaSelectAll
        '
        Me.lblAreaSelectAll.AutoSize = True
        Me.lblAreaSelectAll.BackColor = System.Drawing.Color.Transparent
        Me.lblAreaSelectAll.Cursor = System.Windows.Forms.Cursors.Hand
        Me.lblAreaSelectAll.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblAreaSelectAll.ForeColor = System.Drawing.Color.Black
        Me.lblAreaSelectAll.Location = New System.Drawing.Point(5, 7)
        Me.lblAreaSelectAll.Name = "lblAreaSelectAll"
        Me.lblAreaSelectAll.Size = New System.Drawing.Size(50, 14)
        Me.lblAreaSelectAll.TabIndex = 6
        Me.lblAreaSelectAll.Text = "Select all"
        '
        'tpTimePeriod
        '
        Me.tpTimePeriod.Controls.Add(Me.pnlTimeperiod)
        Me.tpTimePeriod.Location = New System.Drawing.Point(4, 22)
        Me.tpTimePeriod.Name = "tpTimePeriod"
        Me.tpTimePeriod.Padding = New System.Windows.Forms.Padding(3)
        Me.tpTimePeriod.Size = New System.Drawing.Size(655, 545)
        Me.tpTimePeriod.TabIndex = 1
        Me.tpTimePeriod.Text = "Time Period"
        Me.tpTimePeriod.UseVisualStyleBackColor = True
        '
        'pnlTimeperiod
        '
        Me.pnlTimeperiod.Controls.Add(Me.lvwTimePeriod)
        Me.pnlTimeperiod.Controls.Add(Me.pnlTimePeriodToolbar)
        Me.pnlTimeperiod.Controls.Add(Me.pnlExpandCollapse)
        Me.pnlTimeperiod.Controls.Add(Me.txtExcludedTimePeriods)
        Me.pnlTimeperiod.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlTimeperiod.Location = New System.Drawing.Point(3, 3)
        Me.pnlTimeperiod.Name = "pnlTimeperiod"
        Me.pnlTimeperiod.Size = New System.Drawing.Size(649, 539)
        Me.pnlTimeperiod.TabIndex = 4
        '
        'lvwTimePeriod
        '
        Me.lvwTimePeriod.AreaLevel = 1
        Me.lvwTimePeriod.AutoSizeSearchPanel = False
        Me.lvwTimePeriod.CheckedIfSingleItemAvailable = True
        GraphPreference3.ChartType = 51
        UserPreference3.Chart = GraphPreference3
        DatabasePreference3.DatabaseLanguage = "_en"
        DatabasePreference3.DefaultDbInfo = ""
        DatabasePreference3.SelectedConnectionDetail = Nothing
        DatabasePreference3.SelectedConnectionName = ""
        DatabasePreference3.SelectedDatasetName = ""
        DatabasePreference3.SelectedDatasetPrefix = ""
        DatabasePreference3.SelectedDbInfo = ""
        DatabasePreference3.SqlExpressInstanceName = "\sqlexpress"
        UserPreference3.Database = DatabasePreference3
        DataviewPreference3.AllowRowFiltering = False
        DataviewPreference3.DataValueAlignment = GaltaRio.Lib.DI_LibBAL.UI.UserPreference.UserPreference.Alignment.Right
        DataviewPreference3.DataviewAlternateColor = "#ECECFF"
        DataviewPreference3.DecimalPrecision = 2
        DataviewPreference3.DIWizardGraphPreviewLimit = 10000
        DataviewPreference3.DIWizardTablePreviewLimit = 20000
        DataviewPreference3.Fields = Nothing
        DataviewPreference3.GraphPresentationLimit = 20000
        DataviewPreference3.GraphPreviewLimit = 100
        DataviewPreference3.ICConventionGIds = ""
        DataviewPreference3.ICFields = ""
        DataviewPreference3.ICGoalGIds = ""
        DataviewPreference3.ICInstitutionalGIds = ""
        DataviewPreference3.ICSectorGIds = ""
        DataviewPreference3.ICSourceGIds = ""
        DataviewPreference3.ICThemeGIds = ""
        DataviewPreference3.MetadataAreaField = ""
        DataviewPreference3.MetadataIndicatorField = ""
        DataviewPreference3.MetadataSourceField = ""
        DataviewPreference3.PreviewHeight = 350
        DataviewPreference3.ShowDataviewAlternateColor = True
        DataviewPreference3.ShowPreview = True
        DataviewPreference3.SortFields = ""
        DataviewPreference3.TablePresentationLimit = 20000
        DataviewPreference3.TablePreviewLimit = 20000
        UserPreference3.DataView = DataviewPreference3
        GeneralPreference3.AdaptationPath = ""
        GeneralPreference3.AreaDockHorizontal = False
        GeneralPreference3.ClassicView = False
        GeneralPreference3.GlobalColor = "#243E94"
        GeneralPreference3.IndicatorDockHorizontal = False
        GeneralPreference3.LastGalleryLocation = ""
        GeneralPreference3.PageNumber = 1
        GeneralPreference3.PageSize = 1000
        GeneralPreference3.RecommendedSourceColor = "#D8E8FF"
        GeneralPreference3.ShowAutoSelectDialog = False
        GeneralPreference3.ShowComments = False
        GeneralPreference3.ShowExcel = True
        GeneralPreference3.ShowGlobalColor = True
        GeneralPreference3.ShowPresentationSaveDialog = True
        GeneralPreference3.ShowRecommendedSourceColor = True
        GeneralPreference3.SortAreaTreeByAreaId = True
        GeneralPreference3.SourceDockHorizontal = False
        UserPreference3.General = GeneralPreference3
        IndicatorPreference3.DefaultICType = GaltaRio.Lib.DI_LibDAL.Queries.ICType.Theme
        IndicatorPreference3.SelectedICType = CType(127, GaltaRio.Lib.DI_LibBAL.UI.UserPreference.UserPreference.ICTypes)
        IndicatorPreference3.ShowIndicatorWithData = False
        IndicatorPreference3.XMLSelectedICType = 127
        UserPreference3.Indicator = IndicatorPreference3
        LanguagePreference3.FontName = "Arial"
        LanguagePreference3.FontSize = 8
        LanguagePreference3.FontStyle = System.Drawing.FontStyle.Regular
        LanguagePreference3.InterfaceLanguage = "DI_English [en]"
        UserPreference3.Language = LanguagePreference3
        MapPrefernce3.DefaultLegendColors = CType(resources.GetObject("MapPrefernce6.DefaultLegendColors"), System.Collections.Generic.List(Of String))
        MapPrefernce3.WorldWindPath = "C:\Galtario\World Wind 1.3"
        UserPreference3.Mapping = MapPrefernce3
        MruPreference3.MRUDatabase = CType(resources.GetObject("MruPreference6.MRUDatabase"), System.Collections.Generic.List(Of String))
        MruPreference3.MRULanguage = CType(resources.GetObject("MruPreference6.MRULanguage"), System.Collections.Generic.List(Of String))
        UserPreference3.MRU = MruPreference3
        SoundPreference3.Mute = True
        SoundPreference3.SoundFile = "Default.wav"
        UserPreference3.Sound = SoundPreference3
        UserPreference3.UserPreferenceChanged = GaltaRio.Lib.DI_LibBAL.UI.UserPreference.UserPreference.AffectedDataview.CompleteRefresh
        UserSelection3.AreaIds = ""
        UserSelection3.AreaNIds = ""
        DataValueFilter3.FromDataValue = 0R
        DataValueFilter3.OpertorType = GaltaRio.Lib.DI_LibDAL.UserSelection.OpertorType.Equals
        DataValueFilter3.ToDataValue = 0R
        DataViewFilters3.DataValueFilter = DataValueFilter3
        DataViewFilters3.DeletedDataGIds = ""
        DataViewFilters3.DeletedDataNIds = ""
        DataViewFilters3.DeletedRanks = ""
        DataViewFilters3.DeletedSourceNames = ""
        DataViewFilters3.DeletedSourceNIds = ""
        DataViewFilters3.DeletedSubgroupGIds = ""
        DataViewFilters3.DeletedSubgroupNIds = ""
        DataViewFilters3.DeletedUnitGIds = ""
        DataViewFilters3.DeletedUnitNIds = ""
        DataViewFilters3.IndicatorDataValueFilters = CType(resources.GetObject("DataViewFilters6.IndicatorDataValueFilters"), GaltaRio.Lib.DI_LibDAL.UserSelection.IndicatorDataValueFilters)
        DataViewFilters3.MostRecentData = False
        DataViewFilters3.ShowRecommendedSourceByRank = True
        DataViewFilters3.ShowSourceByIUS = True
        DataViewFilters3.ShowSubgroupByIndicator = True
        DataViewFilters3.ShowUnitByIndicator = True
        DataViewFilters3.UltraWinGridAutoFilters = CType(resources.GetObject("DataViewFilters6.UltraWinGridAutoFilters"), GaltaRio.Lib.DI_LibDAL.UserSelection.UltraWinGridAutoFilters)
        UserSelection3.DataViewFilters = DataViewFilters3
        UserSelection3.ICGIds = ""
        UserSelection3.ICNIds = ""
        UserSelection3.IndicatorGIds = ""
        UserSelection3.IndicatorNIds = ""
        UserSelection3.ShowIUS = True
        UserSelection3.SourceNames = ""
        UserSelection3.SourceNIds = ""
        UserSelection3.SubgroupValGIds = ""
        UserSelection3.SubgroupValNIds = ""
        UserSelection3.TimePeriodNIds = ""
        UserSelection3.TimePeriods = ""
        UserSelection3.UnitGIds = ""
        UserSelection3.UnitNIds = ""
        UserSelection3.UserSelectionChanged = True
        UserPreference3.UserSelection = UserSelection3
        Me.lvwTimePeriod.DIUserPreference = UserPreference3
        Me.lvwTimePeriod.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lvwTimePeriod.Enable = True
        Me.lvwTimePeriod.EnableAreaLevelCombo = True
        Me.lvwTimePeriod.FilterString = ""
        Me.lvwTimePeriod.IndicatorDisplayType = GaltaRio.UC.DI_UCListViewControl.IndicatorDisplayType.Subgroup_and_Units_Separately
        Me.lvwTimePeriod.ISSearchEnable = True
        Me.lvwTimePeriod.ListType = GaltaRio.Lib.DI_LibBAL.Controls.ListViewBAL.ListViewType.TimePeriod
        Me.lvwTimePeriod.Location = New System.Drawing.Point(0, 30)
        Me.lvwTimePeriod.Name = "lvwTimePeriod"
        Me.lvwTimePeriod.ShowMostRecentTimeperiods = False
        Me.lvwTimePeriod.ShowPlusMinus = False
        Me.lvwTimePeriod.ShowSearchPanel = True
        Me.lvwTimePeriod.Size = New System.Drawing.Size(649, 450)
        Me.lvwTimePeriod.SortType = GaltaRio.Lib.DI_LibBAL.Controls.ListViewBAL.ListViewSortType.Ascending
        Me.lvwTimePeriod.TabIndex = 1
        '
        'pnlTimePeriodToolbar
        '
        Me.pnlTimePeriodToolbar.BackColor = System.Drawing.Color.WhiteSmoke
        Me.pnlTimePeriodToolbar.Controls.Add(Me.chkMRD)
        Me.pnlTimePeriodToolbar.Controls.Add(Me.lblTimePeriodClearAll)
        Me.pnlTimePeriodToolbar.Controls.Add(Me.lblTimePeriodSelectAll)
        Me.pnlTimePeriodToolbar.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlTimePeriodToolbar.Location = New System.Drawing.Point(0, 0)
        Me.pnlTimePeriodToolbar.Name = "pnlTimePeriodToolbar"
        Me.pnlTimePeriodToolbar.Size = New System.Drawing.Size(649, 30)
        Me.pnlTimePeriodToolbar.TabIndex = 5
        '
        'chkMRD
        '
        Me.chkMRD.AutoSize = True
        Me.chkMRD.BackColor = System.Drawing.Color.Transparent
        Me.chkMRD.Checked = True
        Me.chkMRD.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkMRD.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkMRD.ForeColor = System.Drawing.Color.Black
        Me.chkMRD.Location = New System.Drawing.Point(136, 6)
        Me.chkMRD.Name = "chkMRD"
        Me.chkMRD.Size = New System.Drawing.Size(141, 18)
        Me.chkMRD.TabIndex = 10
        Me.chkMRD.Text = "Most Recent TimePeriod"
        Me.chkMRD.UseVisualStyleBackColor = False
        '
        'lblTimePeriodClearAll
        '
        Me.lblTimePeriodClearAll.AutoSize = True
        Me.lblTimePeriodClearAll.BackColor = System.Drawing.Color.Transparent
        Me.lblTimePeriodClearAll.Cursor = System.Windows.Forms.Cursors.Hand
        Me.lblTimePeriodClearAll.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblTimePeriodClearAll.ForeColor = System.Drawing.Color.Black
        Me.lblTimePeriodClearAll.Location = New System.Drawing.Point(69, 7)
        Me.lblTimePeriodClearAll.Name = "lblTimePeriodClearAll"
        Me.lblTimePeriodClearAll.Size = New System.Drawing.Size(45, 14)
        Me.lblTimePeriodClearAll.TabIndex = 9
        Me.lblTimePeriodClearAll.Text = "Clear all"
        '
        'lblTimePeriodSelectAll
        '
        Me.lblTimePeriodSelectAll.AutoSize = True
        Me.lblTimePeriodSelectAll.BackColor = System.Drawing.Color.Transparent
        Me.lblTimePeriodSelectAll.Cursor = System.Windows.Forms.Cursors.Hand
        Me.lblTimePeriodSelectAll.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblTimePeriodSelectAll.ForeColor = System.Drawing.Color.Black
        Me.lblTimePeriodSelectAll.Location = New System.Drawing.Point(5, 7)
        Me.lblTimePeriodSelectAll.Name = "lblTimePeriodSelectAll"
        Me.lblTimePeriodSelectAll.Size = New System.Drawing.Size(50, 14)
        Me.lblTimePeriodSelectAll.TabIndex = 6
        Me.lblTimePeriodSelectAll.Text = "Select all"
        '
        'pnlExpandCollapse
        '
        Me.pnlExpandCollapse.Controls.Add(Me.picShowHideTimePeriods)
        Me.pnlExpandCollapse.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pnlExpandCollapse.Location = New System.Drawing.Point(0, 480)
        Me.pnlExpandCollapse.Name = "pnlExpandCollapse"
        Me.pnlExpandCollapse.Size = New System.Drawing.Size(649, 14)
        Me.pnlExpandCollapse.TabIndex = 4
        '
        'picShowHideTimePeriods
        '
        Me.picShowHideTimePeriods.Image = CType(resources.GetObject("picShowHideTimePeriods.Image"), System.Drawing.Image)
        Me.picShowHideTimePeriods.Location = New System.Drawing.Point(292, 0)
        Me.picShowHideTimePeriods.Name = "picShowHideTimePeriods"
        Me.picShowHideTimePeriods.Size = New System.Drawing.Size(36, 14)
        Me.picShowHideTimePeriods.TabIndex = 0
        Me.picShowHideTimePeriods.TabStop = False
        '
        'txtExcludedTimePeriods
        '
        Me.txtExcludedTimePeriods.BackColor = System.Drawing.SystemColors.Control
        Me.txtExcludedTimePeriods.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtExcludedTimePeriods.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.txtExcludedTimePeriods.ForeColor = System.Drawing.SystemColors.Desktop
        Me.txtExcludedTimePeriods.Location = New System.Drawing.Point(0, 494)
        Me.txtExcludedTimePeriods.Multiline = True
        Me.txtExcludedTimePeriods.Name = "txtExcludedTimePeriods"
        Me.txtExcludedTimePeriods.ReadOnly = True
        Me.txtExcludedTimePeriods.Size = New System.Drawing.Size(649, 45)
        Me.txtExcludedTimePeriods.TabIndex = 3
        Me.txtExcludedTimePeriods.Text = "Exclude"
        '
        'tpSource
        '
        Me.tpSource.Controls.Add(Me.dgvSource)
        Me.tpSource.Controls.Add(Me.DiRecommendedSourceUIControl1)
        Me.tpSource.Controls.Add(Me.pnlSourceTop)
        Me.tpSource.Location = New System.Drawing.Point(4, 22)
        Me.tpSource.Name = "tpSource"
        Me.tpSource.Size = New System.Drawing.Size(655, 545)
        Me.tpSource.TabIndex = 2
        Me.tpSource.Text = "Source"
        Me.tpSource.UseVisualStyleBackColor = True
        '
        'dgvSource
        '
        Me.dgvSource.AllowUserToAddRows = False
        Me.dgvSource.AllowUserToDeleteRows = False
        Me.dgvSource.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvSource.Dock = System.Windows.Forms.DockStyle.Fill
        Me.dgvSource.Location = New System.Drawing.Point(0, 30)
        Me.dgvSource.Name = "dgvSource"
        Me.dgvSource.Size = New System.Drawing.Size(655, 515)
        Me.dgvSource.TabIndex = 4
        '
        'pnlSourceTop
        '
        Me.pnlSourceTop.BackColor = System.Drawing.Color.WhiteSmoke
        Me.pnlSourceTop.Controls.Add(Me.lblSourceAvl)
        Me.pnlSourceTop.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlSourceTop.Location = New System.Drawing.Point(0, 0)
        Me.pnlSourceTop.Name = "pnlSourceTop"
        Me.pnlSourceTop.Size = New System.Drawing.Size(655, 30)
        Me.pnlSourceTop.TabIndex = 3
        '
        'lblSourceAvl
        '
        Me.lblSourceAvl.Location = New System.Drawing.Point(11, 5)
        Me.lblSourceAvl.Name = "lblSourceAvl"
        Me.lblSourceAvl.Size = New System.Drawing.Size(109, 19)
        Me.lblSourceAvl.TabIndex = 41
        '
        'DiRecommendedSourceUIControl1
        '
        Me.DiRecommendedSourceUIControl1.DeletedLabels = ""
        Me.DiRecommendedSourceUIControl1.DeletedRanks = ""
        Me.DiRecommendedSourceUIControl1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.DiRecommendedSourceUIControl1.Location = New System.Drawing.Point(0, 337)
        Me.DiRecommendedSourceUIControl1.Name = "DiRecommendedSourceUIControl1"
        Me.DiRecommendedSourceUIControl1.RecommendedSourceType = GaltaRio.UC.DI_UCRecommendedSourceUIControl.RecommendedSourceType.GridBased
        Me.DiRecommendedSourceUIControl1.Size = New System.Drawing.Size(655, 208)
        Me.DiRecommendedSourceUIControl1.TabIndex = 5
        '
        'frmReportSettings
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(687, 627)
        Me.Controls.Add(Me.pnlBottom)
        Me.Controls.Add(Me.pnlReport)
        Me.MinimizeBox = False
        Me.Name = "frmReportSettings"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.Text = "Reports"
        Me.pnlBottom.ResumeLayout(False)
        Me.pnlReport.ResumeLayout(False)
        Me.tcReport.ResumeLayout(False)
        Me.tpArea.ResumeLayout(False)
        Me.pnlAreaSelection.ResumeLayout(False)
        Me.pnlAreaToolbar.ResumeLayout(False)
        Me.pnlAreaToolbar.PerformLayout()
        Me.tpTimePeriod.ResumeLayout(False)
        Me.pnlTimeperiod.ResumeLayout(False)
        Me.pnlTimeperiod.PerformLayout()
        Me.pnlTimePeriodToolbar.ResumeLayout(False)
        Me.pnlTimePeriodToolbar.PerformLayout()
        Me.pnlExpandCollapse.ResumeLayout(False)
        CType(Me.picShowHideTimePeriods, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tpSource.ResumeLayout(False)
        CType(Me.dgvSource, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlSourceTop.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents pnlReport As GaltaRio.UC.DI_UCRTLControl.RTLPanel
    Friend WithEvents tcReport As GaltaRio.UC.DI_UCRTLControl.RTLTabControl
    Friend WithEvents tpArea As GaltaRio.UC.DI_UCRTLControl.RTLTabPage
    Friend WithEvents tpTimePeriod As GaltaRio.UC.DI_UCRTLControl.RTLTabPage
    Friend WithEvents pnlBottom As GaltaRio.UC.DI_UCRTLControl.RTLPanel
    Friend WithEvents tpSource As GaltaRio.UC.DI_UCRTLControl.RTLTabPage
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents btnFinish As System.Windows.Forms.Button
    Friend WithEvents pnlAreaSelection As GaltaRio.UC.DI_UCRTLControl.RTLPanel
    Friend WithEvents pnlAreaToolbar As GaltaRio.UC.DI_UCRTLControl.RTLPanel
    Friend WithEvents trvArea As GaltaRio.UC.DI_UCTreeSelectionControl.TreeSelectionControl
    Friend WithEvents lstArea As GaltaRio.UC.DI_UCListViewControl.ListViewControl
    Friend WithEvents lvwTimePeriod As GaltaRio.UC.DI_UCListViewControl.ListViewControl
    Friend WithEvents pnlSourceTop As GaltaRio.UC.DI_UCRTLControl.RTLPanel
    Friend WithEvents lblSourceAvl As GaltaRio.UC.DI_UCLabelPanelControl.DI5_LabelPanel
    Friend WithEvents dgvSource As System.Windows.Forms.DataGridView
    Friend WithEvents txtExcludedTimePeriods As System.Windows.Forms.TextBox
    Friend WithEvents pnlTimeperiod As GaltaRio.UC.DI_UCRTLControl.RTLPanel
    Friend WithEvents btnBack As System.Windows.Forms.Button
    Friend WithEvents btnNext As System.Windows.Forms.Button
    Friend WithEvents pnlExpandCollapse As GaltaRio.UC.DI_UCRTLControl.RTLPanel
    Friend WithEvents picShowHideTimePeriods As System.Windows.Forms.PictureBox
    Private WithEvents chkShowDataExists As System.Windows.Forms.CheckBox
    Private WithEvents lblAreaClearAll As System.Windows.Forms.Label
    Private WithEvents lblAreaTreeToggle As System.Windows.Forms.Label
    Private WithEvents lblAreaMetadata As System.Windows.Forms.Label
    Private WithEvents lblAreaSelectAll As System.Windows.Forms.Label
    Friend WithEvents pnlTimePeriodToolbar As GaltaRio.UC.DI_UCRTLControl.RTLPanel
    Private WithEvents chkMRD As System.Windows.Forms.CheckBox
    Private WithEvents lblTimePeriodClearAll As System.Windows.Forms.Label
    Private WithEvents lblTimePeriodSelectAll As System.Windows.Forms.Label
    Friend WithEvents DiRecommendedSourceUIControl1 As GaltaRio.UC.DI_UCRecommendedSourceUIControl.DIRecommendedSourceUIControl
End Class
