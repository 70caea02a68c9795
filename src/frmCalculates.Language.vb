' The partial form class puts language strings onto a multi-step calculation wizard and switches
' which step panel is visible. ApplyLanguageSettings reads one language XML document and fills the
' shared string holders msClassification and msLangugeString. It also sets the navigation bar
' captions and step list, and the labels and tooltips of the controls that belong to the current
' meWizardType. SetPanels then builds the window title from those stored strings and brings
' forward the panel for the current type and step. On one step per type it fills a summary log,
' and on the step after that it fills the data-entry sheet; it also sets the Back, Next and Finish
' buttons. ApplyLanguageSettings has to run before SetPanels, and meWizardType and
' miWizardTotalStep must already be set for both.
Option Strict Off
Option Explicit On
Imports GaltaRio.Lib.DI_LibBAL.UI.Calculates

Partial Public Class frmCalculates
    Inherits UC.DI_UCRTLControl.RTLForm

#Region " Windows Form Designer generated code "

#End Region

    ' Calculates Object

    Private Sub ApplyLanguageSettings()

        ' The font is applied to the whole form before any caption below is assigned.
        UC.Common.CommonUtility.ApplyFont(Me)

        ' The language document is loaded once and reused for every lookup in this method, instead
        ' of reloading it for each key.
        Dim xmlLanguageFile As Xml.XmlDocument
        xmlLanguageFile = [Global].GetLanguageFile
        ' Positions 0 to 6 are fixed by this code, so msClassification must already hold at least
        ' seven elements or these assignments throw.
        msClassification(0) = [Global].GetLngStringValue(xmlLanguageFile, "SECTOR")
        msClassification(1) = [Global].GetLngStringValue(xmlLanguageFile, "GOAL")
        msClassification(2) = [Global].GetLngStringValue(xmlLanguageFile, "CF")
        msClassification(3) = [Global].GetLngStringValue(xmlLanguageFile, "THEME")
        msClassification(4) = [Global].GetLngStringValue(xmlLanguageFile, "SOURCE")
        msClassification(5) = [Global].GetLngStringValue(xmlLanguageFile, "INSTITUTION")
        msClassification(6) = [Global].GetLngStringValue(xmlLanguageFile, "CONVENTION")
        msLangugeString.AREAID = [Global].GetLngStringValue(xmlLanguageFile, "AREAID")
        msLangugeString.AREANAME = [Global].GetLngStringValue(xmlLanguageFile, "AREANAME")
        msLangugeString.INDICATOR = [Global].GetLngStringValue(xmlLanguageFile, "INDICATOR")
        msLangugeString.SUBGROUP = [Global].GetLngStringValue(xmlLanguageFile, "SUBGROUP")
        msLangugeString.UNIT = [Global].GetLngStringValue(xmlLanguageFile, "UNIT")
        msLangugeString.TIME = [Global].GetLngStringValue(xmlLanguageFile, "TIME")
        ' The SOURCE field is filled from the "SOURCECOMMON" key. The plain "SOURCE" key has
        ' already gone into msClassification(4).
        msLangugeString.SOURCE = [Global].GetLngStringValue(xmlLanguageFile, "SOURCECOMMON")
        msLangugeString.DATAVALUE = [Global].GetLngStringValue(xmlLanguageFile, "DATAVALUE")
        msLangugeString.DECIMALPLACES = [Global].GetLngStringValue(xmlLanguageFile, "DECIMALPLACES")
        msLangugeString.TOTAL = [Global].GetLngStringValue(xmlLanguageFile, "TOTAL")
        msLangugeString.PERCENT = [Global].GetLngStringValue(xmlLanguageFile, "PERCENT")
        msLangugeString.INDEX = [Global].GetLngStringValue(xmlLanguageFile, "INDEX")
        msLangugeString.NUMERATOR = [Global].GetLngStringValue(xmlLanguageFile, "NUMERATOR")
        msLangugeString.DENOMINATOR = [Global].GetLngStringValue(xmlLanguageFile, "DENOMINATOR")
        msLangugeString.FOOTNOTES = [Global].GetLngStringValue(xmlLanguageFile, "FOOTNOTES")
        msLangugeString.sMODULE = [Global].GetLngStringValue(xmlLanguageFile, "MODULE")
        msLangugeString.DATE_TIME = [Global].GetLngStringValue(xmlLanguageFile, "DATE_TIME")
        msLangugeString.LOG_FILE_NAME = [Global].GetLngStringValue(xmlLanguageFile, "LOG_FILE_NAME")
        msLangugeString.TARGET = [Global].GetLngStringValue(xmlLanguageFile, "TARGET")
        msLangugeString.ELEMENT = [Global].GetLngStringValue(xmlLanguageFile, "ELEMENT")
        msLangugeString.SCALE_MIN = [Global].GetLngStringValue(xmlLanguageFile, "SCALE_MIN")
        msLangugeString.SCALE_MAX = [Global].GetLngStringValue(xmlLanguageFile, "SCALE_MAX")
        msLangugeString.PERCENT_WEIGHT = [Global].GetLngStringValue(xmlLanguageFile, "PERCENT_WEIGHT")
        msLangugeString.HIGHISGOOD = [Global].GetLngStringValue(xmlLanguageFile, "HIGHISGOOD")
        msLangugeString.CONVERSION_FACTOR = [Global].GetLngStringValue(xmlLanguageFile, "CONVERSION_FACTOR")
        msLangugeString.GALTARIO_DATA_ENTRY_SPREADSHEET = [Global].GetLngStringValue(xmlLanguageFile, "GALTARIO_DATA_ENTRY_SPREADSHEET")
        msLangugeString.SUMMARY = [Global].GetLngStringValue(xmlLanguageFile, "SUMMARY")
        ' LOG is read from the "DATABASE_LOG" key rather than a key named LOG.
        msLangugeString.LOG = [Global].GetLngStringValue(xmlLanguageFile, "DATABASE_LOG")
        ' Only SUMMARY and LOG are capped. A translation longer than 31 characters keeps its first
        ' 31, so a 40-character text loses its last 9, and shorter texts are left alone.
        If msLangugeString.SUMMARY.Length > 31 Then
            msLangugeString.SUMMARY = msLangugeString.SUMMARY.Substring(0, 31)
        End If
        If msLangugeString.LOG.Length > 31 Then
            msLangugeString.LOG = msLangugeString.LOG.Substring(0, 31)
        End If
        msLangugeString.DATA = [Global].GetLngStringValue(xmlLanguageFile, "DATA")
        msLangugeString.IC_CLASS = [Global].GetLngStringValue(xmlLanguageFile, "CLASS")
        ' STEP_ and OF_ are stored here because SetPanels joins them into the window title.
        msLangugeString.STEP_ = [Global].GetLngStringValue(xmlLanguageFile, "STEP")
        msLangugeString.OF_ = [Global].GetLngStringValue(xmlLanguageFile, "OF")
        ' The navigation bar captions are set here, independent of the wizard type.
        DI5_NavBar.diprop_CancelText = [Global].GetLngStringValue(xmlLanguageFile, "CANCEL")
        DI5_NavBar.diprop_NextText = [Global].GetLngStringValue(xmlLanguageFile, "NEXT")
        DI5_NavBar.diprop_BackText = [Global].GetLngStringValue(xmlLanguageFile, "BACK")
        DI5_NavBar.diprop_FinishText = [Global].GetLngStringValue(xmlLanguageFile, "FINISH")

        ' The step list has one row per wizard step and two columns: the step number as text and
        ' its caption. With miWizardTotalStep = 4 the bounds are (3, 1), giving four rows. Rows 0
        ' to 3 are always written, so the total must be at least 4 or these assignments throw.
        Dim sItemArr(miWizardTotalStep - 1, 1) As String
        sItemArr(0, 0) = "1"
        sItemArr(0, 1) = [Global].GetLngStringValue(xmlLanguageFile, "STEP1")
        sItemArr(1, 0) = "2"
        sItemArr(1, 1) = [Global].GetLngStringValue(xmlLanguageFile, "STEP2")
        sItemArr(2, 0) = "3"
        sItemArr(2, 1) = [Global].GetLngStringValue(xmlLanguageFile, "STEP3")
        sItemArr(3, 0) = "4"
        sItemArr(3, 1) = [Global].GetLngStringValue(xmlLanguageFile, "STEP4")

        ' A fifth row is filled only for a five-step wizard; with four steps the array has no row
        ' 4.
        If miWizardTotalStep = 5 Then
            sItemArr(4, 0) = "5"
            sItemArr(4, 1) = [Global].GetLngStringValue(xmlLanguageFile, "STEP5")
        End If

        ' The selected item "1" is the same text as column 0 of the first row, so the bar starts
        ' on step one.
        DI5_NavBar.diprop_SetForms = sItemArr
        DI5_NavBar.diprop_SelectedItem = "1"
        ' One ToolTip instance serves every SetToolTip call in the With block below.
        Dim tp As New ToolTip
        With tp
            ' Only the controls of the active wizard type get captions here. Controls of the other
            ' types keep their designer text.
            Select Case meWizardType
                Case WizardType.PERCENT

                    ' VAR_WIZARD_NAME becomes the first part of the window title in SetPanels.
                    ' VAR_LOG_NAME is also stored per type.
                    msLangugeString.VAR_WIZARD_NAME = [Global].GetLngStringValue(xmlLanguageFile, "PERCENT")
                    msLangugeString.VAR_LOG_NAME = [Global].GetLngStringValue(xmlLanguageFile, "PERCENT_LOG")
                    lblWizardType.Text = [Global].GetLngStringValue(xmlLanguageFile, "PERCENT_TITLE")
                    ' Setting Unit textbox in step 3.
                    txt1_3_Unit.Text = [Global].GetLngStringValue(xmlLanguageFile, "PERCENT")
                    ' step 1
                    .SetToolTip(btn1_1_RemoveHighlighted, [Global].GetLngStringValue(xmlLanguageFile, "REMOVEHIGHLIGHTED"))
                    .SetToolTip(btn1_1_RemoveAll, [Global].GetLngStringValue(xmlLanguageFile, "REMOVEALL"))
                    .SetToolTip(btn1_1_SelectHighlighted, [Global].GetLngStringValue(xmlLanguageFile, "SELECTHIGHLIGHTED"))
                    .SetToolTip(btn1_1_SelectAll, [Global].GetLngStringValue(xmlLanguageFile, "SELECTALL"))
                    ' step 2
                    .SetToolTip(btn1_2_RemoveHighlighted, [Global].GetLngStringValue(xmlLanguageFile, "REMOVEHIGHLIGHTED"))
                    .SetToolTip(btn1_2_RemoveAll, [Global].GetLngStringValue(xmlLanguageFile, "REMOVEALL"))
                    .SetToolTip(btn1_2_SelectHighlighted, [Global].GetLngStringValue(xmlLanguageFile, "SELECTHIGHLIGHTED"))
                    .SetToolTip(btn1_2_SelectAll, [Global].GetLngStringValue(xmlLanguageFile, "SELECTALL"))

                    lbl1_3_IC.Text = [Global].GetLngStringValue(xmlLanguageFile, "CLASSIFICATION_INDICATOR")
                    lbl1_3_Indicator.Text = [Global].GetLngStringValue(xmlLanguageFile, "INDICATOR")
                    lbl1_3_Unit.Text = [Global].GetLngStringValue(xmlLanguageFile, "UNIT")
                    lbl1_3_Subgroup.Text = [Global].GetLngStringValue(xmlLanguageFile, "SUBGROUP")
                    lbl1_3_Decimals.Text = [Global].GetLngStringValue(xmlLanguageFile, "DECIMALPLACES")
                    ' For Error writing in De_sheet, when cell value blank.
                    moDESheetInfo.Unit = txt1_3_Unit.Text


                ' Unlike the percent case, nothing is copied into moDESheetInfo in this branch.
                Case WizardType.HUNDREDMINUS

                    msLangugeString.VAR_WIZARD_NAME = [Global].GetLngStringValue(xmlLanguageFile, "HUNDREDMINUS")
                    msLangugeString.VAR_LOG_NAME = [Global].GetLngStringValue(xmlLanguageFile, "HUNDRED_MINUS_LOG")
                    lblWizardType.Text = [Global].GetLngStringValue(xmlLanguageFile, "HUNDREDMINUS_TITLE")
                    'step 2
                    txt2_2_Unit.Text = [Global].GetLngStringValue(xmlLanguageFile, "PERCENT")
                    ' Step 1
                    .SetToolTip(btn2_1_RemoveHighlighted, [Global].GetLngStringValue(xmlLanguageFile, "REMOVEHIGHLIGHTED"))
                    .SetToolTip(btn2_1_RemoveAll, [Global].GetLngStringValue(xmlLanguageFile, "REMOVEALL"))
                    .SetToolTip(btn2_1_SelectHighlighted, [Global].GetLngStringValue(xmlLanguageFile, "SELECTHIGHLIGHTED"))
                    .SetToolTip(btn2_1_SelectAll, [Global].GetLngStringValue(xmlLanguageFile, "SELECTALL"))

                    lbl2_2_IC.Text = [Global].GetLngStringValue(xmlLanguageFile, "CLASSIFICATION_INDICATOR")
                    lbl2_2_Indicator.Text = [Global].GetLngStringValue(xmlLanguageFile, "INDICATOR")
                    lbl2_2_Unit.Text = [Global].GetLngStringValue(xmlLanguageFile, "UNIT")
                    lbl2_2_Subgroup.Text = [Global].GetLngStringValue(xmlLanguageFile, "SUBGROUP")
                    lbl2_2_Decimals.Text = [Global].GetLngStringValue(xmlLanguageFile, "DECIMALPLACES")

                ' Each default text is written to its control and then copied into moDESheetInfo
                ' straight away. Swapping an assignment with its copy would store the old control
                ' text.
                Case WizardType.COMPOSITEINDEX

                    msLangugeString.VAR_WIZARD_NAME = [Global].GetLngStringValue(xmlLanguageFile, "COMPOSITEINDEX")
                    msLangugeString.VAR_LOG_NAME = [Global].GetLngStringValue(xmlLanguageFile, "COMPOSITE_INDEX_LOG")
                    lblWizardType.Text = [Global].GetLngStringValue(xmlLanguageFile, "COMPOSITEINDEX")
                    ' Step 3
                    cbo3_3_Indicator.Text = [Global].GetLngStringValue(xmlLanguageFile, "COMPOSITEINDEX")
                    moDESheetInfo.Indicator = cbo3_3_Indicator.Text
                    txt3_3_Unit.Text = [Global].GetLngStringValue(xmlLanguageFile, "INDEX")
                    moDESheetInfo.Unit = txt3_3_Unit.Text
                    ' Step 1
                    .SetToolTip(btn3_1_RemoveHighlighted, [Global].GetLngStringValue(xmlLanguageFile, "REMOVEHIGHLIGHTED"))
                    .SetToolTip(btn3_1_RemoveAll, [Global].GetLngStringValue(xmlLanguageFile, "REMOVEALL"))
                    .SetToolTip(btn3_1_SelectHighlighted, [Global].GetLngStringValue(xmlLanguageFile, "SELECTHIGHLIGHTED"))
                    .SetToolTip(btn3_1_SelectAll, [Global].GetLngStringValue(xmlLanguageFile, "SELECTALL"))
                    ' This branch also captions the subgroup checkbox on step 1.
                    chk3_1_SubGroup.Text = [Global].GetLngStringValue(xmlLanguageFile, "SUBGROUP")

                    lbl3_3_IC.Text = [Global].GetLngStringValue(xmlLanguageFile, "CLASSIFICATION_INDICATOR")
                    lbl3_3_Indicator.Text = [Global].GetLngStringValue(xmlLanguageFile, "INDICATOR")
                    lbl3_3_Unit.Text = [Global].GetLngStringValue(xmlLanguageFile, "UNIT")
                    lbl3_3_Subgroup.Text = [Global].GetLngStringValue(xmlLanguageFile, "SUBGROUP")
                    lbl3_3_Decimals.Text = [Global].GetLngStringValue(xmlLanguageFile, "DECIMALPLACES")
                    lbl3_3_Max.Text = [Global].GetLngStringValue(xmlLanguageFile, "SCALE_MAX")
                    lbl3_3_Min.Text = [Global].GetLngStringValue(xmlLanguageFile, "SCALE_MIN")

                ' This branch sets only the title and the step 1 tooltips; no step labels are
                ' captioned.
                Case WizardType.SUBTOTAL

                    msLangugeString.VAR_WIZARD_NAME = [Global].GetLngStringValue(xmlLanguageFile, "SUBTOTAL")
                    msLangugeString.VAR_LOG_NAME = [Global].GetLngStringValue(xmlLanguageFile, "SUBTOTAL_LOG")
                    lblWizardType.Text = [Global].GetLngStringValue(xmlLanguageFile, "SUBTOTAL")
                    ' Step 1
                    .SetToolTip(btn4_1_RemoveHighlighted, [Global].GetLngStringValue(xmlLanguageFile, "REMOVEHIGHLIGHTED"))
                    .SetToolTip(btn4_1_RemoveAll, [Global].GetLngStringValue(xmlLanguageFile, "REMOVEALL"))
                    .SetToolTip(btn4_1_SelectHighlighted, [Global].GetLngStringValue(xmlLanguageFile, "SELECTHIGHLIGHTED"))
                    .SetToolTip(btn4_1_SelectAll, [Global].GetLngStringValue(xmlLanguageFile, "SELECTALL"))


                Case WizardType.TRANSFORMUNIT
                    msLangugeString.VAR_WIZARD_NAME = [Global].GetLngStringValue(xmlLanguageFile, "TRANSFORMUNIT")
                    msLangugeString.VAR_LOG_NAME = [Global].GetLngStringValue(xmlLanguageFile, "TRANSFORM_UNIT_LOG")
                    ' The target-unit label is captioned before the wizard title in this branch.
                    lbl5_2_TargetUnit.Text = [Global].GetLngStringValue(xmlLanguageFile, "TARGET_UNIT")
                    lblWizardType.Text = [Global].GetLngStringValue(xmlLanguageFile, "TRANSFORMUNIT")
                    'Step 1
                    .SetToolTip(btn5_1_RemoveHighlighted, [Global].GetLngStringValue(xmlLanguageFile, "REMOVEHIGHLIGHTED"))
                    .SetToolTip(btn5_1_RemoveAll, [Global].GetLngStringValue(xmlLanguageFile, "REMOVEALL"))
                    .SetToolTip(btn5_1_SelectHighlighted, [Global].GetLngStringValue(xmlLanguageFile, "SELECTHIGHLIGHTED"))
                    .SetToolTip(btn5_1_SelectAll, [Global].GetLngStringValue(xmlLanguageFile, "SELECTALL"))

                    lbl5_3_IC.Text = [Global].GetLngStringValue(xmlLanguageFile, "CLASSIFICATION_INDICATOR")
                    lbl5_3_Indicator.Text = [Global].GetLngStringValue(xmlLanguageFile, "INDICATOR")
                    lbl5_3_Unit.Text = [Global].GetLngStringValue(xmlLanguageFile, "UNIT")
                    lbl5_3_Subgroup.Text = [Global].GetLngStringValue(xmlLanguageFile, "SUBGROUP")
                    lbl5_3_Decimals.Text = [Global].GetLngStringValue(xmlLanguageFile, "DECIMALPLACES")


                ' This branch sets no tooltips; it captions the formula frame and the step 2
                ' labels.
                Case WizardType.USERDEFINEDFORMULA
                    msLangugeString.VAR_WIZARD_NAME = [Global].GetLngStringValue(xmlLanguageFile, "USERDEFINEDFORMULA")
                    msLangugeString.VAR_LOG_NAME = [Global].GetLngStringValue(xmlLanguageFile, "USER_DEFINED_FORMULA_LOG")
                    lblWizardType.Text = [Global].GetLngStringValue(xmlLanguageFile, "USERDEFINEDFORMULA")
                    ' The formula frame caption uses the same key as the wizard title.
                    fra6_1_Formula.Text = [Global].GetLngStringValue(xmlLanguageFile, "USERDEFINEDFORMULA")
                    'Step 2
                    lbl6_2_IC.Text = [Global].GetLngStringValue(xmlLanguageFile, "CLASSIFICATION_INDICATOR")
                    lbl6_2_Indicator.Text = [Global].GetLngStringValue(xmlLanguageFile, "INDICATOR")
                    lbl6_2_Unit.Text = [Global].GetLngStringValue(xmlLanguageFile, "UNIT")
                    lbl6_2_Subgroup.Text = [Global].GetLngStringValue(xmlLanguageFile, "SUBGROUP")
                    lbl6_2_Decimals.Text = [Global].GetLngStringValue(xmlLanguageFile, "DECIMALPLACES")

            End Select
        End With
        ' Only the local references are dropped here; the ToolTip is not disposed.
        tp = Nothing
        xmlLanguageFile = Nothing

        ' The global right-to-left flag is applied only to lstCalculate in this method.
        If [Global].gbRTL Then
            lstCalculate.RightToLeft = RightToLeft.Yes
        Else
            lstCalculate.RightToLeft = RightToLeft.No
        End If
    End Sub

    ''' <summary>
    ''' Shows the panel for the current wizard type and step, runs the step's fill routine, then
    ''' updates the navigation buttons. It reads strings that ApplyLanguageSettings must already
    ''' have stored.
    ''' </summary>
    Private Sub SetPanels()
        ' Layout is held back while panels are reordered and text changes, and resumes in one pass
        ' at the end.
        Me.SuspendLayout()

        ' With a wizard name of "Percent", step word "Step", "of", current step 2 and total 5, the
        ' title reads "Percent - Step 2 of 5". The & operator turns the integers into text.
        Me.Text = msLangugeString.VAR_WIZARD_NAME & " - " & msLangugeString.STEP_ & " " & miWizardCurrentStep & " " & msLangugeString.OF_ & " " & miWizardTotalStep
        Select Case meWizardType
            Case WizardType.PERCENT
                ' The caption is cleared first, so only steps 1 and 2 of the percent wizard show
                ' the numerator or denominator text. Steps 3 to 5 leave it blank. Other wizard
                ' types do not touch this label.
                lblNumDen.Text = ""
                ' A step number with no Case here brings no panel forward, so the panel shown
                ' before stays in front.
                Select Case miWizardCurrentStep
                    Case 1
                        pnl1_1.BringToFront()
                        lblNumDen.Text = msLangugeString.NUMERATOR

                    Case 2
                        pnl1_2.BringToFront()
                        lblNumDen.Text = msLangugeString.DENOMINATOR

                    Case 3
                        pnl1_3.BringToFront()
                    Case 4
                        pnl1_4.BringToFront()
                        ' The summary log is filled each time SetPanels runs with step 4, not just
                        ' the first time.
                        FillPercentSummaryLog()

                    Case 5
                        pnl1_5.BringToFront()
                        ' The panel's Name string is what gets passed, so renaming the panel in
                        ' the designer changes the argument FillDESheetData receives.
                        Calculate.FillDESheetData(pnl1_5.Name)
                End Select

            Case WizardType.HUNDREDMINUS
                Select Case miWizardCurrentStep
                    Case 1
                        pnl2_1.BringToFront()

                    Case 2
                        pnl2_2.BringToFront()

                    Case 3
                        pnl2_3.BringToFront()
                        ' In the four-step types the summary log comes at step 3 and the
                        ' data-entry sheet at step 4.
                        Fill100MinusSummaryLog()
                    Case 4
                        pnl2_4.BringToFront()
                        Calculate.FillDESheetData(pnl2_4.Name)
                End Select

            Case WizardType.COMPOSITEINDEX
                Select Case miWizardCurrentStep
                    Case 1
                        pnl3_1.BringToFront()
                    Case 2
                        pnl3_2.BringToFront()
                    Case 3
                        pnl3_3.BringToFront()
                    Case 4
                        pnl3_4.BringToFront()
                        ' As with the percent wizard, the summary log is filled on step 4 and the
                        ' sheet on step 5.
                        FillCompositeIndexSummaryLog()
                    Case 5
                        pnl3_5.BringToFront()
                        Calculate.FillDESheetData(pnl3_5.Name)
                End Select

            Case WizardType.SUBTOTAL
                Select Case miWizardCurrentStep
                    Case 1
                        pnl4_1.BringToFront()

                    Case 2
                        pnl4_2.BringToFront()

                    Case 3
                        pnl4_3.BringToFront()
                        ' The subtotal summary is filled again each time step 3 is shown.
                        FillSubtotalSummaryLog()

                    Case 4
                        pnl4_4.BringToFront()
                        Calculate.FillDESheetData(pnl4_4.Name)
                End Select

            Case WizardType.TRANSFORMUNIT
                Select Case miWizardCurrentStep
                    Case 1
                        pnl5_1.BringToFront()
                    Case 2
                        pnl5_2.BringToFront()
                    Case 3
                        pnl5_3.BringToFront()
                    Case 4
                        pnl5_4.BringToFront()
                        ' The transform-unit summary log is filled at step 4, just before the
                        ' final sheet step.
                        FillTransformUnitSummaryLog()
                    Case 5
                        pnl5_5.BringToFront()
                        Calculate.FillDESheetData(pnl5_5.Name)
                End Select

            Case WizardType.USERDEFINEDFORMULA
                Select Case miWizardCurrentStep
                    Case 1
                        pnl6_1.BringToFront()

                    Case 2
                        pnl6_2.BringToFront()
                    Case 3
                        pnl6_3.BringToFront()
                        ' Fill the User Define Summary Log
                        FillUserDefinedFormulaSummaryLog()
                    Case 4
                        pnl6_4.BringToFront()
                        ' The last step of each wizard type hands its own panel name to the same
                        ' FillDESheetData call.
                        Calculate.FillDESheetData(pnl6_4.Name)
                End Select
        End Select
        ' Back is disabled only on step 1 and enabled on every later step.
        If miWizardCurrentStep = 1 Then
            DI5_NavBar.DisableButton(GaltaRio.UC.DI_UCNavigationBarControl.DI5_NavigationBar.ButtonType.diBk)
        Else
            DI5_NavBar.EnableButton(GaltaRio.UC.DI_UCNavigationBarControl.DI5_NavigationBar.ButtonType.diBk)
        End If

        ' The check uses miWizardTotalStep, not the highest panel number in the Select above. With
        ' a total of 4, step 4 enables Finish and disables Next, and step 3 does the opposite.
        If miWizardCurrentStep = miWizardTotalStep Then
            DI5_NavBar.EnableButton(GaltaRio.UC.DI_UCNavigationBarControl.DI5_NavigationBar.ButtonType.diFin)
            DI5_NavBar.DisableButton(GaltaRio.UC.DI_UCNavigationBarControl.DI5_NavigationBar.ButtonType.diNxt)
        Else
            DI5_NavBar.DisableButton(GaltaRio.UC.DI_UCNavigationBarControl.DI5_NavigationBar.ButtonType.diFin)
            DI5_NavBar.EnableButton(GaltaRio.UC.DI_UCNavigationBarControl.DI5_NavigationBar.ButtonType.diNxt)
        End If

        ' This matches the SuspendLayout at the start, so the reordered panels and new texts are
        ' laid out together.
        Me.ResumeLayout()
    End Sub

End Class
