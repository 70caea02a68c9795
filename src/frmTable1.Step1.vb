' Part of a multi-step table presentation wizard form. It localizes captions and tooltips from one
' language XML document, mirrors the controls for right-to-left use, loads button images and
' gradient header styling, and lays out the visible page according to miPgNumber. For step 1, it
' fills the rows, columns and available lists and the group-by combo from the field collections of
' TablePresentation. The aggregate checkbox and UpdateAggregateSettings run only after the combo
' has been bound.
Imports GaltaRio.Lib.DI_LibBAL.UtilityFunctions.Logging
Imports GaltaRio.Lib.DI_LibDALWrapper
Imports System.Resources
Imports System.Data.SqlClient
Imports GaltaRio.Lib.DI_LibSDMX
Imports System.Xml
Imports GaltaRio.Lib.DI_LibBAL.Utility
Imports GaltaRio.Lib.DI_LibBAL

Partial Public Class frmTable1
    Inherits GaltaRio.UC.DI_UCRTLControl.RTLForm


#Region "Language Settings"
    ''' <summary>
    ''' Localizes the whole form in one pass. It sets the right-to-left state on each control, then
    ''' sets tooltips, navigation captions, labels, checkbox texts and task-bar headers. All lookups
    ''' go through GetLngStringValue against the same loaded document.
    ''' </summary>
    Private Sub ApplyLanguageSettings()

        ' The document is loaded once here and shared by every lookup below. The local reference
        ' is cleared at the end of the method.
        Dim xmlLanguageDoc As XmlDocument = GetLanguageFile()

        UC.Common.CommonUtility.ApplyFont(Me)

        ' In VB, CInt(True) is -1 and CInt(False) is 0, so Math.Abs turns gbRTL into 1 or 0. These
        ' match the RightToLeft.Yes (1) and RightToLeft.No (0) values taken by the controls below
        ' that use RightToLeft instead of Mirrored.
        Dim iRtlBool As Integer = Math.Abs(CInt(gbRTL))

        ' Extra localization for step 5 runs only when that page is current. It runs before any of
        ' the mirroring and text settings below.
        If Me.miPgNumber = 5 Then
            ApplyLanguageSettingsOfStep5()
        End If

        ' Panels, splitters and most list views take the Boolean gbRTL through Mirrored. Controls
        ' further down take the 0/1 integer through RightToLeft.
        pnlStep1.Mirrored = gbRTL
        pnlStep2.Mirrored = gbRTL
        pnlStep3.Mirrored = gbRTL
        pnlStep4.Mirrored = gbRTL
        pnlStep6.Mirrored = gbRTL
        pnlStep7.Mirrored = gbRTL
        pnlSmooth.Mirrored = gbRTL
        pnlApplyColor.Mirrored = gbRTL
        pnlTitleSubtitle.Mirrored = gbRTL

        pnlLegendMain.Mirrored = gbRTL
        pnlPrint.Mirrored = gbRTL
        pnlLegendMain.Mirrored = gbRTL
        pnlLegendBottom.Mirrored = gbRTL
        pnlThemeLegends.Mirrored = gbRTL
        pnlRange.Mirrored = gbRTL
        pnlFromat.Mirrored = gbRTL

        pnlPreview.Mirrored = gbRTL
        pnlExcel.Mirrored = gbRTL
        pnlLegendTop.Mirrored = gbRTL
        Splitter1.Mirrored = gbRTL
        spltAvlCol.Mirrored = gbRTL
        spltClassi.Mirrored = gbRTL
        spltRowPreview.Mirrored = gbRTL
        spltTopBottom.Mirrored = gbRTL
        sptTemplateLst.Mirrored = gbRTL
        RtlSplitter1.Mirrored = gbRTL

        lstAvl.Mirrored = gbRTL
        lstClassi.Mirrored = gbRTL
        lstColumns.Mirrored = gbRTL
        lstColVal.Mirrored = gbRTL
        lstRows.Mirrored = gbRTL
        ListView3.Mirrored = gbRTL
        ListView5.Mirrored = gbRTL
        ' These two lists and the controls that follow are switched through RightToLeft with the
        ' 0/1 value, not through Mirrored.
        lstFiles.RightToLeft = iRtlBool
        lstTemplate.RightToLeft = iRtlBool
        lstRowsSortSel.Mirrored = gbRTL
        lstRowsSortAvl.Mirrored = gbRTL
        lvwSort.Mirrored = gbRTL
        chkThemeApplyColor.RightToLeft = iRtlBool
        lvwSort.RightToLeft = iRtlBool
        lnlPrint.RightToLeft = iRtlBool
        lnlSave.RightToLeft = iRtlBool
        lnlSaveAs.RightToLeft = iRtlBool
        lnlSaveToSidebar.RightToLeft = iRtlBool
        xptbsFormat.RightToLeft = iRtlBool
        xptbsPrint.RightToLeft = iRtlBool
        xptbsRowsColumns.RightToLeft = iRtlBool
        xptbsSort.RightToLeft = iRtlBool
        xptbsThemeLegend.RightToLeft = iRtlBool
        xptbsWizard.RightToLeft = iRtlBool

        nudBreaks.RightToLeft = iRtlBool
        nudDecimal.RightToLeft = iRtlBool
        nudColumnWidth.RightToLeft = iRtlBool
        nudRowHeight.RightToLeft = iRtlBool
        nudDecimalPoints.RightToLeft = iRtlBool

        txtFileName.RightToLeft = iRtlBool
        txtGalleryLocation.RightToLeft = iRtlBool
        txtMaximum.RightToLeft = iRtlBool
        txtMinimum.RightToLeft = iRtlBool
        txtSubtitle.RightToLeft = iRtlBool
        txtTitle.RightToLeft = iRtlBool

        cmbBreaks.RightToLeft = iRtlBool
        cmbHighGood.RightToLeft = iRtlBool
        cmbIndicator.RightToLeft = iRtlBool
        cmbRowsList.RightToLeft = iRtlBool
        cmbTemplate.RightToLeft = iRtlBool

        cmbClassificationLevel.RightToLeft = iRtlBool

        chkh.RightToLeft = iRtlBool

        chkAggrFunc.RightToLeft = iRtlBool
        chkColArrang.RightToLeft = iRtlBool
        chkICArrang.RightToLeft = iRtlBool
        chkBorderLines.RightToLeft = iRtlBool
        chkThemeApplyColor.RightToLeft = iRtlBool
        chkNotesInline.RightToLeft = iRtlBool
        chkFootnotesInLine.RightToLeft = iRtlBool
        chkApplyColor.RightToLeft = iRtlBool
        chkFootnotes.RightToLeft = iRtlBool
        chkNotes.RightToLeft = iRtlBool
        chkDenominator.RightToLeft = iRtlBool
        chkMin.RightToLeft = iRtlBool
        chkAverage.RightToLeft = iRtlBool
        chkCount.RightToLeft = iRtlBool
        chkSum.RightToLeft = iRtlBool
        chkMax.RightToLeft = iRtlBool
        chkAlternateColor.RightToLeft = iRtlBool
        chkFormatDataValue.RightToLeft = iRtlBool
        chkRowBackColor.RightToLeft = iRtlBool
        chkShowRowHeader.RightToLeft = iRtlBool
        chkWordWrap.RightToLeft = iRtlBool
        chkDataValueBackColor.RightToLeft = iRtlBool
        chkDecimalPoint.RightToLeft = iRtlBool
        chkLegendRange.RightToLeft = iRtlBool
        chkLegendLabel.RightToLeft = iRtlBool
        chkAggregateAreabyParent.RightToLeft = iRtlBool
        btnSmooth.RightToLeft = iRtlBool
        btnOk.RightToLeft = iRtlBool
        btnClose.RightToLeft = iRtlBool
        btnApply.RightToLeft = iRtlBool
        btnCancel.RightToLeft = iRtlBool
        picThemeEdit.RightToLeft = iRtlBool

        ' One ToolTip instance carries the hints for all buttons and picture boxes. Keys such as
        ' MOVEUP, MOVEDOWN and REMOVEALL are reused across the steps, so buttons with the same
        ' role show the same text. Setting a tooltip again on the same control replaces the
        ' earlier text.
        Dim oToolTip As New ToolTip
        With oToolTip
            .SetToolTip(btnStep1MoveToRows, GetLngStringValue(xmlLanguageDoc, "ROWS"))
            .SetToolTip(btnStep1MoveToColumn, GetLngStringValue(xmlLanguageDoc, "COLUMNS"))
            .SetToolTip(btnColSortDown, GetLngStringValue(xmlLanguageDoc, "MOVEDOWN"))
            .SetToolTip(btnColSortUp, GetLngStringValue(xmlLanguageDoc, "MOVEUP"))
            .SetToolTip(btnColRemove, GetLngStringValue(xmlLanguageDoc, "REMOVEHIGHLIGHTED"))
            .SetToolTip(btnColRemoveAll, GetLngStringValue(xmlLanguageDoc, "REMOVEALL"))
            .SetToolTip(btnRowSortDown, GetLngStringValue(xmlLanguageDoc, "MOVEDOWN"))
            .SetToolTip(btnRowSortUp, GetLngStringValue(xmlLanguageDoc, "MOVEUP"))
            .SetToolTip(btnRowRemove, GetLngStringValue(xmlLanguageDoc, "REMOVEHIGHLIGHTED"))
            .SetToolTip(btnRowRemoveAll, GetLngStringValue(xmlLanguageDoc, "REMOVEALL"))
            .SetToolTip(btnApplyRangeSettings, GetLngStringValue(xmlLanguageDoc, "APPLY"))
            .SetToolTip(btnBrowse, GetLngStringValue(xmlLanguageDoc, "BROWSE"))
            .SetToolTip(btncoldown, GetLngStringValue(xmlLanguageDoc, "MOVEDOWN"))
            .SetToolTip(btnColUp, GetLngStringValue(xmlLanguageDoc, "MOVEUP"))
            .SetToolTip(btnRowRemove, GetLngStringValue(xmlLanguageDoc, "REMOVEHIGHLIGHTED"))
            .SetToolTip(btnRowRemoveAll, GetLngStringValue(xmlLanguageDoc, "REMOVEALL"))
            .SetToolTip(btnRowSortDown, GetLngStringValue(xmlLanguageDoc, "MOVEDOWN"))
            .SetToolTip(btnRowSortUp, GetLngStringValue(xmlLanguageDoc, "MOVEUP"))
            .SetToolTip(btnsort, GetLngStringValue(xmlLanguageDoc, "SORT"))
            .SetToolTip(btnTemplateNew, GetLngStringValue(xmlLanguageDoc, "NEW"))
            .SetToolTip(btnTemplateDelete, GetLngStringValue(xmlLanguageDoc, "DELETE"))
            .SetToolTip(btnTemplateSave, GetLngStringValue(xmlLanguageDoc, "SAVE"))
            .SetToolTip(btnRowsSortSelMoveDown, GetLngStringValue(xmlLanguageDoc, "MOVEDOWN"))
            .SetToolTip(btnRowsSortSelMoveUp, GetLngStringValue(xmlLanguageDoc, "MOVEUP"))
            .SetToolTip(btnRowSortSel, GetLngStringValue(xmlLanguageDoc, "SELECTHIGHLIGHTED"))
            .SetToolTip(btnRowSortSelAll, GetLngStringValue(xmlLanguageDoc, "SELECTALL"))
            .SetToolTip(btnRowSortRemove, GetLngStringValue(xmlLanguageDoc, "REMOVEHIGHLIGHTED"))
            .SetToolTip(btnRowSortRemoveAll, GetLngStringValue(xmlLanguageDoc, "REMOVEALL"))
            .SetToolTip(picThemeEdit, GetLngStringValue(xmlLanguageDoc, "THEME_EDIT"))
            .SetToolTip(btnSortUp, GetLngStringValue(xmlLanguageDoc, "MOVEUP"))
            .SetToolTip(btnSortDown, GetLngStringValue(xmlLanguageDoc, "MOVEDOWN"))
            .SetToolTip(picFormatNew, GetLngStringValue(xmlLanguageDoc, "NEW"))
            .SetToolTip(picFormatEdit, GetLngStringValue(xmlLanguageDoc, "EDIT"))
            .SetToolTip(picFormatSaveAs, GetLngStringValue(xmlLanguageDoc, "SAVEAS"))
            .SetToolTip(picFormatImport, GetLngStringValue(xmlLanguageDoc, "IMPORT"))
            'Ok, Apply and other buttons
            .SetToolTip(btnOk, GetLngStringValue(xmlLanguageDoc, "OK"))
            .SetToolTip(btnCancel, GetLngStringValue(xmlLanguageDoc, "CANCEL"))
            .SetToolTip(btnApply, GetLngStringValue(xmlLanguageDoc, "APPLY"))
            .SetToolTip(btnClose, GetLngStringValue(xmlLanguageDoc, "CLOSE"))
            .SetToolTip(btnSmooth, GetLngStringValue(xmlLanguageDoc, "SMOOTH"))

        End With
        oToolTip = Nothing

        ' The wizard navigation bar takes its four button captions as properties, not through
        ' tooltips.
        NvBar.diprop_CancelText = GetLngStringValue(xmlLanguageDoc, "CANCEL")
        NvBar.diprop_NextText = GetLngStringValue(xmlLanguageDoc, "NEXT")
        NvBar.diprop_BackText = GetLngStringValue(xmlLanguageDoc, "BACK")
        NvBar.diprop_FinishText = GetLngStringValue(xmlLanguageDoc, "FINISH")

        ' The list header labels are localized through SetLabelPanel by passing a language key,
        ' unlike the direct Text assignments further down.
        SetLabelPanel(lblAvlHeader, "AVAILABLE", "")
        SetLabelPanel(lblColsHeader, "COLUMNS", "")
        SetLabelPanel(lblRowsHeader, "ROWS", "")
        SetLabelPanel(lblAggreHeader, "AGGREGATE", "")

        '------------------------------Language setting for Step 2-------------------------
        lblDecimal.Text = GetLngStringValue(xmlLanguageDoc, "DECIMALPLACES")
        lblGalleryLocation.Text = GetLngStringValue(xmlLanguageDoc, "GALLERYLOCATION")
        lblHighGood.Text = GetLngStringValue(xmlLanguageDoc, "HIGHISGOOD")
        lblIndicator.Text = GetLngStringValue(xmlLanguageDoc, "INDICATOR")
        lblMaximum.Text = GetLngStringValue(xmlLanguageDoc, "MAX")
        lblMinimum.Text = GetLngStringValue(xmlLanguageDoc, "MIN")
        lblNumBreaks.Text = GetLngStringValue(xmlLanguageDoc, "NUMBEROFBREAKS")
        lblPresentationName.Text = GetLngStringValue(xmlLanguageDoc, "PRESENTATIONNAME")
        lblRows.Text = GetLngStringValue(xmlLanguageDoc, "GROUPDATA")
        lblSortBy.Text = GetLngStringValue(xmlLanguageDoc, "SORTBY")
        lblBorderLine.Text = GetLngStringValue(xmlLanguageDoc, "SHOWBORDERLINES")
        lblDecimalPoints.Text = GetLngStringValue(xmlLanguageDoc, "DECIMAL_POINTS")


        '-----------Label Changes For Step-5 ---------------
        chkAggrFunc.Text = GetLngStringValue(xmlLanguageDoc, "AGGREGATE")
        chkApplyColor.Text = GetLngStringValue(xmlLanguageDoc, "APPLYCOLOR")
        chkColArrang.Text = GetLngStringValue(xmlLanguageDoc, "COLUMN_ARRANGEMENT")
        chkDenominator.Text = GetLngStringValue(xmlLanguageDoc, "DENOMINATOR")
        chkFootnotes.Text = GetLngStringValue(xmlLanguageDoc, "NOTES_NOTES")
        chkICArrang.Text = GetLngStringValue(xmlLanguageDoc, "CLASSIFICATION_ARRANGEMENT")
        chkh.Text = GetLngStringValue(xmlLanguageDoc, "TITLE")
        chkSum.Text = GetLngStringValue(xmlLanguageDoc, "SUM")
        chkCount.Text = GetLngStringValue(xmlLanguageDoc, "COUNT")
        chkAverage.Text = GetLngStringValue(xmlLanguageDoc, "AVG")
        chkMin.Text = GetLngStringValue(xmlLanguageDoc, "MIN")
        chkMax.Text = GetLngStringValue(xmlLanguageDoc, "MAX")
        chkAggregateAreabyParent.Text = GetLngStringValue(xmlLanguageDoc, "AGGREGATE_AREA_BY_PARENT_ID")
        chkLegendLabel.Text = GetLngStringValue(xmlLanguageDoc, "CAPTION")
        chkLegendRange.Text = GetLngStringValue(xmlLanguageDoc, "RANGE")


        '----------------------------------------------
        SetLabelPanel(lblRowSortAvlHeader, "AVAILABLE", "")
        SetLabelPanel(lblRowSortSelHeader, "SELECTED", "")

        '----------------------------------------------------------------
        xptbsWizard.HeaderText = GetLngStringValue(xmlLanguageDoc, "PRES_WIZARD")
        xptbsThemeLegend.HeaderText = GetLngStringValue(xmlLanguageDoc, "THEME")
        xptbsSort.HeaderText = GetLngStringValue(xmlLanguageDoc, "SORT")
        xptbsRowsColumns.HeaderText = GetLngStringValue(xmlLanguageDoc, "ROWS_COLUMNS")
        xptbsFormat.HeaderText = GetLngStringValue(xmlLanguageDoc, "FORMAT")
        ' The print task header joins two localized strings with " | ". For example, if SAVE and
        ' PRINT resolve to "Save" and "Print", the header reads "Save | Print".
        xptbsPrint.HeaderText = GetLngStringValue(xmlLanguageDoc, "SAVE") + " | " + GetLngStringValue(xmlLanguageDoc, "PRINT")
        '----------------------------------------------------------------
        chkThemeApplyColor.Text = GetLngStringValue(xmlLanguageDoc, "APPLYCOLOR")

        lnlPrint.Text = GetLngStringValue(xmlLanguageDoc, "PRINT")
        lnlSave.Text = GetLngStringValue(xmlLanguageDoc, "SAVE")
        lnlSaveAs.Text = GetLngStringValue(xmlLanguageDoc, "SAVEAS")
        lnlSaveToSidebar.Text = GetLngStringValue(xmlLanguageDoc, "SAVE_TO_SIDEBAR")
        lnlSaveReportLayout.Text = GetLngStringValue(xmlLanguageDoc, "SAVE_REPORT_LAYOUT")
        lnlCopyToClipBoard.Text = GetLngStringValue(xmlLanguageDoc, "COPY_TO_CLIPBOARD")

        ' The toolbar control localizes itself. It is called last, before the language document
        ' reference is dropped.
        DI5_ToolBar1.ApplyLanguageSettings()
        xmlLanguageDoc = Nothing
    End Sub
#End Region

#Region "Load Images"

    ''' <summary>
    ''' Images come from two sources. Clear and select icons are loaded from files in
    ''' gsFldrCommonImages, and arrow icons come from the main form's 16x16 image list. Index 11 is
    ''' assigned to every up button and index 12 to every down button.
    ''' </summary>
    Private Sub LoadImages()

        ' Image.FromFile throws if the file is missing. Each call returns a separate Image, so the
        ' same file loaded twice gives two independent objects.
        btnColRemove.Image = Image.FromFile(gsFldrCommonImages & "clear_highlighted.png")
        btnColRemoveAll.Image = Image.FromFile(gsFldrCommonImages & "clear_all.png")


        ' These images are shared objects from another form's image list, not per-button copies.
        btnColSortUp.Image = goFrmMain.imgLst_16x16.Images(11)
        btnColSortDown.Image = goFrmMain.imgLst_16x16.Images(12)



        btnRowRemove.Image = Image.FromFile(gsFldrCommonImages & "clear_highlighted.png")
        btnRowRemoveAll.Image = Image.FromFile(gsFldrCommonImages & "clear_all.png")
        btnRowSortUp.Image = goFrmMain.imgLst_16x16.Images(11)
        btnRowSortDown.Image = goFrmMain.imgLst_16x16.Images(12)

        btnsort.Image = goFrmMain.imgLst_16x16.Images(11)
        btncoldown.Image = goFrmMain.imgLst_16x16.Images(12)
        btnColUp.Image = goFrmMain.imgLst_16x16.Images(11)


        btnRowSortRemove.Image = Image.FromFile(gsFldrCommonImages & "clear_highlighted.png")
        btnRowSortRemoveAll.Image = Image.FromFile(gsFldrCommonImages & "clear_all.png")
        btnRowSortSel.Image = Image.FromFile(gsFldrCommonImages & "select_highlighted.png")
        btnRowSortSelAll.Image = Image.FromFile(gsFldrCommonImages & "select_all.png")


        btnRowsSortSelMoveDown.Image = goFrmMain.imgLst_16x16.Images(12)
        btnRowsSortSelMoveUp.Image = goFrmMain.imgLst_16x16.Images(11)

        btnSortDown.Image = goFrmMain.imgLst_16x16.Images(12)
        btnSortUp.Image = goFrmMain.imgLst_16x16.Images(11)


        ' Under right-to-left, only the file-loaded images are turned 180 degrees. Each of them is
        ' a separate Image from its own FromFile call, so rotating one leaves the other buttons
        ' untouched. The arrow images from the shared image list are not rotated.
        If gbRTL Then
            btnColRemove.Image.RotateFlip(RotateFlipType.Rotate180FlipNone)
            btnColRemoveAll.Image.RotateFlip(RotateFlipType.Rotate180FlipNone)
            btnRowRemove.Image.RotateFlip(RotateFlipType.Rotate180FlipNone)
            btnRowRemoveAll.Image.RotateFlip(RotateFlipType.Rotate180FlipNone)
            btnRowSortRemove.Image.RotateFlip(RotateFlipType.Rotate180FlipNone)
            btnRowSortRemoveAll.Image.RotateFlip(RotateFlipType.Rotate180FlipNone)
            btnRowSortSel.Image.RotateFlip(RotateFlipType.Rotate180FlipNone)
            btnRowSortSelAll.Image.RotateFlip(RotateFlipType.Rotate180FlipNone)
        End If
    End Sub

