' Localizes the graph wizard form, tracks changes to the field layout, and handles its task-bar
' and sort controls. Captions, tooltips and right-to-left layout come from one language document
' and the gbRTL flag. The graph is rebuilt only when mbRegenrateGraph is set, either by a changed
' field order in the three list views or by a sort change. The X/Y axis editor opens a second copy
' of this form modally over the same presentation, then either adopts its result or restores the
' field lists from a snapshot. TempGraphPresentation is that snapshot. It is re-taken after each
' accepted change, and SupressSortByDataValueEvent must be raised before chkDataValue is set from
' code so the presentation is not updated twice.
Imports Infragistics.Win.UltraWinGrid.ExcelExport
Imports System.Threading
Imports System.Globalization

Imports Infragistics.Win.UltraWinGrid

Imports GaltaRio.Lib.DI_LibDAL.Connection
Imports GaltaRio.Lib.DI_LibDAL.Queries

Imports GaltaRio.Lib.DI_LibBAL.Utility
Imports GaltaRio.Lib.DI_LibBAL.UI.Presentations
Imports GaltaRio.Lib.DI_LibBAL.UI.Presentations.Common
Imports GaltaRio.Lib.DI_LibBAL.UI.Presentations.Common.TableGraph
Imports GaltaRio.Lib.DI_LibBAL.UI.Presentations.Graph
Imports GaltaRio.Lib.DI_LibExcel

Partial Public Class frmGraphWizard
    Inherits UC.DI_UCRTLControl.RTLForm

