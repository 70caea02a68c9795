<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmSource
    Inherits GaltaRio.UC.DI_UCRTLControl.RTLForm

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
        Dim UserPreference1 As GaltaRio.Lib.DI_LibBAL.UI.UserPreference.UserPreference = New GaltaRio.Lib.DI_LibBAL.UI.UserPreference.UserPreference
        Dim GraphPreference1 As GaltaRio.Lib.DI_LibBAL.UI.UserPreference.UserPreference.GraphPreference = New GaltaRio.Lib.DI_LibBAL.UI.UserPreference.UserPreference.GraphPreference
        Dim DatabasePreference1 As GaltaRio.Lib.DI_LibBAL.UI.UserPreference.UserPreference.DatabasePreference = New GaltaRio.Lib.DI_LibBAL.UI.UserPreference.UserPreference.DatabasePreference
        Dim DataviewPreference1 As GaltaRio.Lib.DI_LibBAL.UI.UserPreference.UserPreference.DataviewPreference = New GaltaRio.Lib.DI_LibBAL.UI.UserPreference.UserPreference.DataviewPreference
        Dim GeneralPreference1 As GaltaRio.Lib.DI_LibBAL.UI.UserPreference.UserPreference.GeneralPreference = New GaltaRio.Lib.DI_LibBAL.UI.UserPreference.UserPreference.GeneralPreference
        Dim IndicatorPreference1 As GaltaRio.Lib.DI_LibBAL.UI.UserPreference.UserPreference.IndicatorPreference = New GaltaRio.Lib.DI_LibBAL.UI.UserPreference.UserPreference.IndicatorPreference
        Dim LanguagePreference1 As GaltaRio.Lib.DI_LibBAL.UI.UserPreference.UserPreference.LanguagePreference = New GaltaRio.Lib.DI_LibBAL.UI.UserPreference.UserPreference.LanguagePreference
        Dim MapPrefernce2 As GaltaRio.Lib.DI_LibBAL.UI.UserPreference.UserPreference.MapPrefernce = New GaltaRio.Lib.DI_LibBAL.UI.UserPreference.UserPreference.MapPrefernce
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmSource))
        Dim MruPreference2 As GaltaRio.Lib.DI_LibBAL.UI.UserPreference.UserPreference.MRUPreference = New GaltaRio.Lib.DI_LibBAL.UI.UserPreference.UserPreference.MRUPreference
        Dim SoundPreference1 As GaltaRio.Lib.DI_LibBAL.UI.UserPreference.UserPreference.SoundPreference = New GaltaRio.Lib.DI_LibBAL.UI.UserPreference.UserPreference.SoundPreference
        Dim UserSelection1 As GaltaRio.Lib.DI_LibDAL.UserSelection.UserSelection = New GaltaRio.Lib.DI_LibDAL.UserSelection.UserSelection
        Dim DataViewFilters1 As GaltaRio.Lib.DI_LibDAL.UserSelection.DataViewFilters = New GaltaRio.Lib.DI_LibDAL.UserSelection.DataViewFilters
        Dim DataValueFilter1 As GaltaRio.Lib.DI_LibDAL.UserSelection.DataValueFilter = New GaltaRio.Lib.DI_LibDAL.UserSelection.DataValueFilter
        Me.pnlBottom = New GaltaRio.UC.DI_UCRTLControl.RTLPanel
        Me.pnlTop = New GaltaRio.UC.DI_UCRTLControl.RTLPanel
        Me.DI5_ToolBar1 = New GaltaRio.UC.DI_UCToolbarControl.ToolBarControl
        Me.pnlToolBarBottom = New GaltaRio.UC.DI_UCRTLControl.RTLPanel
        Me.pnlClassification = New GaltaRio.UC.DI_UCRTLControl.RTLPanel
        Me.TreeSelectionControlSource = New GaltaRio.UC.DI_UCTreeSelectionControl.TreeSelectionControl
        Me.pnlBottom.SuspendLayout()
        Me.pnlTop.SuspendLayout()
        Me.SuspendLayout()
        '
        'pnlBottom
        '
        Me.pnlBottom.Controls.Add(Me.TreeSelectionControlSource)
        Me.pnlBottom.Controls.Add(Me.pnlTop)
        Me.pnlBottom.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlBottom.Location = New System.Drawing.Point(0, 0)
        Me.pnlBottom.Name = "pnlBottom"
        Me.pnlBottom.Size = New System.Drawing.Size(540, 266)
        Me.pnlBottom.TabIndex = 2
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
        Me.pnlTop.Size = New System.Drawing.Size(540, 72)
        Me.pnlTop.TabIndex = 4
        '
        'DI5_ToolBar1
        '
        Me.DI5_ToolBar1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DI5_ToolBar1.Location = New System.Drawing.Point(0, 26)
        Me.DI5_ToolBar1.Name = "DI5_ToolBar1"
        Me.DI5_ToolBar1.Size = New System.Drawing.Size(540, 45)
        Me.DI5_ToolBar1.TabIndex = 33
        '
        'pnlToolBarBottom
        '
        Me.pnlToolBarBottom.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pnlToolBarBottom.Location = New System.Drawing.Point(0, 71)
        Me.pnlToolBarBottom.Name = "pnlToolBarBottom"
        Me.pnlToolBarBottom.Size = New System.Drawing.Size(540, 1)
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
        Me.pnlClassification.Size = New System.Drawing.Size(540, 26)
        Me.pnlClassification.TabIndex = 31
        '
        'TreeSelectionControlSource
        '
        Me.TreeSelectionControlSource.BackColor = System.Drawing.Color.Transparent
        Me.TreeSelectionControlSource.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TreeSelectionControlSource.DockToHorizontal = False
        Me.TreeSelectionControlSource.GlobalColor = System.Drawing.Color.Black
        Me.TreeSelectionControlSource.IndicatorClassificationType = GaltaRio.Lib.DI_LibDAL.Queries.ICType.All
        Me.TreeSelectionControlSource.LinesPerPage = 50
        Me.TreeSelectionControlSource.Location = New System.Drawing.Point(0, 72)
        Me.TreeSelectionControlSource.Name = "TreeSelectionControl1"
        Me.TreeSelectionControlSource.Paging = False
        Me.TreeSelectionControlSource.ShowAreaLevelSelector = False
        Me.TreeSelectionControlSource.ShowAreaMapForSelection = False
        Me.TreeSelectionControlSource.ShowAutoSelector = True
        Me.TreeSelectionControlSource.ShowIUSButton = False
        Me.TreeSelectionControlSource.Size = New System.Drawing.Size(540, 194)
        Me.TreeSelectionControlSource.TabIndex = 5
        Me.TreeSelectionControlSource.TempFolderPath = ""
        Me.TreeSelectionControlSource.TreeType = GaltaRio.UC.DI_UCTreeControl.TreeType.Source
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
        DataviewPreference1.Fields = Nothing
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
        DataviewPreference1.ShowDataviewAlternateColor = True
        DataviewPreference1.ShowPreview = True
        DataviewPreference1.SortFields = ""
        UserPreference1.DataView = DataviewPreference1
        GeneralPreference1.ClassicView = False
        GeneralPreference1.GlobalColor = "#243E94"
        GeneralPreference1.LastGalleryLocation = ""
        GeneralPreference1.PageNumber = 1
        GeneralPreference1.PageSize = 1000
        GeneralPreference1.RecommendedSourceColor = "#D8E8FF"
        GeneralPreference1.ShowAutoSelectDialog = False
        GeneralPreference1.ShowComments = True
        GeneralPreference1.ShowExcel = True
        GeneralPreference1.ShowGlobalColor = True
        GeneralPreference1.ShowRecommendedSourceColor = True
        GeneralPreference1.SortAreaTreeByAreaId = True
        UserPreference1.General = GeneralPreference1
        IndicatorPreference1.DefaultICType = GaltaRio.Lib.DI_LibDAL.Queries.ICType.All
        IndicatorPreference1.SelectedICType = GaltaRio.Lib.DI_LibBAL.UI.UserPreference.UserPreference.ICTypes.Theme
        IndicatorPreference1.ShowIndicatorWithData = False
        IndicatorPreference1.XMLSelectedICType = 127
        UserPreference1.Indicator = IndicatorPreference1
        LanguagePreference1.FontName = "Arial"
        LanguagePreference1.FontSize = 8
        LanguagePreference1.FontStyle = System.Drawing.FontStyle.Regular
        LanguagePreference1.InterfaceLanguage = "DI_English [en]"
        UserPreference1.Language = LanguagePreference1
        MapPrefernce2.DefaultLegendColors = CType(resources.GetObject("MapPrefernce2.DefaultLegendColors"), System.Collections.Generic.List(Of String))
        MapPrefernce2.WorldWindPath = "C:\Galtario\World Wind 1.3"
        UserPreference1.Mapping = MapPrefernce2
        MruPreference2.MRUDatabase = CType(resources.GetObject("MruPreference2.MRUDatabase"), System.Collections.Generic.List(Of String))
        MruPreference2.MRULanguage = CType(resources.GetObject("MruPreference2.MRULanguage"), System.Collections.Generic.List(Of String))
        UserPreference1.MRU = MruPreference2
        SoundPreference1.Mute = True
        SoundPreference1.SoundFile = "Default.wav"
        UserPreference1.Sound = SoundPreference1
        UserPreference1.UserPreferenceChanged = GaltaRio.Lib.DI_LibBAL.UI.UserPreference.UserPreference.AffectedDataview.None
        UserSelection1.AreaIds = ""
        UserSelection1.AreaNIds = ""
        DataValueFilter1.FromDataValue = 0
        DataValueFilter1.OpertorType = GaltaRio.Lib.DI_LibDAL.UserSelection.OpertorType.EqualTo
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
        Me.TreeSelectionControlSource.UserPrefences = UserPreference1
        '
        'frmSource
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(540, 266)
        Me.ControlBox = False
        Me.Controls.Add(Me.pnlBottom)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmSource"
        Me.Text = "frmSource"
        Me.pnlBottom.ResumeLayout(False)
        Me.pnlTop.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents pnlBottom As GaltaRio.UC.DI_UCRTLControl.RTLPanel
    Friend WithEvents pnlTop As GaltaRio.UC.DI_UCRTLControl.RTLPanel
    Friend WithEvents DI5_ToolBar1 As GaltaRio.UC.DI_UCToolbarControl.ToolBarControl
    Friend WithEvents pnlToolBarBottom As GaltaRio.UC.DI_UCRTLControl.RTLPanel
    Friend WithEvents pnlClassification As GaltaRio.UC.DI_UCRTLControl.RTLPanel
    Friend WithEvents TreeSelectionControlSource As GaltaRio.UC.DI_UCTreeSelectionControl.TreeSelectionControl
End Class
