<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmGalleryAreaRefresh
    Inherits System.Windows.Forms.Form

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
        Dim MapPrefernce1 As GaltaRio.Lib.DI_LibBAL.UI.UserPreference.UserPreference.MapPrefernce = New GaltaRio.Lib.DI_LibBAL.UI.UserPreference.UserPreference.MapPrefernce
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmGalleryAreaRefresh))
        Dim MruPreference1 As GaltaRio.Lib.DI_LibBAL.UI.UserPreference.UserPreference.MRUPreference = New GaltaRio.Lib.DI_LibBAL.UI.UserPreference.UserPreference.MRUPreference
        Dim SoundPreference1 As GaltaRio.Lib.DI_LibBAL.UI.UserPreference.UserPreference.SoundPreference = New GaltaRio.Lib.DI_LibBAL.UI.UserPreference.UserPreference.SoundPreference
        Dim UserSelection1 As GaltaRio.Lib.DI_LibDAL.UserSelection.UserSelection = New GaltaRio.Lib.DI_LibDAL.UserSelection.UserSelection
        Dim DataViewFilters1 As GaltaRio.Lib.DI_LibDAL.UserSelection.DataViewFilters = New GaltaRio.Lib.DI_LibDAL.UserSelection.DataViewFilters
        Dim DataValueFilter1 As GaltaRio.Lib.DI_LibDAL.UserSelection.DataValueFilter = New GaltaRio.Lib.DI_LibDAL.UserSelection.DataValueFilter
        Me.pnlMain = New System.Windows.Forms.Panel
        Me.grpNavigation = New System.Windows.Forms.GroupBox
        Me.btnOk = New System.Windows.Forms.Button
        Me.btnCancel = New System.Windows.Forms.Button
        Me.pnlArea = New System.Windows.Forms.Panel
        Me.treeSelectionControl = New GaltaRio.UC.DI_UCTreeSelectionControl.TreeSelectionControl
        Me.pnlMain.SuspendLayout()
        Me.grpNavigation.SuspendLayout()
        Me.pnlArea.SuspendLayout()
        Me.SuspendLayout()
        '
        'pnlMain
        '
        Me.pnlMain.Controls.Add(Me.pnlArea)
        Me.pnlMain.Controls.Add(Me.grpNavigation)
        Me.pnlMain.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlMain.Location = New System.Drawing.Point(0, 0)
        Me.pnlMain.Name = "pnlMain"
        Me.pnlMain.Size = New System.Drawing.Size(692, 526)
        Me.pnlMain.TabIndex = 0
        '
        'grpNavigation
        '
        Me.grpNavigation.Controls.Add(Me.btnOk)
        Me.grpNavigation.Controls.Add(Me.btnCancel)
        Me.grpNavigation.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.grpNavigation.Location = New System.Drawing.Point(0, 484)
        Me.grpNavigation.Name = "grpNavigation"
        Me.grpNavigation.Size = New System.Drawing.Size(692, 42)
        Me.grpNavigation.TabIndex = 7
        Me.grpNavigation.TabStop = False
        '
        'btnOk
        '
        Me.btnOk.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnOk.Location = New System.Drawing.Point(528, 15)
        Me.btnOk.Name = "btnOk"
        Me.btnOk.Size = New System.Drawing.Size(73, 21)
        Me.btnOk.TabIndex = 5
        Me.btnOk.Text = "Replicate"
        Me.btnOk.UseVisualStyleBackColor = True
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCancel.Location = New System.Drawing.Point(607, 15)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(73, 21)
        Me.btnCancel.TabIndex = 6
        Me.btnCancel.Text = "C&ancel"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'pnlArea
        '
        Me.pnlArea.Controls.Add(Me.treeSelectionControl)
        Me.pnlArea.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlArea.Location = New System.Drawing.Point(0, 0)
        Me.pnlArea.Name = "pnlArea"
        Me.pnlArea.Size = New System.Drawing.Size(692, 484)
        Me.pnlArea.TabIndex = 0
        '
        'treeSelectionControl
        '
        Me.treeSelectionControl.BackColor = System.Drawing.Color.Transparent
        Me.treeSelectionControl.Dock = System.Windows.Forms.DockStyle.Fill
        Me.treeSelectionControl.DockToHorizontal = False
        Me.treeSelectionControl.GlobalColor = System.Drawing.Color.FromArgb(CType(CType(36, Byte), Integer), CType(CType(62, Byte), Integer), CType(CType(148, Byte), Integer))
        Me.treeSelectionControl.IndicatorClassificationType = GaltaRio.Lib.DI_LibDAL.Queries.ICType.None
        Me.treeSelectionControl.IsAutoFill = False
        Me.treeSelectionControl.LinesPerPage = 50
        Me.treeSelectionControl.Location = New System.Drawing.Point(0, 0)
        Me.treeSelectionControl.Name = "treeSelectionControl"
        Me.treeSelectionControl.Paging = False
        Me.treeSelectionControl.ShowAreaLevelSelector = False
        Me.treeSelectionControl.ShowAreaMapForSelection = False
        Me.treeSelectionControl.ShowAutoSelector = True
        Me.treeSelectionControl.ShowIUSButton = False
        Me.treeSelectionControl.ShowSearchIcon = True
        Me.treeSelectionControl.Size = New System.Drawing.Size(692, 484)
        Me.treeSelectionControl.TabIndex = 0
        Me.treeSelectionControl.TempFolderPath = ""
        Me.treeSelectionControl.TreeType = GaltaRio.UC.DI_UCTreeControl.TreeType.Area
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
        DataviewPreference1.DIWizardGraphPreviewLimit = 200
        DataviewPreference1.DIWizardTablePreviewLimit = 20000
        DataviewPreference1.Fields = Nothing
        DataviewPreference1.GraphPresentationLimit = 20000
        DataviewPreference1.GraphPreviewLimit = 200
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
        DataviewPreference1.PreviewHeight = CType(350, Short)
        DataviewPreference1.ShowDataviewAlternateColor = True
        DataviewPreference1.ShowPreview = True
        DataviewPreference1.SortFields = ""
        DataviewPreference1.TablePresentationLimit = 20000
        DataviewPreference1.TablePreviewLimit = 1000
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
        IndicatorPreference1.DefaultICType = GaltaRio.Lib.DI_LibDAL.Queries.ICType.None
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
        UserPreference1.UserPreferenceChanged = CType(2, GaltaRio.Lib.DI_LibBAL.UI.UserPreference.UserPreference.AffectedDataview)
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
        Me.treeSelectionControl.UserPrefences = UserPreference1
        '
        'frmGalleryAreaRefresh
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(692, 526)
        Me.Controls.Add(Me.pnlMain)
        Me.MinimizeBox = False
        Me.Name = "frmGalleryAreaRefresh"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Area"
        Me.pnlMain.ResumeLayout(False)
        Me.grpNavigation.ResumeLayout(False)
        Me.pnlArea.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents pnlMain As System.Windows.Forms.Panel
    Friend WithEvents pnlArea As Panel
    Friend WithEvents treeSelectionControl As UC.DI_UCTreeSelectionControl.TreeSelectionControl
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents btnOk As System.Windows.Forms.Button
    Friend WithEvents grpNavigation As System.Windows.Forms.GroupBox
End Class
