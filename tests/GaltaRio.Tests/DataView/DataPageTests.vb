Imports GaltaRio.DI_UserInterface
Imports Xunit

Namespace DataView

    ''' <summary>The data page (frmData) reached from the program's start, as the top panel's Data button opens it.</summary>
    Public Class DataPageTests

        <Fact>
        Public Sub DataButtonShowsTheSelectionsRowsInTheGrid()
            ' Program.Start builds goFrmMain and the global preference used below.
            Program.Start()
            With [Global].goUserPreference.UserSelection
                .ShowIUS = True
                .IndicatorNIds = "4,5,6"
                .AreaNIds = "1,2,3,4"
                .TimePeriodNIds = "3,4"
                ' Changing the selection without this flag could leave the page showing data from
                ' an earlier selection.
                .UserSelectionChanged = True
            End With
            [Global].goFrmMain.ShowRequiredPage("frmData")
            Dim oPage As frmData = [Global].GetfrmDataFromMdiChildForm()
            Assert.Equal(36, oPage.dgdata.Rows.Count)
            Assert.Equal("Selected (36)", oPage.lblRecordCount.Text)
            ' Only the first five columns of the export view are checked, in their order.
            Assert.Equal({"TimePeriod", "Area_ID", "Area_Name", "Indicator_Name", "Data_Value"}, oPage.GetDataViewForExport().Table.Columns.Cast(Of DataColumn)().Take(5).Select(Function(c) c.ColumnName).ToArray())
        End Sub

        ''' <summary>
        ''' In the sort dialog two neighbouring sort fields chosen together and moved down both go one
        ''' place down, so the field below them comes first.
        ''' </summary>
        <Fact>
        Public Sub SortDialogMovesTwoChosenFieldsDownTogether()
            Dim oPage As frmData = OpenPage()
            Dim sSort As String = Nothing
            Try
                ' Starting order: Area_Name, TimePeriod, Indicator_Name. With the first two chosen
                ' and moved down together, Indicator_Name moves up to first.
                [Global].goUserPreference.DataView.SortFields = "Area_Name ASC,TimePeriod ASC,Indicator_Name ASC"
                ' The first lambda works the dialog and the second opens it through the page's
                ' Sort toolbar button.
                Assert.Equal(1, Gallery.GalleryFormTests.Answer(Of frmDataSort)(
                    Sub(f)
                        f.lstSortSel.Items(0).Selected = True
                        f.lstSortSel.Items(1).Selected = True
                        ' Control.OnClick is protected, so it is called by reflection to raise the
                        ' Down button's Click.
                        GetType(Control).GetMethod("OnClick", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(f.btnSortDown, {EventArgs.Empty})
                        f.btnOk.PerformClick()
                    End Sub,
                    Sub() oPage.DI5_ToolBar1_ButtonClicked(GaltaRio.UC.DI_UCToolbarControl.ButtonTypes.Sort)))
                ' The result is read before Finally clears it.
                sSort = [Global].goUserPreference.DataView.SortFields
            Finally
                ' The sort is cleared so that later pages open with no sort.
                [Global].goUserPreference.DataView.SortFields = String.Empty
            End Try
            Assert.Equal("Indicator_Name ASC,Area_Name ASC,TimePeriod ASC", sSort)
        End Sub

        ''' <summary>
        ''' Cancelling the filter dialog sets each toggle back from its own saved setting: the
        ''' subgroup toggle from subgroups by indicator, the IUS toggle from the IUS setting.
        ''' </summary>
        <Fact>
        Public Sub CancelledFiltersSetEachToggleFromItsOwnSetting()
            Dim oPage As frmData = OpenPage()
            Dim sSubgroup As String = Nothing
            Dim sIUS As String = Nothing
            With [Global].goUserPreference.UserSelection.DataViewFilters
                Dim bUnit As Boolean = .ShowUnitByIndicator
                Dim bSubgroup As Boolean = .ShowSubgroupByIndicator
                Dim bIUS As Boolean = .IndicatorDataValueFilters.ShowIUS
                ' Unit is set True while subgroup is False. A subgroup toggle read from the unit
                ' setting would then show SHOW instead of the expected HIDE.
                .ShowUnitByIndicator = True
                .ShowSubgroupByIndicator = False
                .IndicatorDataValueFilters.ShowIUS = True
                Try
                    Assert.Equal(1, Gallery.GalleryFormTests.Answer(Of frmDataFilters)(
                        Sub(f)
                            f.btnCancel.PerformClick()
                            ' The tags are read after Cancel, once the toggles have been set back.
                            sSubgroup = f.btnSubgroup.Tag.ToString()
                            sIUS = f.btnShowInd.Tag.ToString()
                        End Sub,
                        Sub() oPage.DI5_ToolBar1_ButtonClicked(GaltaRio.UC.DI_UCToolbarControl.ButtonTypes.Filter)))
                Finally
                    ' The three settings are put back, because the preference is shared with the
                    ' other tests.
                    .ShowUnitByIndicator = bUnit
                    .ShowSubgroupByIndicator = bSubgroup
                    .IndicatorDataValueFilters.ShowIUS = bIUS
                End Try
            End With
            Assert.Equal("HIDE", sSubgroup)
            Assert.Equal("SHOW", sIUS)
        End Sub

        ''' <summary>A grid cell given a background colour and no text colour keeps the grid's text colour, so its text shows.</summary>
        <Fact>
        Public Sub GridCellWithABackgroundColourKeepsItsTextColour()
            Program.Start()
            Dim dtRows As New DataTable("Rows")
            dtRows.Columns.Add("Area_Name", GetType(String))
            dtRows.Rows.Add("Galtaria")
            Using oForm As New Form, oGrid As New DataGrid, oCell As New Bitmap(150, 30)
                Dim oStyle As New DataGridTableStyle With {.MappingName = "Rows"}
                Dim oColumn As New DataGridGlobalTextBoxColumn(0) With {.MappingName = "Area_Name", .Width = 150}
                ' A background colour is asked for with no text colour given, which is the case
                ' checked here.
                AddHandler oColumn.CheckCellGlobal, Sub(s, e)
                                                        e.ApplyBGClr = True
                                                        e.BackClr = "#FFFF00"
                                                    End Sub
                oStyle.GridColumnStyles.Add(oColumn)
                oGrid.TableStyles.Add(oStyle)
                oGrid.DataSource = dtRows
                oForm.Controls.Add(oGrid)
                oForm.Show()
                Using g As Graphics = Graphics.FromImage(oCell)
                    ' The protected Paint overload is called by reflection with a white back brush
                    ' and a black fore brush, drawing row 0 into the bitmap.
                    GetType(DataGridGlobalTextBoxColumn).GetMethod("Paint", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic, Nothing, {GetType(Graphics), GetType(Rectangle), GetType(CurrencyManager), GetType(Integer), GetType(Brush), GetType(Brush), GetType(Boolean)}, Nothing).Invoke(oColumn, {g, New Rectangle(0, 0, 150, 30), oGrid.BindingContext(dtRows), 0, Brushes.White, Brushes.Black, False})
                End Using
                ' Pixel (148, 28), near the bottom-right corner, must be the requested #FFFF00
                ' rather than the white back brush.
                Assert.Equal(Color.FromArgb(255, 255, 0).ToArgb(), oCell.GetPixel(148, 28).ToArgb())
                ' Any pixel with brightness below 0.2 shows the text was drawn in a dark colour on
                ' the yellow.
                Assert.True(Enumerable.Range(0, 150).Any(Function(x) Enumerable.Range(0, 30).Any(Function(y) oCell.GetPixel(x, y).GetBrightness() < 0.2)))
            End Using
        End Sub

        ''' <summary>
        ''' This uses the same selection as the Data button test, so the sort and filter dialogs
        ''' open on a loaded page.
        ''' </summary>
        Private Shared Function OpenPage() As frmData
            Program.Start()
            With [Global].goUserPreference.UserSelection
                .ShowIUS = True
                .IndicatorNIds = "4,5,6"
                .AreaNIds = "1,2,3,4"
                .TimePeriodNIds = "3,4"
                .UserSelectionChanged = True
            End With
            [Global].goFrmMain.ShowRequiredPage("frmData")
            Return [Global].GetfrmDataFromMdiChildForm()
        End Function

        ''' <summary>
        ''' Sidebar special mode (D23) opens the presentation named on the command line; a path with
        ''' spaces comes in quoted, and frmData_Load only finds the file without the quotes.
        ''' </summary>
        <Fact>
        Public Sub QuotedSidebarPresentationPathIsTakenWithoutItsQuotes()
            ' The switches /a, /p and /pt are left out of the result. The quoted path with spaces
            ' comes back as one item, without its quotes.
            Dim sArgs As String() = [Global].GetCommandLineArgs("DI_UserInterface.exe /a /data/A /p ""/data/di Sidebar/Graph/Population - Graph.xls"" /pt Graph")
            Assert.Equal({"/data/A", "/data/di Sidebar/Graph/Population - Graph.xls", "Graph"}, sArgs)
        End Sub

    End Class

End Namespace
