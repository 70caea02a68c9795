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
        Private mbLayingOutAgain As Boolean

        Public Sub New()
            tsButtons.Dock = DockStyle.Fill
            tsButtons.GripStyle = ToolStripGripStyle.Hidden
            tsButtons.RenderMode = ToolStripRenderMode.System
            ' Mono's overflow menu flows its items side by side and lays them out again as it
            ' opens; one item a row keeps each where it is drawn.
            CType(tsButtons.OverflowButton.DropDown.LayoutSettings, FlowLayoutSettings).FlowDirection = FlowDirection.TopDown
            ' Mono's overflow menu keeps the font the strip had when the menu was made: a button measured
            ' in it is wider than on the strip, and the strip would take back fewer buttons than fit.
            AddHandler tsButtons.FontChanged, Sub() tsButtons.OverflowButton.DropDown.Font = tsButtons.Font
            AddHandler tsButtons.LayoutCompleted, AddressOf tsButtons_LayoutCompleted
            AddHandler tsButtons.OverflowButton.DropDown.LayoutCompleted, AddressOf tsButtons_LayoutCompleted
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
            For Each sName As String In ButtonsOf(meType)
                Dim eButton As ButtonTypes = CType([Enum].Parse(GetType(ButtonTypes), sName, True), ButtonTypes)
                Dim oItem As New ToolStripButton(Caption(sName))
                oItem.Name = sName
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
                If TypeOf oItem.Tag Is ButtonTypes Then oItem.Text = Caption(oItem.Name)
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

        ''' <summary>
        ''' Mono gives an item that comes back from the overflow its place on the strip only on the
        ''' next layout, and the overflow menu may lay it out again after the strip has: until the
        ''' strip lays out again it is drawn, and clicked, over the first items.
        ''' </summary>
        Private Sub tsButtons_LayoutCompleted(ByVal sender As Object, ByVal e As EventArgs)
            Dim oShown() As ToolStripButton = tsButtons.Items.OfType(Of ToolStripButton)().Where(Function(i) i.Placement = ToolStripItemPlacement.Main).ToArray()
            If Not oShown.Any(Function(a) oShown.Any(Function(b) a IsNot b AndAlso a.Bounds.IntersectsWith(b.Bounds))) Then
                mbLayingOutAgain = False
            ElseIf Not mbLayingOutAgain AndAlso tsButtons.IsHandleCreated Then
                mbLayingOutAgain = True
                tsButtons.BeginInvoke(New MethodInvoker(AddressOf tsButtons.PerformLayout))
            End If
        End Sub

        Private Sub ftsSearch_SearchChanged(ByVal indicatorNIds As String, ByVal areaNIds As String, ByVal timePeriodNIds As String, ByVal sourceNIds As String) Handles ftsSearch.SearchChanged
            RaiseEvent FreeTextSearchChanged(indicatorNIds, areaNIds, timePeriodNIds, sourceNIds)
        End Sub

        ''' <summary>
        ''' The language text of a button, keyed by the name its toolbar shows it under, in
        ''' capitals (names that share a value have each their own text); else the name in words.
        ''' </summary>
        Private Shared Function Caption(ByVal sName As String) As String
            Dim sWords As String = Regex.Replace(sName, "^(ToolButton_[A-Za-z]+_|btn|bb)", String.Empty)
            sWords = Regex.Replace(sWords, "([a-z])([A-Z])", "$1 $2").Replace("_", " ")
            Return CommonUtility.LanguageText(sName.ToUpperInvariant(), sWords)
        End Function

        ''' <summary>The buttons each type of toolbar shows, in order, by the names it shows them under.</summary>
        Private Shared Function ButtonsOf(ByVal type As ToolBarType) As String()
            Select Case type
                Case ToolBarType.Indicator
                    Return New String() {NameOf(ButtonTypes.NEWSEARCH), NameOf(ButtonTypes.DB), NameOf(ButtonTypes.INDICATORORIENTATION), NameOf(ButtonTypes.METADATA), NameOf(ButtonTypes.IMPORTFILE), NameOf(ButtonTypes.EXCELEXPORT), NameOf(ButtonTypes.XMLEXPORT)}
                Case ToolBarType.frmArea
                    Return New String() {NameOf(ButtonTypes.NewSearch), NameOf(ButtonTypes.OpenDatabase), NameOf(ButtonTypes.ToggleAreaTree), NameOf(ButtonTypes.Metadata), NameOf(ButtonTypes.ImportData), NameOf(ButtonTypes.ExportData), NameOf(ButtonTypes.ExportPDF)}
                Case ToolBarType.TimeScreen
                    Return New String() {NameOf(ButtonTypes.NewSearch), NameOf(ButtonTypes.OpenDatabase), NameOf(ButtonTypes.Import), NameOf(ButtonTypes.Export), NameOf(ButtonTypes.ExportToPDF)}
                Case ToolBarType.Normal
                    Return New String() {NameOf(ButtonTypes.Search), NameOf(ButtonTypes.OpenDB), NameOf(ButtonTypes.DockHorizontal), NameOf(ButtonTypes.Metadata), NameOf(ButtonTypes.Import), NameOf(ButtonTypes.Export), NameOf(ButtonTypes.Export_PDF)}
                Case ToolBarType.DataView
                    Return New String() {NameOf(ButtonTypes.NewSearch), NameOf(ButtonTypes.dataIndicator), NameOf(ButtonTypes.Filter), NameOf(ButtonTypes.Sort), NameOf(ButtonTypes.MostRecentData), NameOf(ButtonTypes.Statistics), NameOf(ButtonTypes.Calculates), NameOf(ButtonTypes.Information), NameOf(ButtonTypes.AdvancedView), NameOf(ButtonTypes.BIGSize), NameOf(ButtonTypes.Print), NameOf(ButtonTypes.Export)}
                Case ToolBarType.ReportsView
                    Return New String() {NameOf(ButtonTypes.bbNew), NameOf(ButtonTypes.bbEdit), NameOf(ButtonTypes.bbSaveAs), NameOf(ButtonTypes.bbDelete), NameOf(ButtonTypes.bbRefresh), NameOf(ButtonTypes.bbExportData)}
                Case ToolBarType.Gallery
                    Return New String() {NameOf(ButtonTypes.btnTile), NameOf(ButtonTypes.btnDetail), NameOf(ButtonTypes.btnClassic), NameOf(ButtonTypes.btnFolderExplorer), NameOf(ButtonTypes.btnEdit), NameOf(ButtonTypes.btnReplicate), NameOf(ButtonTypes.btnSaveas), NameOf(ButtonTypes.btnDelete), NameOf(ButtonTypes.btnAdd), NameOf(ButtonTypes.btnCopyToPPt), NameOf(ButtonTypes.btnSidebar), NameOf(ButtonTypes.btnPublish)}
                Case ToolBarType.Graph_SlideShow, ToolBarType.All
                    Return New String() {NameOf(ButtonTypes.GraphColumn), NameOf(ButtonTypes.GraphLine), NameOf(ButtonTypes.GraphStrip), NameOf(ButtonTypes.GraphPie), NameOf(ButtonTypes.GraphDataLabels)}
                Case ToolBarType.Presentation
                    Return New String() {NameOf(ButtonTypes.SuppresDuplicateRows), NameOf(ButtonTypes.SuppressDuplicatesColumns), NameOf(ButtonTypes.AutoFitColumns), NameOf(ButtonTypes.RemoveNotesColumn), NameOf(ButtonTypes.RemoveCommentsColumn), NameOf(ButtonTypes.RemoveMultipliersColumn), NameOf(ButtonTypes.ShowHideRowColumnHeaders), NameOf(ButtonTypes.FlipColumns), NameOf(ButtonTypes.RotateColumns), NameOf(ButtonTypes.TitleBorderColor)}
                Case ToolBarType._Map
                    Return New String() {NameOf(ButtonTypes.ToolButton_MA_Default), NameOf(ButtonTypes.ToolButton_MA_ZoomToFullExtent), NameOf(ButtonTypes.ToolButton_MA_ZoomToRectangle), NameOf(ButtonTypes.ToolButton_MA_ZoomIn), NameOf(ButtonTypes.ToolButton_MA_ZoomOut), NameOf(ButtonTypes.ToolButton_MA_Pan), NameOf(ButtonTypes.ToolButton_MA_Info), NameOf(ButtonTypes.ToolButton_MA_SelectShape), NameOf(ButtonTypes.ToolButton_MA_UnselectShape), NameOf(ButtonTypes.ToolButton_MA_ZoomToSelectedShapes), NameOf(ButtonTypes.ToolButton_MA_HideShowLabel), NameOf(ButtonTypes.ToolButton_MA_LabelNudge), NameOf(ButtonTypes.ToolButton_VF_Label), NameOf(ButtonTypes.ToolButton_VF_North), NameOf(ButtonTypes.ToolButton_VF_Scale), NameOf(ButtonTypes.ToolButton_EV_MapOverview), NameOf(ButtonTypes.ToolButton_TP_Clock), NameOf(ButtonTypes.ToolButton_TP_TAT), NameOf(ButtonTypes.ToolButton_BaseMap_ChooseImageName), NameOf(ButtonTypes.ToolButton_Export_VirtualEarth)}
                Case Else
                    Return New String() {}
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
