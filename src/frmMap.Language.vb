' Localizes the map form and lays it out for right-to-left languages, all from one routine,
' ApplyLanguageSettings. It reads gbRTL to mirror the layout, then loads a language XML document
' once with GetLanguageFile and reads every map-specific caption from it through
' GetLngStringValue. Other captions come from DILanguage.GetLanguageString, which takes only a
' key. The work runs in a fixed order: font first, then mirroring, then the navigation bar, then
' labels, headers, menus, toolbar tips and tooltips. gbRTL and the designer-created controls,
' including the tree nodes and list column it indexes, must already exist when the routine is
' called.
#Region " Imports "

Imports System.Xml
Imports System.Math
Imports Microsoft.Win32
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Excel


Imports GaltaRio.Lib.DI_LibBAL
Imports GaltaRio.Lib.DI_LibBAL.Classes
Imports GaltaRio.Lib.DI_LibBAL.DataEntry
Imports GaltaRio.Lib.DI_LibBAL.DataEntry.Classes
Imports GaltaRio.Lib.DI_LibBAL.UserInterface
Imports GaltaRio.Lib.DI_LibBAL.UserInterface.Classes
Imports GaltaRio.Lib.DI_LibBAL.Utility

Imports GaltaRio.UC.DI_UCToolbarControl
Imports GaltaRio.UC.DI_UCRTLControl
Imports GaltaRio.UC.DI_UCSpreadsheetControl
Imports GaltaRio.UC.Common

Imports Infragistics.Win.UltraWinGrid
Imports Infragistics.Win
Imports Infragistics.Shared

#End Region

Partial Public Class frmMap
    Inherits GaltaRio.UC.DI_UCRTLControl.RTLForm