#Region "Private Subs"
#Region "Language"
    ''' <summary>
    ''' Loads the language document once and looks up every caption and tooltip by key. gbRTL drives
    ''' two kinds of property: Mirrored takes the Boolean as it is, while RightToLeft takes the
    ''' integer form in miRTL.
    ''' </summary>
    Private Sub ApplyLanguageSettings()
        Dim xDocApplication As Xml.XmlDocument = GetLanguageFile()
        Dim tt As New ToolTip

        ' Convert.ToInt16 turns True into 1 and False into 0, so miRTL is 1 (RightToLeft.Yes) or 0
        ' (RightToLeft.No).
        Dim miRTL As Integer = Math.Abs(Convert.ToInt16((gbRTL)))

        UC.Common.CommonUtility.ApplyFont(Me)
        ' Format-tab captions are localized only while miPgNumber is -1. CreateNewExcel checks the
        ' same value.
        If miPgNumber = -1 Then
            ApplyLanguageSettingsToFormat()
        End If

        pnlStep1.Mirrored = gbRTL
        pnlStep3.Mirrored = gbRTL
        pnlStep4.Mirrored = gbRTL
        pnlBottom.Mirrored = gbRTL
        pnlPrint.Mirrored = gbRTL
        pnlLeftFormat.Mirrored = gbRTL
        pnlLeftSort.Mirrored = gbRTL

        nudGridWidth.RightToLeft = miRTL
        nudXAxisOrientationAngle.RightToLeft = miRTL
        nudYAxisOrientationAngle.RightToLeft = miRTL
        chkShowBgColor.RightToLeft = miRTL
        chkShowLegendBorderColor.RightToLeft = miRTL
        chkShowPlotBgColor.RightToLeft = miRTL
        chkPlotShowBorder.RightToLeft = miRTL
        chkShowChartBorderColor.RightToLeft = miRTL
        chkShowChartBgColor.RightToLeft = miRTL
        chkTitleShowBorderColor.RightToLeft = miRTL
        chkLegendShowBgColor.RightToLeft = miRTL
        chkDataValue.RightToLeft = miRTL
        chkGridVisible.RightToLeft = miRTL
        chkXAxisVisible.RightToLeft = miRTL
        chkYAxisVisible.RightToLeft = miRTL
        chkLegendVisible.RightToLeft = miRTL

        cmbTemplate.RightToLeft = miRTL
        cmbGridStyle.RightToLeft = miRTL
        cmbXAxisOrientation.RightToLeft = miRTL
        cmbYAxisOrientation.RightToLeft = miRTL
        cmbLegendLocation.RightToLeft = miRTL
        txtTitleSubTitle.RightToLeft = miRTL
        txtTitleCaption.RightToLeft = miRTL
        txtFileName.RightToLeft = miRTL
        txtGalleryLocation.RightToLeft = miRTL

        xptbsFormat.RightToLeft = miRTL
        xptbsPrint.RightToLeft = miRTL
        xptbsSort.RightToLeft = miRTL
        xptbsWizard.RightToLeft = miRTL

        pnlExcel.Mirrored = gbRTL
        lvwTemplate.Mirrored = gbRTL
        spltAvlCol.Mirrored = gbRTL
        spltBottom.Mirrored = gbRTL
        spltRowPreview.Mirrored = gbRTL
        spltTopBottom.Mirrored = gbRTL
        ' The same 0/1 value as miRTL, computed inline.
        lstFiles.RightToLeft = Math.Abs(Convert.ToInt16((gbRTL)))
        lstAvl.Mirrored = gbRTL
        lstColumns.Mirrored = gbRTL
        lstPreview.Mirrored = gbRTL
        lstRows.Mirrored = gbRTL

        'Navigation Bar
        NvBar.diprop_CancelText = GetLngStringValue(xDocApplication, "CANCEL")
        ' The navigation bar exposes its button captions as properties, so each one is set from
        ' its own language key.
        NvBar.diprop_NextText = GetLngStringValue(xDocApplication, "NEXT")
        NvBar.diprop_BackText = GetLngStringValue(xDocApplication, "BACK")
        NvBar.diprop_FinishText = GetLngStringValue(xDocApplication, "FINISH")

        ' One ToolTip instance holds every tip. Several keys are reused: REMOVEHIGHLIGHTED,
        ' REMOVEALL, MOVEUP and MOVEDOWN serve both the row and column buttons.
        With tt
            .SetToolTip(btnStep1MoveToRows, GetLngStringValue(xDocApplication, "XAXIS"))
            .SetToolTip(btnStep1MoveToColumn, GetLngStringValue(xDocApplication, "YAXIS"))
            .SetToolTip(btnColRemove, GetLngStringValue(xDocApplication, "REMOVEHIGHLIGHTED"))
            .SetToolTip(btnColRemoveAll, GetLngStringValue(xDocApplication, "REMOVEALL"))
            .SetToolTip(btnColSortDown, GetLngStringValue(xDocApplication, "MOVEDOWN"))
            .SetToolTip(btncolsortup, GetLngStringValue(xDocApplication, "MOVEUP"))
            .SetToolTip(btnRowRemove, GetLngStringValue(xDocApplication, "REMOVEHIGHLIGHTED"))
            .SetToolTip(btnRowRemoveAll, GetLngStringValue(xDocApplication, "REMOVEALL"))
            .SetToolTip(btnRowSortDown, GetLngStringValue(xDocApplication, "MOVEDOWN"))
            .SetToolTip(btnRowSortUp, GetLngStringValue(xDocApplication, "MOVEUP"))
            .SetToolTip(picFormatNew, GetLngStringValue(xDocApplication, "NEW"))
            .SetToolTip(picFormatEdit, GetLngStringValue(xDocApplication, "EDIT"))
            .SetToolTip(picFormatSaveAs, GetLngStringValue(xDocApplication, "SAVEAS"))
            .SetToolTip(picFormatImport, GetLngStringValue(xDocApplication, "IMPORT"))
            .SetToolTip(btnOk, GetLngStringValue(xDocApplication, "OK"))
            .SetToolTip(btnCancel, GetLngStringValue(xDocApplication, "CANCEL"))
            .SetToolTip(btnApply, GetLngStringValue(xDocApplication, "APPLY"))
            .SetToolTip(btnClose, GetLngStringValue(xDocApplication, "CLOSE"))

            .SetToolTip(btnTemplateNew, GetLngStringValue(xDocApplication, "NEW"))
            .SetToolTip(btnTemplateDelete, GetLngStringValue(xDocApplication, "DELETE"))
            .SetToolTip(btnTemplateSave, GetLngStringValue(xDocApplication, "SAVE"))

            ' ShowAlways lets the tips appear even when the form is not the active window.
            .ShowAlways = True

            .Active = True
        End With

        With xptbsWizard
            .HeaderText = GetLngStringValue(xDocApplication, "PRES_WIZARD")
        End With

        With xptbsSort
            .HeaderText = GetLngStringValue(xDocApplication, "SORT")
        End With

        With xptbsXYAxis
            .HeaderText = GetLngStringValue(xDocApplication, "XYAXIS")
        End With

        With xptbsFormat
            .HeaderText = GetLngStringValue(xDocApplication, "FORMAT")
        End With

        With xptbsPrint
            ' This header joins two localized strings with " | ", so its text has no single
            ' language key.
            .HeaderText = GetLngStringValue(xDocApplication, "SAVE") & " | " & GetLngStringValue(xDocApplication, "PRINT")
        End With

        lnlSave.Text = GetLngStringValue(xDocApplication, "SAVE")
        lnlPrint.Text = GetLngStringValue(xDocApplication, "PRINT")
        lnlSaveAs.Text = GetLngStringValue(xDocApplication, "SAVEAS")
        ' Only the first tab page of tbcFormat is renamed here.
        tbcFormat.TabPages(0).Text = GetLngStringValue(xDocApplication, "FORMAT")
        lnlSlidebarSave.Text = GetLngStringValue(xDocApplication, "SAVE_TO_SIDEBAR")
        lnlCopyToClipBoard.Text = GetLngStringValue(xDocApplication, "COPY_TO_CLIPBOARD")

        cmbXAxisOrientation.RightToLeft = Math.Abs(Convert.ToInt16((gbRTL)))
        cmbYAxisOrientation.RightToLeft = Math.Abs(Convert.ToInt16((gbRTL)))
        cmbGridStyle.RightToLeft = Math.Abs(Convert.ToInt16((gbRTL)))
        cmbLegendLocation.RightToLeft = Math.Abs(Convert.ToInt16((gbRTL)))
        cmbTemplate.RightToLeft = Math.Abs(Convert.ToInt16((gbRTL)))
        txtTitleCaption.RightToLeft = Math.Abs(Convert.ToInt16((gbRTL)))
        txtTitleSubTitle.RightToLeft = Math.Abs(Convert.ToInt16((gbRTL)))

        nudGridWidth.RightToLeft = Math.Abs(Convert.ToInt16((gbRTL)))
        nudXAxisOrientationAngle.RightToLeft = Math.Abs(Convert.ToInt16((gbRTL)))
        nudYAxisOrientationAngle.RightToLeft = Math.Abs(Convert.ToInt16((gbRTL)))
        ' These two labels load the language document again through GetLanguageFile instead of
        ' using xDocApplication.
        Me.lblGalleryLocation.Text = GetLngStringValue(GetLanguageFile(), "GALLERYLOCATION")
        Me.lblPresentationName.Text = GetLngStringValue(GetLanguageFile(), "PRESENTATIONNAME")
        Me.lblPlotBgColor.Text = GetLngStringValue(xDocApplication, "BACKCOLOR")
        Me.lblShowChartBgColor.Text = GetLngStringValue(xDocApplication, "BACKCOLOR")
        Me.lblPlotBorderColor.Text = GetLngStringValue(xDocApplication, "BORDERCOLOR")
        Me.lblShowChartBorderColor.Text = GetLngStringValue(xDocApplication, "BORDERCOLOR")
        Me.lblTitleShowBorderColor.Text = GetLngStringValue(xDocApplication, "BORDERCOLOR")
        Me.lblShowLegendBorderColor.Text = GetLngStringValue(xDocApplication, "BORDERCOLOR")
        Me.lblPlotArea.Text = GetLngStringValue(xDocApplication, "PLOT_AREA")
        Me.lblChartArea.Text = GetLngStringValue(xDocApplication, "CHART_AREA")
        Me.lblDataValue.Text = GetLngStringValue(xDocApplication, "DATAVALUE")
        ' The toolbar user control localizes its own items.
        DI5_ToolBar1.ApplyLanguageSettings()
        tt = Nothing
        xDocApplication = Nothing
    End Sub
#End Region
#End Region
#Region "Public Functions & Subs"
    ''' <summary>
    ''' Builds a comma-joined string of item Tags for each of the Available, Columns and Rows list
    ''' views, in display order. It compares each string with the last one seen in msAvl, msAvlCols
    ''' or msAvlRows. Any difference stores the new string and sets mbRegenrateGraph. Nothing here
    ''' clears that flag.
    ''' </summary>
    Private Sub isProcessingRequired()
        Dim tmpAvl As String = ""
        For Each item As ListViewItem In lstAvl.Items
            If tmpAvl.Length > 0 Then
                tmpAvl = tmpAvl & ","
            End If
            ' Order matters. Tags "A","B" give "A,B", and swapping the items gives "B,A", which no
            ' longer matches and forces a rebuild. An empty list gives "".
            tmpAvl = tmpAvl & item.Tag
        Next

        If Not tmpAvl = msAvl Then
            msAvl = tmpAvl
            mbRegenrateGraph = True
        End If

        tmpAvl = ""
        For Each item As ListViewItem In lstColumns.Items
            If tmpAvl.Length > 0 Then
                tmpAvl = tmpAvl & ","
            End If
            tmpAvl = tmpAvl & item.Tag
        Next

        If Not tmpAvl = msAvlCols Then
            msAvlCols = tmpAvl
            mbRegenrateGraph = True
        End If

        tmpAvl = ""
        For Each item As ListViewItem In lstRows.Items
            If tmpAvl.Length > 0 Then
                tmpAvl = tmpAvl & ","
            End If
            tmpAvl = tmpAvl & item.Tag
        Next

        If Not tmpAvl = msAvlRows Then
            msAvlRows = tmpAvl
            mbRegenrateGraph = True
        End If
    End Sub

#End Region
#Region "Private Functions"
    ''' <summary>
    ''' Returns 80% of the primary screen's size in each dimension.
    ''' </summary>
    Private Function ScreenSize() As System.Drawing.Size
        Try
            ' Example: a width of 1920 gives 1920 - 1920*20/100 = 1920 - 384 = 1536. The division
            ' is floating point, so CInt rounds the result. For instance, 1366 - 273.2 = 1092.8
            ' becomes 1093.
            Dim width As Integer = CInt(System.Windows.Forms.Screen.PrimaryScreen.Bounds.Width - (System.Windows.Forms.Screen.PrimaryScreen.Bounds.Width * 20 / 100))
            Dim height As Integer = CInt(System.Windows.Forms.Screen.PrimaryScreen.Bounds.Height - (System.Windows.Forms.Screen.PrimaryScreen.Bounds.Height * 20 / 100))

            Return New System.Drawing.Size(width, height)
        Catch ex As Exception
            ' Any failure while reading the screen bounds falls back to a fixed 800 by 800 size.
            Return New System.Drawing.Size(800, 800)
        End Try
    End Function
    ''' <summary>
    ''' The result depends only on miPgNumber: False when it is -1, and True otherwise.
    ''' </summary>
    Private Function CreateNewExcel(ByVal tempGP As GraphPresentation) As Boolean
        Dim success As Boolean = True
        Try
            If miPgNumber = -1 Then
                success = False
            End If
        Catch ex As Exception

        End Try
        Return success
    End Function
#End Region
#Region "Minor subs"
    Private Sub MovetoXaxis()
        Try
            ' Acts only when the user preference chart type is 5 and _WizardMode is 0. It adds
            ' entries from Fields.Columns into Fields.Rows. Any exception is swallowed, so a
            ' failure leaves the fields as they were.
            If _DbUserPreference.Chart.ChartType = 5 AndAlso _WizardMode = 0 Then
                Dim iCount As Integer = GraphPresentation.TablePresentation.Fields.Columns.Count
                Dim iCnt As Integer = 0
                While iCnt < iCount
                    GraphPresentation.TablePresentation.Fields.Rows.Add(GraphPresentation.TablePresentation.Fields.Columns(iCnt))
                    iCount -= 1
                End While
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Disables the toolbar, both task-bar groups and the four format picture buttons.
    ''' EnableOnWorkopenOpen re-enables exactly this set, so the two lists must be kept in step.
    ''' </summary>
    Public Sub DisableOnClose()
        DI5_ToolBar1.Enabled = False
        xptbsXYAxis.Enabled = False
        xptbsWizard.Enabled = False
        picFormatNew.Enabled = False
        picFormatEdit.Enabled = False
        picFormatSaveAs.Enabled = False
        picFormatImport.Enabled = False
    End Sub

    Public Sub EnableOnWorkopenOpen()
        DI5_ToolBar1.Enabled = True
        xptbsXYAxis.Enabled = True
        xptbsWizard.Enabled = True
        picFormatNew.Enabled = True
        picFormatEdit.Enabled = True
        picFormatSaveAs.Enabled = True
        picFormatImport.Enabled = True
    End Sub

    ''' <summary>
    ''' pnlNavigation's visibility stands for the current mode. If it is visible, the form is in
    ''' wizard mode and switches to single-step mode. Otherwise it switches to wizard mode. Both
    ''' branches land on page 2 and swap which of pnlNavigation and pnlBottom is shown.
    ''' </summary>
    Private Sub xptbsWizard_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles xptbsWizard.Click
        If pnlNavigation.Visible = True Then
            _PresentationMode = GraphPresentationMode.SingleStepMode
            miPgNumber = 2
            pnlNavigation.Visible = False
            pnlBottom.Visible = True
            If String.IsNullOrEmpty(_ReportName) Then
                Me.Text = GaltaRio.Lib.DI_LibBAL.Utility.DILanguage.GetLanguageString("GRAPH")
            Else
                ' The title becomes the report's file name without its folder or extension.
                Me.Text = System.IO.Path.GetFileNameWithoutExtension(_ReportName)
            End If
        Else
            _PresentationMode = GraphPresentationMode.WizardMode
            'set mbRegenrateGraph = false - bcz when wizard mode starts - then graphpresentation changes are considered valid (graph already updated)
            mbRegenrateGraph = False
            miPgNumber = 2
            pnlNavigation.Visible = True
            pnlBottom.Visible = False
            If String.IsNullOrEmpty(_ReportName) Then
                ' The title is assembled from the localized words, for example "Graph Wizard -
                ' Step 2 of 3". The step numbers are fixed here.
                Me.Text = GaltaRio.Lib.DI_LibBAL.Utility.DILanguage.GetLanguageString("GRAPHWIZARD") & " - " & GaltaRio.Lib.DI_LibBAL.Utility.DILanguage.GetLanguageString("STEP") & " 2 " & GaltaRio.Lib.DI_LibBAL.Utility.DILanguage.GetLanguageString("OF") & " 3"
            Else
                Me.Text = GaltaRio.Lib.DI_LibBAL.Utility.DILanguage.GetLanguageString("GRAPHWIZARD") & " - " & GaltaRio.Lib.DI_LibBAL.Utility.DILanguage.GetLanguageString("STEP") & " 2 " & GaltaRio.Lib.DI_LibBAL.Utility.DILanguage.GetLanguageString("OF") & " 3 - " & System.IO.Path.GetFileNameWithoutExtension(_ReportName)
            End If
        End If
    End Sub

    Private Sub xptbsWizard_Expanded(ByVal sender As Object, ByVal e As System.EventArgs) Handles xptbsWizard.Expanded
        ' The group is collapsed again as soon as it expands, so clicking it only runs the Click
        ' handler.
        xptbsWizard.IsExpanded = False
    End Sub

    ''' <summary>
    ''' Opens a second frmGraphWizard modally, in single-step mode on page 1, with ParentRef
    ''' pointing back here. This form's GraphPresentation, snapshot, connection, query and
    ''' preferences are handed over. The style template is passed as a clone, so edits in the child
    ''' do not reach TempStyleTemplate directly.
    ''' </summary>
    Private Sub xptbsXYAxis_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles xptbsXYAxis.Click

        _ApplyCustomSize = True
        Dim frmGraph As New frmGraphWizard()
        frmGraph.PresentationMode = GraphPresentationMode.SingleStepMode
        frmGraph.GraphPresentation = GraphPresentation
        frmGraph._WizardMode = 0
        frmGraph.ApplyCustomSize = True
        frmGraph._ExcelFileName = _ExcelFileName

        frmGraph.TempGraphPresentation = TempGraphPresentation
        frmGraph.TempStyleTemplate = CType(TempStyleTemplate.Clone, StyleTemplate)

        frmGraph.DbConnection = Me._DbConnection
        frmGraph.DbUserPreference = Me._DbUserPreference
        frmGraph.DbQuery = Me._DbQuery

        frmGraph.miPgNumber = 1
        frmGraph.ParentRef = Me
        If _DbUserPreference.General.ShowExcel Then
            ' Excel automation calls can fail when the thread culture is not English. The culture
            ' is forced to en-US only for the zoom call and restored in Finally, even on error.
            ' Errors from the zoom itself are ignored.
            Dim crtCulture As CultureInfo = Thread.CurrentThread.CurrentCulture
            Try
                Thread.CurrentThread.CurrentCulture = New CultureInfo("en-US")
                goExcel.ExcelApp.ActiveWindow.Zoom = 75
            Catch ex As Exception
            Finally
                Thread.CurrentThread.CurrentCulture = crtCulture
            End Try
        End If
        ' Any result other than Cancel counts as accepted. This form then takes the child's Excel
        ' file name and re-applies the presentation while miPgNumber is 1.
        If Not frmGraph.ShowDialog() = Windows.Forms.DialogResult.Cancel Then
            miPgNumber = 1
            _ExcelFileName = frmGraph._ExcelFileName
            ApplyFormat = TemplateComparison.ApplyWithoutCompare
            UpdatePresentation()
            UpdateSteps()
            ' The snapshot is re-taken after the update, so a later Cancel in the axis editor
            ' reverts to this accepted state.
            TempGraphPresentation = CType(GraphPresentation.Clone, GraphPresentation)

        Else
            'cancel button is clicked so revert back
            UpdateFields(frmGraph.TempGraphPresentation)
        End If
        ' The style snapshot is refreshed in both branches, taken from the presentation's current
        ' appearance.
        TempStyleTemplate = CType(GraphPresentation.GraphAppearence.Clone, StyleTemplate)
        ApplyCustomSize = False
        Me.Refresh()
        frmGraph.Dispose()
        System.GC.Collect()

        ' Page 1 was only needed while the accepted changes were applied. The form returns to page
        ' 2 either way.
        miPgNumber = 2

    End Sub
    Private Sub xptbsXYAxis_Expanded(ByVal sender As Object, ByVal e As System.EventArgs) Handles xptbsXYAxis.Expanded
        xptbsXYAxis.IsExpanded = False
    End Sub

    ''' <summary>
    ''' Clears each of the Rows, Columns, Available and Sort lists of this form's presentation. It
    ''' then refills them from tempPresentation in the same order, adding the Field objects as they
    ''' are.
    ''' </summary>
    Private Sub UpdateFields(ByVal tempPresentation As GraphPresentation)
        Me.GraphPresentation.TablePresentation.Fields.Rows.Clear()
        For Each fld As TableGraph.Field In tempPresentation.TablePresentation.Fields.Rows
            GraphPresentation.TablePresentation.Fields.Rows.Add(fld)
        Next
        Me.GraphPresentation.TablePresentation.Fields.Columns.Clear()
        For Each fld As TableGraph.Field In tempPresentation.TablePresentation.Fields.Columns
            Me.GraphPresentation.TablePresentation.Fields.Columns.Add(fld)
        Next
        Me.GraphPresentation.TablePresentation.Fields.Available.Clear()
        For Each fld As TableGraph.Field In tempPresentation.TablePresentation.Fields.Available
            GraphPresentation.TablePresentation.Fields.Available.Add(fld)
        Next
        Me.GraphPresentation.TablePresentation.Fields.Sort.Clear()
        For Each fld As TableGraph.Field In tempPresentation.TablePresentation.Fields.Sort
            Me.GraphPresentation.TablePresentation.Fields.Sort.Add(fld)
        Next
    End Sub
    Private Sub FillSort()
        ' Setting chkDataValue.Checked below still runs its CheckedChanged handler. The flag
        ' only skips the presentation update there. The handler still rewrites Sort (to
        ' Area_Name then TimePeriod, or to the data value in the order read before), and
        ' re-takes the TempGraphPresentation snapshot.
        SupressSortByDataValueEvent = True
        ' An empty Sort list skips the checkbox entirely and only shows the ascending icon.
        If Me.GraphPresentation.TablePresentation.Fields.Sort.Count > 0 Then
            Dim oValueSort As TableGraph.Field = Me.GraphPresentation.TablePresentation.Fields.Sort("Data_Value")
            ' Unchecking first means that a box which was already checked fires its handler again
            ' when re-checked. That rebuilds Sort from the direction just read into
            ' mbSortOrderAsc.
            chkDataValue.Checked = False
            If Not IsNothing(oValueSort) Then
                mbSortOrderAsc = (oValueSort.SortType = TableGraph.OrderType.Ascending)
                chkDataValue.Checked = True

                ' By this point the handler has rebuilt Sort with Data_Value, so this lookup finds
                ' it. Image 9 marks ascending and image 10 marks descending.
                If GraphPresentation.TablePresentation.Fields.Sort("Data_Value").SortType = TableGraph.OrderType.Ascending Then
                    picOrderType.Image = goFrmMain.imgLst_16x16.Images(9)
                Else
                    picOrderType.Image = goFrmMain.imgLst_16x16.Images(10)
                End If
            End If

        Else
            picOrderType.Image = goFrmMain.imgLst_16x16.Images(9)
        End If
        SupressSortByDataValueEvent = False
    End Sub

    ''' <summary>
    ''' Checked leaves Data_Value as the only sort field, with its direction taken from
    ''' mbSortOrderAsc. Unchecked sorts by Area_Name and then TimePeriod.
    ''' </summary>
    Private Sub chkDataValue_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkDataValue.CheckedChanged
        If chkDataValue.Checked Then
            If GraphPresentation.TablePresentation.Fields.Sort.Count > 0 Then
                GraphPresentation.TablePresentation.Fields.Sort.Clear()
            End If
            GraphPresentation.TablePresentation.Fields.Sort.Add(GraphPresentation.TablePresentation.Fields.All("Data_Value"))
            If mbSortOrderAsc Then
                GraphPresentation.TablePresentation.Fields.Sort("Data_Value").SortType = TableGraph.OrderType.Ascending
            Else
                GraphPresentation.TablePresentation.Fields.Sort("Data_Value").SortType = TableGraph.OrderType.Descending
            End If
        Else

            GraphPresentation.TablePresentation.Fields.Sort.Clear()
            GraphPresentation.TablePresentation.Fields.Sort.Add(GraphPresentation.TablePresentation.Fields.All("Area_Name"))
            GraphPresentation.TablePresentation.Fields.Sort.Add(GraphPresentation.TablePresentation.Fields.All("TimePeriod"))
        End If
        ' When FillSort has raised the flag, this step is skipped and only the Sort list and
        ' snapshot change. A user click goes on to update the presentation and flags the graph for
        ' a rebuild.
        If SupressSortByDataValueEvent = False Then
            ' ApplyWithoutCompare must be set before UpdatePresentation so the sort change is
            ' applied in that mode. The mode is then put back to ApplyWithCompare for later
            ' updates.
            ApplyFormat = TemplateComparison.ApplyWithoutCompare
            UpdatePresentation()

            ApplyFormat = TemplateComparison.ApplyWithCompare
            mbRegenrateGraph = True
        End If

        ' The snapshot is taken even when the event is suppressed, so the sort state read by
        ' FillSort becomes the baseline.
        TempGraphPresentation = CType(GraphPresentation.Clone, GraphPresentation)
    End Sub

    ''' <summary>
    ''' Flips the Data_Value sort direction and its icon, but only when the checkbox is checked and
    ''' Sort is non-empty. Otherwise the click does nothing.
    ''' </summary>
    Private Sub picOrderType_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles picOrderType.Click
        If chkDataValue.Checked AndAlso GraphPresentation.TablePresentation.Fields.Sort.Count > 0 Then
            If GraphPresentation.TablePresentation.Fields.Sort("Data_Value").SortType = TableGraph.OrderType.Ascending Then
                GraphPresentation.TablePresentation.Fields.Sort("Data_Value").SortType = OrderType.Descending
                picOrderType.Image = goFrmMain.imgLst_16x16.Images(10)
            Else
                GraphPresentation.TablePresentation.Fields.Sort("Data_Value").SortType = OrderType.Ascending
                picOrderType.Image = goFrmMain.imgLst_16x16.Images(9)
            End If
            ' This follows the same order as the checkbox handler: apply without compare, restore
            ' compare mode, then re-snapshot. It does not set mbRegenrateGraph.
            ApplyFormat = TemplateComparison.ApplyWithoutCompare
            UpdatePresentation()

            ApplyFormat = TemplateComparison.ApplyWithCompare
            TempGraphPresentation = CType(GraphPresentation.Clone, GraphPresentation)
        End If
    End Sub
#End Region

End Class
