Partial Class frmIndicator
    Inherits UC.DI_UCRTLControl.RTLForm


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

    Friend WithEvents pnlTop As UC.DI_UCRTLControl.RTLPanel
    Friend WithEvents DI5_ToolBar1 As UC.DI_UCToolbarControl.ToolBarControl
    Friend WithEvents pnlClassification As UC.DI_UCRTLControl.RTLPanel
    Friend WithEvents lblConvention As System.Windows.Forms.Label
    Friend WithEvents lblsepConvention As System.Windows.Forms.Label
    Friend WithEvents lblInstitution As System.Windows.Forms.Label
    Friend WithEvents lblsepInstitution As System.Windows.Forms.Label
    Friend WithEvents lblSource As System.Windows.Forms.Label
    Friend WithEvents lblsepSource As System.Windows.Forms.Label
    Friend WithEvents lblTheme As System.Windows.Forms.Label
    Friend WithEvents lblsepTheme As System.Windows.Forms.Label
    Friend WithEvents lblCF As System.Windows.Forms.Label
    Friend WithEvents lblsepCF As System.Windows.Forms.Label
    Friend WithEvents lblGoal As System.Windows.Forms.Label
    Friend WithEvents lblsepGoal As System.Windows.Forms.Label
    Friend WithEvents lblSector As System.Windows.Forms.Label
    Friend WithEvents PnlTreeSelection As UC.DI_UCRTLControl.RTLPanel
    Friend WithEvents TreeSelectionControlIndicator As UC.DI_UCTreeSelectionControl.TreeSelectionControl
    Friend WithEvents PnlToolbarSeperator As System.Windows.Forms.Panel
    Friend WithEvents pnlToolBarBottom As System.Windows.Forms.Panel

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmIndicator))
        Dim UserPreference1 As GaltaRio.Lib.DI_LibBAL.UI.UserPreference.UserPreference = New GaltaRio.Lib.DI_LibBAL.UI.UserPreference.UserPreference
        Dim GraphPreference1 As GaltaRio.Lib.DI_LibBAL.UI.UserPreference.UserPreference.GraphPreference = New GaltaRio.Lib.DI_LibBAL.UI.UserPreference.UserPreference.GraphPreference
        Dim DatabasePreference1 As GaltaRio.Lib.DI_LibBAL.UI.UserPreference.UserPreference.DatabasePreference = New GaltaRio.Lib.DI_LibBAL.UI.UserPreference.UserPreference.DatabasePreference
        Dim DataviewPreference1 As GaltaRio.Lib.DI_LibBAL.UI.UserPreference.UserPreference.DataviewPreference = New GaltaRio.Lib.DI_LibBAL.UI.UserPreference.UserPreference.DataviewPreference
        Dim GeneralPreference1 As GaltaRio.Lib.DI_LibBAL.UI.UserPreference.UserPreference.GeneralPreference = New GaltaRio.Lib.DI_LibBAL.UI.UserPreference.UserPreference.GeneralPreference
        Dim IndicatorPreference1 As GaltaRio.Lib.DI_LibBAL.UI.UserPreference.UserPreference.IndicatorPreference = New GaltaRio.Lib.DI_LibBAL.UI.UserPreference.UserPreference.IndicatorPreference
        Dim LanguagePreference1 As GaltaRio.Lib.DI_LibBAL.UI.UserPreference.UserPreference.LanguagePreference = New GaltaRio.Lib.DI_LibBAL.UI.UserPreference.UserPreference.LanguagePreference
        Dim MapPrefernce1 As GaltaRio.Lib.DI_LibBAL.UI.UserPreference.UserPreference.MapPrefernce = New GaltaRio.Lib.DI_LibBAL.UI.UserPreference.UserPreference.MapPrefernce
        Dim MruPreference1 As GaltaRio.Lib.DI_LibBAL.UI.UserPreference.UserPreference.MRUPreference = New GaltaRio.Lib.DI_LibBAL.UI.UserPreference.UserPreference.MRUPreference
        Dim SoundPreference1 As GaltaRio.Lib.DI_LibBAL.UI.UserPreference.UserPreference.SoundPreference = New GaltaRio.Lib.DI_LibBAL.UI.UserPreference.UserPreference.SoundPreference
        Dim UserSelection1 As GaltaRio.Lib.DI_LibDAL.UserSelection.UserSelection = New GaltaRio.Lib.DI_LibDAL.UserSelection.UserSelection
        Dim DataViewFilters1 As GaltaRio.Lib.DI_LibDAL.UserSelection.DataViewFilters = New GaltaRio.Lib.DI_LibDAL.UserSelection.DataViewFilters
        Dim DataValueFilter1 As GaltaRio.Lib.DI_LibDAL.UserSelection.DataValueFilter = New GaltaRio.Lib.DI_LibDAL.UserSelection.DataValueFilter
        Me.pnlTop = New UC.DI_UCRTLControl.RTLPanel
        Me.DI5_ToolBar1 = New UC.DI_UCToolbarControl.ToolBarControl
        Me.pnlToolBarBottom = New System.Windows.Forms.Panel
        Me.pnlClassification = New UC.DI_UCRTLControl.RTLPanel
        Me.lblConvention = New System.Windows.Forms.Label
        Me.lblsepConvention = New System.Windows.Forms.Label
        Me.lblInstitution = New System.Windows.Forms.Label
        Me.lblsepInstitution = New System.Windows.Forms.Label
        Me.lblSource = New System.Windows.Forms.Label
        Me.lblsepSource = New System.Windows.Forms.Label
        Me.lblTheme = New System.Windows.Forms.Label
        Me.lblsepTheme = New System.Windows.Forms.Label
        Me.lblCF = New System.Windows.Forms.Label
        Me.lblsepCF = New System.Windows.Forms.Label
        Me.lblGoal = New System.Windows.Forms.Label
        Me.lblsepGoal = New System.Windows.Forms.Label
        Me.lblSector = New System.Windows.Forms.Label
        Me.PnlTreeSelection = New UC.DI_UCRTLControl.RTLPanel
        Me.TreeSelectionControlIndicator = New UC.DI_UCTreeSelectionControl.TreeSelectionControl
        Me.PnlToolbarSeperator = New System.Windows.Forms.Panel
        Me.pnlTop.SuspendLayout()
        Me.pnlClassification.SuspendLayout()
        Me.PnlTreeSelection.SuspendLayout()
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
        Me.pnlTop.TabIndex = 5
        '
        'DI5_ToolBar1
        '
        Me.DI5_ToolBar1.ButtonSpacing = 12
        Me.DI5_ToolBar1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DI5_ToolBar1.Location = New System.Drawing.Point(0, 26)
        Me.DI5_ToolBar1.Name = "DI5_ToolBar1"
        Me.DI5_ToolBar1.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.DI5_ToolBar1.Size = New System.Drawing.Size(680, 45)
        Me.DI5_ToolBar1.TabIndex = 35
        Me.DI5_ToolBar1.Type = UC.DI_UCToolbarControl.ToolBarType.Indicator
        '
        'pnlToolBarBottom
        '
        Me.pnlToolBarBottom.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pnlToolBarBottom.Location = New System.Drawing.Point(0, 71)
        Me.pnlToolBarBottom.Name = "pnlToolBarBottom"
        Me.pnlToolBarBottom.Size = New System.Drawing.Size(680, 1)
        Me.pnlToolBarBottom.TabIndex = 34
        '
        'pnlClassification
        '
        Me.pnlClassification.BackColor = System.Drawing.Color.WhiteSmoke
        Me.pnlClassification.BackgroundImage = CType(resources.GetObject("pnlClassification.BackgroundImage"), System.Drawing.Image)
        Me.pnlClassification.Controls.Add(Me.lblConvention)
        Me.pnlClassification.Controls.Add(Me.lblsepConvention)
        Me.pnlClassification.Controls.Add(Me.lblInstitution)
        Me.pnlClassification.Controls.Add(Me.lblsepInstitution)
        Me.pnlClassification.Controls.Add(Me.lblSource)
        Me.pnlClassification.Controls.Add(Me.lblsepSource)
        Me.pnlClassification.Controls.Add(Me.lblTheme)
        Me.pnlClassification.Controls.Add(Me.lblsepTheme)
        Me.pnlClassification.Controls.Add(Me.lblCF)
        Me.pnlClassification.Controls.Add(Me.lblsepCF)
        Me.pnlClassification.Controls.Add(Me.lblGoal)
        Me.pnlClassification.Controls.Add(Me.lblsepGoal)
        Me.pnlClassification.Controls.Add(Me.lblSector)
        Me.pnlClassification.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlClassification.Location = New System.Drawing.Point(0, 0)
        Me.pnlClassification.Name = "pnlClassification"
        Me.pnlClassification.Padding = New System.Windows.Forms.Padding(10, 3, 0, 0)
        Me.pnlClassification.Size = New System.Drawing.Size(680, 26)
        Me.pnlClassification.TabIndex = 30
        '
        'lblConvention
        '
        Me.lblConvention.AutoSize = True
        Me.lblConvention.BackColor = System.Drawing.Color.Transparent
        Me.lblConvention.Cursor = System.Windows.Forms.Cursors.Hand
        Me.lblConvention.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblConvention.ForeColor = System.Drawing.Color.DimGray
        Me.lblConvention.Location = New System.Drawing.Point(407, 0)
        Me.lblConvention.Name = "lblConvention"
        Me.lblConvention.Size = New System.Drawing.Size(72, 13)
        Me.lblConvention.TabIndex = 41
        Me.lblConvention.Tag = "6"
        Me.lblConvention.Text = "Convention"
        Me.lblConvention.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        Me.lblConvention.Visible = False
        '
        'lblsepConvention
        '
        Me.lblsepConvention.AutoSize = True
        Me.lblsepConvention.BackColor = System.Drawing.Color.Transparent
        Me.lblsepConvention.Location = New System.Drawing.Point(400, 0)
        Me.lblsepConvention.Name = "lblsepConvention"
        Me.lblsepConvention.Size = New System.Drawing.Size(9, 13)
        Me.lblsepConvention.TabIndex = 40
        Me.lblsepConvention.Text = "|"
        Me.lblsepConvention.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'lblInstitution
        '
        Me.lblInstitution.AutoSize = True
        Me.lblInstitution.BackColor = System.Drawing.Color.Transparent
        Me.lblInstitution.Cursor = System.Windows.Forms.Cursors.Hand
        Me.lblInstitution.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblInstitution.ForeColor = System.Drawing.Color.DimGray
        Me.lblInstitution.Location = New System.Drawing.Point(337, 0)
        Me.lblInstitution.Name = "lblInstitution"
        Me.lblInstitution.Size = New System.Drawing.Size(64, 13)
        Me.lblInstitution.TabIndex = 39
        Me.lblInstitution.Tag = "5"
        Me.lblInstitution.Text = "Institution"
        Me.lblInstitution.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        Me.lblInstitution.Visible = False
        '
        'lblsepInstitution
        '
        Me.lblsepInstitution.AutoSize = True
        Me.lblsepInstitution.BackColor = System.Drawing.Color.Transparent
        Me.lblsepInstitution.Location = New System.Drawing.Point(330, 0)
        Me.lblsepInstitution.Name = "lblsepInstitution"
        Me.lblsepInstitution.Size = New System.Drawing.Size(9, 13)
        Me.lblsepInstitution.TabIndex = 38
        Me.lblsepInstitution.Text = "|"
        Me.lblsepInstitution.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'lblSource
        '
        Me.lblSource.AutoSize = True
        Me.lblSource.BackColor = System.Drawing.Color.Transparent
        Me.lblSource.Cursor = System.Windows.Forms.Cursors.Hand
        Me.lblSource.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSource.ForeColor = System.Drawing.Color.DimGray
        Me.lblSource.Location = New System.Drawing.Point(287, 0)
        Me.lblSource.Name = "lblSource"
        Me.lblSource.Size = New System.Drawing.Size(47, 13)
        Me.lblSource.TabIndex = 37
        Me.lblSource.Tag = "4"
        Me.lblSource.Text = "Source"
        Me.lblSource.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        Me.lblSource.Visible = False
        '
        'lblsepSource
        '
        Me.lblsepSource.AutoSize = True
        Me.lblsepSource.BackColor = System.Drawing.Color.Transparent
        Me.lblsepSource.Location = New System.Drawing.Point(280, 0)
        Me.lblsepSource.Name = "lblsepSource"
        Me.lblsepSource.Size = New System.Drawing.Size(9, 13)
        Me.lblsepSource.TabIndex = 36
        Me.lblsepSource.Text = "|"
        Me.lblsepSource.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'lblTheme
        '
        Me.lblTheme.AutoSize = True
        Me.lblTheme.BackColor = System.Drawing.Color.Transparent
        Me.lblTheme.Cursor = System.Windows.Forms.Cursors.Hand
        Me.lblTheme.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblTheme.ForeColor = System.Drawing.Color.DimGray
        Me.lblTheme.Location = New System.Drawing.Point(237, 0)
        Me.lblTheme.Name = "lblTheme"
        Me.lblTheme.Size = New System.Drawing.Size(46, 13)
        Me.lblTheme.TabIndex = 35
        Me.lblTheme.Tag = "3"
        Me.lblTheme.Text = "Theme"
        Me.lblTheme.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        Me.lblTheme.Visible = False
        '
        'lblsepTheme
        '
        Me.lblsepTheme.AutoSize = True
        Me.lblsepTheme.BackColor = System.Drawing.Color.Transparent
        Me.lblsepTheme.Location = New System.Drawing.Point(230, 0)
        Me.lblsepTheme.Name = "lblsepTheme"
        Me.lblsepTheme.Size = New System.Drawing.Size(9, 13)
        Me.lblsepTheme.TabIndex = 34
        Me.lblsepTheme.Text = "|"
        Me.lblsepTheme.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'lblCF
        '
        Me.lblCF.AutoSize = True
        Me.lblCF.BackColor = System.Drawing.Color.Transparent
        Me.lblCF.Cursor = System.Windows.Forms.Cursors.Hand
        Me.lblCF.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCF.ForeColor = System.Drawing.Color.DimGray
        Me.lblCF.Location = New System.Drawing.Point(95, 0)
        Me.lblCF.Name = "lblCF"
        Me.lblCF.Size = New System.Drawing.Size(139, 13)
        Me.lblCF.TabIndex = 33
        Me.lblCF.Tag = "2"
        Me.lblCF.Text = "Conceptual Framework"
        Me.lblCF.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        Me.lblCF.Visible = False
        '
        'lblsepCF
        '
        Me.lblsepCF.AutoSize = True
        Me.lblsepCF.BackColor = System.Drawing.Color.Transparent
        Me.lblsepCF.Location = New System.Drawing.Point(88, 0)
        Me.lblsepCF.Name = "lblsepCF"
        Me.lblsepCF.Size = New System.Drawing.Size(9, 13)
        Me.lblsepCF.TabIndex = 32
        Me.lblsepCF.Text = "|"
        Me.lblsepCF.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'lblGoal
        '
        Me.lblGoal.AutoSize = True
        Me.lblGoal.BackColor = System.Drawing.Color.Transparent
        Me.lblGoal.Cursor = System.Windows.Forms.Cursors.Hand
        Me.lblGoal.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblGoal.ForeColor = System.Drawing.Color.DimGray
        Me.lblGoal.Location = New System.Drawing.Point(58, 0)
        Me.lblGoal.Name = "lblGoal"
        Me.lblGoal.Size = New System.Drawing.Size(33, 13)
        Me.lblGoal.TabIndex = 31
        Me.lblGoal.Tag = "1"
        Me.lblGoal.Text = "Goal"
        Me.lblGoal.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        Me.lblGoal.Visible = False
        '
        'lblsepGoal
        '
        Me.lblsepGoal.AutoSize = True
        Me.lblsepGoal.BackColor = System.Drawing.Color.Transparent
        Me.lblsepGoal.Location = New System.Drawing.Point(51, 0)
        Me.lblsepGoal.Name = "lblsepGoal"
        Me.lblsepGoal.Size = New System.Drawing.Size(9, 13)
        Me.lblsepGoal.TabIndex = 30
        Me.lblsepGoal.Text = "|"
        Me.lblsepGoal.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'lblSector
        '
        Me.lblSector.AutoSize = True
        Me.lblSector.BackColor = System.Drawing.Color.Transparent
        Me.lblSector.Cursor = System.Windows.Forms.Cursors.Hand
        Me.lblSector.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSector.ForeColor = System.Drawing.Color.DimGray
        Me.lblSector.Location = New System.Drawing.Point(10, 0)
        Me.lblSector.Name = "lblSector"
        Me.lblSector.Size = New System.Drawing.Size(44, 13)
        Me.lblSector.TabIndex = 29
        Me.lblSector.Tag = "0"
        Me.lblSector.Text = "Sector"
        Me.lblSector.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        Me.lblSector.Visible = False
        '
        'PnlTreeSelection
        '
        Me.PnlTreeSelection.BackColor = System.Drawing.Color.WhiteSmoke
        Me.PnlTreeSelection.Controls.Add(Me.TreeSelectionControlIndicator)
        Me.PnlTreeSelection.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PnlTreeSelection.Location = New System.Drawing.Point(0, 72)
        Me.PnlTreeSelection.Name = "PnlTreeSelection"
        Me.PnlTreeSelection.Size = New System.Drawing.Size(680, 280)
        Me.PnlTreeSelection.TabIndex = 6
        '
        'TreeSelectionControlIndicator
        '
        Me.TreeSelectionControlIndicator.BackColor = System.Drawing.Color.Transparent
        Me.TreeSelectionControlIndicator.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TreeSelectionControlIndicator.DockToHorizontal = False
        Me.TreeSelectionControlIndicator.GlobalColor = System.Drawing.Color.Black
        Me.TreeSelectionControlIndicator.IndicatorClassificationType = GaltaRio.Lib.DI_LibDAL.Queries.ICType.Sector
        Me.TreeSelectionControlIndicator.IsAutoFill = False
        Me.TreeSelectionControlIndicator.LinesPerPage = 50
        Me.TreeSelectionControlIndicator.Location = New System.Drawing.Point(0, 0)
        Me.TreeSelectionControlIndicator.Name = "TreeSelectionControlIndicator"
        Me.TreeSelectionControlIndicator.Paging = False
        Me.TreeSelectionControlIndicator.ShowAreaLevelSelector = False
        Me.TreeSelectionControlIndicator.ShowAreaMapForSelection = False
        Me.TreeSelectionControlIndicator.ShowAutoSelector = True
        Me.TreeSelectionControlIndicator.ShowIUSButton = False
        Me.TreeSelectionControlIndicator.Size = New System.Drawing.Size(680, 280)
        Me.TreeSelectionControlIndicator.TabIndex = 0
        Me.TreeSelectionControlIndicator.TempFolderPath = Nothing
        Me.TreeSelectionControlIndicator.TreeType = UC.DI_UCTreeControl.TreeType.IndicatorTreeControl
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
        DataviewPreference1.PreviewHeight = 350
        DataviewPreference1.ShowDataviewAlternateColor = True
        DataviewPreference1.ShowPreview = True
        DataviewPreference1.SortFields = ""
        UserPreference1.DataView = DataviewPreference1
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
        IndicatorPreference1.DefaultICType = GaltaRio.Lib.DI_LibDAL.Queries.ICType.Sector
        IndicatorPreference1.SelectedICType = CType((((((GaltaRio.Lib.DI_LibBAL.UI.UserPreference.UserPreference.ICTypes.Sector Or GaltaRio.Lib.DI_LibBAL.UI.UserPreference.UserPreference.ICTypes.Goal) _
            Or GaltaRio.Lib.DI_LibBAL.UI.UserPreference.UserPreference.ICTypes.CF) _
            Or GaltaRio.Lib.DI_LibBAL.UI.UserPreference.UserPreference.ICTypes.Theme) _
            Or GaltaRio.Lib.DI_LibBAL.UI.UserPreference.UserPreference.ICTypes.Source) _
            Or GaltaRio.Lib.DI_LibBAL.UI.UserPreference.UserPreference.ICTypes.Institution) _
            Or GaltaRio.Lib.DI_LibBAL.UI.UserPreference.UserPreference.ICTypes.Convention, GaltaRio.Lib.DI_LibBAL.UI.UserPreference.UserPreference.ICTypes)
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
        UserPreference1.UserPreferenceChanged = GaltaRio.Lib.DI_LibBAL.UI.UserPreference.UserPreference.AffectedDataview.Full
        UserSelection1.AreaIds = ""
        UserSelection1.AreaNIds = ""
        DataValueFilter1.FromDataValue = 0.0R
        DataValueFilter1.OpertorType = GaltaRio.Lib.DI_LibDAL.UserSelection.OpertorType.None
        DataValueFilter1.ToDataValue = 0.0R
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
        Me.TreeSelectionControlIndicator.UserPrefences = UserPreference1
        '
        'PnlToolbarSeperator
        '
        Me.PnlToolbarSeperator.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PnlToolbarSeperator.BackColor = System.Drawing.Color.WhiteSmoke
        Me.PnlToolbarSeperator.Location = New System.Drawing.Point(0, 71)
        Me.PnlToolbarSeperator.Name = "PnlToolbarSeperator"
        Me.PnlToolbarSeperator.Size = New System.Drawing.Size(680, 1)
        Me.PnlToolbarSeperator.TabIndex = 7
        '
        'frmIndicator
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(680, 352)
        Me.ControlBox = False
        Me.Controls.Add(Me.PnlToolbarSeperator)
        Me.Controls.Add(Me.PnlTreeSelection)
        Me.Controls.Add(Me.pnlTop)
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmIndicator"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Tag = "0"
        Me.TopMost = True
        Me.pnlTop.ResumeLayout(False)
        Me.pnlClassification.ResumeLayout(False)
        Me.pnlClassification.PerformLayout()
        Me.PnlTreeSelection.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
End Class
