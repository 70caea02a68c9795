Partial Class frmArea
#Region " Windows Form Designer generated code "

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

#End Region


    Friend WithEvents pnlTop As GaltaRio.UC.DI_UCRTLControl.RTLPanel
    Friend WithEvents pnlBottom As GaltaRio.UC.DI_UCRTLControl.RTLPanel
    Friend WithEvents pnlToolBarBottom As System.Windows.Forms.Panel
    Friend WithEvents pnlClassification As GaltaRio.UC.DI_UCRTLControl.RTLPanel

    Friend WithEvents DI5_ToolBar1 As GaltaRio.UC.DI_UCToolbarControl.ToolBarControl
    Friend WithEvents lblMap As System.Windows.Forms.Label
    Friend WithEvents lblName As System.Windows.Forms.Label
    Friend WithEvents lblSepArea As System.Windows.Forms.Label
    Friend WithEvents TreeSelectionControlArea As GaltaRio.UC.DI_UCTreeSelectionControl.TreeSelectionControl

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmArea))
        Dim UserPreference1 As GaltaRio.Lib.DI_LibBAL.UI.UserPreference.UserPreference = New GaltaRio.Lib.DI_LibBAL.UI.UserPreference.UserPreference
        Dim GraphPreference1 As GaltaRio.Lib.DI_LibBAL.UI.UserPreference.UserPreference.GraphPreference = New GaltaRio.Lib.DI_LibBAL.UI.UserPreference.UserPreference.GraphPreference
        Dim DatabasePreference1 As GaltaRio.Lib.DI_LibBAL.UI.UserPreference.UserPreference.DatabasePreference = New GaltaRio.Lib.DI_LibBAL.UI.UserPreference.UserPreference.DatabasePreference
        Dim DataviewPreference1 As GaltaRio.Lib.DI_LibBAL.UI.UserPreference.UserPreference.DataviewPreference = New GaltaRio.Lib.DI_LibBAL.UI.UserPreference.UserPreference.DataviewPreference
        Dim GeneralPreference1 As GaltaRio.Lib.DI_LibBAL.UI.UserPreference.UserPreference.GeneralPreference = New GaltaRio.Lib.DI_LibBAL.UI.UserPreference.UserPreference.GeneralPreference
        Dim IndicatorPreference1 As GaltaRio.Lib.DI_LibBAL.UI.UserPreference.UserPreference.IndicatorPreference = New GaltaRio.Lib.DI_LibBAL.UI.UserPreference.UserPreference.IndicatorPreference
        Dim LanguagePreference1 As GaltaRio.Lib.DI_LibBAL.UI.UserPreference.UserPreference.LanguagePreference = New GaltaRio.Lib.DI_LibBAL.UI.UserPreference.UserPreference.LanguagePreference
        Dim MapPrefernce1 As GaltaRio.Lib.DI_LibBAL.UI.UserPreference.UserPreference.MapPrefernce = New GaltaRio.Lib.DI_LibBAL.UI.UserPreference.UserPreference.MapPrefernce
        Dim MRUPreference1 As GaltaRio.Lib.DI_LibBAL.UI.UserPreference.UserPreference.MRUPreference = New GaltaRio.Lib.DI_LibBAL.UI.UserPreference.UserPreference.MRUPreference
        Dim SoundPreference1 As GaltaRio.Lib.DI_LibBAL.UI.UserPreference.UserPreference.SoundPreference = New GaltaRio.Lib.DI_LibBAL.UI.UserPreference.UserPreference.SoundPreference
        Dim UserSelection1 As GaltaRio.Lib.DI_LibDAL.UserSelection.UserSelection = New GaltaRio.Lib.DI_LibDAL.UserSelection.UserSelection
        Dim DataViewFilters1 As GaltaRio.Lib.DI_LibDAL.UserSelection.DataViewFilters = New GaltaRio.Lib.DI_LibDAL.UserSelection.DataViewFilters
        Dim DataValueFilter1 As GaltaRio.Lib.DI_LibDAL.UserSelection.DataValueFilter = New GaltaRio.Lib.DI_LibDAL.UserSelection.DataValueFilter
        Me.pnlTop = New GaltaRio.UC.DI_UCRTLControl.RTLPanel
        Me.DI5_ToolBar1 = New GaltaRio.UC.DI_UCToolbarControl.ToolBarControl
        Me.pnlToolBarBottom = New System.Windows.Forms.Panel
        Me.pnlClassification = New GaltaRio.UC.DI_UCRTLControl.RTLPanel
        Me.lblMap = New System.Windows.Forms.Label
        Me.lblSepArea = New System.Windows.Forms.Label
        Me.lblName = New System.Windows.Forms.Label
        Me.pnlBottom = New GaltaRio.UC.DI_UCRTLControl.RTLPanel
        Me.TreeSelectionControlArea = New GaltaRio.UC.DI_UCTreeSelectionControl.TreeSelectionControl
        Me.pnlTop.SuspendLayout()
        Me.pnlClassification.SuspendLayout()
        Me.pnlBottom.SuspendLayout()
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
        Me.pnlTop.Size = New System.Drawing.Size(680, 72)
        Me.pnlTop.TabIndex = 0
        '
        'DI5_ToolBar1
        '
        Me.DI5_ToolBar1.BackColor = System.Drawing.Color.FromArgb(CType(CType(238, Byte), Integer), CType(CType(238, Byte), Integer), CType(CType(238, Byte), Integer))
        Me.DI5_ToolBar1.ButtonSpacing = 12
        Me.DI5_ToolBar1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DI5_ToolBar1.Location = New System.Drawing.Point(0, 26)
        Me.DI5_ToolBar1.Name = "DI5_ToolBar1"
        Me.DI5_ToolBar1.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.DI5_ToolBar1.Size = New System.Drawing.Size(680, 45)
        Me.DI5_ToolBar1.TabIndex = 36
        Me.DI5_ToolBar1.Type = GaltaRio.UC.DI_UCToolbarControl.ToolBarType.frmArea
        '
        'pnlToolBarBottom
        '
        Me.pnlToolBarBottom.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pnlToolBarBottom.Location = New System.Drawing.Point(0, 71)
        Me.pnlToolBarBottom.Name = "pnlToolBarBottom"
        Me.pnlToolBarBottom.Size = New System.Drawing.Size(680, 1)
        Me.pnlToolBarBottom.TabIndex = 35
        '
        'pnlClassification
        '
        Me.pnlClassification.BackColor = System.Drawing.Color.WhiteSmoke
        Me.pnlClassification.BackgroundImage = CType(resources.GetObject("pnlClassification.BackgroundImage"), System.Drawing.Image)
        Me.pnlClassification.Controls.Add(Me.lblMap)
        Me.pnlClassification.Controls.Add(Me.lblSepArea)
        Me.pnlClassification.Controls.Add(Me.lblName)
        Me.pnlClassification.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlClassification.Location = New System.Drawing.Point(0, 0)
        Me.pnlClassification.Name = "pnlClassification"
        Me.pnlClassification.Padding = New System.Windows.Forms.Padding(10, 3, 0, 0)
        Me.pnlClassification.Size = New System.Drawing.Size(680, 26)
        Me.pnlClassification.TabIndex = 34
        '
        'lblMap
        '
        Me.lblMap.AutoSize = True
        Me.lblMap.BackColor = System.Drawing.Color.Transparent
        Me.lblMap.Cursor = System.Windows.Forms.Cursors.Hand
        Me.lblMap.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblMap.ForeColor = System.Drawing.Color.White
        Me.lblMap.Location = New System.Drawing.Point(71, 0)
        Me.lblMap.Name = "lblMap"
        Me.lblMap.Size = New System.Drawing.Size(30, 13)
        Me.lblMap.TabIndex = 34
        Me.lblMap.Tag = "1"
        Me.lblMap.Text = "Map"
        Me.lblMap.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'lblSepArea
        '
        Me.lblSepArea.AutoSize = True
        Me.lblSepArea.BackColor = System.Drawing.Color.Transparent
        Me.lblSepArea.Location = New System.Drawing.Point(54, 0)
        Me.lblSepArea.Name = "lblSepArea"
        Me.lblSepArea.Size = New System.Drawing.Size(9, 13)
        Me.lblSepArea.TabIndex = 33
        Me.lblSepArea.Text = "|"
        Me.lblSepArea.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'lblName
        '
        Me.lblName.AutoSize = True
        Me.lblName.BackColor = System.Drawing.Color.Transparent
        Me.lblName.Cursor = System.Windows.Forms.Cursors.Hand
        Me.lblName.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblName.ForeColor = System.Drawing.Color.White
        Me.lblName.Location = New System.Drawing.Point(10, 0)
        Me.lblName.Name = "lblName"
        Me.lblName.Size = New System.Drawing.Size(40, 13)
        Me.lblName.TabIndex = 32
        Me.lblName.Tag = "0"
        Me.lblName.Text = "Name"
        Me.lblName.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'pnlBottom
        '
        Me.pnlBottom.Controls.Add(Me.TreeSelectionControlArea)
        Me.pnlBottom.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlBottom.Location = New System.Drawing.Point(0, 72)
        Me.pnlBottom.Name = "pnlBottom"
        Me.pnlBottom.Size = New System.Drawing.Size(680, 280)
        Me.pnlBottom.TabIndex = 1
        '
        'TreeSelectionControlArea
        '
        Me.TreeSelectionControlArea.BackColor = System.Drawing.Color.Transparent
        Me.TreeSelectionControlArea.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TreeSelectionControlArea.DockToHorizontal = False
        Me.TreeSelectionControlArea.GlobalColor = System.Drawing.Color.FromArgb(CType(CType(36, Byte), Integer), CType(CType(62, Byte), Integer), CType(CType(148, Byte), Integer))
        Me.TreeSelectionControlArea.IndicatorClassificationType = GaltaRio.Lib.DI_LibDAL.Queries.ICType.All_Classification
        Me.TreeSelectionControlArea.IsAutoFill = False
        Me.TreeSelectionControlArea.LinesPerPage = 50
        Me.TreeSelectionControlArea.Location = New System.Drawing.Point(0, 0)
        Me.TreeSelectionControlArea.Name = "TreeSelectionControlArea"
        Me.TreeSelectionControlArea.Paging = False
        Me.TreeSelectionControlArea.ShowAreaLevelSelector = False
        Me.TreeSelectionControlArea.ShowAreaMapForSelection = False
        Me.TreeSelectionControlArea.ShowAutoSelector = True
        Me.TreeSelectionControlArea.ShowIUSButton = False
        Me.TreeSelectionControlArea.Size = New System.Drawing.Size(680, 280)
        Me.TreeSelectionControlArea.TabIndex = 0
        Me.TreeSelectionControlArea.TempFolderPath = Nothing
        Me.TreeSelectionControlArea.TreeType = GaltaRio.UC.DI_UCTreeControl.TreeType.Area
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
        GeneralPreference1.ShowRecommendedSourceColor = True
        GeneralPreference1.SortAreaTreeByAreaId = True
        GeneralPreference1.SourceDockHorizontal = False
        UserPreference1.General = GeneralPreference1
        IndicatorPreference1.DefaultICType = GaltaRio.Lib.DI_LibDAL.Queries.ICType.All_Classification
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
        MRUPreference1.MRUDatabase = CType(resources.GetObject("MruPreference1.MRUDatabase"), System.Collections.Generic.List(Of String))
        MRUPreference1.MRULanguage = CType(resources.GetObject("MruPreference1.MRULanguage"), System.Collections.Generic.List(Of String))
        UserPreference1.MRU = MRUPreference1
        SoundPreference1.Mute = True
        SoundPreference1.SoundFile = "Default.wav"
        UserPreference1.Sound = SoundPreference1
        UserPreference1.UserPreferenceChanged = GaltaRio.Lib.DI_LibBAL.UI.UserPreference.UserPreference.AffectedDataview.None
        UserSelection1.AreaIds = ""
        UserSelection1.AreaNIds = ""
        DataValueFilter1.FromDataValue = 0
        DataValueFilter1.OpertorType = GaltaRio.Lib.DI_LibDAL.UserSelection.OpertorType.All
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
        Me.TreeSelectionControlArea.UserPrefences = UserPreference1
        '
        'frmArea
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(680, 352)
        Me.ControlBox = False
        Me.Controls.Add(Me.pnlBottom)
        Me.Controls.Add(Me.pnlTop)
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmArea"
        Me.pnlTop.ResumeLayout(False)
        Me.pnlClassification.ResumeLayout(False)
        Me.pnlClassification.PerformLayout()
        Me.pnlBottom.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
