' Runs the data-view grid's server-side sorting and page navigation, the group-row icons, the
' switch between the plain grid and the pivoted spreadsheet view, and the filtering of data by
' comments (notes). The flag mbProcessing is shared by the sort and page handlers: code that
' changes the sort list or page index itself sets it first so the event that follows does not
' fetch again. The pivoted view flows from SetTablePresentationObject through GenerateAdvanceView,
' which writes and caches a workbook, to LoadSpreadsheetGear, which shows it. Comment filtering
' reads its settings in SetCommentsFilter, saves the current selection for ResetOriginalDataView,
' and then runs ApplyCommentsFilter.
Imports System.Data
Imports System.IO
Imports System.IO.Path
Imports System.Text
Imports GaltaRio.Lib.DI_LibBAL
Imports GaltaRio.Lib.DI_LibBAL.UI.Presentations
Imports GaltaRio.Lib.DI_LibBAL.UI.Presentations.Table
Imports GaltaRio.Lib.DI_LibDAL
Imports GaltaRio.UC.DI_UCWaitControl
Imports GaltaRio.UC.DI_UCMessageBoxControl

Partial Public Class frmData
    Inherits GaltaRio.UC.DI_UCRTLControl.RTLForm

#Region " Comments Variables Declaration "
    'Comments filter condition 0 = All Comments, 1 = Classification only, 2 = Note only
#End Region

#Region " Advance View Variables "

