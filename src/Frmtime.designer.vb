Partial Class frmTime
    Inherits UC.DI_UCRTLControl.RTLForm

    'Form overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents pnlTop As UC.DI_UCRTLControl.RTLPanel
    Friend WithEvents pnlContent As UC.DI_UCRTLControl.RTLPanel
    Friend WithEvents Splitter1 As UC.DI_UCRTLControl.RTLSplitter
    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmTime))
        Dim DatabasePreference1 As GaltaRio.Lib.DI_LibBAL.UI.UserPreference.UserPreference.DatabasePreference
        Dim DataValueFilter1 As GaltaRio.Lib.DI_LibDAL.UserSelection.DataValueFilter
        Dim DataViewFilters1 As GaltaRio.Lib.DI_LibDAL.UserSelection.DataViewFilters
        Dim DataViewPreference1 As GaltaRio.Lib.DI_LibBAL.UI.UserPreference.UserPreference.DataviewPreference
        Dim GeneralPreference1 As GaltaRio.Lib.DI_LibBAL.UI.UserPreference.UserPreference.GeneralPreference
        Dim GraphPreference1 As GaltaRio.Lib.DI_LibBAL.UI.UserPreference.UserPreference.GraphPreference
        Dim IndicatorPreference1 As GaltaRio.Lib.DI_LibBAL.UI.UserPreference.UserPreference.IndicatorPreference
        Dim LanguagePreference1 As GaltaRio.Lib.DI_LibBAL.UI.UserPreference.UserPreference.LanguagePreference
        Dim MapPrefernce1 As GaltaRio.Lib.DI_LibBAL.UI.UserPreference.UserPreference.MapPrefernce
        Dim MruPreference1 As GaltaRio.Lib.DI_LibBAL.UI.UserPreference.UserPreference.MRUPreference
        Dim SoundPreference1 As GaltaRio.Lib.DI_LibBAL.UI.UserPreference.UserPreference.SoundPreference
        Dim UserPreference1 As GaltaRio.Lib.DI_LibBAL.UI.UserPreference.UserPreference = New GaltaRio.Lib.DI_LibBAL.UI.UserPreference.UserPreference
        GraphPreference1 = New GaltaRio.Lib.DI_LibBAL.UI.UserPreference.UserPreference.GraphPreference
        DatabasePreference1 = New GaltaRio.Lib.DI_LibBAL.UI.UserPreference.UserPreference.DatabasePreference
        DataViewPreference1 = New GaltaRio.Lib.DI_LibBAL.UI.UserPreference.UserPreference.DataviewPreference
        GeneralPreference1 = New GaltaRio.Lib.DI_LibBAL.UI.UserPreference.UserPreference.GeneralPreference
        IndicatorPreference1 = New GaltaRio.Lib.DI_LibBAL.UI.UserPreference.UserPreference.IndicatorPreference
        LanguagePreference1 = New GaltaRio.Lib.DI_LibBAL.UI.UserPreference.UserPreference.LanguagePreference
        MapPrefernce1 = New GaltaRio.Lib.DI_LibBAL.UI.UserPreference.UserPreference.MapPrefernce
        MruPreference1 = New GaltaRio.Lib.DI_LibBAL.UI.UserPreference.UserPreference.MRUPreference
        SoundPreference1 = New GaltaRio.Lib.DI_LibBAL.UI.UserPreference.UserPreference.SoundPreference
        Dim UserSelection1 As GaltaRio.Lib.DI_LibDAL.UserSelection.UserSelection = New GaltaRio.Lib.DI_LibDAL.UserSelection.UserSelection
        DataViewFilters1 = New GaltaRio.Lib.DI_LibDAL.UserSelection.DataViewFilters
        DataValueFilter1 = New GaltaRio.Lib.DI_LibDAL.UserSelection.DataValueFilter
        Me.pnlTop = New GaltaRio.UC.DI_UCRTLControl.RTLPanel
        Me.DI5_ToolBar1 = New GaltaRio.UC.DI_UCToolbarControl.ToolBarControl
        Me.pnlToolBarBottom = New GaltaRio.UC.DI_UCRTLControl.RTLPanel
        Me.pnlClassification = New GaltaRio.UC.DI_UCRTLControl.RTLPanel
        Me.pnlContent = New GaltaRio.UC.DI_UCRTLControl.RTLPanel
        Me.Splitter1 = New GaltaRio.UC.DI_UCRTLControl.RTLSplitter
        Me.TimeperiodControl = New GaltaRio.UC.DI_UCDISelectionControl.DISelectionControl
        Me.pnlTop.SuspendLayout()
        Me.pnlContent.SuspendLayout()
        Me.SuspendLayout()
        '
        'pnlTop
        '
        Me.pnlTop.BackColor = System.Drawing.Color.WhiteSmoke
        Me.pnlTop.Controls.Add(Me.DI5_ToolBar1)
        Me.pnlTop.Controls.Add(Me.pnlToolBarBottom)
        Me.pnlTop.Controls.Add(Me.pnlClassification)
        Me.pnlTop.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlTop.Location = New System.Drawing.Point(0, 0)
        Me.pnlTop.Name = "pnlTop"
        Me.pnlTop.Size = New System.Drawing.Size(576, 72)
        Me.pnlTop.TabIndex = 3
        '
        'DI5_ToolBar1
        '
        Me.DI5_ToolBar1.BackColor = System.Drawing.Color.FromArgb(CType(CType(238, Byte), Integer), CType(CType(238, Byte), Integer), CType(CType(238, Byte), Integer))
        Me.DI5_ToolBar1.ButtonSpacing = 12
        Me.DI5_ToolBar1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DI5_ToolBar1.Location = New System.Drawing.Point(0, 26)
        Me.DI5_ToolBar1.Name = "DI5_ToolBar1"
        Me.DI5_ToolBar1.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.DI5_ToolBar1.Size = New System.Drawing.Size(576, 45)
        Me.DI5_ToolBar1.TabIndex = 33
        Me.DI5_ToolBar1.Type = GaltaRio.UC.DI_UCToolbarControl.ToolBarType.TimeScreen
        '
        'pnlToolBarBottom
        '
        Me.pnlToolBarBottom.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pnlToolBarBottom.Location = New System.Drawing.Point(0, 71)
        Me.pnlToolBarBottom.Name = "pnlToolBarBottom"
        Me.pnlToolBarBottom.Size = New System.Drawing.Size(576, 1)
        Me.pnlToolBarBottom.TabIndex = 32
        '
        'pnlClassification
        '
        Me.pnlClassification.BackColor = System.Drawing.Color.WhiteSmoke
        Me.pnlClassification.BackgroundImage = CType(resources.GetObject("pnlClassification.BackgroundImage"), System.Drawing.Image)
        Me.pnlClassification.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlClassification.Location = New System.Drawing.Point(0, 0)
        Me.pnlClassification.Name = "pnlClassification"
        Me.pnlClassification.Padding = New System.Windows.Forms.Padding(0, 3, 0, 0)
        Me.pnlClassification.Size = New System.Drawing.Size(576, 26)
        Me.pnlClassification.TabIndex = 31
        '
        'pnlContent
        '
        Me.pnlContent.Controls.Add(Me.TimeperiodControl)
        Me.pnlContent.Controls.Add(Me.Splitter1)
        Me.pnlContent.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlContent.Location = New System.Drawing.Point(0, 72)
        Me.pnlContent.Name = "pnlContent"
        Me.pnlContent.Size = New System.Drawing.Size(576, 184)
        Me.pnlContent.TabIndex = 4
        '
        'Splitter1
        '
        Me.Splitter1.BackColor = System.Drawing.Color.Gainsboro
        Me.Splitter1.Location = New System.Drawing.Point(0, 0)
        Me.Splitter1.MinSize = 250
        Me.Splitter1.Name = "Splitter1"
        Me.Splitter1.Size = New System.Drawing.Size(4, 184)
        Me.Splitter1.TabIndex = 8
        Me.Splitter1.TabStop = False
        '
        'TimeperiodControl
        '
        Me.TimeperiodControl.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TimeperiodControl.DockToHorizontal = False
        Me.TimeperiodControl.GlobalColor = System.Drawing.Color.FromArgb(CType(CType(36, Byte), Integer), CType(CType(62, Byte), Integer), CType(CType(148, Byte), Integer))
        Me.TimeperiodControl.Location = New System.Drawing.Point(4, 0)
        Me.TimeperiodControl.MultiSelect = False
        Me.TimeperiodControl.Name = "TimeperiodControl"
        Me.TimeperiodControl.SelectedNids = CType(resources.GetObject("TimeperiodControl.SelectedNids"), System.Collections.Generic.Dictionary(Of Integer, String))
        Me.TimeperiodControl.SelectionType = GaltaRio.Lib.DI_LibBAL.Controls.DISelectionBAL.DISelectionType.TimePeriodScreen
        Me.TimeperiodControl.ShowAutoSelector = True
        Me.TimeperiodControl.Size = New System.Drawing.Size(572, 184)
        Me.TimeperiodControl.TabIndex = 41
        '
        'UserPreference1
        '
        GraphPreference1.ChartType = CType(51, GaltaRio.Lib.DI_LibBAL.UI.Presentations.Common.CommonVariables.GraphType)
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
        DataViewPreference1.DataValueAlignment = GaltaRio.Lib.DI_LibBAL.UI.UserPreference.UserPreference.Alignment.Right
        DataViewPreference1.DataviewAlternateColor = "#ECECFF"
        DataViewPreference1.DecimalPrecision = 2
        DataViewPreference1.Fields = Nothing
        DataViewPreference1.ICConventionGIds = ""
        DataViewPreference1.ICFields = ""
        DataViewPreference1.ICGoalGIds = ""
        DataViewPreference1.ICInstitutionalGIds = ""
        DataViewPreference1.ICSectorGIds = ""
        DataViewPreference1.ICSourceGIds = ""
        DataViewPreference1.ICThemeGIds = ""
        DataViewPreference1.MetadataAreaField = ""
        DataViewPreference1.MetadataIndicatorField = ""
        DataViewPreference1.MetadataSourceField = ""
        DataViewPreference1.PreviewHeight = 350
        DataViewPreference1.ShowDataviewAlternateColor = True
        DataViewPreference1.ShowPreview = True
        DataViewPreference1.SortFields = ""
        UserPreference1.DataView = DataViewPreference1
        GeneralPreference1.AdaptationPath = ""
        GeneralPreference1.ClassicView = False
        GeneralPreference1.GlobalColor = "#243E94"
        GeneralPreference1.LastGalleryLocation = ""
        GeneralPreference1.PageNumber = 1
        GeneralPreference1.PageSize = 1000
        GeneralPreference1.RecommendedSourceColor = "#D8E8FF"
        GeneralPreference1.ShowAutoSelectDialog = False
        GeneralPreference1.ShowComments = False
        GeneralPreference1.ShowExcel = True
        GeneralPreference1.ShowGlobalColor = True
        GeneralPreference1.ShowRecommendedSourceColor = True
        GeneralPreference1.SortAreaTreeByAreaId = True
        UserPreference1.General = GeneralPreference1
        IndicatorPreference1.DefaultICType = GaltaRio.Lib.DI_LibDAL.Queries.ICType.Conventions
        IndicatorPreference1.SelectedICType = CType(127, GaltaRio.Lib.DI_LibBAL.UI.UserPreference.UserPreference.ICTypes)
        IndicatorPreference1.ShowIndicatorWithData = False
        IndicatorPreference1.XMLSelectedICType = 127
        UserPreference1.Indicator = IndicatorPreference1
        LanguagePreference1.FontName = "Arial"
        LanguagePreference1.FontSize = 8
        LanguagePreference1.FontStyle = System.Drawing.FontStyle.Regular
        LanguagePreference1.InterfaceLanguage = "DI_English [en]"
        UserPreference1.Language = LanguagePreference1
        MapPrefernce1.DefaultLegendColors = CType(resources.GetObject("MapPrefernce1.DefaultLegendColors"), System.Collections.Generic.List(Of String))
        MapPrefernce1.WorldWindPath = "C:\Galtario\World Wind 1.3"
        UserPreference1.Mapping = MapPrefernce1
        MruPreference1.MRUDatabase = CType(resources.GetObject("MruPreference1.MRUDatabase"), System.Collections.Generic.List(Of String))
        MruPreference1.MRULanguage = CType(resources.GetObject("MruPreference1.MRULanguage"), System.Collections.Generic.List(Of String))
        UserPreference1.MRU = MruPreference1
        SoundPreference1.Mute = True
        SoundPreference1.SoundFile = "Default.wav"
        UserPreference1.Sound = SoundPreference1
        UserPreference1.UserPreferenceChanged = GaltaRio.Lib.DI_LibBAL.UI.UserPreference.UserPreference.AffectedDataview.None
        '
        'UserSelection1
        '
        UserSelection1.AreaIds = ""
        UserSelection1.AreaNIds = ""
        DataValueFilter1.FromDataValue = 0
        DataValueFilter1.OpertorType = GaltaRio.Lib.DI_LibDAL.UserSelection.OpertorType.None
        DataValueFilter1.ToDataValue = 0
        DataViewFilters1.DataValueFilter = DataValueFilter1
        DataViewFilters1.DeletedDataGIds = ""
        DataViewFilters1.DeletedDataNIds = ""
        DataViewFilters1.DeletedSourceNames = ""
        DataViewFilters1.DeletedSourceNIds = ""
        DataViewFilters1.DeletedSubgroupGIds = ""
        DataViewFilters1.DeletedSubgroupNIds = ""
        DataViewFilters1.DeletedUnitGIds = ""
        DataViewFilters1.DeletedUnitNIds = ""
        DataViewFilters1.MostRecentData = False
        DataViewFilters1.ShowSourceByIUS = True
        DataViewFilters1.ShowSubgroupByIndicator = True
        DataViewFilters1.ShowUnitByIndicator = True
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
        Me.TimeperiodControl.UserPreferences = UserPreference1
        '
        'frmTime
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(576, 256)
        Me.ControlBox = False
        Me.Controls.Add(Me.pnlContent)
        Me.Controls.Add(Me.pnlTop)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmTime"
        Me.TopMost = True
        Me.pnlTop.ResumeLayout(False)
        Me.pnlContent.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents DI5_ToolBar1 As GaltaRio.UC.DI_UCToolbarControl.ToolBarControl
    Friend WithEvents pnlToolBarBottom As GaltaRio.UC.DI_UCRTLControl.RTLPanel
    Friend WithEvents pnlClassification As GaltaRio.UC.DI_UCRTLControl.RTLPanel
    Friend WithEvents TimeperiodControl As GaltaRio.UC.DI_UCDISelectionControl.DISelectionControl
End Class
