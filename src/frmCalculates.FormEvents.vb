' Drives the calculation wizard form. On load it shows the calculate panel, hides the navigation
' bar and fills the calculation options; on closing it resets the selection fields and shuts down
' any open Excel workbook and application. PageFormatting reads meWizardType to choose which
' numbered panel group (1 to 6) to dock and show, name a temp log file, attach image lists and
' fill the list views. LoadImages uses the same meWizardType to put arrow images on the select and
' remove buttons, and flips them in RTL mode, so meWizardType must be set before either runs.
' mbShowSubgroup, miWizardCurrentStep and msIdentifierChar are form state set here and used by
' SetListView and the later wizard steps.
Imports GaltaRio.Lib.DI_LibBAL
Imports GaltaRio.Lib.DI_LibBAL.Utility
Imports GaltaRio.Lib.DI_LibBAL.UI
Imports GaltaRio.Lib.DI_LibBAL.UI.Calculates
Imports GaltaRio.Lib.DI_LibBAL.UI.ImportExport
Imports GaltaRio.Lib.DI_LibBAL.CodeGeneration

Imports GaltaRio.Lib.DI_LibDAL
Imports GaltaRio.Lib.DI_LibDAL.Connection
Imports GaltaRio.Lib.DI_LibDAL.UserInfo
Imports GaltaRio.Lib.DI_LibDAL.DICommon
Imports GaltaRio.Lib.DI_LibDAL.Structure
Imports GaltaRio.Lib.DI_LibDAL.Disaggregation

Imports System.Xml
Imports System.Globalization

Imports System.ComponentModel

Imports Microsoft.Office.Interop
Imports GaltaRio.UC
Imports GaltaRio.UI


Partial Public Class frmCalculates
    Inherits GaltaRio.UC.DI_UCRTLControl.RTLForm

    ''' <summary>
    ''' Declared WithEvents so that methods of this partial class can handle the Calculates object's
    ''' events through Handles clauses.
    ''' </summary>
    Private WithEvents Calculate As New GaltaRio.Lib.DI_LibBAL.UI.Calculates.Calculates

#Region " Events "

    ''' <summary>
    ''' Write-only, so callers can hand in the culture but only code inside the class can read
    ''' _OriginalCulture back.
    ''' </summary>
    Public WriteOnly Property OriginalCulture() As CultureInfo
        Set(ByVal value As CultureInfo)
            _OriginalCulture = value
        End Set
    End Property

#End Region

