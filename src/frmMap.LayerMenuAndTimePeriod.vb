' Handles the map form's layer context menu, its time-period and area-level tab strips, panel and
' splitter resizing, and the theme toolbar. Menu and toolbar handlers act on the layer or theme
' recorded in mi_ActiveLayer, ms_ActiveLayerId, me_ActiveLayerType and mi_ActiveTheme. They open a
' modal dialog or change mo_Map, then rebuild the legends and repaint picMap. Both tab strips keep
' two fixed tabs at index 0 and 1, so data tabs start at index 2. Their selection handlers pass
' the chosen time period NId and area level to UpdateRenderingInfo once for each theme. The
' animator tab exports one JPEG per time period and starts diVideo.exe on that folder.
Imports GaltaRio.Lib.DI_LibBAL.Utility
Imports GaltaRio.Lib.DI_LibBAL.UI.Presentations
Imports GaltaRio.Lib.DI_LibBAL.UI.Presentations.Map
Imports GaltaRio.Lib.DI_LibBAL.UI
Imports System.Drawing.Imaging
Imports System.IO
Partial Public Class frmMap
    Inherits GaltaRio.UC.DI_UCRTLControl.RTLForm


#Region " Layer "
    ''' <summary>
    ''' Asks for confirmation only for custom feature layers, whose file under gsFldrStock
    ''' "Map\Custom Feature Layers\" and entry in mo_Map.CFL are both removed. Ordinary layers are
    ''' removed from mo_Map.Layers at once, with no prompt, and the extent is then reset. If the
    ''' user answers No, the code still falls through to the legend refresh and clears the active
    ''' selection.
    ''' </summary>
    Private Sub mnuDelete_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuDelete.Click
        If me_ActiveLayerType = LayerType.CFL Then
            If UC.DI_UCMessageBoxControl.MessageBoxControl.ShowMsg(UC.DI_UCMessageBoxControl.DIMessage.Delete, UC.DI_UCMessageBoxControl.Msg_IconType.Warning, UC.DI_UCMessageBoxControl.Msg_ButtonType.YesNo) = UC.DI_UCMessageBoxControl.Msg_Buttons.Yes Then
                Try
                    ' The file is removed before the layer entry. If deletion throws, the error is
                    ' shown and the layer stays in the list.
                    If File.Exists(gsFldrStock & "Map\Custom Feature Layers\" & mo_Map.CFL(mi_ActiveLayer).Name) Then File.Delete(gsFldrStock & "Map\Custom Feature Layers\" & mo_Map.CFL(mi_ActiveLayer).Name)
                    mo_Map.CFL.RemoveAt(mi_ActiveLayer)
                Catch ex As System.Exception
                    MessageBox.Show(ex.Message)
                    ' Returning here skips the legend refresh and keeps the active layer selected,
                    ' so the user can retry.
                    Return
                End Try
            End If
        Else
            mo_Map.Layers.Remove(mo_Map.Layers.Item(mi_ActiveLayer))
            mo_Map.SetFullExtent()
        End If

        ' Any removal shifts the indexes of the layers after it, so the legend is rebuilt and the
        ' active layer is cleared. A later menu action then cannot reach a different layer through
        ' the old index.
        SetLayerLegend()
        picMap.Refresh()
        mi_ActiveLayer = -1
        ms_ActiveLayerId = ""
    End Sub

    ''' <summary>
    ''' Does nothing for custom feature layers. Otherwise it uses the same sequence as mnuCFLEdit,
    ''' the add-theme button and EditTheme: first mb_Paint = False and SetMapImage, then the modal
    ''' dialog, then picMap.Image cleared and mb_Paint set back to True.
    ''' </summary>
    Private Sub mnuLabelSettings_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuLabelSettings.Click
        If me_ActiveLayerType = LayerType.CFL Then Return

        mb_Paint = False
        SetMapImage()
        ' mb_Paint is passed while it is False.
        Dim objMapLabel As New frmMapLabel(mo_Map, picMap, mb_Paint, ms_ActiveLayerId, Nothing)
        objMapLabel.ShowDialog()
        objMapLabel.Dispose()
        picMap.Image = Nothing
        mb_Paint = True
    End Sub

    Private Sub mnuLayerSettings_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuLayerSettings.Click
        If me_ActiveLayerType = LayerType.CFL Then Return

        ' The dialog gets picMap itself, and this handler does no repaint of its own.
        Dim objLayerSetting As New frmMapLayerSetting(ms_ActiveLayerId, mo_Map, picMap)
        objLayerSetting.ShowDialog()
        objLayerSetting.Dispose()
    End Sub

    Private Sub mnuZoomToLayer_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuZoomToLayer.Click
        If me_ActiveLayerType = LayerType.CFL Then Return

        ' Zooming addresses the layer by its index, mi_ActiveLayer, whereas the settings dialogs
        ' use the id string.
        mo_Map.ZoomToLayer(mi_ActiveLayer)
        picMap.Refresh()
    End Sub

    Private Sub mnuCFLEdit_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuCFLEdit.Click
        mb_Paint = False
        SetMapImage()
        ' For custom feature layers the id string must hold an integer; CInt throws if it does
        ' not.
        Dim objCFL As New frmMapCFL(mo_Map, CInt(ms_ActiveLayerId))
        objCFL.ShowDialog()
        objCFL.Dispose()
        objCFL = Nothing
        SetLayerLegend()
        picMap.Image = Nothing
        mb_Paint = True
        picMap.Refresh()
    End Sub
