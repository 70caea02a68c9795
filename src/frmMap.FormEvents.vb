' Holds the settings a caller assigns before showing the form (wizard mode, report file,
' connection, queries, user preferences, an existing Map) and the form events that turn them into
' a drawn map. Load sizes and styles the form, and sets up the toolbar and tabs only when a map
' was already assigned. The first Activated creates or loads a map if none exists, initialises it
' and its legends, and closes the form if the map has no themes or layers. FormClosing may offer
' to save, closes Excel, releases the map and clears the temp folder. mb_FormLoad makes
' Activated's work run once, and mb_Paint is off during set-up and closing.
Imports System.ComponentModel
Imports GaltaRio.Lib.DI_LibBAL.Utility
Imports GaltaRio.Lib.DI_LibBAL.UI.Presentations.Presentation
Imports GaltaRio.Lib.DI_LibBAL.UI.Presentations.Map
Imports GaltaRio.UC.DI_UCMessageBoxControl

Partial Public Class frmMap
    Inherits UC.DI_UCRTLControl.RTLForm

    ''' <summary>
    ''' Declared WithEvents so Handles clauses can receive the map's events. It is filled through
    ''' the Map property or by Activated, and FormClosing sets it to Nothing.
    ''' </summary>
    Private WithEvents mo_Map As Map

    Public Property WizardMode() As WizardMode
        Get
            Return _WizardMode
        End Get
        Set(ByVal value As WizardMode)
            _WizardMode = value
        End Set
    End Property
    ''' <summary>
    ''' Property added to check what rpt filename is coming from. 
    ''' which call will be used for setting report.
    ''' </summary>
    ''' <value></value>
    ''' <remarks>Issue with TaskNo. 9502.</remarks>
    Public WriteOnly Property ReportName() As String
        Set(ByVal value As String)
            _ReportName = value
        End Set
    End Property

    Public Property PresentationPath() As String
        Get
            Return _PresentationPath
        End Get
        Set(ByVal value As String)
            _PresentationPath = value
        End Set
    End Property

    Public Property Map() As Map
        Get
            Return mo_Map
        End Get
        Set(ByVal Value As Map)
            mo_Map = Value
        End Set
    End Property

    Public Property PopupMode() As Boolean
        Get
            Return _PopupMode
        End Get
        Set(ByVal value As Boolean)
            _PopupMode = value

            ' Each time this setter runs, the bottom popup panel and the navigation bar end up
            ' with opposite visibility. PopupMode also skips screen sizing, the status bar, the
            ' tabs, the legends and the save prompt.
            pnlBottomPopup.Visible = value
            DI5_NavBar.Visible = Not pnlBottomPopup.Visible
        End Set
    End Property

    Public WriteOnly Property CurrentStep() As Integer
        Set(ByVal value As Integer)
            ' Stored only; the end of the first Activated copies it into the navigation bar's
            ' selected item.
            mi_CurrentStep = value
        End Set
    End Property

    Public Property MainfrmMap() As frmMap
        Get
            Return _MainfrmMap
        End Get
        Set(ByVal value As frmMap)
            _MainfrmMap = value
        End Set
    End Property

    Public WriteOnly Property DbConnection() As [Lib].DI_LibDAL.Connection.DIConnection
        Set(ByVal Value As [Lib].DI_LibDAL.Connection.DIConnection)
            ' Read only when Activated builds or loads a map, so it must be set before the form is
            ' first activated.
            _DbConnection = Value
        End Set
    End Property
    Public WriteOnly Property DbQuery() As [Lib].DI_LibDAL.Queries.DIQueries
        Set(ByVal Value As [Lib].DI_LibDAL.Queries.DIQueries)
            _DbQuery = Value
        End Set
    End Property

    Public WriteOnly Property DbUserPreference() As [Lib].DI_LibBAL.UI.UserPreference.UserPreference
        Set(ByVal Value As [Lib].DI_LibBAL.UI.UserPreference.UserPreference)
            ' For a new map, DefaultLegendColors must hold at least four HTML colour strings,
            ' because indexes 0 to 3 are read.
            _DbUserPreference = Value
        End Set
    End Property