#Region " Language "
    'Apply language
    Private Sub ApplyLanguageSettings()

        ' The font is applied before any caption or layout change, so every later step works on
        ' controls that already carry the form's font.
        CommonUtility.ApplyFont(Me)

        Dim sArr(,) As String
        ' The document is loaded once and passed to every GetLngStringValue call below, rather
        ' than being loaded again for each key.
        Dim oMapLangDoc As XmlDocument = GetLanguageFile()

        ' Controls from the RTL library take the Boolean gbRTL directly through Mirrored. The
        ' standard controls further down use the integer iGbRtl instead.
        Me.pnlMap.Mirrored = gbRTL
        Me.pnlStep1.Mirrored = gbRTL
        Me.pnlStep1Theme.Mirrored = gbRTL
        Me.pnlStep1ColorSetting.Mirrored = gbRTL
        Me.pnlStep1DotDensity.Mirrored = gbRTL
        Me.pnlStep1ChartSetting.Mirrored = gbRTL
        Me.pnlStep1BarChartSize.Mirrored = gbRTL
        Me.pnlStep1ChartAxis.Mirrored = gbRTL
        Me.PnlStep1ChartGroupBy.Mirrored = gbRTL
        Me.pnlStep1ChartSize.Mirrored = gbRTL
        Me.pnlStep1ChartTimeSeries.Mirrored = gbRTL
        Me.pnlBottomNavigation.Mirrored = gbRTL
        Me.pnlLegend.Mirrored = gbRTL
        Me.pnlBottomClose.Mirrored = gbRTL
        Me.pnlBottomPopup.Mirrored = gbRTL
        Me.pnlStep1Opacity.Mirrored = gbRTL
        Me.tbFormatControl.Mirrored = gbRTL
        Me.tbFormat.Mirrored = gbRTL
        Me.pnlStep2Title.Mirrored = gbRTL
        Me.pnlStep2SubTitle.Mirrored = gbRTL
        Me.pnlStep2Disclaimer.Mirrored = gbRTL
        Me.pnlStep2Format.Mirrored = gbRTL
        Me.lvChart.Mirrored = gbRTL
        Me.rtlListStep1TimeSeries.Mirrored = gbRTL
        Me.lstExcludeChartAreas.Mirrored = gbRTL
        Me.pnlStep2.Mirrored = gbRTL
        Me.GroupBox1.Mirrored = gbRTL
        Me.pnlStep2LegendOptions.Mirrored = gbRTL
        ' The cursor over the show-left-panel picture follows the layout direction: PanEast when
        ' gbRTL is True, PanWest otherwise.
        If gbRTL Then
            Me.picShowLeftPanel.Cursor = Cursors.PanEast
        Else
            Me.picShowLeftPanel.Cursor = Cursors.PanWest
        End If
        Me.pnlStep3.Mirrored = gbRTL

        Me.pnlTimeArea.Mirrored = gbRTL
        Me.pnlToolBar.Mirrored = gbRTL
        Me.tcAreaLevel.Mirrored = gbRTL
        Me.tcTimePeriod.Mirrored = gbRTL
        Me.pnlInsets.Mirrored = gbRTL

        Me.pnlStep4.Mirrored = gbRTL
        Me.pnlStep3SaveAs.Mirrored = gbRTL
        Me.pnlStep5.Mirrored = gbRTL
        Me.Splitter1.Mirrored = gbRTL
        Me.RtlSplitter1.Mirrored = gbRTL
        Me.RtlSplitter3.Mirrored = gbRTL
        Me.RtlSplitter4.Mirrored = gbRTL
        Me.RtlSplitter5.Mirrored = gbRTL
        Me.RtlSplitter6.Mirrored = gbRTL
        Me.Splitter2.Mirrored = gbRTL
        Me.Splitter4.Mirrored = gbRTL
        Me.Splitter6.Mirrored = gbRTL

        ' This turns the Boolean into the RightToLeft enum value. CInt(True) is -1, so -1 * -1 =
        ' 1, and Abs gives 1, which is RightToLeft.Yes. CInt(False) is 0, so the result is 0,
        ' which is RightToLeft.No. The Integer is then assigned to each RightToLeft property
        ' below.
        Dim iGbRtl As Integer = CInt(System.Math.Abs((CInt(gbRTL) * -1)))
        Me.chkChartData.RightToLeft = iGbRtl
        Me.lblChartData.RightToLeft = iGbRtl
        Me.cboCustomCharacter.RightToLeft = iGbRtl
        Me.cboCustomFont.RightToLeft = iGbRtl
        Me.cboTheme.RightToLeft = iGbRtl
        Me.txtLegendTitle.RightToLeft = iGbRtl
        Me.xptbsThemeLegend.RightToLeft = iGbRtl
        Me.xptbsLayers.RightToLeft = iGbRtl
        Me.xptbsInsets.RightToLeft = iGbRtl
        Me.xptbsFormat.RightToLeft = iGbRtl
        Me.xptbsPrint.RightToLeft = iGbRtl
        Me.DI5_ToolBar1.RightToLeft = iGbRtl
        Me.lstGallery.RightToLeft = iGbRtl
        Me.cboBreakMethod.RightToLeft = iGbRtl
        Me.cboDotStyle.RightToLeft = iGbRtl
        Me.cboFillStyle.RightToLeft = iGbRtl
        Me.cboMarkerStyle.RightToLeft = iGbRtl
        Me.cboFontName.RightToLeft = iGbRtl
        Me.cboFontStyle.RightToLeft = iGbRtl
        Me.txtDisclaimer.RightToLeft = iGbRtl
        Me.txtDotValue.RightToLeft = iGbRtl
        Me.txtGallery.RightToLeft = iGbRtl
        Me.txtMax.RightToLeft = iGbRtl
        Me.txtMin.RightToLeft = iGbRtl
        Me.txtPresentation.RightToLeft = iGbRtl
        Me.txtSubtitle.RightToLeft = iGbRtl
        Me.txtTitle.RightToLeft = iGbRtl
        Me.dgvColorLegend.RightToLeft = iGbRtl

        ' lvFontItem and tvLayers are RTL-library controls, so they take Mirrored with the Boolean
        ' even though they sit among the RightToLeft assignments.
        Me.lvFontItem.Mirrored = gbRTL
        Me.tvLayers.Mirrored = gbRTL
        Me.cmbFontTemplate.RightToLeft = iGbRtl
        Me.chkFootnote.RightToLeft = iGbRtl
        Me.chkScale.RightToLeft = iGbRtl
        Me.nudFontSize.RightToLeft = iGbRtl
        Me.nudBreakCount.RightToLeft = iGbRtl
        Me.nudDecimalPrecision.RightToLeft = iGbRtl
        Me.nudBorderSize.RightToLeft = iGbRtl
        Me.nudDotSize.RightToLeft = iGbRtl
        Me.cboBorderStyle.RightToLeft = iGbRtl
        Me.cmbStep1ChartColumnGap.RightToLeft = iGbRtl
        Me.cmbStep1ChartGroupBy.RightToLeft = iGbRtl
        Me.cmbStep1ChartSubgroups.RightToLeft = iGbRtl
        Me.cmbStep1PieSize.RightToLeft = iGbRtl
        Me.cmbChartRoundDecimals.RightToLeft = iGbRtl
        Me.cmbChartLineThickness.RightToLeft = iGbRtl
        Me.chkStep1ChartShowAxis.RightToLeft = iGbRtl
        Me.rdbStep1ChartTimeSeries.RightToLeft = iGbRtl
        Me.rdbStep1ChartMRD.RightToLeft = iGbRtl
        Me.rdBtnPieAutoSize.RightToLeft = iGbRtl
        Me.chkStep1ChartAreas.RightToLeft = iGbRtl
        Me.nudChartOpacity.RightToLeft = iGbRtl
        Me.chkLeaderLine.RightToLeft = iGbRtl
        Me.chkShowMissingLegend.RightToLeft = iGbRtl
        Me.chkShowLegendCaption.RightToLeft = iGbRtl
        Me.chkShowLegendRange.RightToLeft = iGbRtl
        ' These are the navigation bar's Cancel, Next, Back and Finish captions, all read from the
        ' map language document.
        DI5_NavBar.diprop_CancelText = GetLngStringValue(oMapLangDoc, "CANCEL")
        DI5_NavBar.diprop_NextText = GetLngStringValue(oMapLangDoc, "NEXT")
        DI5_NavBar.diprop_BackText = GetLngStringValue(oMapLangDoc, "BACK")
        DI5_NavBar.diprop_FinishText = GetLngStringValue(oMapLangDoc, "FINISH")

        ' ReDim with upper bounds 4 and 1 gives five rows of two columns. Column 0 holds the step
        ' number as text ("1" to "5") and column 1 holds that step's localized caption. The whole
        ' table is handed to the navigation bar in one assignment.
        ReDim sArr(4, 1)
        sArr(0, 0) = "1"
        sArr(0, 1) = GetLngStringValue(oMapLangDoc, "MAP_STEP1")
        sArr(1, 0) = "2"
        sArr(1, 1) = GetLngStringValue(oMapLangDoc, "MAP_STEP2")
        sArr(2, 0) = "3"
        sArr(2, 1) = GetLngStringValue(oMapLangDoc, "MAP_STEP3")
        sArr(3, 0) = "4"
        sArr(3, 1) = GetLngStringValue(oMapLangDoc, "MAP_STEP4")
        sArr(4, 0) = "5"
        sArr(4, 1) = GetLngStringValue(oMapLangDoc, "MAP_STEP5")
        DI5_NavBar.diprop_SetForms = sArr

        'set text for controls
        Me.lblTheme.Text = GetLngStringValue(oMapLangDoc, "MAPTHEME")
        Me.lblLegendTitle.Text = GetLngStringValue(oMapLangDoc, "LEGENDTITLE")
        ' The four break methods are appended in this order, so their indexes run 0 to 3 as
        ' listed. Items.Add does not clear the list, so running this routine twice on the same
        ' form leaves eight entries.
        Me.cboBreakMethod.Items.Add(GetLngStringValue(oMapLangDoc, "EQUALCOUNT"))
        Me.cboBreakMethod.Items.Add(GetLngStringValue(oMapLangDoc, "EQUALSIZE"))
        Me.cboBreakMethod.Items.Add(GetLngStringValue(oMapLangDoc, "CONTINUOUS"))
        Me.cboBreakMethod.Items.Add(GetLngStringValue(oMapLangDoc, "DISCONTINUOUS"))
        Me.lblBreakCount.Text = GetLngStringValue(oMapLangDoc, "NUMBEROFBREAKS")
        Me.lblMin.Text = GetLngStringValue(oMapLangDoc, "MIN")
        Me.lblMax.Text = GetLngStringValue(oMapLangDoc, "MAX")
        Me.lblPrecision.Text = GetLngStringValue(oMapLangDoc, "DECIMALPLACES")
        Me.lblBorder.Text = GetLngStringValue(oMapLangDoc, "BORDER")
        ' Both opacity labels take their text from DILanguage rather than from the map document.
        Me.lblPolyFillOpacity.Text = DILanguage.GetLanguageString("OPACITY")
        Me.lblDotOpacity.Text = DILanguage.GetLanguageString("OPACITY")
        Me.lblDotSymbol.Text = GetLngStringValue(oMapLangDoc, "STYLE")
        Me.lblDotValue.Text = GetLngStringValue(oMapLangDoc, "VALUE")
        Me.lblCustomFont.Text = GetLngStringValue(oMapLangDoc, "CUSTOMFONT")
        Me.lblCustomCharacter.Text = GetLngStringValue(oMapLangDoc, "CUSTOMCHARACTER")
        Me.lblChartData.Text = GetLngStringValue(oMapLangDoc, "CHARTDATA")
        Me.lblChartSize.Text = GetLngStringValue(oMapLangDoc, "CHARTSIZE")
        ' The chart size label and the pie size label share the CHARTSIZE key, so they always show
        ' the same text.
        Me.lblPieSize.Text = GetLngStringValue(oMapLangDoc, "CHARTSIZE")

        Me.chkLeaderLine.Text = GetLngStringValue(oMapLangDoc, "LEADERLINE")
        ' The chart options in Step 1 read all their captions from DILanguage, unlike most of the
        ' theme captions above.
        Me.lblStep1ChartDecimals.Text = DILanguage.GetLanguageString("DECIMALPLACES")
        Me.lblStep1ChartShowAxis.Text = DILanguage.GetLanguageString("SHOW_AXIS")
        Me.rdbStep1ChartMRD.Text = DILanguage.GetLanguageString("MOSTRECENT")
        Me.rdbStep1ChartTimeSeries.Text = DILanguage.GetLanguageString("TIME_SERIES")
        Me.lblStep1ChartGroupBy.Text = DILanguage.GetLanguageString("SERIES_BY")
        Me.chkStep1ChartAreas.Text = DILanguage.GetLanguageString("AREAS")
        Me.lblStep1PieAutoSize.Text = DILanguage.GetLanguageString("AUTO_SIZE")
        Me.lblChartCustomSize.Text = DILanguage.GetLanguageString("CUSTOM_SIZE")
        Me.lblChartLineThickness.Text = DILanguage.GetLanguageString("LINE_THICKNESS")
        Me.lblStep1ChartColumnGap.Text = DILanguage.GetLanguageString("SERIES_GAP")
        Me.lblStep1ChartSubgroups.Text = DILanguage.GetLanguageString("SUBGROUP")
        ' This addresses the first column by index, so the list must already have at least one
        ' column when the routine runs.
        Me.lstExcludeChartAreas.Columns(0).Text = DILanguage.GetLanguageString("AREANAME")

        Me.tbFormat.Text = GetLngStringValue(oMapLangDoc, "FORMAT")
        Me.lblTitle.Text = GetLngStringValue(oMapLangDoc, "TITLE")
        Me.lblSubTitle.Text = GetLngStringValue(oMapLangDoc, "SUBTITLE")
        Me.lblDisclaimer.Text = GetLngStringValue(oMapLangDoc, "DISCLAIMER")
        Me.lblFontName.Text = GetLngStringValue(oMapLangDoc, "FONTNAME")
        Me.lblFontStyle.Text = GetLngStringValue(oMapLangDoc, "FONTSTYLE")
        Me.lblFontSize.Text = GetLngStringValue(oMapLangDoc, "FONTSIZE")
        Me.lblFontColor.Text = GetLngStringValue(oMapLangDoc, "COLOR")
        Me.chkFootnote.Text = GetLngStringValue(oMapLangDoc, "FOOTNOTES")
        Me.chkScale.Text = GetLngStringValue(oMapLangDoc, "MAP_SCALE")
        Me.chkShowMissingLegend.Text = DILanguage.GetLanguageString("SHOW_MISSING_LEGEND")

        ' The theme task box header reuses the MAPTHEME key that lblTheme uses.
        Me.xptbsLayers.HeaderText = GetLngStringValue(oMapLangDoc, "LAYER")
        Me.xptbsInsets.HeaderText = GetLngStringValue(oMapLangDoc, "INSETS")
        Me.xptbsThemeLegend.HeaderText = GetLngStringValue(oMapLangDoc, "MAPTHEME")
        Me.xptbsFormat.HeaderText = GetLngStringValue(oMapLangDoc, "FORMAT")
        Me.xptbsIndicators.HeaderText = GetLngStringValue(oMapLangDoc, "INDICATOR") 'Map indicator task box
        ' The print task box header joins the SAVE and PRINT captions with " | ", so its text
        ' depends on two keys.
        Me.xptbsPrint.HeaderText = GetLngStringValue(oMapLangDoc, "SAVE") & " | " & GetLngStringValue(oMapLangDoc, "PRINT")
        Me.lnlPrint.Text = GetLngStringValue(oMapLangDoc, "PRINT")
        Me.lnlSave.Text = GetLngStringValue(oMapLangDoc, "SAVE")
        Me.lnlSaveAs.Text = DILanguage.GetLanguageString("SAVEAS")
        Me.xptbsWizard.HeaderText = GetLngStringValue(oMapLangDoc, "PRES_WIZARD")
        Me.lnlMoveToSidebar.Text = DILanguage.GetLanguageString("SAVE_TO_SIDEBAR")
        Me.lnlCopyToClipBoard.Text = GetLngStringValue(oMapLangDoc, "COPY_TO_CLIPBOARD")

        ' The toolbar sets its own captions through its own ApplyLanguageSettings. This form does
        ' not pass it the language document.
        Me.DI5_ToolBar1.ApplyLanguageSettings()

        ' The layer context menu items share the MOVETOP, MOVEUP, MOVEDOWN, MOVEBOTTOM and ZOOMIN
        ' keys with the layer toolbar buttons set next, so a menu item and its matching button
        ' show the same text.
        Me.mnuMoveLayer.Text = GetLngStringValue(oMapLangDoc, "MOVE")
        Me.mnuTop.Text = GetLngStringValue(oMapLangDoc, "MOVETOP")
        Me.mnuUp.Text = GetLngStringValue(oMapLangDoc, "MOVEUP")
        Me.mnuDown.Text = GetLngStringValue(oMapLangDoc, "MOVEDOWN")
        Me.mnuBottom.Text = GetLngStringValue(oMapLangDoc, "MOVEBOTTOM")
        Me.mnuDelete.Text = GetLngStringValue(oMapLangDoc, "DELETE")
        Me.mnuLabelSettings.Text = GetLngStringValue(oMapLangDoc, "EDITLABEL")
        Me.mnuCFLEdit.Text = DILanguage.GetLanguageString("EDIT")
        Me.mnuLayerSettings.Text = GetLngStringValue(oMapLangDoc, "LAYERSETTINGS")
        Me.mnuZoomToLayer.Text = GetLngStringValue(oMapLangDoc, "ZOOMIN")

        ' tbbLayerBotom is spelled as declared, so the name must stay as is here.
        Me.tbbLayerTop.ToolTipText = GetLngStringValue(oMapLangDoc, "MOVETOP")
        Me.tbbLayerUp.ToolTipText = GetLngStringValue(oMapLangDoc, "MOVEUP")
        Me.tbbLayerDown.ToolTipText = GetLngStringValue(oMapLangDoc, "MOVEDOWN")
        Me.tbbLayerBotom.ToolTipText = GetLngStringValue(oMapLangDoc, "MOVEBOTTOM")
        Me.tbbLayerZoom.ToolTipText = GetLngStringValue(oMapLangDoc, "ZOOMIN")

        ' The theme add, edit and delete tips come from DILanguage. The inset tips below use the
        ' same kinds of keys but read them from the map document.
        Me.tbAddTheme.ToolTipText = DILanguage.GetLanguageString("ADD")
        Me.tbEditTheme.ToolTipText = DILanguage.GetLanguageString("EDIT")
        Me.tbDeleteTheme.ToolTipText = DILanguage.GetLanguageString("DELETE")

        ' The four layer-adding buttons each get a tooltip from the map document. The custom
        ' feature layer key used here is the same one the tree node at index 2 uses.
        Me.tbbAddBaseLayer.ToolTipText = GetLngStringValue(oMapLangDoc, "CHANGEBASELAYER")
        Me.tbbAddLayer.ToolTipText = GetLngStringValue(oMapLangDoc, "ADDLAYER")
        Me.tbbAddBuffer.ToolTipText = GetLngStringValue(oMapLangDoc, "BUFFER")
        Me.tbbAddCFL.ToolTipText = GetLngStringValue(oMapLangDoc, "ADVMAP_CUST_FEAT_LYR")

        Me.tbtnAddInset.ToolTipText = GetLngStringValue(oMapLangDoc, "ADD")
        Me.tbtnDelInset.ToolTipText = GetLngStringValue(oMapLangDoc, "DELETE")
        Me.tbtnEditInset.ToolTipText = GetLngStringValue(oMapLangDoc, "EDIT")

        Me.lblGallery.Text = GetLngStringValue(oMapLangDoc, "GALLERYLOCATION")
        Me.lblPresentation.Text = GetLngStringValue(oMapLangDoc, "PRESENTATIONNAME")

        ' The tree nodes are captioned by position. Nodes 0 to 3 must already exist, and
        ' reordering them in the designer would put each caption on a different node.
        Me.tvLayers.Nodes(0).Text = DILanguage.GetLanguageString("ADMINISTRATIVE_BOUNDARIES")
        Me.tvLayers.Nodes(1).Text = DILanguage.GetLanguageString("FEATURELAYER")
        Me.tvLayers.Nodes(2).Text = DILanguage.GetLanguageString("ADVMAP_CUST_FEAT_LYR")
        Me.tvLayers.Nodes(3).Text = DILanguage.GetLanguageString("BUFFER")

        ' The tooltip component attaches hint text to buttons and a label that carry no caption of
        ' their own. Each call replaces any tip that control already had.
        With Me.oToolTip
            .SetToolTip(lblThemeType, GetLngStringValue(oMapLangDoc, "TYPE"))
            .SetToolTip(btnThemeNew, GetLngStringValue(oMapLangDoc, "NEW"))
            .SetToolTip(btnThemeEdit, GetLngStringValue(oMapLangDoc, "EDIT"))
            .SetToolTip(btnThemeDelete, GetLngStringValue(oMapLangDoc, "DELETE"))
            .SetToolTip(btnBreakApply, GetLngStringValue(oMapLangDoc, "APPLY"))
            .SetToolTip(btnSmooth, GetLngStringValue(oMapLangDoc, "SMOOTH"))
            .SetToolTip(btnLoadLegend, GetLngStringValue(oMapLangDoc, "LOAD"))
            .SetToolTip(btnSaveLegend, GetLngStringValue(oMapLangDoc, "SAVE"))
            .SetToolTip(btnResetLegend, GetLngStringValue(oMapLangDoc, "RESET"))
            .SetToolTip(btnChartReset, GetLngStringValue(oMapLangDoc, "RESET"))
            ' Both chart label edit buttons show the same FONT tip from DILanguage.
            .SetToolTip(btnChartAxisLabelEdit, DILanguage.GetLanguageString("FONT"))
            .SetToolTip(btnChartDataLabelEdit, DILanguage.GetLanguageString("FONT"))

            '## Font Settings
            .SetToolTip(btnFontNew, GetLngStringValue(oMapLangDoc, "NEW"))
            .SetToolTip(btnFontDelete, GetLngStringValue(oMapLangDoc, "DELETE"))
            .SetToolTip(btnFontSave, GetLngStringValue(oMapLangDoc, "SAVE"))

            '## Map Format : Button help tips
            .SetToolTip(btnFormatNew, DILanguage.GetLanguageString("NEW"))
            .SetToolTip(btnFormatEdit, DILanguage.GetLanguageString("EDIT"))
            .SetToolTip(btnFormatSaveAs, DILanguage.GetLanguageString("SAVEAS"))
            .SetToolTip(btnFormatImport, DILanguage.GetLanguageString("IMPORT"))

            .SetToolTip(btnClose, DILanguage.GetLanguageString("CLOSE"))

            '## Map Popup
            .SetToolTip(btnPopupOK, DILanguage.GetLanguageString("OK"))
            .SetToolTip(btnPopupApply, DILanguage.GetLanguageString("APPLY"))
            .SetToolTip(btnPopupCancel, DILanguage.GetLanguageString("CANCEL"))
            .SetToolTip(btnGallery, GetLngStringValue(oMapLangDoc, "BROWSE"))
        End With

        ' This drops the local reference to the language document once every lookup is done. The
        ' document is not kept on the form.
        oMapLangDoc = Nothing
    End Sub
#End Region

End Class