#End Region

    ''' <summary>
    ''' Turns a header sort into a database sort when the grid holds only one page of many, or when
    ''' Data_Value is sorted. Changes to group-by columns, and the sort entries this handler adds
    ''' itself, are skipped through mbProcessing. Errors are swallowed, so a failed sort leaves the
    ''' grid as it was.
    ''' </summary>
    Private Sub dgdata_AfterSortChange(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinGrid.BandEventArgs) Handles dgdata.AfterSortChange
        ' The group-by count from before this event is kept so a grouping change can be told apart
        ' from a plain column sort.
        Dim iCountGroupingColumns As Integer = miGroupingColumnCount
        miGroupingColumnCount = 0
        For iCount As Integer = 0 To dgdata.DisplayLayout.Bands(0).Columns.Count - 1 Step 1
            If dgdata.DisplayLayout.Bands(0).Columns(iCount).IsGroupByColumn = True Then
                miGroupingColumnCount += 1
            End If
        Next
        ' A changed group-by count means the user dragged a column into or out of the group box.
        ' Setting the flag makes the branch below consume it, so no fetch is done.
        If (iCountGroupingColumns <> miGroupingColumnCount) Then
            mbProcessing = True
        End If

        If mbProcessing Then
            mbProcessing = False
        Else
            Try
                'Order By Column(s) in ascending order thru column(s)
                If dgdata.DisplayLayout.Bands(0).SortedColumns.Count > 0 Then
                    ' The sort list is indexed by the group-by count, so the entry taken is the
                    ' one just after as many entries as there are grouped columns. With one
                    ' grouped column it is index 1.
                    Dim olColumn As Infragistics.Win.UltraWinGrid.UltraGridColumn = dgdata.DisplayLayout.Bands(0).SortedColumns(miGroupingColumnCount)
                    Dim sColumnName As String = String.Empty
                    Dim sSortFields As String = String.Empty
                    Dim IsReversed As Boolean = False

                    ' If reading Key fails, sColumnName stays empty and the non-Data_Value branch
                    ' builds a sort string without a column name.
                    Try
                        sColumnName = olColumn.Key
                    Catch ex As Exception
                    End Try
                    ' Data_Value is sorted through three stored fields, so ascending gives
                    ' "DataType ASC,NumericData ASC,TextualData ASC". If the indicator is neither
                    ' ascending nor descending, sSortFields stays empty and an empty sort is
                    ' stored.
                    If sColumnName = "Data_Value" Then
                        If olColumn.SortIndicator = Infragistics.Win.UltraWinGrid.SortIndicator.Ascending Then
                            sSortFields = sSortFields & "DataType ASC,NumericData ASC,TextualData ASC"
                            IsReversed = False
                        ElseIf olColumn.SortIndicator = Infragistics.Win.UltraWinGrid.SortIndicator.Descending Then
                            sSortFields = sSortFields & "DataType DESC,NumericData DESC,TextualData DESC"
                            ' IsReversed is later passed as the descending argument of
                            ' SortedColumns.Add, so the indicators put back after the fetch match
                            ' the direction chosen.
                            IsReversed = True
                        End If
                    Else
                        If olColumn.SortIndicator = Infragistics.Win.UltraWinGrid.SortIndicator.Ascending Then
                            sSortFields = sSortFields & sColumnName & " ASC"
                            IsReversed = False
                        ElseIf olColumn.SortIndicator = Infragistics.Win.UltraWinGrid.SortIndicator.Descending Then
                            sSortFields = sSortFields & sColumnName & " DESC"
                            IsReversed = True
                        End If
                    End If
                    ' The sort string is stored in the user preference so that GetData can order
                    ' the query by it.
                    goUserPreference.DataView.SortFields = sSortFields

                    ' With a single page and an ordinary column, every row is already in the
                    ' grid's source and the grid sorts locally. Otherwise the rows are fetched
                    ' again in the new order.
                    If goDIDataView.PageCount > 1 Or sColumnName.ToLower = "Data_Value".ToLower Then
                        'if sortind column is not an id Column, Retrive data from db
                        'Retrieve information according to the data view options
                        Dim bAllowFiltering As Infragistics.Win.DefaultableBoolean = dgdata.DisplayLayout.Bands(0).Override.AllowRowFiltering

                        ' The filter setting is read before the fetch. If the fetch turns row
                        ' filtering on when it was off, the next lines turn it off again and
                        ' untick the menu item.
                        GetData(GetDataAction.Sort, "")
                        If (bAllowFiltering = Infragistics.Win.DefaultableBoolean.False And dgdata.DisplayLayout.Bands(0).Override.AllowRowFiltering = Infragistics.Win.DefaultableBoolean.True) Then
                            mnuAutoFilter.Checked = False
                            dgdata.DisplayLayout.Bands(0).Override.AllowRowFiltering = Infragistics.Win.DefaultableBoolean.False
                        End If

                        ' The fetch rebuilds the grid and drops the sort indicators, so they are
                        ' added back here. Each Add raises this event again, so mbProcessing is
                        ' set before every call to make that event a no-op.
                        If sColumnName.ToLower = "Data_Value".ToLower Then
                            mbProcessing = True
                            dgdata.DisplayLayout.Bands(0).SortedColumns.Add("DataType", IsReversed)
                            mbProcessing = True
                            dgdata.DisplayLayout.Bands(0).SortedColumns.Add("NumericData", IsReversed)
                            mbProcessing = True
                            dgdata.DisplayLayout.Bands(0).SortedColumns.Add("TextualData", IsReversed)
                            mbProcessing = True
                            dgdata.DisplayLayout.Bands(0).SortedColumns.Add(olColumn.Key, IsReversed)
                        Else
                            mbProcessing = True
                            dgdata.DisplayLayout.Bands(0).SortedColumns.Add(olColumn.Key, IsReversed)
                        End If
                    Else
                        'Data sorting - Only for current page
                        'There is no need to take data for other pages as all data is already exists in underlying datasource
                    End If
                End If
            Catch ex As Exception

            End Try
        End If
    End Sub

    ''' <summary>
    ''' Puts an icon on group-by rows for indicator, unit, subgroup, area and IC columns when icons
    ''' are present. The group value is looked up in the grid's DataTable to find the matching ID
    ''' for GetIcon.
    ''' </summary>
    Private Sub dgdata_InitializeGroupByRow(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinGrid.InitializeGroupByRowEventArgs) Handles dgdata.InitializeGroupByRow
        Try
            If gbIconExists Then
                Dim iElementNId As Integer
                Dim scol As String = e.Row.Column.Key
                If scol = "Indicator_Name" Then
                    ' Single quotes are doubled for the DataTable.Select filter, so the value
                    ' O'Brien becomes 'O''Brien'. Only the first matching row is used. If no row
                    ' matches, indexing (0) throws, the exception is caught, and the row gets no
                    ' icon.
                    iElementNId = CType(Me.dgdata.DataSource, DataTable).Select("Indicator_Name = '" & Convert.ToString(e.Row.Value).Replace("'", "''") & "'")(0)("Indicator_NId")
                    e.Row.Appearance.Image = GetIcon(iElementNId, Queries.IconElementType.Indicator)
                ElseIf scol = "Unit_Name" Then
                    iElementNId = CType(Me.dgdata.DataSource, DataTable).Select("Unit_Name = '" & Convert.ToString(e.Row.Value).Replace("'", "''") & "'")(0)("Unit_NId")
                    e.Row.Appearance.Image = GetIcon(iElementNId, Queries.IconElementType.Unit)
                ElseIf scol = "Subgroup_Val" Then
                    iElementNId = CType(Me.dgdata.DataSource, DataTable).Select("Subgroup_Val = '" & Convert.ToString(e.Row.Value).Replace("'", "''") & "'")(0)("Subgroup_Val_NId")
                    e.Row.Appearance.Image = GetIcon(iElementNId, Queries.IconElementType.Subgroup)
                ElseIf scol = "Area_Name" Then
                    iElementNId = CType(Me.dgdata.DataSource, DataTable).Select("Area_Name = '" & Convert.ToString(e.Row.Value).Replace("'", "''") & "'")(0)("Area_NId")
                    e.Row.Appearance.Image = GetIcon(iElementNId, Queries.IconElementType.Area)
                ElseIf scol = "IC_Name" Then
                    iElementNId = CType(Me.dgdata.DataSource, DataTable).Select("IC_Name  ='" & Convert.ToString(e.Row.Value).Replace("'", "''") & "'")(0)("IC_NId")
                    e.Row.Appearance.Image = GetIcon(iElementNId, Queries.IconElementType.IC)
                ElseIf scol = "Data_Value" Then

                End If
            End If
        Catch ex As Exception

        End Try
    End Sub

#Region " Pagging Related Procesures "

    ''' <summary>
    ''' Shows the group-by box if it is hidden and hides it if it is shown.
    ''' </summary>
    Private Sub picShowGroupyHeader_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles picShowGroupyHeader.Click
        If Me.dgdata.DisplayLayout.GroupByBox.Hidden = True Then
            Me.dgdata.DisplayLayout.GroupByBox.Hidden = False
        Else
            Me.dgdata.DisplayLayout.GroupByBox.Hidden = True
        End If
    End Sub

    ''' <summary>
    ''' On the last page nothing happens. If the list is empty, SelectedIndex (-1) equals Count - 1
    ''' (-1), so nothing happens either.
    ''' </summary>
    Private Sub imgNext_Click(ByVal sender As Object, ByVal e As EventArgs) Handles imgNext.Click
        If (Me.cmbPages.SelectedIndex = Me.cmbPages.Items.Count - 1) Then
        Else
            ' The flag is cleared so the SelectedIndexChanged raised by the next line loads the
            ' new page.
            mbProcessing = False
            Me.cmbPages.SelectedIndex += 1
        End If

    End Sub

    ''' <summary>
    ''' If there are no pages, Count - 1 is -1, which clears the selection instead of picking a
    ''' page.
    ''' </summary>
    Private Sub imgLast_Click(ByVal sender As Object, ByVal e As EventArgs) Handles imgLast.Click
        mbProcessing = False
        Me.cmbPages.SelectedIndex = Me.cmbPages.Items.Count - 1
    End Sub

    ''' <summary>
    ''' Every page change comes through here. A page is fetched only when mbProcessing is clear, so
    ''' code that sets the index itself can set the flag to stop a reload.
    ''' </summary>
    Private Sub cmbPages_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles cmbPages.SelectedIndexChanged
        If mbProcessing = True Then
        Else
            GetData(GetDataAction.None, "")
        End If
    End Sub

    ''' <summary>
    ''' Clearing the flag first makes the index change below load page one.
    ''' </summary>
    Private Sub imgFirst_Click(ByVal sender As Object, ByVal e As EventArgs) Handles imgFirst.Click
        mbProcessing = False
        Me.cmbPages.SelectedIndex = 0
    End Sub

    ''' <summary>
    ''' On the first page, an index of -1 is refused and nothing is loaded.
    ''' </summary>
    Private Sub imgPrevious_Click(ByVal sender As Object, ByVal e As EventArgs) Handles imgPrevious.Click
        If ((Me.cmbPages.SelectedIndex - 1) < 0) Then
        Else
            mbProcessing = False
            Me.cmbPages.SelectedIndex -= 1
        End If
    End Sub

    Private Sub mnuCount_Click(ByVal sender As Object, ByVal e As EventArgs)


    End Sub

    Private Sub mnuSelectAll_Click(ByVal sender As Object, ByVal e As EventArgs)

    End Sub

    ''' <summary>
    ''' Toggles between the grid and the advance-view panel. The panel is shown only when full data
    ''' has been generated, there is at least one record, and the count is within the table
    ''' presentation limit. Above the limit an error message is shown and the grid stays in view.
    ''' </summary>
    Private Sub ToggleSimpleAdvanceViewForData()
        If Me.dgdata.Visible = True Then
            'This case if used to show full data in advance view
            If mbFullDataViewGenerated Then
                If goDIDataView.PresentationRecordCount > 0 Then
                    If goDIDataView.PresentationRecordCount > goUserPreference.DataView.TablePresentationLimit Then
                        MessageBoxControl.ShowMsg(DIMessage.mMsg_Generate_TableExecl, Msg_IconType.Msg_Error, Msg_ButtonType.OK, True)
                    Else
                        Me.dgdata.Visible = False
                        ' The grid's Dock is cleared before the panel is set to Fill, so the two
                        ' controls do not both try to fill the form.
                        Me.dgdata.Dock = DockStyle.None
                        Me.pnlDataViewAdvance.Dock = DockStyle.Fill
                        Me.pnlDataViewAdvance.Visible = True
                        Me.Refresh()
                    End If
                Else
                    Exit Sub
                End If
            Else

            End If
        Else
            ' Switching back reverses the same steps: the panel is hidden and undocked, then the
            ' grid fills the form.
            Me.pnlDataViewAdvance.Visible = False
            Me.pnlDataViewAdvance.Dock = DockStyle.None
            Me.dgdata.Dock = DockStyle.Fill
            Me.dgdata.Visible = True
        End If
    End Sub

    ''' <summary>
    ''' Keeps one TablePresentation across calls and rebuilds it only when the user selection has
    ''' changed. The denominator, metadata and IC settings are applied again on every call, so menu
    ''' changes take effect even on a kept object.
    ''' </summary>
    Private Sub SetTablePresentationObject()
        If goUserPreference.UserSelection.UserSelectionChanged = True Then
            TablePresentation = Nothing
        End If
        If IsNothing(TablePresentation) Then
            TablePresentation = New TablePresentation(goDIDataView, goDIConnection, goDIQueries, goUserPreference, gsLanguageFilePath)
        End If
        TablePresentation.TemplateStyle.Denominator.Show = mnuDenominator.Checked

        TablePresentation.SetMetadataInfo(goUserPreference.DataView.MetadataIndicatorField, _
                                          goUserPreference.DataView.MetadataAreaField, goUserPreference.DataView.MetadataSourceField)
        TablePresentation.SetICInfo(goUserPreference.DataView.ICFields)
    End Sub

    ''' <summary>
    ''' Needs TablePresentation set, since it is used without a null check. The table is written as
    ''' a workbook under gsFldrStock Temp\Table. Then the file is copied into the cache folder as
    ''' TableCache, the presentation is saved beside it, and a clone is kept in
    ''' TempTablePresentation.
    ''' </summary>
    Private Sub GenerateAdvanceView()
        If IsNothing(goExcel) OrElse IsNothing(goExcel.ExcelApp) Then
            Dim iExecl As Integer = 0
        Else
            Dim iExecl As Integer = 1
            ' When an Excel application is held in goExcel, its workbook is closed before a new
            ' one is generated.
            goExcel.CloseWorkbook()
        End If

        ' These settings make the generated table hide the source, suppress duplicates, show
        ' footnotes separately and omit the title and subtitle rows.
        TablePresentation.ShowSource = False
        TablePresentation.SuppressDuplicate = True
        TablePresentation.TemplateStyle.Footnotes.FontTemplate.TableFootnoteInLine = FootNoteDisplayStyle.Separate
        TablePresentation.HideTitleSubtitleRows = True
        ExcelFileName = TablePresentation.GeneratePresentation(gsFldrStock & "Temp\Table")

        'For Displaying the excel into the Spread sheet
        If Not String.IsNullOrEmpty(ExcelFileName) Then
            If Not Directory.Exists(msFldrCache) Then
                Directory.CreateDirectory(msFldrCache)
            End If
            ' The copy overwrites any earlier cache file (True), so the cache always holds the
            ' latest generated table.
            File.Copy(Combine(gsFldrStock, "Temp\Table\" & ExcelFileName), Combine(msFldrCache, TableCache), True)
            TablePresentation.Save(Combine(msFldrCache, SERIALIZE_TABLE_CACHE), False)
            ' The clone is kept apart from TablePresentation, so later pivoting of the live object
            ' does not change it.
            TempTablePresentation = CType(TablePresentation.Clone, TablePresentation)
        End If
    End Sub

    ''' <summary>
    ''' Loads a workbook into moSpreadsheet with the culture set to en-US. The old culture is
    ''' restored in Finally even if loading fails.
    ''' </summary>
    Private Sub LoadSpreadsheetGear(ByVal excelfilename As String)
        Dim oldCulture As System.Globalization.CultureInfo = System.Threading.Thread.CurrentThread.CurrentCulture
        '' Please make sure that there are no other thread breaks if u want to change the ordering
        'of the cultures. Otherwise there would be a solid wall facing your unit testing with 
        'spreadsheet gear.
        System.Threading.Thread.CurrentThread.CurrentCulture = New System.Globalization.CultureInfo("en-US") 'For multilingual

        ' The lock on the view is held while its workbook is swapped, and it is released in
        ' Finally.
        moSpreadsheet.GetLock()
        Try
        ' Any workbook already shown is closed before the new one replaces it.
        If Not IsNothing(moSpreadsheet.ActiveWorkbook) Then moSpreadsheet.ActiveWorkbook.Close()
        moSpreadsheet.Visible = True

        ' A bare name has no directory part and is resolved against the generated-table folder, so
        ' "Table.xls" opens gsFldrStock & "Temp\Table\Table.xls". A full path is opened as given.
        If Not String.IsNullOrEmpty(GetDirectoryName(excelfilename)) Then
            moSpreadsheet.ActiveWorkbook = SpreadsheetGear.Factory.GetWorkbook(excelfilename)
        Else
            moSpreadsheet.ActiveWorkbook = SpreadsheetGear.Factory.GetWorkbook(gsFldrStock & "Temp\Table\" & excelfilename)
        End If

        ' Tabs, headings and gridlines are hidden so the sheet looks like a table and not like a
        ' spreadsheet.
        moSpreadsheet.ActiveWorkbookWindowInfo.DisplayWorkbookTabs = False
        moSpreadsheet.ActiveWorksheetWindowInfo.DisplayHeadings = False
        moSpreadsheet.ActiveWorksheetWindowInfo.DisplayGridlines = False
        Finally
            moSpreadsheet.ReleaseLock()

            System.Threading.Thread.CurrentThread.CurrentCulture = oldCulture
        End Try
    End Sub

    ''' <summary>
    ''' Does nothing unless the presentation has at least one row field. Otherwise it rotates
    ''' clockwise, regenerates the workbook, and loads it only if a file name was produced.
    ''' </summary>
    Private Sub btnClockwiseAdvPivoting_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnClockwiseAdvPivoting.Click
        If TablePresentation.Fields.Rows.Count > 0 Then
            Dim ow_Wait As New GaltaRio.UC.DI_UCWaitControl.WaitControl
            ow_Wait.ShowWaitAnimator()
            TablePresentation.RotateViewClockwise()
            GenerateAdvanceView()
            If Not String.IsNullOrEmpty(ExcelFileName) Then
                LoadSpreadsheetGear(ExcelFileName)
            End If
            ow_Wait.HideWaitAnimator()
        End If
    End Sub

    ''' <summary>
    ''' Same as the clockwise handler, but it calls RotateView for the other direction.
    ''' </summary>
    Private Sub btnAntiClockwiseAdvPivoting_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnAntiClockwiseAdvPivoting.Click
        If TablePresentation.Fields.Rows.Count > 0 Then
            Dim ow_Wait As New GaltaRio.UC.DI_UCWaitControl.WaitControl
            ow_Wait.ShowWaitAnimator()
            TablePresentation.RotateView()
            GenerateAdvanceView()
            If Not String.IsNullOrEmpty(ExcelFileName) Then
                LoadSpreadsheetGear(ExcelFileName)
            End If
            ow_Wait.HideWaitAnimator()
        End If
    End Sub

    ''' <summary>
    ''' Every cell edit is cancelled, so the pivoted view cannot be edited.
    ''' </summary>
    Private Sub moSpreadsheet_CellBeginEdit(ByVal sender As Object, ByVal e As SpreadsheetGear.Windows.Forms.CellBeginEditEventArgs) Handles moSpreadsheet.CellBeginEdit
        e.Cancel = True
    End Sub

    ''' <summary>
    ''' Opens the single-step table dialog on this form's TablePresentation, so the rows and columns
    ''' picked there are used by ShowAdvancePivot afterwards.
    ''' </summary>
    Private Sub btnAdvViewRowCol_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnAdvViewRowCol.Click
        Dim frmAdvancepivoting As New frmTable1
        frmAdvancepivoting.PresentationMode = frmTable1.TablePresentationMode.SingleStepMode
        frmAdvancepivoting.TablePresentation = TablePresentation
        frmAdvancepivoting.WizardMode = Presentation.WizardMode.BarGraph
        frmAdvancepivoting.ApplyCustomSize = True
        frmAdvancepivoting.miPgNumber = 1
        ' The dialog's Apply shows the change here at once (the dialog has no table window to
        ' update; without a row field it refuses, as OK does); closing it shows it again,
        ' however it was closed.
        AddHandler frmAdvancepivoting.btnApply.Click, Sub() If TablePresentation.Fields.Rows.Count > 0 Then ShowAdvancePivot()
        frmAdvancepivoting.ShowDialog()
        ShowAdvancePivot()
    End Sub

    ''' <summary>
    ''' Sets the sort order to the row fields in their current order, so rows [Area, Indicator] sort
    ''' by Area and then by Indicator. Then it regenerates and shows the workbook.
    ''' </summary>
    Private Sub ShowAdvancePivot()
        ' The sort list is rebuilt to match the row fields in their new order.
        TablePresentation.Fields.Sort.Clear()
        For iCount As Integer = 0 To TablePresentation.Fields.Rows.Count - 1 Step 1
            TablePresentation.Fields.Sort.Add(TablePresentation.Fields.Rows.Item(iCount))
        Next
        GenerateAdvanceView()
        If Not String.IsNullOrEmpty(ExcelFileName) Then
            LoadSpreadsheetGear(ExcelFileName)
        End If

    End Sub

#End Region

    Private Sub mnuInfo_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuInfo.Click
        ShowInformation()
    End Sub

    ''' <summary>
    ''' Takes the indicator, area and IC IDs from the active grid row and opens the metadata view
    ''' for them. When there is no active row, all three stay 0 and nothing opens.
    ''' </summary>
    Private Sub ShowInformation()
        Dim iIUS_NId As Integer
        Dim iArea_NId As Integer
        Dim iIC_NId As Integer

        If IsNothing(Me.dgdata.ActiveRow) = False Then
            With Me.dgdata.ActiveRow
                If IsNothing(.Cells) = False Then
                    ' The ID from the Indicator_NId column is stored in iIUS_NId and passed to
                    ' ShowMetadataInfo as its first argument.
                    iIUS_NId = .Cells("Indicator_NId").Value
                    iArea_NId = .Cells("Area_NId").Value
                    iIC_NId = .Cells("IC_NId").Value
                End If
            End With
        End If

        If iIUS_NId = 0 AndAlso iArea_NId = 0 AndAlso iIC_NId = 0 Then
            Return
        End If
        If (iIUS_NId <> 0 OrElse iArea_NId <> 0 OrElse iIC_NId <> 0) Then
            ShowMetadataInfo(iIUS_NId, iArea_NId, iIC_NId)
        End If
    End Sub

    Private Sub mnuFormatDVGrid_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuFormatDVGrid.Click
        ShowDataViewFormatForm(Me.dgdata)
    End Sub

    Private Sub mnuPrint_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuPrint.Click
        PrintDataView()
    End Sub

#Region " Graphics Button Reset Code"


    ''This Function only checks for the Original User Selsction file , and does not check for table cache.
    Public Sub ResetOriginalDataView() Handles CommentsControl1.uctNotes1_btnReset_Click
        'This resets the cache of table by restoring the original user selection file
        If File.Exists(Combine(gsFldrStock, OriginalUserSelection)) Then
            ' Reads the selection saved by SetCommentsFilter before a comment filter was applied,
            ' which undoes that filter.
            goUserPreference.UserSelection = GaltaRio.Lib.DI_LibDAL.UserSelection.UserSelection.Load(Combine(gsFldrStock, OriginalUserSelection))
            [Global].RefillIndicatorAreaTimeSource(True, True, True, True)
            ' The file keeps the selection as it was shown (unchanged), and ChangeView reloads
            ' only a changed selection.
            goUserPreference.UserSelection.UserSelectionChanged = True
            ChangeView(GetDataAction.NewData)
        End If
    End Sub


#End Region

#Region "Events related to Comments Control"
    ''' <summary>
    ''' Set and Apply the filter after user click on any notes in 
    ''' Notes list.
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub SetCommentsFilter() Handles CommentsControl1.uctNotes1_ShwRelatedDetails, CommentsControl1.uctNotes1_btnApply_Click
        ' Any error while reading settings or applying the filter is caught here and ignored, so
        ' the view stays as it was.
        Try

            'If Form is called from DX.exe
            If geDXType = [Global].DXType.Comments Then

                ' When run as the comments tool, the settings come from DX_Pref.xml. Its path is
                ' the data-admin path joined with the exchange_folder value from da.xml and then
                ' bin\DX_Pref.xml.
                Dim sPath_DA As String = GaltaRio.Lib.DI_LibBAL.Utility.DIRegistry.GetGaltaRioDataAdminPath
                Dim oIniDAReader As New DI5_INIFile.DI5_IniFileReader((sPath_DA & "\da.xml"))
                Dim iniWriter As DI5_INIFile.DI5_IniFileReader
                Dim sExchangeFolder As String

                sExchangeFolder = oIniDAReader.GetIniValue("locations", "exchange_folder")
                msDXPrefFilePath = Combine(sPath_DA, Combine(sExchangeFolder, "bin\DX_Pref.xml"))
                iniWriter = New DI5_INIFile.DI5_IniFileReader(msDXPrefFilePath, True)


                ' These values must convert to Integer and Boolean. If any fails, the exception
                ' skips the rest, and no filter is applied.
                miComments_FilterCondition = CType(iniWriter.GetIniValue("mru_notes_data", "filtercondition"), Integer)
                mbComments_IsDataView = CType(iniWriter.GetIniValue("mru_notes_data", "isdataview"), Boolean)
                mbComments_WithComments = CType(iniWriter.GetIniValue("mru_notes_data", "withcomments"), Boolean)
                msComments_ClassificationNId = iniWriter.GetIniValue("mru_notes_data", "classificationnid")
                msComments_NotesNId = iniWriter.GetIniValue("mru_notes_data", "notesnid")
                msComments_ProfileNId = iniWriter.GetIniValue("mru_notes_data", "profile")

            Else 'On Tools Menu click
                ' From the Tools menu, the same six settings come from the comments control's
                ' properties.
                miComments_FilterCondition = CommentsControl1.di_prp_FilterCondition
                mbComments_IsDataView = CommentsControl1.di_prp_IsDataview
                mbComments_WithComments = CommentsControl1.di_prp_WithComments
                msComments_ClassificationNId = CommentsControl1.di_prp_ClassificationNId
                msComments_NotesNId = CommentsControl1.di_prp_NoteNId
                msComments_ProfileNId = CommentsControl1.di_prp_ProfileNId
            End If

            'If DataSet has no data then do not save UserSelection
            'With in IF condition, to avoid DivideByZeroException
            If goDIDataView.PageCount <> 0 Then

                'Save the original user selection
                goUserPreference.UserSelection.Save(Combine(gsFldrStock, OriginalUserSelection))
            End If

            ' The selection is saved (when there is data) before this call, because
            ' ApplyCommentsFilter may replace it.
            ApplyCommentsFilter()

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Apply Comments Filter after being called from SetCommentsFilter
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub ApplyCommentsFilter()
        ' Builds a notes query for the chosen mode and runs it. The result either marks the
        ' current page's rows or reloads the view with only the rows that have notes. Errors are
        ' reported through ShowErrorMessage.
        Try

            Dim dvComments As DataView
            Dim eCheckedStatus As Queries.CheckedStatus
            Dim sNotesSQL As String
            Dim sSQL As String
            Dim oSB As System.Text.StringBuilder
            Dim iDataRow As Integer
            Dim dtDistData As DataTable
            Dim oSB_Distinct As System.Text.StringBuilder
            Dim sColArr() As String
            Dim iColIndex As Integer

            'Set the Checked status
            If geDXType = [Global].DXType.Comments Then
                ' The comments tool uses notes of every checked state. From within the form, only
                ' checked notes are used.
                eCheckedStatus = Queries.CheckedStatus.All
            Else
                eCheckedStatus = Queries.CheckedStatus.Checked
            End If
            sNotesSQL = String.Empty

            'Is called from only when user clicks on Close button of Notes control.

            If miComments_FilterCondition = 2 Then

                'Get data for notes not related to data_nids of page
                sNotesSQL = goDIQueries.Notes.GetNotes_Data(msComments_NotesNId, String.Empty, eCheckedStatus)

            ElseIf mbComments_IsDataView = True And mbComments_WithComments = False Then
                'Get data for only page data
                sNotesSQL = goDIQueries.Notes.GetNotes_Data(String.Empty, msPageDataNIds, eCheckedStatus)

            ElseIf mbComments_IsDataView = True And mbComments_WithComments = True Then
                'Get data for all page data
                'Using String Builder to generate data_nid sql between (...)
                'on basis of available data's data_nid
                oSB = New System.Text.StringBuilder()
                ' All Data_NIds in the view are joined as ",5,9" and the leading comma is cut off
                ' to give "5,9". With no rows, "-1" is passed instead.
                For iDataRow = 0 To goDIDataView.AllDataNIDs.Rows.Count - 1
                    oSB.Append("," & goDIDataView.AllDataNIDs.Rows(iDataRow)("Data_NId"))
                Next

                sSQL = "-1"
                If oSB.Length > 0 Then
                    sSQL = oSB.ToString.Substring(1)
                End If

                ' A profile or classification value of "-1" is sent as an empty string.
                sNotesSQL = goDIQueries.Notes.GetNotes_Data(String.Empty, sSQL, IIf(msComments_ProfileNId = "-1", String.Empty, msComments_ProfileNId), _
                                                            IIf(msComments_ClassificationNId = "-1", String.Empty, msComments_ClassificationNId), _
                                                            eCheckedStatus)

            ElseIf mbComments_IsDataView = False Then

                'Get data for all notes
                sNotesSQL = goDIQueries.Notes.GetNotes_Data(String.Empty, String.Empty, IIf(msComments_ProfileNId = "-1", String.Empty, msComments_ProfileNId), _
                                                            IIf(msComments_ClassificationNId = "-1", String.Empty, msComments_ClassificationNId), _
                                                            eCheckedStatus)

            End If

            ' If no branch above set a query (for example, IsDataView is True with mixed flags
            ' that match none of them), dvComments stays Nothing and nothing below runs.
            dvComments = Nothing

            'Execute SQL
            If Not String.IsNullOrEmpty(sNotesSQL) Then
                dvComments = goDIConnection.ExecuteDataTable(sNotesSQL).DefaultView
            End If


            If Not IsNothing(dvComments) Then
                'Is called only from case Page Data only.
                'This is the above condition
                If mbComments_IsDataView = True And mbComments_WithComments = False And miComments_FilterCondition <> 2 Then
                    ' For page data only, nothing is reloaded and DisplayFilteredImages marks the
                    ' grid from the notes result. Filter condition 2 is excluded so it takes the
                    ' reload path even when these flags match.
                    DisplayFilteredImages(dvComments)

                    'For remaining cases
                ElseIf (mbComments_IsDataView = True And mbComments_WithComments = True) Or _
                        mbComments_IsDataView = False Or miComments_FilterCondition = 2 Then

                    'Reset the applied filters
                    goUserPreference.UserSelection.DataViewFilters.Reset()
                    ' The selection is marked changed before GetData so the fetch treats it as
                    ' new.
                    goUserPreference.UserSelection.UserSelectionChanged = True
                    GraphPreviewControl.Graph = Nothing
                    gbResetPivotColumn = True
                    ' The distinct Data_NIds of the notes become the list for the new fetch. For
                    ' example, notes on Data_NIds 5, 5 and 9 give "5,9".
                    dtDistData = dvComments.ToTable(True, "Data_NId")
                    oSB_Distinct = New System.Text.StringBuilder()
                    For iColIndex = 0 To dtDistData.Rows.Count - 1
                        oSB_Distinct.Append("," & dtDistData.Rows(iColIndex)("Data_NId").ToString())
                    Next

                    sColArr = New String() {"Data_NId", "Notes_NId"}
                    ' The distinct pairs of data ID and note ID are kept in mdtComments.
                    mdtComments = dvComments.ToTable(True, sColArr)

                    If oSB_Distinct.Length = 0 Then
                        ' With no matching notes, "-1" is passed in place of an ID list.
                        GetData(GetDataAction.NewData, "-1")
                    Else
                        GetData(GetDataAction.NewData, oSB_Distinct.ToString.Substring(1))
                    End If

                    ' The IDs of the fetched rows are copied back into the user selection so that
                    ' the ribbon refill on the next line lists only what is shown.
                    goUserPreference.UserSelection.IndicatorNIds = goDIDataView.IUSNIds
                    goUserPreference.UserSelection.TimePeriodNIds = goDIDataView.TimePeriodNIds
                    goUserPreference.UserSelection.AreaNIds = goDIDataView.AreaNIds
                    'Refill the values of the DXRibbon
                    [Global].RefillIndicatorAreaTimeSource(True, True, True, True)

                    'we have already applied the filter so need to show overlay images for aftersort or agg function exec case.
                    goUserPreference.UserSelection.UserSelectionChanged = False

                End If

            End If

        Catch ex As Exception
            ' Unlike SetCommentsFilter, this method reports errors to the user instead of ignoring
            ' them.
            ShowErrorMessage(ex)
        End Try
    End Sub

#End Region

End Class