#End Region
#Region " Screen Settings "
    ''' <summary>
    ''' Sets up the splitters, then styles each list header area. Every header uses the same trio: a
    ''' panel with the BACKGROUND gradient and two panels for BOTTOM_LINE1 and BOTTOM_LINE2.
    ''' </summary>
    Private Sub ScreenSettings()
        SetSplitters(Me)

        SetControlGradientEffect(pnlS1AvlTop, GRAD_EffectFor.BACKGROUND, Nothing)
        SetControlGradientEffect(pnlAvlGrad1, GRAD_EffectFor.BOTTOM_LINE1, Nothing)
        SetControlGradientEffect(pnlAvlGrad2, GRAD_EffectFor.BOTTOM_LINE2, Nothing)

        SetControlGradientEffect(pnlS1ColsTop, GRAD_EffectFor.BACKGROUND, Nothing)
        SetControlGradientEffect(pnlS1ColsGrad1, GRAD_EffectFor.BOTTOM_LINE1, Nothing)
        SetControlGradientEffect(pnlS1ColsGrad2, GRAD_EffectFor.BOTTOM_LINE2, Nothing)

        SetControlGradientEffect(pnlS1RowsTop, GRAD_EffectFor.BACKGROUND, Nothing)
        SetControlGradientEffect(pnlS1RowsGrad1, GRAD_EffectFor.BOTTOM_LINE1, Nothing)
        SetControlGradientEffect(pnlS1RowsGrad2, GRAD_EffectFor.BOTTOM_LINE2, Nothing)

        SetControlGradientEffect(pnlS1PreviewTop, GRAD_EffectFor.BACKGROUND, Nothing)
        SetControlGradientEffect(pnlS1PrviewGrad1, GRAD_EffectFor.BOTTOM_LINE1, Nothing)
        SetControlGradientEffect(pnlS1PreviewGrad2, GRAD_EffectFor.BOTTOM_LINE2, Nothing)

        SetControlGradientEffect(pnlRSAvlTop, GRAD_EffectFor.BACKGROUND, Nothing)
        SetControlGradientEffect(pnlRowSortAvlGrad1, GRAD_EffectFor.BOTTOM_LINE1, Nothing)
        SetControlGradientEffect(pnlRowSortAvlGrad2, GRAD_EffectFor.BOTTOM_LINE2, Nothing)

        SetControlGradientEffect(pnlRSSelTop, GRAD_EffectFor.BACKGROUND, Nothing)
        SetControlGradientEffect(pnlRowSortSelGrad1, GRAD_EffectFor.BOTTOM_LINE1, Nothing)
        SetControlGradientEffect(pnlRowSortSelGrad2, GRAD_EffectFor.BOTTOM_LINE2, Nothing)

        SetControlGradientEffect(pnlS4Top, GRAD_EffectFor.BACKGROUND, Nothing)
        SetControlGradientEffect(pnlSortGrad1, GRAD_EffectFor.BOTTOM_LINE1, Nothing)
        SetControlGradientEffect(pnlSortGrad2, GRAD_EffectFor.BOTTOM_LINE2, Nothing)

    End Sub