#Region " public Functions "

    ''' <summary>
    ''' Runs before the wizard pages are laid out: it shows the top-level calculate panel and fills
    ''' the options the user chooses from.
    ''' </summary>
    Private Sub frmCalculates_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim oToolTip As New System.Windows.Forms.ToolTip
        oToolTip.SetToolTip(btnOk, DILanguage.GetLanguageString("OK"))
        oToolTip.SetToolTip(btnCancel, DILanguage.GetLanguageString("CANCEL"))
        oToolTip = Nothing

        ' The form caption comes from the language table, so it follows the current UI language.
        Me.Text = DILanguage.GetLanguageString("CALCULATE")

        ' The calculate panel and its bottom bar are brought in front of the other panels and fill
        ' the form, while pnlTop is undocked and the navigation bar hidden, so only the option
        ' choice is visible.
        pnlCalculate.BringToFront()
        pnlCalculateBottom.BringToFront()
        pnlCalculateBottom.Visible = True
        pnlTop.Dock = DockStyle.None
        pnlCalculate.Dock = DockStyle.Fill
        DI5_NavBar.Visible = False
        pnlCalculate.Visible = True
        SetLabelPanel(lblCalculate, "CALCULATE", "")

        ' Called after the panel is visible and docked, so the options fill a control that already
        ' has its final size.
        FillCalculateOptions()

    End Sub

    ''' <summary>
    ''' Resets the fields that hold the user's selection and identifier letters, then closes Excel
    ''' if the wizard opened it.
    ''' </summary>
    Private Sub frmCalculates_Closing(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing

        miSelNId = Nothing
        miSelNId2 = Nothing
        msIdentifierChar = Nothing
        moStatusBar = Nothing

        ' AndAlso short-circuits, so ExcelApp is read only when goExcel exists; with no Excel
        ' session, closing does nothing more.
        If Not IsNothing(goExcel) AndAlso Not IsNothing(goExcel.ExcelApp) Then
            ' The workbook is closed before the application that owns it. The handle of the main
            ' form's Excel host panel is passed when the application is closed.
            goExcel.CloseWorkbook()
            goExcel.CloseExcelApplication(CInt(goFrmMain.pnlExcelParent.Handle))
        End If

    End Sub


#End Region

#Region " Private Functions "

    ''' <summary>
    ''' Lays out the wizard page for the type in meWizardType. The form is fixed at 700 by 560 and
    ''' centred. Each list pair gets an Available side 346 pixels wide, and the Selected side fills
    ''' the rest.
    ''' </summary>
    Private Sub PageFormatting()
        Dim oDataview As DataView
        Dim lvItem As ListViewItem, oDatarow As DataRowView
        Dim iChar As Integer, iAvailableSplit As Integer = 346
        Me.Width = 700
        Me.Height = 560
        Me.WindowState = FormWindowState.Normal
        Me.StartPosition = FormStartPosition.CenterScreen
        Dim sSql As String

        Select Case meWizardType
            Case WizardType.Percent
                ' Each wizard type gets its own log file name in the Temp folder under
                ' gsFldrStock, made unique by msTimeStamp.
                msTempLogFile = gsFldrStock & "Temp\Log_Percent (" & msTimeStamp & ").xls"

                pnl1.Dock = DockStyle.Fill
                pnl1_1.Dock = DockStyle.Fill
                pnl1_1_Available.Width = iAvailableSplit
                pnl1_1_Selected.Dock = DockStyle.Fill

                pnl1_2.Dock = DockStyle.Fill
                pnl1_2_Available.Width = iAvailableSplit
                pnl1_2_Selected.Dock = DockStyle.Fill

                pnl1_3.Dock = DockStyle.Fill
                pnl1_4.Dock = DockStyle.Fill
                pnl1_5.Dock = DockStyle.Fill

                pnl1.Visible = True
                pnl1.BringToFront()
                pnl1_1.BringToFront()
                lv1_1_Available.SmallImageList = goFrmMain.imgLst_16x16
                lv1_1_Selected.SmallImageList = goFrmMain.imgLst_16x16
                lv1_2_Available.SmallImageList = goFrmMain.imgLst_16x16
                lv1_2_Selected.SmallImageList = goFrmMain.imgLst_16x16

                ' Lets pending paint and layout messages run so the newly docked panels show
                ' before the list views are filled.
                Application.DoEvents()
                ' Percent has two list pairs. SetListView runs once at the current step and once
                ' with miWizardCurrentStep set to 2, so the second call sees step 2. The step is
                ' then put back to 1, because the wizard opens on its first page.
                mbShowSubgroup = True
                SetListView()

                miWizardCurrentStep = 2
                SetListView()
                miWizardCurrentStep = 1
                InitializeSectorClassIUS()

            Case WizardType.MinusIndex
                msTempLogFile = gsFldrStock & "Temp\Log_100 Minus (" & msTimeStamp & ").xls"

                pnl2.Dock = DockStyle.Fill
                pnl2_1.Dock = DockStyle.Fill
                pnl2_1_Available.Width = iAvailableSplit
                pnl2_1_Selected.Dock = DockStyle.Fill
                pnl2_2.Dock = DockStyle.Fill

                pnl2_3.Dock = DockStyle.Fill
                pnl2_4.Dock = DockStyle.Fill

                pnl2.Visible = True
                pnl2.BringToFront()
                pnl2_1.BringToFront()


                ' In this wizard, Select All and the subgroup combo start disabled, and the list
                ' is filled without subgroups (mbShowSubgroup False).
                btn2_1_SelectAll.Enabled = False
                cbo2_2_Subgroup.Enabled = False

                lv2_1_Available.SmallImageList = goFrmMain.imgLst_16x16
                lv2_1_Selected.SmallImageList = goFrmMain.imgLst_16x16
                Application.DoEvents()
                mbShowSubgroup = False
                SetListView()

                InitializeSectorClassIUS()

            Case WizardType.CompositeIndex
                msTempLogFile = gsFldrStock & "Temp\Log_Composite Index (" & msTimeStamp & ").xls"

                pnl3.Dock = DockStyle.Fill
                pnl3_1.Dock = DockStyle.Fill
                pnl3_1_Available.Width = iAvailableSplit
                pnl3_1_Selected.Dock = DockStyle.Fill
                pnl3_2.Dock = DockStyle.Fill
                ' The weight grid fills its panel so every row of weights is visible on the
                ' composite index page.
                dg3_2_Weight.Dock = DockStyle.Fill
                pnl3_3.Dock = DockStyle.Fill
                pnl3_4.Dock = DockStyle.Fill
                pnl3_5.Dock = DockStyle.Fill

                pnl3.Visible = True
                pnl3.BringToFront()
                pnl3_1.BringToFront()
                lv3_1_Available.SmallImageList = goFrmMain.imgLst_16x16
                lv3_1_Selected.SmallImageList = goFrmMain.imgLst_16x16

                Application.DoEvents()
                ' The subgroup checkbox is ticked before SetListView runs, so the checkbox and
                ' mbShowSubgroup agree when the list is first filled with subgroups.
                chk3_1_SubGroup.Checked = True
                mbShowSubgroup = True
                SetListView()

                SetTableStyle()
                InitializeSectorClassIUS()

            Case WizardType.SubTotal
                msTempLogFile = gsFldrStock & "Temp\Log_SubTotal (" & msTimeStamp & ").xls"

                pnl4.Dock = DockStyle.Fill
                pnl4_1.Dock = DockStyle.Fill
                pnl4_1_Available.Width = iAvailableSplit
                pnl4_1_Selected.Dock = DockStyle.Fill
                pnl4_2.Dock = DockStyle.Fill

                pnl4_3.Dock = DockStyle.Fill
                pnl4_4.Dock = DockStyle.Fill

                pnl4.Visible = True
                pnl4.BringToFront()
                pnl4_1.BringToFront()
                btn4_1_SelectAll.Enabled = False

                lv4_1_Available.SmallImageList = goFrmMain.imgLst_16x16
                lv4_1_Selected.SmallImageList = goFrmMain.imgLst_16x16
                Application.DoEvents()
                mbShowSubgroup = False
                SetListView()

            Case WizardType.TransformUnit
                msTempLogFile = gsFldrStock & "Temp\Log_Transform Unit (" & msTimeStamp & ").xls"

                pnl5.Dock = DockStyle.Fill
                pnl5_1.Dock = DockStyle.Fill
                pnl5_1_Available.Width = iAvailableSplit
                pnl5_1_Selected.Dock = DockStyle.Fill
                pnl5_2.Dock = DockStyle.Fill

                pnl5_3.Dock = DockStyle.Fill
                pnl5_4.Dock = DockStyle.Fill
                pnl5_5.Dock = DockStyle.Fill

                pnl5.Visible = True
                pnl5.BringToFront()
                pnl5_1.BringToFront()

                ' Select All, the unit text box and the subgroup combo start disabled for unit
                ' transformation.
                btn5_1_SelectAll.Enabled = False
                txt5_3_Unit.Enabled = False
                cbo5_3_Subgroup.Enabled = False

                lv5_1_Available.SmallImageList = goFrmMain.imgLst_16x16
                lv5_1_Selected.SmallImageList = goFrmMain.imgLst_16x16
                Application.DoEvents()
                mbShowSubgroup = False
                SetListView()
                SetTableStyle()
                InitializeSectorClassIUS()

            Case WizardType.UserDefinedFormula
                msTempLogFile = gsFldrStock & "Temp\Log_User Defined Formula (" & msTimeStamp & ").xls"

                pnl6.Dock = DockStyle.Fill
                pnl6_1.Dock = DockStyle.Fill

                pnl6_2.Dock = DockStyle.Fill
                pnl6_3.Dock = DockStyle.Fill
                pnl6_4.Dock = DockStyle.Fill

                pnl6.Visible = True
                pnl6.BringToFront()
                pnl6_1.BringToFront()
                Application.DoEvents()
                mbShowSubgroup = True
                ' The language file is loaded once and used for all three column headers, then
                ' released.
                Dim oXmlLngDoc As XmlDocument = GetLanguageFile()

                lv6_1_Available.SmallImageList = goFrmMain.imgLst_16x16
                lv6_1_Available.View = View.Details
                lv6_1_Available.FullRowSelect = True
                lv6_1_Available.Columns.Clear()
                ' Column widths are 50%, 40% and 10% less 25 pixels of the list's width. For a
                ' 400-pixel list that gives 200, 160 and 15.
                lv6_1_Available.Columns.Add(GetLngStringValue(oXmlLngDoc, "INDICATOR"), CInt(lv6_1_Available.Width * 0.5), HorizontalAlignment.Left)
                lv6_1_Available.Columns.Add(GetLngStringValue(oXmlLngDoc, "SUBGROUP"), CInt(lv6_1_Available.Width * 0.4), HorizontalAlignment.Left)
                lv6_1_Available.Columns.Add(GetLngStringValue(oXmlLngDoc, "LABEL"), CInt(lv6_1_Available.Width * 0.1 - 25), HorizontalAlignment.Left)

                oXmlLngDoc = Nothing

                sSql = String.Empty
                ' The query builds on the user's saved selection and the server type of the
                ' current connection. mbShowSubgroup was set to True just above, so the rows are
                ' indicator and subgroup pairs.
                sSql = goDIQueries.Calculates.Indicator_Subgroup_Selected(mbShowSubgroup, goUserPreference.UserSelection, goUserPreference.Database.SelectedConnectionDetail.ServerType)
                oDataview = goDIConnection.ExecuteDataTable(sSql).DefaultView

                ' Each row gets a letter label, starting at character code 65 ('A') and going up
                ' by one per row.
                iChar = 65
                If Not IsNothing(oDataview) Then
                    For Each oDatarow In oDataview
                        ' The loop stops once the code passes 91. Codes 65 through 91 are used, so
                        ' at most 27 rows are listed and any later rows are dropped.
                        If iChar > 91 Then Exit For
                        lvItem = New System.Windows.Forms.ListViewItem(oDatarow("Indicator_Name").ToString)

                        lvItem.ImageIndex = 0

                        ' Global indicators are coloured only when the user preference to show
                        ' global colour is on. The colour is an HTML colour string taken from the
                        ' preferences.
                        If CBool(oDatarow("Indicator_Global")) AndAlso goUserPreference.General.ShowGlobalColor Then
                            lvItem.SubItems(0).ForeColor = ColorTranslator.FromHtml(goUserPreference.General.GlobalColor)
                        End If
                        ' The tag joins both keys with an underscore. Indicator 12 with subgroup
                        ' value 7 becomes "12_7".
                        lvItem.Tag = oDatarow("Indicator_NId").ToString & "_" & oDatarow("Subgroup_Val_NId").ToString
                        lvItem.SubItems.Add(oDatarow("Subgroup_Val").ToString)
                        If CBool(oDatarow("Subgroup_Val_Global")) AndAlso goUserPreference.General.ShowGlobalColor Then
                            lvItem.SubItems(1).ForeColor = ColorTranslator.FromHtml(goUserPreference.General.GlobalColor)
                        End If
                        ' The same letter goes into the third column and into msIdentifierChar, so
                        ' the list's item order and the identifier list stay index-aligned.
                        lvItem.SubItems.Add(Chr(iChar))
                        msIdentifierChar.Add(Chr(iChar))
                        iChar = iChar + 1
                        lv6_1_Available.Items.Add(lvItem)
                        lvItem = Nothing
                    Next
                End If
                oDataview = Nothing

                ' The count is shown only when there is at least one row. An empty list shows the
                ' label with no number.
                If lv6_1_Available.Items.Count > 0 Then
                    SetLabelPanel(lbl6_1_AvailableCount, "AVAILABLE", CStr(lv6_1_Available.Items.Count))
                Else
                    SetLabelPanel(lbl6_1_AvailableCount, "AVAILABLE", "")
                End If
                InitializeSectorClassIUS()

        End Select
    End Sub

    ''' <summary>
    ''' Puts the four arrow images on each list pair's buttons, loading them from the common images
    ''' folder. Percent has two list pairs and so sets eight buttons. The user-defined formula
    ''' wizard has no case here, so its buttons get no images from this method.
    ''' </summary>
    Private Sub LoadImages()
        Select Case meWizardType
            Case WizardType.Percent
                btn1_1_RemoveHighlighted.Image = Image.FromFile(gsFldrCommonImages & "clear_highlighted.png")
                btn1_1_RemoveAll.Image = Image.FromFile(gsFldrCommonImages & "clear_all.png")
                btn1_1_SelectHighlighted.Image = Image.FromFile(gsFldrCommonImages & "select_highlighted.png")
                btn1_1_SelectAll.Image = Image.FromFile(gsFldrCommonImages & "select_all.png")

                btn1_2_RemoveHighlighted.Image = Image.FromFile(gsFldrCommonImages & "clear_highlighted.png")
                btn1_2_RemoveAll.Image = Image.FromFile(gsFldrCommonImages & "clear_all.png")
                btn1_2_SelectHighlighted.Image = Image.FromFile(gsFldrCommonImages & "select_highlighted.png")
                btn1_2_SelectAll.Image = Image.FromFile(gsFldrCommonImages & "select_all.png")

            Case WizardType.MinusIndex
                btn2_1_RemoveHighlighted.Image = Image.FromFile(gsFldrCommonImages & "clear_highlighted.png")
                btn2_1_RemoveAll.Image = Image.FromFile(gsFldrCommonImages & "clear_all.png")
                btn2_1_SelectHighlighted.Image = Image.FromFile(gsFldrCommonImages & "select_highlighted.png")
                btn2_1_SelectAll.Image = Image.FromFile(gsFldrCommonImages & "select_all.png")

            Case WizardType.CompositeIndex
                btn3_1_RemoveHighlighted.Image = Image.FromFile(gsFldrCommonImages & "clear_highlighted.png")
                btn3_1_RemoveAll.Image = Image.FromFile(gsFldrCommonImages & "clear_all.png")
                btn3_1_SelectHighlighted.Image = Image.FromFile(gsFldrCommonImages & "select_highlighted.png")
                btn3_1_SelectAll.Image = Image.FromFile(gsFldrCommonImages & "select_all.png")

            Case WizardType.SubTotal
                btn4_1_RemoveHighlighted.Image = Image.FromFile(gsFldrCommonImages & "clear_highlighted.png")
                btn4_1_RemoveAll.Image = Image.FromFile(gsFldrCommonImages & "clear_all.png")
                btn4_1_SelectHighlighted.Image = Image.FromFile(gsFldrCommonImages & "select_highlighted.png")
                btn4_1_SelectAll.Image = Image.FromFile(gsFldrCommonImages & "select_all.png")

            Case WizardType.TransformUnit
                btn5_1_RemoveHighlighted.Image = Image.FromFile(gsFldrCommonImages & "clear_highlighted.png")
                btn5_1_RemoveAll.Image = Image.FromFile(gsFldrCommonImages & "clear_all.png")
                btn5_1_SelectHighlighted.Image = Image.FromFile(gsFldrCommonImages & "select_highlighted.png")
                btn5_1_SelectAll.Image = Image.FromFile(gsFldrCommonImages & "select_all.png")

        End Select

        ' In right-to-left layouts each image is rotated 180 degrees so the arrows point the other
        ' way. The cases match the loading cases above, so each image turned here was just loaded.
        If gbRTL Then
            Select Case meWizardType
                Case WizardType.Percent
                    btn1_1_RemoveHighlighted.Image.RotateFlip(RotateFlipType.Rotate180FlipNone)
                    btn1_1_RemoveAll.Image.RotateFlip(RotateFlipType.Rotate180FlipNone)
                    btn1_1_SelectHighlighted.Image.RotateFlip(RotateFlipType.Rotate180FlipNone)
                    btn1_1_SelectAll.Image.RotateFlip(RotateFlipType.Rotate180FlipNone)

                    btn1_2_RemoveHighlighted.Image.RotateFlip(RotateFlipType.Rotate180FlipNone)
                    btn1_2_RemoveAll.Image.RotateFlip(RotateFlipType.Rotate180FlipNone)
                    btn1_2_SelectHighlighted.Image.RotateFlip(RotateFlipType.Rotate180FlipNone)
                    btn1_2_SelectAll.Image.RotateFlip(RotateFlipType.Rotate180FlipNone)

                Case WizardType.MinusIndex
                    btn2_1_RemoveHighlighted.Image.RotateFlip(RotateFlipType.Rotate180FlipNone)
                    btn2_1_RemoveAll.Image.RotateFlip(RotateFlipType.Rotate180FlipNone)
                    btn2_1_SelectHighlighted.Image.RotateFlip(RotateFlipType.Rotate180FlipNone)
                    btn2_1_SelectAll.Image.RotateFlip(RotateFlipType.Rotate180FlipNone)

                Case WizardType.CompositeIndex
                    btn3_1_RemoveHighlighted.Image.RotateFlip(RotateFlipType.Rotate180FlipNone)
                    btn3_1_RemoveAll.Image.RotateFlip(RotateFlipType.Rotate180FlipNone)
                    btn3_1_SelectHighlighted.Image.RotateFlip(RotateFlipType.Rotate180FlipNone)
                    btn3_1_SelectAll.Image.RotateFlip(RotateFlipType.Rotate180FlipNone)

                Case WizardType.SubTotal
                    btn4_1_RemoveHighlighted.Image.RotateFlip(RotateFlipType.Rotate180FlipNone)
                    btn4_1_RemoveAll.Image.RotateFlip(RotateFlipType.Rotate180FlipNone)
                    btn4_1_SelectHighlighted.Image.RotateFlip(RotateFlipType.Rotate180FlipNone)
                    btn4_1_SelectAll.Image.RotateFlip(RotateFlipType.Rotate180FlipNone)

                Case WizardType.TransformUnit
                    btn5_1_RemoveHighlighted.Image.RotateFlip(RotateFlipType.Rotate180FlipNone)
                    btn5_1_RemoveAll.Image.RotateFlip(RotateFlipType.Rotate180FlipNone)
                    btn5_1_SelectHighlighted.Image.RotateFlip(RotateFlipType.Rotate180FlipNone)
                    btn5_1_SelectAll.Image.RotateFlip(RotateFlipType.Rotate180FlipNone)

            End Select
        End If

    End Sub

    ''' <summary>
    ''' One handler paints the bar gradient for all six splitters, using whichever splitter raised
    ''' the event.
    ''' </summary>
    Private Sub SpltTree_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Splitter1.Paint, Splitter2.Paint, Splitter3.Paint, Splitter4.Paint, Splitter5.Paint, Splitter6.Paint
        SetControlGradientEffect(CType(sender, Control), GRAD_EffectFor.BARS, e)
    End Sub
    ''' <summary>
    ''' Builds a two-panel status bar: the first panel springs to fill the spare width, and the
    ''' second is centred and 60% of the form's width (420 pixels at the 700-pixel width
    ''' PageFormatting sets).
    ''' </summary>
    Private Sub InitializeStatusBar()
        Dim oMainStatusBar As New System.Windows.Forms.StatusBarPanel
        oMainStatusBar.AutoSize = StatusBarPanelAutoSize.Spring
        Dim oSubStatusBar As New System.Windows.Forms.StatusBarPanel
        oSubStatusBar.Alignment = HorizontalAlignment.Center
        oSubStatusBar.Width = CInt(Me.Width * 0.6)
        With moStatusBar
            ' The panels are cleared first, so running this again does not add more panels.
            .Panels.Clear()
            .Panels.Add(oMainStatusBar)
            .Panels.Add(oSubStatusBar)
            .ShowPanels = True
            .setProgressBar = 0
            .setProgressBar2 = 1
            .progressBar.Visible = False
        End With
        ' The status bar is added to the form's controls only at the end, after its panels and
        ' progress settings are in place.
        Me.Controls.Add(moStatusBar)
    End Sub
#End Region

End Class