#End Region

#Region " Time Period "

    ''' <summary>
    ''' Rebuilds the time strip from scratch. Tab 0 is "most recent" with tag "-1", tab 1 is the
    ''' animator with tag "0", and then there is one tab per period with its TimePeriod_NId as tag.
    ''' The sort is a text sort, so periods "P2" and "P10" come out as Most recent, Map animator,
    ''' P10, P2.
    ''' </summary>
    Private Sub SetTimePeriod()
        tcTimePeriod.Controls.Clear()
        Dim tpMRecent As New TabPage
        tpMRecent.Text = DILanguage.GetLanguageString("MOSTRECENT")
        ' Tags are strings here but objects from the DataView below; the handlers read both with
        ' CInt, so this tab sends -1 as the time period.
        tpMRecent.Tag = "-1"
        tcTimePeriod.Controls.Add(tpMRecent)

        Dim tpMapAnimator As New TabPage
        tpMapAnimator.Text = DILanguage.GetLanguageString("MAP_ANIMATOR")
        tpMapAnimator.Tag = "0"
        tcTimePeriod.Controls.Add(tpMapAnimator)

        Dim dvMain As DataView = mo_Map.GetTimePeriodsForThemes()
        dvMain.Sort = "TimePeriod ASC"

        For inCount As Integer = 0 To dvMain.Count - 1
            Dim tpMain As New TabPage
            tpMain.Text = dvMain.Item(inCount)("TimePeriod").ToString()
            tpMain.Tag = dvMain.Item(inCount)("TimePeriod_NId")
            tcTimePeriod.Controls.Add(tpMain)
        Next
    End Sub

    ''' <summary>
    ''' Needs mo_Map and returns at once without it. Time-period labels come from DILanguage, while
    ''' the area-level labels here are read from the XML file returned by GetLanguageFile. When
    ''' GetAreaLevels returns Nothing, only the "All" tab (tag "-1") and the animator tab (tag "0")
    ''' remain.
    ''' </summary>
    Private Sub Set_TimePeriod_AreaLevel()
        If IsNothing(mo_Map) Then Return
        Dim XDoc As Xml.XmlDocument = GetLanguageFile()
        SetTimePeriod()
        tcAreaLevel.Controls.Clear()

        Dim tpAll As New TabPage
        tpAll.Text = GetLngStringValue(XDoc, "ALL")
        tpAll.Tag = "-1"
        tcAreaLevel.Controls.Add(tpAll)

        Dim tpMapAnimator As New TabPage
        tpMapAnimator.Text = GetLngStringValue(XDoc, "MAP_ANIMATOR")
        tpMapAnimator.Tag = "0"
        tcAreaLevel.Controls.Add(tpMapAnimator)

        Dim dvMain As DataView = mo_Map.GetAreaLevels()
        If Not IsNothing(dvMain) Then
            For inCount As Integer = 0 To dvMain.Count - 1
                Dim tpMain As New TabPage
                tpMain.Text = dvMain.Item(inCount)("Area_Level_Name").ToString()
                tpMain.Tag = dvMain.Item(inCount)("Area_Level")
                tcAreaLevel.Controls.Add(tpMain)
            Next
        End If

        XDoc = Nothing
    End Sub

    ''' <summary>
    ''' On a data tab, every theme is rendered at that tab's area level. On the animator tab (index
    ''' 1), the code walks the data tabs from index 2 upward, renders every theme at each level and
    ''' selects each tab in turn; setting SelectedIndex raises this handler again for that tab. A
    ''' time period goes along only when the MapAnimator toolbar button is checked and a data time
    ''' tab (index above 1) is selected; otherwise -1 is sent.
    ''' </summary>
    Private Sub tcAreaLevel_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles tcAreaLevel.SelectedIndexChanged
        Dim tabSelected As Integer = tcAreaLevel.SelectedIndex
        If tabSelected = -1 Then Return

        If tabSelected = 1 Then 'if selected Tab Took as map animation then Generate animate map for all Areas
            For LoopIndex2 As Integer = 2 To tcAreaLevel.TabCount - 1
                Me.Cursor = Cursors.WaitCursor
                For LoopIndex As Integer = 0 To mo_Map.Themes.Count - 1
                    If DI5_ToolBar1.Buttons(UC.DI_UCToolbarControl.ButtonTypes.MapAnimator).Checked And tcTimePeriod.SelectedIndex > 1 Then
                        mo_Map.UpdateRenderingInfo(CInt(tcTimePeriod.TabPages.Item(tcTimePeriod.SelectedIndex).Tag), CInt(tcAreaLevel.TabPages.Item(LoopIndex2).Tag), LoopIndex)
                    Else
                        mo_Map.UpdateRenderingInfo(-1, CInt(tcAreaLevel.TabPages.Item(LoopIndex2).Tag), LoopIndex)
                    End If
                    tcAreaLevel.SelectedIndex = LoopIndex2
                Next
                Me.Cursor = Cursors.Default
            Next


        Else
            Me.Cursor = Cursors.WaitCursor
            For LoopIndex As Integer = 0 To mo_Map.Themes.Count - 1
                If DI5_ToolBar1.Buttons(UC.DI_UCToolbarControl.ButtonTypes.MapAnimator).Checked And tcTimePeriod.SelectedIndex > 1 Then
                    mo_Map.UpdateRenderingInfo(CInt(tcTimePeriod.TabPages(tcTimePeriod.SelectedIndex).Tag), CInt(tcAreaLevel.TabPages(tabSelected).Tag), LoopIndex)
                Else
                    mo_Map.UpdateRenderingInfo(-1, CInt(tcAreaLevel.TabPages(tabSelected).Tag), LoopIndex)
                End If
            Next
            Me.Cursor = Cursors.Default
        End If
        ' Both legends are rebuilt because the rendering info of every theme has just changed.
        SetLayerLegend()
        SetThemeLegend()
        picMap.Refresh()
    End Sub

    ''' <summary>
    ''' Index 1 starts the video export and then moves the selection back to tab 0, which raises
    ''' this handler again and renders the most recent data. On any other tab, each theme gets that
    ''' tab's time NId. The area level is added only when the AreaAnimator button is checked and a
    ''' data area tab (index above 1) is selected; otherwise -1 is sent.
    ''' </summary>
    Private Sub tcTimePeriod_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles tcTimePeriod.SelectedIndexChanged
        Dim selectedIndex As Integer = tcTimePeriod.SelectedIndex
        If selectedIndex = -1 Then Return
        If selectedIndex = 1 Then
            If sender.GetType.IsClass Then
                LunchMapdiVideo()
                tcTimePeriod.SelectedIndex = 0
            End If
        Else
            Me.Cursor = Cursors.WaitCursor
            For LoopIndex As Integer = 0 To mo_Map.Themes.Count - 1
                If DI5_ToolBar1.Buttons(UC.DI_UCToolbarControl.ButtonTypes.AreaAnimator).Checked And tcAreaLevel.SelectedIndex > 1 Then
                    mo_Map.UpdateRenderingInfo(CInt(tcTimePeriod.TabPages.Item(selectedIndex).Tag), CInt(tcAreaLevel.TabPages.Item(tcAreaLevel.SelectedIndex).Tag), LoopIndex)
                Else
                    mo_Map.UpdateRenderingInfo(CInt(tcTimePeriod.TabPages.Item(selectedIndex).Tag), -1, LoopIndex)
                End If
            Next
            Me.Cursor = Cursors.Default
            ' Stores the tag, not the tab index; on the "most recent" tab this is -1.
            LastTimePeriodNId = CInt(tcTimePeriod.TabPages.Item(selectedIndex).Tag)
        End If
        picMap.Refresh()
    End Sub

    ''' <summary>
    ''' The two tab strips always span the full width of the panel.
    ''' </summary>
    Private Sub pnlTimeArea_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles pnlTimeArea.Resize
        tcAreaLevel.Width = pnlTimeArea.Width
        tcTimePeriod.Width = pnlTimeArea.Width
    End Sub

    ''' <summary>
    ''' Runs only if diVideo.exe sits in the application's startup folder. It resizes mo_Map to the
    ''' size picked in frmMapAnimator, renders each data time tab (index 2 on) with area level -1,
    ''' and saves it as "Map_&lt;tab text&gt;.jpg" under gsFldrStock "Temp/Map". For a 640x480 first
    ''' frame, interval 2 and transition 1, the arguments are "/f
    ''' &lt;folder&gt;_{#}_640,480_{#}_2_{#}_1".
    ''' </summary>
    Private Sub LunchMapdiVideo()
        Dim MapImage As Image = Nothing
        Dim str_ImageFolder As String = System.IO.Path.Combine(gsFldrStock, "Temp/Map")
        If Not Directory.Exists(str_ImageFolder) Then Directory.CreateDirectory(str_ImageFolder)
        Dim str_diVideoPath As String = System.IO.Path.Combine(Application.StartupPath, "diVideo.exe")

        ' This default holds only while no image has been exported. The first saved JPEG is opened
        ' to read its real pixel size and is then disposed, so the file is not left locked.
        Dim tmpMapSize As Size = DiPresentationPageSetupControl1.CustomSize
        ' If the executable is missing, orgLayers remains the current collection itself, and the
        ' Finally block assigns it back unchanged.
        Dim orgLayers As Layers = mo_Map.Layers
        Try
            If File.Exists(str_diVideoPath) Then
                ' Keep the original layers so they are restored when the animation form closes.
                orgLayers = mo_Map.Layers.Clone
                Map.ClearSelection()
                Dim mapAnimator As New frmMapAnimator(500, 500)
                mapAnimator.ShowDialog()
                If mapAnimator.DialogResult = DialogResult.OK Then
                    mapAnimator.Hide()
                    goWaitControl.ShowWaitAnimator()
                    mo_Map.Width = mapAnimator.CustomMapSize.Width
                    mo_Map.Height = mapAnimator.CustomMapSize.Height

                    Dim incudeLegends As Boolean = mapAnimator.IncludeLegends
                    Dim includeTitle As Boolean = mapAnimator.IncludeTitle
                    For inCount As Integer = 2 To tcTimePeriod.TabCount - 1
                        For inLoop As Integer = 0 To mo_Map.Themes.Count - 1
                            mo_Map.UpdateRenderingInfo(CInt(tcTimePeriod.TabPages.Item(inCount).Tag), -1, inLoop)
                        Next
                        mo_Map.GetCompositeMapImage(str_ImageFolder, "Map_" & tcTimePeriod.TabPages.Item(inCount).Text, "jpg", Path.Combine(gsFldrStock, "Temp"), True, tcTimePeriod.TabPages.Item(inCount).Text, incudeLegends, includeTitle)
                        If IsNothing(MapImage) Then
                            MapImage = Image.FromFile(System.IO.Path.Combine(str_ImageFolder, "Map_" & tcTimePeriod.TabPages.Item(inCount).Text & ".jpg"))
                            tmpMapSize = MapImage.Size
                            MapImage.Dispose()
                        End If
                    Next
                    ' Start the diVideo application
                    Dim prcWatch As ProcessStartInfo = New ProcessStartInfo(str_diVideoPath)
                    prcWatch.WindowStyle = ProcessWindowStyle.Normal
                    prcWatch.Arguments = "/f " & str_ImageFolder & "_{#}_" & tmpMapSize.Width.ToString & "," & tmpMapSize.Height.ToString & "_{#}_" & mapAnimator.FrameInterval & "_{#}_" & mapAnimator.Transition
                    ' The process is started without waiting, so the form is usable again while
                    ' the video is built.
                    Dim sProcess As Process = Process.Start(prcWatch)
                End If
                mapAnimator.Dispose()
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message)
        Finally
            ' This runs on success, cancel and errors alike, so the wait animator is
            ' always hidden and the layers cloned before the animator dialog are put back.
            goWaitControl.HideWaitAnimator()
            If Not IsNothing(orgLayers) Then
                mo_Map.Layers = orgLayers
            End If
        End Try
    End Sub

#End Region

#Region " Map Events "
    ''' <summary>
    ''' Both resize paths call SetMapSize only once mb_FormLoad is set, so events raised during form
    ''' setup leave mo_Map untouched.
    ''' </summary>
    Private Sub Splitter1_SplitterMoved(ByVal sender As Object, ByVal e As System.Windows.Forms.SplitterEventArgs) Handles Splitter1.SplitterMoved
        If mb_FormLoad Then SetMapSize()
    End Sub

    Private Sub picMap_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles picMap.Resize
        If mb_FormLoad Then SetMapSize()
    End Sub

    ''' <summary>
    ''' Keeps mo_Map and the page setup's custom size equal to the picture box. Height / 2 gives a
    ''' Double that is rounded to even on assignment, so a height of 301 puts the toggle picture's
    ''' Top at 150.
    ''' </summary>
    Private Sub SetMapSize()
        mo_Map.Width = picMap.Width
        mo_Map.Height = picMap.Height
        DiPresentationPageSetupControl1.CustomSize = picMap.Size

        picShowLeftPanel.Top = pnlLegendRight.Height / 2
        picMap.Refresh()
    End Sub

    Private Sub Splitter2_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Splitter1.Paint, Splitter6.Paint
        SetControlGradientEffect(sender, GRAD_EffectFor.BARS, e)
    End Sub

    ''' <summary>
    ''' Toggles the legend panel. The pan cursor points the way the next click will move the
    ''' divider, and the direction is mirrored when gbRTL is set.
    ''' </summary>
    Private Sub picShowLeftPanel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles picShowLeftPanel.Click
        If pnlLegend.Visible Then
            pnlLegend.Visible = False
            If gbRTL Then
                picShowLeftPanel.Cursor = Cursors.PanWest
            Else
                picShowLeftPanel.Cursor = Cursors.PanEast
            End If
        Else
            pnlLegend.Visible = True
            If gbRTL Then
                picShowLeftPanel.Cursor = Cursors.PanEast
            Else
                picShowLeftPanel.Cursor = Cursors.PanWest
            End If
        End If
    End Sub

    ''' <summary>
    ''' Switches between the navigation bar and the bottom close panel. Showing the close panel also
    ''' hides pnlBottomPopup and brings the close panel to the front, and the form title is
    ''' refreshed either way.
    ''' </summary>
    Private Sub xptbsWizard_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles xptbsWizard.Click

        Dim strTitle As String = String.Empty
        If pnlBottomClose.Visible Then
            DI5_NavBar.Visible = True
            pnlBottomClose.Visible = False
        Else
            DI5_NavBar.Visible = False
            pnlBottomPopup.Visible = False
            pnlBottomClose.Visible = True
            pnlBottomClose.BringToFront()
        End If

        SetMapFormTitle()
    End Sub

    ''' <summary>
    ''' Forcing IsExpanded back to False keeps this bar from staying open, so it behaves like a
    ''' button.
    ''' </summary>
    Private Sub xptbsWizard_Expanded(ByVal sender As Object, ByVal e As System.EventArgs) Handles xptbsWizard.Expanded
        xptbsWizard.IsExpanded = False
    End Sub

    Private Sub xptbsIndicator_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles xptbsIndicators.Click
        ' ToTable(True, ...) keeps only distinct combinations of the four columns, so each
        ' indicator, unit and subgroup row is offered once.
        Dim dtInd As DataTable = mo_Map.DIDataView.MainDataTable.DefaultView.ToTable(True, "IUSNId", "Indicator_Name", "Unit_Name", "Subgroup_Val")
        Dim frmIndicator As New frmMapIndicator(dtInd)
        frmIndicator.ParentfrmMap = Me
        If frmIndicator.ShowDialog = DialogResult.OK AndAlso frmIndicator.SelectedIUS > 0 Then
        End If
        ' The theme legend is refreshed whatever the dialog returned.
        SetThemeLegend()

        frmIndicator.Dispose()
        picMap.Refresh()
    End Sub

#End Region

    ''' <summary>
    ''' After whichever button ran, if the time strip is visible and a tab other than "most recent"
    ''' is selected, the handler is called directly with Nothing. This re-applies the chosen period
    ''' to the themes, whose set may have changed.
    ''' </summary>
    Private Sub tbTheme_ButtonClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolBarButtonClickEventArgs) Handles tbThemes.ButtonClick
        Select Case e.Button.Name
            Case tbAddTheme.Name
                mb_Paint = False
                SetMapImage()
                Dim objTheme As New frmMapTheme(-1, mo_Map)
                objTheme.ShowDialog()
                If objTheme.Apply Then
                    ' A ModifiedThemeIndex of -1 falls back to theme 0 so that the index is valid.
                    ' The theme is then opened in the editing wizard straight away.
                    mi_ActiveTheme = objTheme.ModifiedThemeIndex
                    If mi_ActiveTheme = -1 Then mi_ActiveTheme = 0
                    ' Legend expanded only for the active theme.
                    For Each objTheme1 As Theme In mo_Map.Themes : objTheme1.LegendIsExpanded = False : Next
                    mo_Map.Themes(mi_ActiveTheme).LegendIsExpanded = True
                    EditTheme()
                End If

                objTheme.Dispose()
                mb_Paint = True
            Case tbEditTheme.Name
                EditTheme()
            Case tbDeleteTheme.Name
                ' Deleting is allowed only when a theme is active and at least two exist, so the
                ' map always keeps one theme.
                If mi_ActiveTheme >= 0 AndAlso mo_Map.Themes.Count > 1 Then
                    If UC.DI_UCMessageBoxControl.MessageBoxControl.ShowMsg(UC.DI_UCMessageBoxControl.DIMessage.Delete, UC.DI_UCMessageBoxControl.Msg_IconType.Warning, UC.DI_UCMessageBoxControl.Msg_ButtonType.YesNo) = UC.DI_UCMessageBoxControl.Msg_Buttons.Yes Then
                        mo_Map.Themes.Remove(mi_ActiveTheme)

                        ' After removal, the first loop checks whether any boundary-layer theme is
                        ' still visible. Only if none is does the second loop switch on the first
                        ' boundary layer found.
                        Dim bBoundaryLayerVisible As Boolean = False

                        ' Only make first boundary layer visible
                        For Each objTheme As Theme In mo_Map.Themes
                            If objTheme.Type = ThemeType.BoundaryLayer Then
                                If objTheme.Visible Then
                                    bBoundaryLayerVisible = True
                                    Exit For
                                End If
                            End If
                        Next
                        If Not bBoundaryLayerVisible Then
                            For Each objTheme As Theme In mo_Map.Themes
                                If objTheme.Type = ThemeType.BoundaryLayer Then
                                    objTheme.Visible = True
                                    Exit For
                                End If
                            Next
                        End If

                        SetThemeLegend()
                    End If
                End If
        End Select
        If tcTimePeriod.Visible AndAlso tcTimePeriod.SelectedIndex > 0 Then
            tcTimePeriod_SelectedIndexChanged(Nothing, Nothing)
        End If

        picMap.Refresh()
    End Sub

    ''' <summary>
    ''' Opens a second frmMap as a fixed 740x620 popup in edit mode at step 1. It shares this form's
    ''' mo_Map, and MainfrmMap points back to this form. ThemePreserved is filled with a clone of
    ''' the themes before the dialog opens.
    ''' </summary>
    Private Sub EditTheme()
        mb_Paint = False
        SetMapImage()
        Dim objFrmMap As New frmMap
        objFrmMap.mo_Map = mo_Map
        objFrmMap._WizardMode = WizardMode.Edit
        objFrmMap.CurrentStep = 1
        ThemePreserved = GetThemesClone()
        objFrmMap.MainfrmMap = Me
        objFrmMap.PopupMode = True
        objFrmMap.MinimizeBox = False
        objFrmMap.MaximizeBox = False
        objFrmMap.FormBorderStyle = FormBorderStyle.FixedDialog
        objFrmMap.Width = 740
        objFrmMap.Height = 620
        objFrmMap.ShowDialog()
        ' The popup edits the shared mo_Map, so the theme legend is rebuilt once it closes.
        SetThemeLegend()


        objFrmMap.Dispose()
        mb_Paint = True
    End Sub
End Class