#End Region


#Region " Disply First Page "

    ''' <summary>
    ''' Subroutine to format the visible controls for the page displayed
    ''' </summary>
    Private Sub PageFormatting()

        ' The smooth button is hidden before the page switch. Only page 2, with AddColor set on
        ' the presentation, shows it again, so it stays hidden on every other page.
        btnSmooth.Visible = False
        ' Each case resizes only the controls of the page being shown. Pages 5 and 6 change
        ' nothing here apart from hiding the smooth button above.
        Select Case miPgNumber


            Case 1

                pnlNavigation.Height = NvBar.Height
                ' The step 1 panel is split into equal halves. For example, a height of 400 gives
                ' 200 to each part. The Double result is converted to Integer with banker's
                ' rounding, so a height of 401 gives 200.5, which becomes 200.
                pnlS1AvlCol.Height = pnlStep1.Height * 0.5
                pnlS1RowPrvw.Height = pnlStep1.Height * 0.5
                ' The available and rows lists each take half the width of the parent panel, for
                ' example 150 each when the width is 300.
                pnlAvl.Width = pnlS1AvlCol.Width * 0.5
                pnlRows.Width = pnlS1AvlCol.Width * 0.5
                ' Runs after the panels above have been resized.
                FormatListView()

            Case 2
                If TablePresentation.AddColor = True Then
                    btnSmooth.Visible = True
                End If

            Case 3

                ' The classification list takes half of its container. Its single visible column
                ' gets 90% of that width, for example 270 when the list is 300 wide.
                lstClassi.Width = pnlICLists.Width * 0.5
                ' The guard stops Columns(0) from throwing when the list has no columns yet.
                If lstClassi.Columns.Count > 0 Then
                    lstClassi.Columns(0).Width = lstClassi.Width * 0.9
                End If
                If lstColVal.Columns.Count > 0 Then
                    ' The value list's columns share 95% of its width equally. For example, a
                    ' width of 400 with 4 columns gives 400 * 0.2375 = 95 per column, 380 in
                    ' total.
                    For i As Integer = 0 To lstColVal.Columns.Count - 1
                        lstColVal.Columns(i).Width = lstColVal.Width * (0.95 / lstColVal.Columns.Count)
                    Next
                End If
                ' The level combo is aligned with the left edge of the classification tree.
                cmbClassificationLevel.Left = trvIC.Left

            Case 4

                ' The available and selected sort panels each take half of the step 4 panel's
                ' width.
                pnlRowSortAvl.Width = pnlStep4.Width * 0.5
                pnlRowSortSel.Width = pnlStep4.Width * 0.5

            Case 5

            Case 6

                If _DbUserPreference.General.ShowExcel Then
                End If

            Case 7

                ' Page 7 stacks the gallery label, the gallery path box, the name label, the file
                ' name box and the file list from top to bottom. Each sits at x = 15 with a
                ' 6-pixel gap below the previous control. For example, a label at top 10 with
                ' height 13 puts the text box at 29.
                lblGalleryLocation.Left = 15
                lblGalleryLocation.Top = 10
                txtGalleryLocation.Left = 15
                txtGalleryLocation.Top = lblGalleryLocation.Top + lblGalleryLocation.Height + 6
                ' The path box is 50 narrower than pnlStep4, leaving room for the Browse button
                ' placed 3 pixels to its right. For example, a width of 500 gives a 450-wide box,
                ' and the button's left becomes 15 + 450 + 3 = 468.
                txtGalleryLocation.Width = pnlStep4.Width - 50

                btnBrowse.Top = txtGalleryLocation.Top
                btnBrowse.Left = txtGalleryLocation.Left + txtGalleryLocation.Width + 3

                lblPresentationName.Left = 15
                lblPresentationName.Top = txtGalleryLocation.Top + txtGalleryLocation.Height + 6

                txtFileName.Left = 15
                txtFileName.Top = lblPresentationName.Top + lblPresentationName.Height + 6
                ' The file name box and the file list use the same width, 25 less than pnlStep4.
                txtFileName.Width = pnlStep4.Width - 25

                lstFiles.Left = 15
                lstFiles.Top = txtFileName.Top + txtFileName.Height + 6
                lstFiles.Width = pnlStep4.Width - 25

        End Select

    End Sub

#End Region '------ End of Display First Page ---------------------------------------------
#Region "Initiate Step 1"
    ''' <summary>
    ''' Loads step 1 from TablePresentation. The three field lists and the group-by combo are filled
    ''' first. The aggregate checkbox and UpdateAggregateSettings come after, so they work with the
    ''' combo already bound and its selection restored.
    ''' </summary>
    Private Sub IntiateStep1()
        Call FillRowsList()
        Call FillColumnsList()
        Call FillAvailableList()
        Call FillGroubyByList()
        chkAggrFunc.Checked = TablePresentation.AggregateOn
        UpdateAggregateSettings()

    End Sub
    ''' <summary>
    ''' ListView.Clear removes columns as well as items, so each call starts from an empty list.
    ''' Because the list starts empty, Items(i) is always the item just added for field i. Its Tag
    ''' stores the FieldID so a selected item can be traced back to its field.
    ''' </summary>
    Private Sub FillRowsList()
        lstRows.Clear()
        ' With zero rows the loop does not run and the list stays empty.
        For i As Integer = 0 To TablePresentation.Fields.Rows.Count - 1
            lstRows.Items.Add(TablePresentation.Fields.Rows(i).Caption)
            lstRows.Items(i).Tag = TablePresentation.Fields.Rows(i).FieldID
        Next
    End Sub
    ''' <summary>
    ''' Same pattern as the rows list: clear, then add each column field's caption with its FieldID
    ''' in the Tag. Item order matches Fields.Columns.
    ''' </summary>
    Private Sub FillColumnsList()
        lstColumns.Clear()
        For i As Integer = 0 To TablePresentation.Fields.Columns.Count - 1
            lstColumns.Items.Add(TablePresentation.Fields.Columns(i).Caption)
            lstColumns.Items(i).Tag = TablePresentation.Fields.Columns(i).FieldID

        Next
    End Sub
    ''' <summary>
    ''' Same pattern for fields not yet placed in rows or columns. Item index i corresponds to
    ''' Fields.Available(i).
    ''' </summary>
    Private Sub FillAvailableList()
        lstAvl.Clear()
        For i As Integer = 0 To TablePresentation.Fields.Available.Count - 1
            lstAvl.Items.Add(TablePresentation.Fields.Available(i).Caption)
            lstAvl.Items(i).Tag = TablePresentation.Fields.Available(i).FieldID

        Next
    End Sub
    ''' <summary>
    ''' Binds the group-by combo to AggregatesFields, showing FIELDCAPTION and using FIELDID as the
    ''' value. The current AggregateFieldID is read before binding.
    ''' </summary>
    Private Sub FillGroubyByList()
        Dim sGroupByVal As String = TablePresentation.AggregateFieldID
        ' ValueMember and DisplayMember are set before DataSource, so the binding uses these
        ' member names from the start. Both names must exist on the items of AggregatesFields.
        cmbRowsList.ValueMember = "FIELDID"
        cmbRowsList.DisplayMember = "FIELDCAPTION"
        cmbRowsList.DataSource = TablePresentation.AggregatesFields
        ' Writing the saved id back means the property holds its value from entry even if
        ' assigning DataSource changed the selection, and anything reacting to that changed the
        ' property.
        TablePresentation.AggregateFieldID = sGroupByVal
        ' Selects the entry whose FIELDID equals the saved id, so the combo shows the group-by
        ' field the presentation already had.
        cmbRowsList.SelectedValue = sGroupByVal
    End Sub
#End Region

End Class
