Imports System.Text.RegularExpressions
Imports GaltaRio.Lib.DI_LibBAL.Utility.Search
Imports GaltaRio.Lib.DI_LibDAL.Connection
Imports GaltaRio.Lib.DI_LibDAL.Queries
Imports GaltaRio.UC.Common

Namespace GaltaRio.UC.DI_UCToolbarControl

    ''' <summary>
    ''' A page's toolbar: the buttons of its Type (set before LoadToolBarControl) and, when loaded
    ''' with a database, a free-text search box. Buttons(x) can be set up before the load.
    ''' </summary>
    Public Class ToolBarControl
        Inherits UserControl

        Public Event ButtonClicked(ByVal ButtonType As ButtonTypes)
        Public Event FreeTextSearchChanged(ByVal indicatorNIds As String, ByVal areaNIds As String, ByVal timePeriodNIds As String, ByVal sourceNIds As String)

        Private ReadOnly tsButtons As New ToolStrip
        Private ReadOnly moButtons As New ToolBarButtons
        Private WithEvents ftsSearch As FreeTextSearchBox
        Private meType As ToolBarType = ToolBarType.Normal
        Private miButtonSpacing As Integer
        Private mbShowIUS As Boolean

        Public Sub New()
            tsButtons.Dock = DockStyle.Fill
            tsButtons.GripStyle = ToolStripGripStyle.Hidden
            tsButtons.RenderMode = ToolStripRenderMode.System
            Me.Controls.Add(tsButtons)
        End Sub

#Region " Properties "

        ''' <summary>The set of buttons. THEME_GRADIENT is a look (the theme's toolbar colour): it keeps the set.</summary>
        Public Property Type() As ToolBarType
            Get
                Return meType
            End Get
            Set(ByVal value As ToolBarType)
                If value = ToolBarType.THEME_GRADIENT Then
                    tsButtons.BackColor = CommonUtility.GradientBackColorToolbar1
                Else
                    meType = value
                End If
            End Set
        End Property

        Public Property ButtonSpacing() As Integer
            Get
                Return miButtonSpacing
            End Get
            Set(ByVal value As Integer)
                miButtonSpacing = value
            End Set
        End Property

        ''' <summary>The buttons by type; a button can be set up before the toolbar is loaded.</summary>
        Public ReadOnly Property Buttons() As ToolBarButtons
            Get
                Return moButtons
            End Get
        End Property

        ''' <summary>Whether the indicator page lists indicator-unit-subgroup rows (its orientation button is checked).</summary>
        Public Property ShowIUS() As Boolean
            Get
                Return mbShowIUS
            End Get
            Set(ByVal value As Boolean)
                mbShowIUS = value
                moButtons(ButtonTypes.INDICATORORIENTATION).Checked = value
            End Set
        End Property

        ''' <summary>Whether the indicator page lists only indicators that have data.</summary>
        Public Property GetIndicatorWithData As Boolean

#End Region

