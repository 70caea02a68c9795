' Handles the map form's toolbar: one click handler turns each button into a change of the current
' map action, a redraw, a dialog or an export, and a helper enables or disables the same buttons
' together. Mode buttons such as zoom, pan, info, select and label nudge switch between themselves
' and MapAction.Pointer, and ResetMapActionButton follows every change of meMapAction. The label
' dialog and the export both swap picMap to a static snapshot by clearing mb_Paint and calling
' SetMapImage, then return to live drawing by clearing picMap.Image and setting mb_Paint back to
' True. The export writes a map image plus a layer file and then launches an external earth
' browser chosen from saved paths or a file prompt. The remaining routines build the overview
' thumbnail, drill into sub-areas on double click and turn the buffer settings into a layer saved
' as a shapefile.
Imports System.IO
Imports System.Globalization

Imports GaltaRio.Lib.DI_LibBAL.Utility
Imports GaltaRio.Lib.DI_LibBAL.UI.Presentations.Map
Imports GaltaRio.UC.DI_UCMessageBoxControl

Partial Public Class frmMap
    Inherits GaltaRio.UC.DI_UCRTLControl.RTLForm

    ''' <summary>
    ''' HideShowLabel, Clock, TAT and ChooseImageName act on their buttons' Checked state as read
    ''' here. North, Scale and MapOverview instead flip the model value first and then copy it into
    ''' Checked.
    ''' </summary>
    Private Sub DI5_ToolBar1_ButtonClicked(ByVal ButtonType As GaltaRio.UC.DI_UCToolbarControl.ButtonTypes) Handles DI5_ToolBar1.ButtonClicked

        Select Case ButtonType

            ' Only this branch resets picMap.Cursor explicitly; the mode toggles below leave
            ' cursor handling to ResetMapActionButton and the mouse code.
            Case UC.DI_UCToolbarControl.ButtonTypes.ToolButton_MA_Default
                meMapAction = MapAction.Pointer
                picMap.Cursor = Cursors.Default
                ResetMapActionButton()

            ' After the zoom, the overview gets mo_Map.CurrentExtent so its view matches the main
            ' map, and any active mode falls back to Pointer.
            Case UC.DI_UCToolbarControl.ButtonTypes.ToolButton_MA_ZoomToFullExtent
                mo_Map.ZoomFullExtent()
                picMap.Refresh()
                meMapAction = MapAction.Pointer
                ResetMapActionButton()
                MapOverviewControl1.CurrentExtent = mo_Map.CurrentExtent

            Case UC.DI_UCToolbarControl.ButtonTypes.ToolButton_MA_ZoomToRectangle
                ' Mode buttons toggle: clicking the active mode again returns to Pointer,
                ' otherwise that mode becomes active. For example, two clicks on ZoomToRectangle
                ' go Pointer, ZoomToRectangle, Pointer.
                If meMapAction = MapAction.ZoomToRectangle Then
                    meMapAction = MapAction.Pointer
                Else
                    meMapAction = MapAction.ZoomToRectangle
                End If
                ResetMapActionButton()

            Case UC.DI_UCToolbarControl.ButtonTypes.ToolButton_MA_ZoomIn
                If meMapAction = MapAction.ZoomIn Then
                    meMapAction = MapAction.Pointer
                Else
                    meMapAction = MapAction.ZoomIn
                End If
                ResetMapActionButton()

            Case UC.DI_UCToolbarControl.ButtonTypes.ToolButton_MA_ZoomOut
                If meMapAction = MapAction.ZoomOut Then
                    meMapAction = MapAction.Pointer
                Else
                    meMapAction = MapAction.ZoomOut
                End If
                ResetMapActionButton()

            Case UC.DI_UCToolbarControl.ButtonTypes.ToolButton_MA_Pan
                If meMapAction = MapAction.Pan Then
                    meMapAction = MapAction.Pointer
                Else
                    meMapAction = MapAction.Pan
                End If
                ResetMapActionButton()

            Case UC.DI_UCToolbarControl.ButtonTypes.ToolButton_MA_Info
                If meMapAction = MapAction.Info Then
                    meMapAction = MapAction.Pointer
                Else
                    meMapAction = MapAction.Info
                End If
                ResetMapActionButton()

            Case UC.DI_UCToolbarControl.ButtonTypes.ToolButton_MA_SelectShape
                If meMapAction = MapAction.SelectShape Then
                    meMapAction = MapAction.Pointer
                Else
                    meMapAction = MapAction.SelectShape
                End If
                ResetMapActionButton()

            Case UC.DI_UCToolbarControl.ButtonTypes.ToolButton_MA_UnselectShape
                ' Clearing the selection and zooming to it are one-shot actions; they leave
                ' meMapAction unchanged and only redraw.
                mo_Map.ClearSelection()
                picMap.Refresh()

            Case UC.DI_UCToolbarControl.ButtonTypes.ToolButton_MA_ZoomToSelectedShapes
                mo_Map.ZoomToSelection()
                picMap.Refresh()

            Case UC.DI_UCToolbarControl.ButtonTypes.ToolButton_MA_HideShowLabel
                Dim oTheme As Theme
                ' The active theme can be Nothing, in which case only the layers are updated.
                oTheme = mo_Map.Themes.GetActiveTheme
                If Not IsNothing(oTheme) Then
                    oTheme.LabelVisible = DI5_ToolBar1.Buttons(UC.DI_UCToolbarControl.ButtonTypes.ToolButton_MA_HideShowLabel).Checked
                End If
                For Each oLayer As Layer In mo_Map.Layers
                    ' Layers that are not DIB follow the button both ways, and so does every
                    ' custom label in their ModifiedLabels dictionary, whose values are cast to
                    ' CustomLabel.
                    If Not oLayer.IsDIB Then
                        oLayer.LabelVisible = DI5_ToolBar1.Buttons(UC.DI_UCToolbarControl.ButtonTypes.ToolButton_MA_HideShowLabel).Checked

                        Dim MCE As IDictionaryEnumerator = oLayer.ModifiedLabels.GetEnumerator()

                        While MCE.MoveNext
                            Dim mlabel As CustomLabel = CType(MCE.Value, CustomLabel)
                            mlabel.Visible = DI5_ToolBar1.Buttons(UC.DI_UCToolbarControl.ButtonTypes.ToolButton_MA_HideShowLabel).Checked
                        End While
                    Else
                        ' DIB layers only ever get their labels switched off here; checking the
                        ' button does not turn them back on.
                        If Not DI5_ToolBar1.Buttons(UC.DI_UCToolbarControl.ButtonTypes.ToolButton_MA_HideShowLabel).Checked Then
                            oLayer.LabelVisible = False
                        End If
                    End If
                Next

                picMap.Refresh()

            Case UC.DI_UCToolbarControl.ButtonTypes.ToolButton_MA_LabelNudge
                If meMapAction = MapAction.LabelNudging Then
                    meMapAction = MapAction.Pointer
                Else
                    meMapAction = MapAction.LabelNudging
                End If
                ResetMapActionButton()

            Case UC.DI_UCToolbarControl.ButtonTypes.ToolButton_VF_Label
                ' The dialog works over a static snapshot of the map and is given mb_Paint while
                ' it is False.
                mb_Paint = False
                SetMapImage()
                Dim oTheme As Theme = Nothing
                ' mi_ActiveTheme is range-checked against Themes.Count; a negative or too-large
                ' index leaves oTheme as Nothing, and the dialog receives it that way.
                If mi_ActiveTheme >= 0 AndAlso _
                    mo_Map.Themes.Count > mi_ActiveTheme Then
                    oTheme = mo_Map.Themes.Item(mi_ActiveTheme)
                End If
                ' For a CFL active layer, the dialog gets an empty layer id instead of
                ' ms_ActiveLayerId.
                If me_ActiveLayerType <> LayerType.CFL Then
                    Dim frm As New frmMapLabel(mo_Map, picMap, mb_Paint, ms_ActiveLayerId, oTheme)
                    frm.ShowDialog()
                    frm.Dispose()
                Else
                    Dim frm As New frmMapLabel(mo_Map, picMap, mb_Paint, String.Empty, oTheme)
                    frm.ShowDialog()
                    frm.Dispose()
                End If
                ' After the dialog closes, preferences are saved under the template style name,
                ' and the HideShowLabel button is set from the theme's LabelVisible as it stands
                ' after the dialog.
                SavePref(mo_Map.TemplateStyleName)
                If Not IsNothing(oTheme) Then
                    DI5_ToolBar1.Buttons(UC.DI_UCToolbarControl.ButtonTypes.ToolButton_MA_HideShowLabel).Checked = oTheme.LabelVisible
                End If
                ' Dropping the snapshot and restoring mb_Paint returns picMap to live drawing.
                picMap.Image = Nothing
                mb_Paint = True

            Case UC.DI_UCToolbarControl.ButtonTypes.ToolButton_VF_North
                ' The symbol is inverted first, so the button always shows the map's own value
                ' rather than the toolbar's toggle.
                mo_Map.NorthSymbol = Not mo_Map.NorthSymbol
                picMap.Refresh()
                DI5_ToolBar1.Buttons(UC.DI_UCToolbarControl.ButtonTypes.ToolButton_VF_North).Checked = mo_Map.NorthSymbol

            Case UC.DI_UCToolbarControl.ButtonTypes.ToolButton_VF_Scale
                mo_Map.Scale = Not mo_Map.Scale
                picMap.Refresh()
                DI5_ToolBar1.Buttons(UC.DI_UCToolbarControl.ButtonTypes.ToolButton_VF_Scale).Checked = mo_Map.Scale

            Case UC.DI_UCToolbarControl.ButtonTypes.ToolButton_EV_MapOverview
                MapOverviewControl1.Visible = Not MapOverviewControl1.Visible
                DI5_ToolBar1.Buttons(UC.DI_UCToolbarControl.ButtonTypes.ToolButton_EV_MapOverview).Checked = MapOverviewControl1.Visible

            Case UC.DI_UCToolbarControl.ButtonTypes.ToolButton_Export_VirtualEarth
                'Export latitude longitutes and display Virtual Earth on browser
                Try
                    ' A static snapshot is shown while files are written and the browser starts.
                    ' Every way out below, including both early Exit Sub paths and the outer
                    ' Catch, resets picMap.Image and mb_Paint.
                    mb_Paint = False
                    SetMapImage()

                    ' These defaults serve EarthBrowser.GoogleEarth; the WorldWind branch later
                    ' replaces mainDirectory and sGoogleEarthFileNm. sMapFileNm is split into a
                    ' base name and an extension for GetMapImage.
                    Dim mainDirectory As String = gsFldrStock & "Temp"
                    Dim sMapFileNm As String = "DI.png"
                    Dim sGoogleEarthFileNm As String = "World.xml"
                    Dim googleExeName As String = "Googleearth.exe"
                    Dim worldWindExeName As String = "WorldWind.exe"
                    Dim googleEarthPath As String = String.Empty

                    ' Lookup order: the saved GoogleEarthPath preference first, then each
                    ' directory in goAdaptation's GoogleEarthPath list searched with
                    ' DICommon.SearchFile, stopping at the first non-empty result.
                    If (System.IO.File.Exists(System.IO.Path.Combine(mo_Map.UserPreference.Mapping.GoogleEarthPath, googleExeName))) Then
                        EarthBrowserType = EarthBrowser.GoogleEarth
                        googleEarthPath = mo_Map.UserPreference.Mapping.GoogleEarthPath
                    ElseIf (Not IsNothing(goAdaptation.DirectoryLocation.GoogleEarthPath)) Then
                        For Each searchPath As String In goAdaptation.DirectoryLocation.GoogleEarthPath
                            googleEarthPath = DICommon.SearchFile(searchPath, googleExeName)
                            If (Not String.IsNullOrEmpty(googleEarthPath)) Then
                                Exit For
                            End If
                        Next
                    End If

                    ' The path found must exist and hold the executable for
                    ' EarthBrowser.GoogleEarth to be picked. Otherwise the saved WorldWindPath is
                    ' tried, and if both fail the user is asked to browse for either executable.
                    If (Directory.Exists(googleEarthPath) = True AndAlso _
                        IO.File.Exists(System.IO.Path.Combine(googleEarthPath, googleExeName))) Then
                        EarthBrowserType = EarthBrowser.GoogleEarth
                    Else
                        If (System.IO.File.Exists(System.IO.Path.Combine(mo_Map.UserPreference.Mapping.WorldWindPath, worldWindExeName))) Then
                            EarthBrowserType = EarthBrowser.WorldWind
                        Else
                            OpenDlg.Filter = "'Google Earth' or 'NASA WorldWind' (*.exe)|*.exe"
                            OpenDlg.InitialDirectory = Environment.GetFolderPath(Environment.SpecialFolder.ProgramFiles)
                            OpenDlg.FileName = String.Empty
                            If OpenDlg.ShowDialog() <> DialogResult.Cancel Then
                                ' The chosen file is matched by name, ignoring case, and its
                                ' folder goes into the preferences so the checks above find it on
                                ' a later click. A file with any other name sets no path, and
                                ' EarthBrowserType keeps whatever value it already held.
                                If String.Compare(System.IO.Path.GetFileName(OpenDlg.FileName), googleExeName, True) = 0 Then
                                    EarthBrowserType = EarthBrowser.GoogleEarth
                                    googleEarthPath = System.IO.Path.GetDirectoryName(OpenDlg.FileName)
                                    mo_Map.UserPreference.Mapping.GoogleEarthPath = System.IO.Path.GetDirectoryName(OpenDlg.FileName)
                                    SavePrefrences()
                                ElseIf String.Compare(System.IO.Path.GetFileName(OpenDlg.FileName), worldWindExeName, True) = 0 Then
                                    EarthBrowserType = EarthBrowser.WorldWind
                                    mo_Map.UserPreference.Mapping.WorldWindPath = System.IO.Path.GetDirectoryName(OpenDlg.FileName)
                                    SavePrefrences()
                                End If
                            Else
                                ' Cancelling the prompt restores live drawing and abandons the
                                ' export.
                                picMap.Image = Nothing
                                mb_Paint = True
                                picMap.Refresh()
                                Exit Sub
                            End If
                        End If
                    End If
                    Select Case EarthBrowserType
                        Case EarthBrowser.WorldWind
                            ' The executable is checked again because EarthBrowserType can still
                            ' be WorldWind from earlier state when the prompt did not set it.
                            If Not IO.File.Exists(System.IO.Path.Combine(mo_Map.UserPreference.Mapping.WorldWindPath, worldWindExeName)) Then
                                picMap.Image = Nothing
                                mb_Paint = True
                                picMap.Refresh()
                                Exit Sub
                            Else
                                'delete default theme.xml so that it wont show up after DI theme
                                Try
                                    If File.Exists(mo_Map.UserPreference.Mapping.WorldWindPath & "\Config\Earth\^Boundaries.xml") Then
                                        File.Delete(mo_Map.UserPreference.Mapping.WorldWindPath & "\Config\Earth\^Boundaries.xml")
                                    End If
                                    If File.Exists(mo_Map.UserPreference.Mapping.WorldWindPath & "\Config\Earth\^Placenames.xml") Then
                                        File.Delete(mo_Map.UserPreference.Mapping.WorldWindPath & "\Config\Earth\^Placenames.xml")
                                    End If
                                Catch ex As Exception
                                End Try
                                ' WorldWind reads the image from an add-on folder under its
                                ' install path and the layer set from its Config folder; the
                                ' TexturePath written below is relative to that install path and
                                ' matches this folder.
                                mainDirectory = mo_Map.UserPreference.Mapping.WorldWindPath & "\Add-ons\Earth\DI"
                                sGoogleEarthFileNm = mo_Map.UserPreference.Mapping.WorldWindPath & "\Config\Earth\World.xml"
                            End If
                        Case EarthBrowser.GoogleEarth
                            ' For EarthBrowser.GoogleEarth the image goes to the Temp folder under
                            ' gsFldrStock, and the map is saved there as a KML file.
                            mainDirectory = gsFldrStock & "Temp"
                            sGoogleEarthFileNm = gsFldrStock & "Temp\DI.kml"
                    End Select

                    ' The output folder is created on demand so GetMapImage can write into it.
                    If Not IO.Directory.Exists(mainDirectory) Then
                        IO.Directory.CreateDirectory(mainDirectory)
                    End If

                    'temp name for kml layer
                    Dim tempName As String = "GaltaRio Theme"

                    ' The exported layer is named after the first visible DataS theme. With none,
                    ' it keeps "GaltaRio Theme".
                    For Each t As Theme In mo_Map.Themes
                        If t.Type = ThemeType.DataS And t.Visible = True Then
                            tempName = t.Name
                            Exit For
                        End If
                    Next

                    Try
                        ' The map height is captured so it can be restored after export. The
                        ' corners of picMap are passed through PointToClient, and the results are
                        ' treated below as latitude (Y) and longitude (X).
                        Dim nHeight As Single = mo_Map.Height
                        ' Example: a full extent 360 wide and 180 high gives fAspectRatio 2, so a
                        ' map 800 wide gets nHeightNew 400.
                        Dim fAspectRatio As Single = mo_Map.FullExtent.Width / mo_Map.FullExtent.Height
                        Dim nHeightNew As Double = mo_Map.Width / fAspectRatio
                        Dim TopLeft As PointF = mo_Map.PointToClient(0, 0)
                        Dim BottomRight As PointF = mo_Map.PointToClient(picMap.Width, picMap.Height)

                        ' When the view reaches past 90 or -90, the latitude bounds are replaced
                        ' by the full extent's top and bottom, and the map height is set to the
                        ' full extent's proportions for the image only; the old height is put back
                        ' right after GetMapImage.
                        If TopLeft.Y > 90 Or BottomRight.Y < -90 Then
                            TopLeft.Y = mo_Map.FullExtent.Y
                            BottomRight.Y = mo_Map.FullExtent.Y - mo_Map.FullExtent.Height
                            mo_Map.Height = CSng(nHeightNew)
                        End If

                        ' The extension is passed without its dot, so "DI.png" becomes base name
                        ' DI and format png.
                        mo_Map.GetMapImage(mainDirectory, IO.Path.GetFileNameWithoutExtension(sMapFileNm), IO.Path.GetExtension(sMapFileNm).Substring(1), False)
                        mo_Map.Height = nHeight

                        Select Case EarthBrowserType
                            Case EarthBrowser.WorldWind
                                Dim oWriter As IO.StreamWriter

                                ' Finally closes the writer even when a WriteLine throws; the
                                ' exception then reaches the Catch below, which shows the
                                ' cannot-write message.
                                oWriter = New System.IO.StreamWriter(sGoogleEarthFileNm)
                                Try
                                oWriter.WriteLine("<?xml version=""1.0"" encoding=""UTF-8""?>")
                                oWriter.WriteLine("<LayerSet Name=""DI5 Themes"" ShowOnlyOneLayer=""true"" ShowAtStartup=""true"" xmlns:xsi=""http://www.w3.org/2001/XMLSchema-instance"">")
                                oWriter.WriteLine("  <ImageLayer ShowAtStartup=""true"">")
                                ' The theme name is XML-escaped because names can hold characters
                                ' such as & or <.
                                oWriter.WriteLine("      <Name>" & System.Security.SecurityElement.Escape(tempName) & "</Name>")
                                oWriter.WriteLine("      <DistanceAboveSurface>2900</DistanceAboveSurface>")
                                oWriter.WriteLine("      <BoundingBox>")
                                ' Latitudes are clamped to 90 and -90, and values are formatted
                                ' with the invariant culture so decimals always use a dot.
                                ' Longitudes past 180 are wrapped by 360: a West of -190 becomes
                                ' 170 and an East of 200 becomes -160.
                                oWriter.WriteLine("          <North><Value>" & Math.Min(90.0F, TopLeft.Y).ToString(CultureInfo.InvariantCulture) & "</Value></North>")   'Latitude
                                oWriter.WriteLine("          <South><Value>" & Math.Max(-90.0F, BottomRight.Y).ToString(CultureInfo.InvariantCulture) & "</Value></South>")  'Latitude
                                oWriter.WriteLine("          <West><Value>" & CSng(IIf(TopLeft.X < -180, 360 + TopLeft.X, TopLeft.X)).ToString(CultureInfo.InvariantCulture) & "</Value></West>")   'Longitude
                                oWriter.WriteLine("          <East><Value>" & CSng(IIf(BottomRight.X > 180, BottomRight.X - 360, BottomRight.X)).ToString(CultureInfo.InvariantCulture) & "</Value></East>")    'Longitude
                                oWriter.WriteLine("      </BoundingBox>")
                                oWriter.WriteLine("      <TexturePath>Add-ons\Earth\DI\" & sMapFileNm & "</TexturePath>")
                                oWriter.WriteLine("      <Opacity>120</Opacity>")
                                oWriter.WriteLine("      <TerrainMapped>false</TerrainMapped>")
                                oWriter.WriteLine("  </ImageLayer>")
                                oWriter.WriteLine("</LayerSet>")
                                Finally
                                    oWriter.Close()
                                End Try

                                ' The executable is started only after the layer file has been
                                ' closed.
                                RunApplication(System.IO.Path.Combine(mo_Map.UserPreference.Mapping.WorldWindPath, worldWindExeName))
                            Case EarthBrowser.GoogleEarth
                                ' For EarthBrowser.GoogleEarth the saved KML file itself, not the
                                ' executable, is handed to RunApplication.
                                mo_Map.Save(sGoogleEarthFileNm, GoogleMapFileType.KML, False, gsFldrStock & "Temp")
                                RunApplication(sGoogleEarthFileNm)
                        End Select
                    Catch ex As Exception
                        ' Failures while rendering, writing or launching show this message;
                        ' failures before this block, such as during the browser lookup, are only
                        ' written to the console.
                        MessageBoxControl.ShowMsg(DIMessage.CANNOT_WRITEFILE, Msg_IconType.ERROR_ICON, Msg_ButtonType.OK_ONLY)
                    End Try

                Catch ex As Exception
                    Console.Write(ex.Message)
                End Try
                picMap.Image = Nothing
                mb_Paint = True
                picMap.Refresh()

            Case UC.DI_UCToolbarControl.ButtonTypes.ToolButton_TP_Clock
                ' Clock and TAT exclude each other: checking one unchecks the other, hides its tab
                ' strip and turns off its map flag. pnlTimeArea is sized at 24 for each strip
                ' whose button is checked, and 0 when none is checked.
                If DI5_ToolBar1.Buttons(UC.DI_UCToolbarControl.ButtonTypes.ToolButton_TP_Clock).Checked Then
                    If DI5_ToolBar1.Buttons(UC.DI_UCToolbarControl.ButtonTypes.ToolButton_TP_TAT).Checked Then
                        DI5_ToolBar1.Buttons(UC.DI_UCToolbarControl.ButtonTypes.ToolButton_TP_TAT).Checked = False
                        tcAreaLevel.Visible = False
                        mbAreaLevel = False
                        mo_Map.ShowAreaLevels = False
                    End If
                    SetTimePeriod()
                    tcTimePeriod.Visible = True
                    mbTimePeriod = True
                    If DI5_ToolBar1.Buttons(UC.DI_UCToolbarControl.ButtonTypes.ToolButton_TP_TAT).Checked Then
                        pnlTimeArea.Height = 48
                    Else
                        pnlTimeArea.Height = 24
                    End If
                    mo_Map.ShowTimePeriods = True
                Else
                    tcTimePeriod.Visible = False
                    mbTimePeriod = False
                    If DI5_ToolBar1.Buttons(UC.DI_UCToolbarControl.ButtonTypes.ToolButton_TP_TAT).Checked Then
                        pnlTimeArea.Height = 24
                    Else
                        pnlTimeArea.Height = 0
                    End If
                    mo_Map.ShowTimePeriods = False
                End If
                ' Every theme legend is rebuilt for the new time-period setting. An area level is
                ' passed from the selected TAT tab's Tag only when TAT is checked and its selected
                ' index is above 1; otherwise -1 is passed.
                For i As Integer = 0 To mo_Map.Themes.Count - 1
                    If DI5_ToolBar1.Buttons(UC.DI_UCToolbarControl.ButtonTypes.ToolButton_TP_TAT).Checked And tcAreaLevel.SelectedIndex > 1 Then
                        mo_Map.UpdateThemeLegend(mo_Map.ShowTimePeriods, CInt(tcAreaLevel.TabPages(tcAreaLevel.SelectedIndex).Tag), i, False)
                    Else
                        mo_Map.UpdateThemeLegend(mo_Map.ShowTimePeriods, -1, i, False)
                    End If
                Next
                SetThemeLegend()
                ' This needs tcTimePeriod to have a tab 0 whose Tag converts to Integer. The
                ' change handler is then called directly with Nothing arguments, so the update
                ' runs even when tab 0 was already selected.
                tcTimePeriod.SelectedIndex = 0
                LastTimePeriodNId = CInt(tcTimePeriod.TabPages(tcTimePeriod.SelectedIndex).Tag)
                tcTimePeriod_SelectedIndexChanged(Nothing, Nothing)

            Case UC.DI_UCToolbarControl.ButtonTypes.ToolButton_TP_TAT
                ' Mirror of the Clock branch for the area-level strip and mo_Map.ShowAreaLevels.
                If DI5_ToolBar1.Buttons(UC.DI_UCToolbarControl.ButtonTypes.ToolButton_TP_TAT).Checked Then
                    If DI5_ToolBar1.Buttons(UC.DI_UCToolbarControl.ButtonTypes.ToolButton_TP_Clock).Checked Then
                        DI5_ToolBar1.Buttons(UC.DI_UCToolbarControl.ButtonTypes.ToolButton_TP_Clock).Checked = False
                        tcTimePeriod.Visible = False
                        mbTimePeriod = False
                        mo_Map.ShowTimePeriods = False
                    End If
                    tcAreaLevel.Visible = True
                    mbAreaLevel = True
                    If DI5_ToolBar1.Buttons(UC.DI_UCToolbarControl.ButtonTypes.ToolButton_TP_Clock).Checked Then
                        pnlTimeArea.Height = 48
                    Else
                        pnlTimeArea.Height = 24
                    End If
                    mo_Map.ShowAreaLevels = True
                Else
                    tcAreaLevel.Visible = False
                    mbAreaLevel = False
                    If DI5_ToolBar1.Buttons(UC.DI_UCToolbarControl.ButtonTypes.ToolButton_TP_Clock).Checked Then
                        pnlTimeArea.Height = 24
                    Else
                        pnlTimeArea.Height = 0
                    End If
                    mo_Map.ShowAreaLevels = False
                End If
                SetThemeLegend()
                ' As with the time periods, tab 0 must exist with an integer Tag, and the handler
                ' is called directly to apply it.
                tcAreaLevel.SelectedIndex = 0
                LastAreaLevel = CInt(tcAreaLevel.TabPages(tcAreaLevel.SelectedIndex).Tag)
                tcAreaLevel_SelectedIndexChanged(Nothing, Nothing)

            Case UC.DI_UCToolbarControl.ButtonTypes.ToolButton_BaseMap_ChooseImageName
                ' Shows or hides DIB layers from the button's Checked state and rebuilds the layer
                ' legend under a wait cursor; nothing happens while mo_Map is Nothing.
                If Not IsNothing(mo_Map) Then
                    Cursor = Cursors.WaitCursor
                    mo_Map.ShowDIBLayers = DI5_ToolBar1.Buttons(UC.DI_UCToolbarControl.ButtonTypes.ToolButton_BaseMap_ChooseImageName).Checked
                    SetLayerLegend()
                    Cursor = Cursors.Default
                    picMap.Refresh()
                End If
        End Select
    End Sub

    ''' <summary>
    ''' Sets Enabled on every button the click handler reacts to except ChooseImageName, then calls
    ''' LoadToolBarControl once all flags are set.
    ''' </summary>
    Private Sub EnableDI5_ToolBar1_AllButtons(ByVal enable As Boolean)
        With DI5_ToolBar1
            .Buttons(UC.DI_UCToolbarControl.ButtonTypes.ToolButton_MA_Default).Enabled = enable
            .Buttons(UC.DI_UCToolbarControl.ButtonTypes.ToolButton_MA_ZoomToFullExtent).Enabled = enable
            .Buttons(UC.DI_UCToolbarControl.ButtonTypes.ToolButton_MA_ZoomIn).Enabled = enable
            .Buttons(UC.DI_UCToolbarControl.ButtonTypes.ToolButton_MA_ZoomToRectangle).Enabled = enable
            .Buttons(UC.DI_UCToolbarControl.ButtonTypes.ToolButton_MA_ZoomOut).Enabled = enable
            .Buttons(UC.DI_UCToolbarControl.ButtonTypes.ToolButton_MA_Pan).Enabled = enable
            .Buttons(UC.DI_UCToolbarControl.ButtonTypes.ToolButton_MA_Info).Enabled = enable
            .Buttons(UC.DI_UCToolbarControl.ButtonTypes.ToolButton_MA_SelectShape).Enabled = enable
            .Buttons(UC.DI_UCToolbarControl.ButtonTypes.ToolButton_MA_UnselectShape).Enabled = enable
            .Buttons(UC.DI_UCToolbarControl.ButtonTypes.ToolButton_MA_ZoomToSelectedShapes).Enabled = enable
            .Buttons(UC.DI_UCToolbarControl.ButtonTypes.ToolButton_MA_HideShowLabel).Enabled = enable
            .Buttons(UC.DI_UCToolbarControl.ButtonTypes.ToolButton_MA_LabelNudge).Enabled = enable
            .Buttons(UC.DI_UCToolbarControl.ButtonTypes.ToolButton_VF_Label).Enabled = enable
            .Buttons(UC.DI_UCToolbarControl.ButtonTypes.ToolButton_VF_North).Enabled = enable
            .Buttons(UC.DI_UCToolbarControl.ButtonTypes.ToolButton_VF_Scale).Enabled = enable
            .Buttons(UC.DI_UCToolbarControl.ButtonTypes.ToolButton_EV_MapOverview).Enabled = enable 'MapOverView button enable
            .Buttons(UC.DI_UCToolbarControl.ButtonTypes.ToolButton_TP_TAT).Enabled = enable
            .Buttons(UC.DI_UCToolbarControl.ButtonTypes.ToolButton_TP_Clock).Enabled = enable
            .Buttons(UC.DI_UCToolbarControl.ButtonTypes.ToolButton_Export_VirtualEarth).Enabled = enable
            .LoadToolBarControl()
        End With
    End Sub

    ''' <summary>
    ''' Builds the overview thumbnail at the full extent's aspect ratio so that it fits inside
    ''' MapOverviewControl1.
    ''' </summary>
    Private Sub InitializeMapOverview()
        ' If image height is greater than overview height then resize height and vice versa to the Overview dimensions.

        Dim dHeightValue As Double
        Dim dWidthValue As Double
        Dim imgMapOverview As Image = Nothing
        Dim dAspectRatio As Single = mo_Map.FullExtent.Width / mo_Map.FullExtent.Height

        ' Example: aspect 2 and a 200 by 150 control give dHeightValue 100 and dWidthValue 300;
        ' since 150 > 100, the image is 200 by 100 and fills the width.
        dHeightValue = MapOverviewControl1.Width / dAspectRatio
        dWidthValue = MapOverviewControl1.Height * dAspectRatio

        If MapOverviewControl1.Height > dHeightValue Then
            imgMapOverview = mo_Map.GetMapOverviewImage(MapOverviewControl1.Width, CInt(dHeightValue))
        Else
            imgMapOverview = mo_Map.GetMapOverviewImage(CInt(dWidthValue), MapOverviewControl1.Height)
        End If

        MapOverviewControl1.LoadMapOverviewControl(imgMapOverview, mo_Map.FullExtent, mo_Map.CurrentExtent)
    End Sub

    ''' <summary>
    ''' Renders mo_Map at picMap's exact size into a bitmap, passes it through PNG in a memory
    ''' stream and shows the decoded copy as picMap.Image. The form uses this as its static snapshot
    ''' while mb_Paint is False.
    ''' </summary>
    Public Sub SetMapImage()
        Dim img As New MemoryStream
        Dim imgBmp As New Bitmap(picMap.Width, picMap.Height)
        Dim g As Graphics = Graphics.FromImage(imgBmp)

        ' The map's own size is set to the picture box before drawing, and it stays that way for
        ' later drawing.
        mo_Map.Height = picMap.Height
        mo_Map.Width = picMap.Width
        mo_Map.DrawMap(String.Empty, g)

        imgBmp.Save(img, System.Drawing.Imaging.ImageFormat.Png)
        ' Image.FromStream needs its stream for the life of the image, so the MemoryStream is left
        ' open; only the bitmap and the graphics are disposed.
        picMap.Image = Image.FromStream(img)
        imgBmp.Dispose()
        g.Dispose()
        img = Nothing
    End Sub

    Private Sub picMap_MouseDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles picMap.MouseDoubleClick

        ' In Pointer mode a double click drills down: GetArea returns the area under the cursor,
        ' with area(1) passed as the parent area ID and area(0) used to find the layer. An empty
        ' area(1) means there is nothing to drill into.
        If meMapAction = MapAction.Pointer Then
            Dim area() As String = mo_Map.GetArea(e.X, e.Y)

            If area(1) <> String.Empty Then
                ' Sub-areas are loaded behind a wait animator, then the view zooms to the layer
                ' and both legends are rebuilt to show it.
                goWaitControl.ShowWaitAnimator() 'show wait animator'
                mo_Map.AddSubAreasByParentAreaID(area(1), area(0))
                goWaitControl.HideWaitAnimator() 'hide wait animator'
                mo_Map.ZoomToLayer(mo_Map.Layers.LayerIndex(area(0)))
                picMap.Refresh()
                SetThemeLegend()
                SetLayerLegend()
            End If

        End If

    End Sub

    ' Convert auto-created buffers into permanent data layers
    Private Sub CreateBufferLayer()

        Dim oLayer As Layer = mo_Map.CreateBufferLayer(moBufferPts, mfBufferRadius, meBufferStyle, msBufferName)
        ' The ID joins name, style and radius; the enum style concatenates as its number. For
        ' example, name Roads, style 1 and radius 5 give Roads15_Buffer before GetValidFileName is
        ' applied.
        oLayer.ID = GaltaRio.Lib.DI_LibBAL.Utility.DICommon.GetValidFileName(msBufferName & meBufferStyle & mfBufferRadius & "_Buffer")

        ' "Copy Of " is prefixed until no .shp with that ID exists in Map\Buffer, so X becomes
        ' Copy Of X and then Copy Of Copy Of X, and no existing shapefile name is reused.
        Do While (File.Exists(System.IO.Path.Combine(gsFldrStock & "Map\Buffer", System.IO.Path.GetFileName(oLayer.ID & ".shp"))))
            oLayer.ID = "Copy Of " & oLayer.ID
        Loop
        oLayer.BufferTargetLayerId = msBufferTargetId

        oLayer.LayerName = msBufferName
        oLayer.LayerPath = gsFldrStock & "Map\Buffer"

        ' Delete existing layer though there shouldn't be one
        For n As Integer = 0 To mo_Map.Layers.Count - 1
            ' IDs are compared case-insensitively through ToUpper. Only the first match is
            ' removed, and Exit For stops the loop from indexing past the shortened collection.
            If mo_Map.Layers(n).ID.ToUpper = oLayer.ID.ToUpper Then
                mo_Map.Layers.Remove(mo_Map.Layers(n))
                Exit For
            End If
        Next

        ' Add new layer
        mo_Map.Layers.Add(oLayer)

        ' Create Shapefile
        ShapeFileReader.CreateShapefile(oLayer, gsFldrStock & "Map\Buffer", oLayer.ID)

        ' Free memory
        oLayer = Nothing

    End Sub

End Class