#Region " Windows Form Designer generated code "

    Private Sub frmMap_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Icon = goFrmMain.Icon
        DI5_NavBar.SendToBack()

        If Not Me._PopupMode Then
            ' The form takes 80% of the primary screen; for example, 1920 x 1080 gives 1536 x 864.
            Size = New Size(Screen.PrimaryScreen.Bounds.Width * 0.8, Screen.PrimaryScreen.Bounds.Height * 0.8)
            CenterToScreen()
            lblDrag.Text = ""
        End If

        InitializeStatusBar()
        SetControlGradientEffect(pnlToolBarBottom, GRAD_EffectFor.BOTTOM_LINE1, Nothing)
        ApplyLanguageSettings()
        PageFormatting()

        ' Load runs before Activated, so the toolbar set-up here only happens when a map was
        ' supplied through the Map property before the form was shown. Activated loads the
        ' toolbar of a map it creates or opens.
        If Not IsNothing(mo_Map) Then
            With DI5_ToolBar1
                .BackColor = System.Drawing.ColorTranslator.FromHtml(goAdaptation.Graphics.ToolbarBgColor)
                .Type = UC.DI_UCToolbarControl.ToolBarType._Map

                ' The disputed-boundary button is shown only when the adaptation enables it. It is
                ' checked only if the map has such layers and ShowDIBLayers is on.
                If goAdaptation.General.DIBVisible Then
                    .Buttons(UC.DI_UCToolbarControl.ButtonTypes.Disp_DIBLayer).Visible = True
                    If mo_Map.ContainsDIBLayers Then
                        .Buttons(UC.DI_UCToolbarControl.ButtonTypes.Disp_DIBLayer).Checked = mo_Map.ShowDIBLayers
                    Else
                        .Buttons(UC.DI_UCToolbarControl.ButtonTypes.Disp_DIBLayer).Checked = False
                    End If
                Else
                    .Buttons(UC.DI_UCToolbarControl.ButtonTypes.Disp_DIBLayer).Visible = False
                End If

                'Load Toolbar Control 
                .LoadToolBarControl()
            End With
        End If

        ' Does nothing here unless a map was assigned before showing; Activated calls it again
        ' after creating one.
        LoadTimePeriod_AreaLevel()

        SetSplitters(Me)

        ' The layers panel starts hidden whatever the mode.
        tbLayers1.Visible = False
        picMap.Refresh()
    End Sub

    ''' <summary>The time-period and area-level tabs of the map in hand, and the toolbar buttons that follow them.</summary>
    Private Sub LoadTimePeriod_AreaLevel()
        ' Skipped in popup mode and for maps without themes, because Themes(0) is read below.
        If Not PopupMode Then
            If Not IsNothing(mo_Map) AndAlso mo_Map.Themes.Count > 0 Then
                Set_TimePeriod_AreaLevel()

                DI5_ToolBar1.Buttons(UC.DI_UCToolbarControl.ButtonTypes.Mask_ToolsTimePeriodDispl).Checked = _
                        mo_Map.ShowTimePeriods

                If mo_Map.ShowTimePeriods Then
                    tcTimePeriod.Visible = True
                    mbTimePeriod = True
                    pnlTimeArea.Height = 24

                    ' The first tab is selected as a fallback. It stays selected when no tab's Tag
                    ' matches LastTimePeriodNId, for example when that is -1 for a new map.
                    tcTimePeriod.SelectedIndex = 0
                    Dim tabpg As TabPage
                    For Each tabpg In tcTimePeriod.TabPages
                        If tabpg.Tag = LastTimePeriodNId Then
                            tcTimePeriod.SelectedTab = tabpg
                            Exit For
                        End If
                    Next
                    Dim index As Integer
                    ' Every theme is re-rendered for the remembered time period, and the picture
                    ' is then redrawn.
                    For index = 0 To mo_Map.Themes.Count - 1
                        mo_Map.UpdateRenderingInfo(LastTimePeriodNId, -1, index)
                    Next
                    picMap.Refresh()
                End If

                ' The area-name button follows the first theme's label setting only.
                DI5_ToolBar1.Buttons(UC.DI_UCToolbarControl.ButtonTypes.Mask_ThemeAreaNames).Checked = _
                    mo_Map.Themes(0).LabelVisible
            End If
        End If
    End Sub

    Private Sub frmMap_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated
        ' Activated fires each time the form regains focus. The flag lets this block run once, but
        ' the early exits through Close happen before the flag is set.
        If Not mb_FormLoad Then
            Me.Cursor = Cursors.Hand
            SetLocalProgressbar(moStatusBar.progressBar, 1, 100)

            'Just initialize the map on form in case of new embedded map not in Wizard mode
            Dim bShowWizard As Boolean = False
            Dim theExtent As RectangleF

            If IsNothing(mo_Map) Then

                LastTimePeriodNId = -1

                If Not IO.Directory.Exists(gsFldrStock & "Map") Then
                    IO.Directory.CreateDirectory(gsFldrStock & "Map")
                End If

                Dim sFolder As String = GetSpatialMapFolder(_DbConnection)

                ' An empty map is the default. Only NewMap and EditMap replace it, so any other
                ' mode goes on with an empty map.
                mo_Map = New Map

                Select Case _WizardMode
                    Case WizardMode.NewMap

                        ' Get the Map Dimension form Map table.
                        mo_Map = New Map(goDIDataView, _DbConnection, _DbQuery, _DbUserPreference)

                        With mo_Map
                            .Width = picMap.Width
                            .Height = picMap.Height
                            .FirstColor = System.Drawing.ColorTranslator.FromHtml(_DbUserPreference.Mapping.DefaultLegendColors(0))
                            .SecondColor = System.Drawing.ColorTranslator.FromHtml(_DbUserPreference.Mapping.DefaultLegendColors(1))
                            .ThirdColor = System.Drawing.ColorTranslator.FromHtml(_DbUserPreference.Mapping.DefaultLegendColors(2))
                            .FourthColor = System.Drawing.ColorTranslator.FromHtml(_DbUserPreference.Mapping.DefaultLegendColors(3))
                            .Disclaimer = GetLngStringValue(GetLanguageFile(), "MAPDISCLAIMER")
                            .ScaleUnitText = GetLngStringValue(GetLanguageFile(), "KM")
                            .MissingValue = GetLngStringValue(GetLanguageFile(), "MISSINGVALUE")
                            .SpatialMapFolder = sFolder
                            .DIBFolderPath = DisputedBoundariesMapFolder
                        End With

                    Case WizardMode.EditMap
                        ' The report file must exist; otherwise a message is shown and the form
                        ' closes.
                        If IO.File.Exists(_ReportName) Then
                            mo_Map = Map.Load(_DbConnection, _DbQuery, _ReportName, IO.Path.Combine(gsFldrFileTemplates, "Metadata\Mask"))

                            If Not IsNothing(mo_Map) Then
                                mo_Map.SetDBConnection(_DbConnection, _DbQuery)
                                Map.MapFolder = sFolder
                                ' bShowWizard tells Initialize this is a loaded map. The extent
                                ' read from the file is kept so it can be written back after
                                ' Initialize.
                                bShowWizard = True
                                theExtent = mo_Map.CurrentExtent
                                ' -1 leaves no inset selected.
                                mo_Map.Insets.SelIndex = -1
                            Else
                                MessageBoxControl.ShowMsg(DIMessage.MSG1017_3, Msg_IconType.Information, Msg_ButtonType.OKOnly, True)
                                ' An empty map is put back before closing, because FormClosing may
                                ' read mo_Map.Layers.
                                mo_Map = New Map
                                Me.Close()
                                Exit Sub
                            End If
                        Else
                            MessageBoxControl.ShowMsg(DIMessage.MSG1017_3, Msg_IconType.Information, Msg_ButtonType.OKOnly, True)
                            Me.Close()
                            Exit Sub
                        End If
                End Select

                ' The progress bar advances 1, 30, 60, then 80 to 100 as set-up passes each stage.
                moStatusBar.progressBar.Value = 30

                ' Lets the form repaint the progress bar before the long initialisation.
                System.Windows.Forms.Application.DoEvents()

                '/'' Initialize Map object
                Try
                    ' Exceptions here are swallowed. The theme and layer count check further down
                    ' then closes the form if the map is empty.
                    mo_Map.Initialize(gsFldrStock & "Map\Temp", sFolder, gsFldrStock & "Map\Custom Feature Layers", bShowWizard)

                    If bShowWizard Then
                        mo_Map.CurrentExtent = theExtent
                    End If

                Catch ex As Exception

                End Try

                ' The toolbar and tab set-up in Load ran before this map existed.
                DI5_ToolBar1.Type = UC.DI_UCToolbarControl.ToolBarType._Map
                ' The toolbar and tabs are rebuilt here because Load ran before this map existed.
                DI5_ToolBar1.LoadToolBarControl()
                LoadTimePeriod_AreaLevel()

            Else
                ' Set map's height and width
                mo_Map.Width = picMap.Width
                ' A map assigned by the caller is only fitted to the current size of the picture
                ' box.
                mo_Map.Height = picMap.Height
            End If

            moStatusBar.progressBar.Value = 60

            Dim i As Integer

            For i = 0 To mo_Map.CFL.Count - 1
                ' Each custom feature layer's caption is set up against this map.
                frmMapCFL.SetCFLCaption(mo_Map.CFL.Item(i), mo_Map)
            Next

            InitializeStep2()

            ' Legends are built only for maps with themes, and not in popup mode.
            If mo_Map.Themes.Count > 0 AndAlso PopupMode = False Then

                SetThemeLegend()
                moStatusBar.progressBar.Value = 80

                moStatusBar.progressBar.Value = 90
                SetInsetLegend()
                moStatusBar.progressBar.Value = 100

                mo_Map.DisplayMapTitle = False
                mb_Paint = False

            End If

            lblDrag.Text = ""

            ' Flag MapLoaded to true 
            mb_FormLoad = True

            ' Must be called after the map has been iniatialized
            InitializeMapOverview()

            ' Or evaluates both counts, and a zero in either closes the form. mb_FormLoad is
            ' already True by now, so this block won't run again during closing.
            If mo_Map.Themes.Count = 0 Or mo_Map.Layers.Count = 0 Then
                MessageBoxControl.ShowMsg(DIMessage.MSG0091, Msg_IconType.Information, Msg_ButtonType.OKOnly, True)
                Me.Close()
                Exit Sub
            End If

            ' Applies the step chosen through CurrentStep.
            DI5_NavBar.diprop_SelectedItem = mi_CurrentStep
            mb_Paint = True
            Me.Cursor = Cursors.Default

            moStatusBar.progressBar.Visible = False
        End If

    End Sub

    Private Sub frmMap_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing

        ' Painting is stopped first so the map isn't drawn while it is being released.
        mb_Paint = False

        If goUserPreference.General.ShowPresentationSaveDialog Then
            ' The prompt appears only when the preference is on, the presentation has no saved
            ' name, the form is not a popup and the map has layers.
            If PresentationSavedFileName.Length = 0 AndAlso Not PopupMode AndAlso mo_Map.Layers.Count > 0 Then

                Dim iRes As Msg_Buttons = MessageBoxControl.ShowMsg(DIMessage.MSG1006, _
                                                        Msg_IconType.Question, Msg_ButtonType.YesNoCancel, True)
                ' Yes saves and closing goes on. No closes without saving. Cancel stops the close
                ' and turns painting back on.
                If iRes = Msg_Buttons.Yes Then
                    lnlSave_LinkClicked(Nothing, Nothing)
                ElseIf iRes = Msg_Buttons.Cancel Then
                    e.Cancel = True
                    mb_Paint = True
                    picMap.Refresh()
                    Exit Sub
                End If
            End If
        End If

        ' Excel is shut down only if both the wrapper and its application exist.
        If Not IsNothing(goExcel) AndAlso Not IsNothing(goExcel.ExcelApp) Then
            goExcel.CloseWorkbook()
            goExcel.CloseExcelApplication(goFrmMain.pnlExcelParent.Handle)
        End If

        moStatusBar = Nothing

        picMap.Image = Nothing
        ' The image and map are cleared before the temp folder so their files can be released.
        mo_Map = Nothing

        Try
            ' In EditMap the temp folder is left in place. Errors from clearing it are ignored.
            If _WizardMode <> WizardMode.EditMap Then
                ClearTempFolder() ' must be called last to release all the resources
            End If
        Catch ex As Exception

        End Try

        ' The result is Cancel whether or not the user saved.
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
    End Sub

    Private Sub frmMap_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
    End Sub

#End Region

#Region " Private Methods "

    Private Sub InitializeStatusBar()
        'create 2 panel
        Dim blankPanel As New StatusBarPanel
        blankPanel.AutoSize = StatusBarPanelAutoSize.Spring

        Dim percPanel As New StatusBarPanel
        percPanel.Alignment = HorizontalAlignment.Center
        ' The percentage panel takes 60% of the form width, for example 922 for a 1536-wide form,
        ' and the spring panel takes the rest.
        percPanel.Width = Me.Width * 0.6
        With moStatusBar
            .Panels.Clear()
            .Panels.Add(blankPanel)
            .Panels.Add(percPanel)

            .ShowPanels = True

            .setProgressBar = 0
            .setProgressBar2 = 1
            .progressBar.Visible = False
        End With
        ' In popup mode the status bar is set up but never added to the form.
        If Not PopupMode Then Me.Controls.Add(moStatusBar)

    End Sub
#End Region

End Class