#Region " Methods "

        Public Sub LoadToolBarControl()
            tsButtons.Items.Clear()
            For Each eButton As ButtonTypes In ButtonsOf(meType)
                Dim oItem As New ToolStripButton(Caption(eButton))
                oItem.Tag = eButton
                oItem.Margin = New Padding(miButtonSpacing \ 2, 1, miButtonSpacing \ 2, 2)
                AddHandler oItem.Click, AddressOf Button_Click
                moButtons(eButton).Attach(oItem)
                tsButtons.Items.Add(oItem)
            Next
        End Sub

        ''' <summary>Loads the buttons and a search box over the database.</summary>
        Public Sub LoadToolBarControl(ByVal dbConnection As DIConnection, ByVal dbQueries As DIQueries, ByVal searchType As FreeText.SearchType)
            LoadToolBarControl()
            If ftsSearch Is Nothing Then
                ftsSearch = New FreeTextSearchBox
                ftsSearch.Width = 220
                ' Under Mono the host would shrink the box to its button.
                ftsSearch.MinimumSize = New Size(220, 0)
            End If
            Dim oHost As New ToolStripControlHost(ftsSearch)
            oHost.Alignment = ToolStripItemAlignment.Right
            oHost.AutoSize = False
            oHost.Size = New Size(220, ftsSearch.Height)
            tsButtons.Items.Add(oHost)
            ftsSearch.SetConnection(dbConnection, dbQueries)
        End Sub

        Public Sub ClearFreeTextSearch()
            If ftsSearch IsNot Nothing Then ftsSearch.Clear()
        End Sub

        Public Sub ApplyLanguageSettings()
            For Each oItem As ToolStripItem In tsButtons.Items
                If TypeOf oItem.Tag Is ButtonTypes Then oItem.Text = Caption(CType(oItem.Tag, ButtonTypes))
            Next
            If ftsSearch IsNot Nothing Then ftsSearch.ApplyLanguageSettings()
            tsButtons.RightToLeft = If(GaltaRio.Lib.DI_LibBAL.Utility.DILanguage.IsRTL, System.Windows.Forms.RightToLeft.Yes, System.Windows.Forms.RightToLeft.No)
        End Sub

#End Region

#Region " Private "

        ''' <summary>The strip takes the colour given to the toolbar (the adaptation's toolbar colour).</summary>
        Protected Overrides Sub OnBackColorChanged(ByVal e As EventArgs)
            MyBase.OnBackColorChanged(e)
            tsButtons.BackColor = Me.BackColor
        End Sub

        ''' <summary>Buttons that stay pressed (map tools, the data view's Most Recent Data): a click flips their state before the page reads it.</summary>
        Private Shared ReadOnly CheckOnClick() As ButtonTypes = {ButtonTypes.ToolButton_MA_HideShowLabel, ButtonTypes.ToolButton_TP_Clock, ButtonTypes.ToolButton_TP_TAT, ButtonTypes.ToolButton_BaseMap_ChooseImageName, ButtonTypes.MostRecentData}

        Private Sub Button_Click(ByVal sender As Object, ByVal e As EventArgs)
            Dim eButton As ButtonTypes = CType(CType(sender, ToolStripItem).Tag, ButtonTypes)
            If Array.IndexOf(CheckOnClick, eButton) >= 0 Then moButtons(eButton).Checked = Not moButtons(eButton).Checked
            RaiseEvent ButtonClicked(eButton)
        End Sub

        Private Sub ftsSearch_SearchChanged(ByVal indicatorNIds As String, ByVal areaNIds As String, ByVal timePeriodNIds As String, ByVal sourceNIds As String) Handles ftsSearch.SearchChanged
            RaiseEvent FreeTextSearchChanged(indicatorNIds, areaNIds, timePeriodNIds, sourceNIds)
        End Sub

        ''' <summary>
        ''' The language text of a button, keyed by its name in capitals; else its name in words.
        ''' Of the names a value has, the first declared is taken, or a page's own (btn..., bb...).
        ''' </summary>
        Private Shared Function Caption(ByVal button As ButtonTypes) As String
            Dim sName As String = Nothing
            For Each oField As Reflection.FieldInfo In GetType(ButtonTypes).GetFields(Reflection.BindingFlags.Public Or Reflection.BindingFlags.Static)
                If CType(oField.GetValue(Nothing), ButtonTypes) <> button Then Continue For
                If sName Is Nothing OrElse oField.Name.StartsWith("btn") OrElse oField.Name.StartsWith("bb") Then sName = oField.Name
            Next
            Dim sWords As String = Regex.Replace(sName, "^(ToolButton_[A-Za-z]+_|btn|bb)", String.Empty)
            sWords = Regex.Replace(sWords, "([a-z])([A-Z])", "$1 $2").Replace("_", " ")
            Return CommonUtility.LanguageText(sName.ToUpperInvariant(), sWords)
        End Function

        ''' <summary>The buttons each type of toolbar shows, in order.</summary>
        Private Shared Function ButtonsOf(ByVal type As ToolBarType) As ButtonTypes()
            Select Case type
                Case ToolBarType.Indicator
                    Return New ButtonTypes() {ButtonTypes.NEWSEARCH, ButtonTypes.DB, ButtonTypes.INDICATORORIENTATION, ButtonTypes.METADATA, ButtonTypes.IMPORTFILE, ButtonTypes.EXCELEXPORT, ButtonTypes.XMLEXPORT}
                Case ToolBarType.frmArea
                    Return New ButtonTypes() {ButtonTypes.NewSearch, ButtonTypes.OpenDatabase, ButtonTypes.ToggleAreaTree, ButtonTypes.Metadata, ButtonTypes.ImportData, ButtonTypes.ExportData, ButtonTypes.ExportPDF}
                Case ToolBarType.TimeScreen
                    Return New ButtonTypes() {ButtonTypes.NewSearch, ButtonTypes.OpenDatabase, ButtonTypes.Import, ButtonTypes.Export, ButtonTypes.ExportToPDF}
                Case ToolBarType.Normal
                    Return New ButtonTypes() {ButtonTypes.Search, ButtonTypes.OpenDB, ButtonTypes.DockHorizontal, ButtonTypes.Metadata, ButtonTypes.Import, ButtonTypes.Export, ButtonTypes.Export_PDF}
                Case ToolBarType.DataView
                    Return New ButtonTypes() {ButtonTypes.NewSearch, ButtonTypes.dataIndicator, ButtonTypes.Filter, ButtonTypes.Sort, ButtonTypes.MostRecentData, ButtonTypes.Statistics, ButtonTypes.Calculates, ButtonTypes.Information, ButtonTypes.AdvancedView, ButtonTypes.BIGSize, ButtonTypes.Print, ButtonTypes.Export}
                Case ToolBarType.ReportsView
                    Return New ButtonTypes() {ButtonTypes.bbNew, ButtonTypes.bbEdit, ButtonTypes.bbSaveAs, ButtonTypes.bbDelete, ButtonTypes.bbRefresh, ButtonTypes.bbExportData}
                Case ToolBarType.Gallery
                    Return New ButtonTypes() {ButtonTypes.btnTile, ButtonTypes.btnDetail, ButtonTypes.btnClassic, ButtonTypes.btnFolderExplorer, ButtonTypes.btnEdit, ButtonTypes.btnReplicate, ButtonTypes.btnSaveas, ButtonTypes.btnDelete, ButtonTypes.btnAdd, ButtonTypes.btnCopyToPPt, ButtonTypes.btnSidebar, ButtonTypes.btnPublish}
                Case ToolBarType.Graph_SlideShow, ToolBarType.All
                    Return New ButtonTypes() {ButtonTypes.GraphColumn, ButtonTypes.GraphLine, ButtonTypes.GraphStrip, ButtonTypes.GraphPie, ButtonTypes.GraphDataLabels}
                Case ToolBarType.Presentation
                    Return New ButtonTypes() {ButtonTypes.SuppresDuplicateRows, ButtonTypes.SuppressDuplicatesColumns, ButtonTypes.AutoFitColumns, ButtonTypes.RemoveNotesColumn, ButtonTypes.RemoveCommentsColumn, ButtonTypes.RemoveMultipliersColumn, ButtonTypes.ShowHideRowColumnHeaders, ButtonTypes.FlipColumns, ButtonTypes.RotateColumns, ButtonTypes.TitleBorderColor}
                Case ToolBarType._Map
                    Return New ButtonTypes() {ButtonTypes.ToolButton_MA_Default, ButtonTypes.ToolButton_MA_ZoomToFullExtent, ButtonTypes.ToolButton_MA_ZoomToRectangle, ButtonTypes.ToolButton_MA_ZoomIn, ButtonTypes.ToolButton_MA_ZoomOut, ButtonTypes.ToolButton_MA_Pan, ButtonTypes.ToolButton_MA_Info, ButtonTypes.ToolButton_MA_SelectShape, ButtonTypes.ToolButton_MA_UnselectShape, ButtonTypes.ToolButton_MA_ZoomToSelectedShapes, ButtonTypes.ToolButton_MA_HideShowLabel, ButtonTypes.ToolButton_MA_LabelNudge, ButtonTypes.ToolButton_VF_Label, ButtonTypes.ToolButton_VF_North, ButtonTypes.ToolButton_VF_Scale, ButtonTypes.ToolButton_EV_MapOverview, ButtonTypes.ToolButton_TP_Clock, ButtonTypes.ToolButton_TP_TAT, ButtonTypes.ToolButton_BaseMap_ChooseImageName, ButtonTypes.ToolButton_Export_VirtualEarth}
                Case Else
                    Return New ButtonTypes() {}
            End Select
        End Function

#End Region

    End Class

    ''' <summary>The buttons of a toolbar by type; any type has an entry, shown only if the toolbar's set holds it.</summary>
    Public Class ToolBarButtons

        Private ReadOnly moStates As New Dictionary(Of ButtonTypes, ToolBarButtonState)

        Default Public ReadOnly Property Item(ByVal button As ButtonTypes) As ToolBarButtonState
            Get
                Dim oState As ToolBarButtonState = Nothing
                If Not moStates.TryGetValue(button, oState) Then
                    oState = New ToolBarButtonState
                    moStates.Add(button, oState)
                End If
                Return oState
            End Get
        End Property

    End Class

    ''' <summary>Enabled, visible and checked state of a toolbar button, kept before and after it is shown.</summary>
    Public Class ToolBarButtonState

        Private mbEnabled As Boolean = True
        Private mbVisible As Boolean = True
        Private mbChecked As Boolean
        Private moItem As ToolStripButton

        Friend Sub Attach(ByVal item As ToolStripButton)
            moItem = item
            Apply()
        End Sub

        Public Property Enabled() As Boolean
            Get
                Return mbEnabled
            End Get
            Set(ByVal value As Boolean)
                mbEnabled = value
                Apply()
            End Set
        End Property

        Public Property Visible() As Boolean
            Get
                Return mbVisible
            End Get
            Set(ByVal value As Boolean)
                mbVisible = value
                Apply()
            End Set
        End Property

        Public Property Checked() As Boolean
            Get
                Return mbChecked
            End Get
            Set(ByVal value As Boolean)
                mbChecked = value
                Apply()
            End Set
        End Property

        Private Sub Apply()
            If moItem Is Nothing Then Exit Sub
            moItem.Enabled = mbEnabled
            moItem.Visible = mbVisible
            moItem.Checked = mbChecked
        End Sub

    End Class

End Namespace
