Imports System.IO
Imports GaltaRio.Lib.DI_LibBAL.UI.DataViewPage
Imports GaltaRio.Lib.DI_LibBAL.UI.Presentations
Imports GaltaRio.Lib.DI_LibBAL.UI.Presentations.Common
Imports GaltaRio.Lib.DI_LibBAL.UI.Presentations.Table
Imports GaltaRio.Lib.DI_LibBAL.UI.UserPreference
Imports GaltaRio.Lib.DI_LibDAL.Connection
Imports GaltaRio.Lib.DI_LibDAL.Queries
Imports SpreadsheetGear
Imports Xunit

Namespace Table

    ''' <summary>
    ''' The table engine as the table window calls it (frmTable1: New TablePresentation from the
    ''' data view, GeneratePresentation into Stock\Temp\Table, GetTableImage for the clipboard and
    ''' thumbnails) on the sample database: Population (total and female, IUS 1 and 2) and female infant mortality (IUS 5) for
    ''' Galtaria and its three regions, 2000 to 2010.
    ''' </summary>
    Public Class TablePresentationTests

        ''' <summary>
        ''' The adaptation folder sits three levels above the test output in bin\Adaptation and
        ''' provides the Language folder and Data\Sample.mdb.
        ''' </summary>
        Private Shared ReadOnly Adaptation As String = Path.GetFullPath(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "..", "..", "..", "bin", "Adaptation"))
        ''' <summary>
        ''' xUnit builds a new class instance for each test, so every test writes into its own
        ''' uniquely named folder.
        ''' </summary>
        Private ReadOnly msFolder As String = Path.Combine(Path.GetTempPath(), "TableTests" & Guid.NewGuid().ToString("N"))

        ''' <summary>Rows: indicator, unit, subgroup, area; columns: time period (the default layout).</summary>
        Private Function NewTable(Optional ByVal iusNIds As String = "1,2,5") As TablePresentation
            Directory.CreateDirectory(msFolder)
            Dim oPreference As New UserPreference(Path.Combine(Adaptation, "Language"))
            ' With ShowIUS on, iusNIds is read as IUS numbers. The default "1,2,5" gives three IUS
            ' rows per area.
            oPreference.UserSelection.ShowIUS = True
            oPreference.UserSelection.IndicatorNIds = iusNIds
            oPreference.UserSelection.AreaNIds = "1,2,3,4"
            oPreference.UserSelection.TimePeriodNIds = "1,2,3"
            Dim oConnection As New DIConnection(DIServerType.MSAccess, "", "", Path.Combine(Adaptation, "Data", "Sample.mdb"), "", "")
            Dim oQueries As New DIQueries("UT_", "_en")
            ' The data view is built from the same preference, connection and queries that the
            ' presentation gets, so the table rows follow that selection.
            Return New TablePresentation(New DIDataView(oPreference, oConnection, oQueries, "", ""), oConnection, oQueries, oPreference, String.Empty)
        End Function

        ''' <summary>Generates the table and reads its sheet back: the cells as text, row by row.</summary>
        Private Function Generate(ByVal table As TablePresentation) As List(Of String())
            ' GeneratePresentation returns the workbook's name relative to msFolder, and the table
            ' sits on the sheet at XLSSheetIndex.
            Dim oBook As IWorkbook = Factory.GetWorkbook(Path.Combine(msFolder, table.GeneratePresentation(msFolder)))
            Dim oSheet As IWorksheet = oBook.Worksheets(table.XLSSheetIndex)
            Dim oRows As New List(Of String())
            ' A fixed block of 41 rows by 8 columns is read. Empty cells become "", and invariant
            ' culture keeps numbers such as 6000000 free of culture-dependent separators.
            For iRow As Integer = 0 To 40
                Dim sCells(7) As String
                For iColumn As Integer = 0 To 7
                    sCells(iColumn) = Convert.ToString(oSheet.Cells(iRow, iColumn).Value, Globalization.CultureInfo.InvariantCulture)
                Next
                oRows.Add(sCells)
            Next
            Return oRows
        End Function

        <Fact>
        Public Sub GroupByAddsOneRowPerFunctionAfterEachGroup()
            Dim oTable As TablePresentation = NewTable()
            oTable.AggregateOn = True
            oTable.AggregateFieldID = "Subgroup_Val"
            oTable.LstAggregateFunction.Add(AggregateType.AS_SUM)
            oTable.LstAggregateFunction.Add(AggregateType.AS_COUNT)
            Dim oRows As List(Of String()) = Generate(oTable)
            ' Column 2 holds the subgroup, so the last "Total" row marks the end of the last
            ' subgroup group.
            Dim iLast As Integer = oRows.FindLastIndex(Function(r) r(2) = "Total")
            ' The last "Total" row is the Count row: Sum above it, the four Total areas before that.
            Assert.Equal({"6000000", "6959997"}, {oRows(iLast - 1)(4), oRows(iLast - 1)(5)})
            ' The Count row shows 4 in both period columns, one for each of the four selected
            ' areas.
            Assert.Equal({"4", "4"}, {oRows(iLast)(4), oRows(iLast)(5)})
            ' The row above the Sum row is South, the last area of the group, so both aggregate
            ' rows follow the group's data rows.
            Assert.Equal("South", oRows(iLast - 2)(3))
        End Sub

        <Fact>
        Public Sub ColumnArrangementOrdersTheTimePeriods()
            Dim oTable As TablePresentation = NewTable()
            For Each oRow As DataRow In oTable.ColumnArrangementTable.Rows
                ' 2010 gets order 0 and every other period order 1, so 2010 moves first only when
                ' the arrangement is switched on.
                oRow("Order") = If(oRow("TimePeriod").ToString() = "2010", 0, 1)
            Next
            ' Row 3 is the header row, and column 4 is the first period column after indicator,
            ' unit, subgroup and area. Without SelectedColumnArrangement, 2000 stays first.
            Assert.Equal("2000", Generate(oTable)(3)(4))
            oTable.SelectedColumnArrangement = True
            Assert.Equal({"2010", "2000"}, Generate(oTable)(3).Skip(4).Take(2).ToArray())
        End Sub

        <Fact>
        Public Sub ClassificationGroupsRowsUnderTheirSector()
            Dim oTable As TablePresentation = NewTable()
            oTable.GetIndicatorClassification(ICType.Sector)
            oTable.SelectedIndicatorClassification = True
            oTable.IndicatorClassificationLevel = 1
            Dim oRows As List(Of String()) = Generate(oTable)
            Dim iHealth As Integer = oRows.FindIndex(Function(r) r(0) = "Health")
            ' An empty unit column separates the Population sector heading from the Population
            ' indicator row that follows it.
            Dim iPopulation As Integer = oRows.FindIndex(Function(r) r(0) = "Population" AndAlso r(1) = "")
            ' Sector headings take column 0 at level 1, and the indicators of each sector come on
            ' the rows below.
            Assert.Equal("Infant mortality rate", oRows(iHealth + 1)(0))
            Assert.Equal("Population", oRows(iPopulation + 1)(0))
            Assert.Equal("Number", oRows(iPopulation + 1)(1))
        End Sub

        <Fact>
        Public Sub ClassificationNodesLeaveOutTheIndicatorsOfOthers()
            Dim oTable As TablePresentation = NewTable()
            oTable.GetIndicatorClassification(ICType.Sector)
            oTable.SelectedIndicatorClassification = True
            ' Only Health (IC 2) is checked in the classification tree of the wizard's step 3.
            oTable.SelectedNodes.Add(New Global.GaltaRio.UC.DI_UCTreeControl.NodeInfo() With {.NId = 2})
            Dim oRows As List(Of String()) = Generate(oTable)
            ' Row 4 is the first row under the header, so the Health heading opens the table.
            Assert.Equal("Health", oRows(4)(0))
            Assert.DoesNotContain(oRows, Function(r) r(0) = "Population")
        End Sub

        <Fact>
        Public Sub AreasAggregateByTheirParent()
            ' Only IUS 1 is used, so each area has a single row and the sum row can be read
            ' directly.
            Dim oTable As TablePresentation = NewTable("1")
            oTable.AggregateOn = True
            oTable.AggregateFieldID = "Area_Name"
            oTable.LstAggregateFunction.Add(AggregateType.AS_SUM)
            oTable.TemplateStyle.SubAggregateSetting.AggregateAreaByParent = True
            Dim oRows As List(Of String()) = Generate(oTable)
            ' East, North and South, then their sum named after Galtaria; Galtaria's own group after.
            Assert.Equal({"East", "North", "South", "Galtaria"}, {oRows(4)(3), oRows(5)(3), oRows(6)(3), oRows(7)(3)})
            ' The sum of East, North and South must be 3000000, written in the first period column
            ' of the row named after their parent.
            Assert.Equal("3000000", oRows(7)(4))
            ' Galtaria's own row comes after the sum row of its children.
            Assert.Equal("Galtaria", oRows(8)(3))
        End Sub

        <Fact>
        Public Sub AreaLevelFormatAppliesToTheRowsOfItsLevel()
            Dim oTable As TablePresentation = NewTable("1")
            Dim oSetting As New FontSetting("Arial", FontStyle.Bold, 8, Color.Black, Color.White, StringAlignment.Near)
            oSetting.RowHeight = 22
            ' Level 1 gets bold text and a row height of 22, which the asserts then find on
            ' Galtaria's row.
            oTable.TemplateStyle.LevelFormat.Add(New AreaLevelFormat("1", oSetting))
            ' The report layout's "View data" left unchecked for the regions (the layout gives the
            ' report and its template the same formats).
            oTable.TableReport.LevelFormat.Add(New AreaLevelFormat("2", New FontSetting("Arial", FontStyle.Regular, 8, Color.Black, Color.White, StringAlignment.Near)) With {.ShowDataValues = False})
            ' The same level-2 format object is added to the template too, so the setting that
            ' hides data values reaches the generated sheet.
            oTable.TemplateStyle.LevelFormat.Add(oTable.TableReport.LevelFormat("2"))
            Dim oSheet As IWorksheet = Factory.GetWorkbook(Path.Combine(msFolder, oTable.GeneratePresentation(msFolder))).Worksheets(0)
            ' Row 5 is Galtaria (level 1), row 6 North (level 2).
            Assert.Equal("Galtaria", oSheet.Cells(5, 3).Value)
            Assert.True(oSheet.Cells(5, 0).Font.Bold)
            Assert.Equal(22.0, oSheet.Cells(5, 0).RowHeight)
            ' Value and alignment are compared as doubles in one array; level 1 keeps its number
            ' right-aligned.
            Assert.Equal({3000000.0, CDbl(HAlign.Right)}, {CDbl(oSheet.Cells(5, 4).Value), CDbl(oSheet.Cells(5, 4).HorizontalAlignment)})
            Assert.False(oSheet.Cells(6, 0).Font.Bold)
            Assert.Equal("North", oSheet.Cells(6, 3).Value)
            ' Level 2 hides data values, so North's first period cell is empty.
            Assert.Null(oSheet.Cells(6, 4).Value)
        End Sub

        <Fact>
        Public Sub PageSetupIsWrittenIntoTheWorkbook()
            Dim oTable As TablePresentation = NewTable("1")
            oTable.PageSize = "A3"
            oTable.Orientation = GaltaRio.Lib.DI_LibBAL.UI.Presentations.Table.Orientation.Landscape
            oTable.FitToPage = True
            Dim oSetup As IPageSetup = Factory.GetWorkbook(Path.Combine(msFolder, oTable.GeneratePresentation(msFolder))).Worksheets(0).PageSetup
            ' Paper size and orientation are compared as integers in one assertion.
            Assert.Equal({8, CInt(PageOrientation.Landscape)}, {CInt(oSetup.PaperSize), CInt(oSetup.Orientation)})
            Assert.True(oSetup.FitToPages)
        End Sub

        <Fact>
        Public Sub ReportLayoutReopensWithItsOwnSelection()
            Dim oTable As TablePresentation = NewTable("1")
            oTable.TableReport.AreaSelection.SecondryAreaLevels = "1,2"
            oTable.TemplateStyle.LevelFormat.Add(New AreaLevelFormat("1", New FontSetting("Arial", FontStyle.Bold, 8, Color.Black, Color.White, StringAlignment.Near)))
            Dim sReport As String = Path.Combine(msFolder, "Regional.xml")
            ' The layout is saved as a report (True), and the asserts check it reopens with its
            ' secondary area levels and level formats.
            oTable.Save(sReport, True)
            ' Reports' Edit and Run open the report as the table window does (frmTable1.FormEvents.vb).
            Dim oReport As TablePresentation = TablePresentation.Load(sReport)
            Dim oConnection As New DIConnection(DIServerType.MSAccess, "", "", Path.Combine(Adaptation, "Data", "Sample.mdb"), "", "")
            ' IntializeTablePresentation rebuilds the data from the report's own saved selection
            ' and must return True.
            Assert.True(oReport.IntializeTablePresentation(oConnection, New DIQueries("UT_", "_en"), String.Empty, msFolder))
            Assert.Equal("1,2", oReport.TableReport.AreaSelection.SecondryAreaLevels)
            Assert.NotNull(oReport.TemplateStyle.LevelFormat("1"))
            ' The reopened report must produce as many data rows as the table it was saved from.
            Assert.Equal(oTable.PresentationDataRowCount, oReport.PresentationDataRowCount)
        End Sub

        <Fact>
        Public Sub SidebarCopyCarriesThePresentationItsFormatIsImportedFrom()
            Dim oTable As TablePresentation = NewTable("1")
            oTable.TemplateFileName = "Cyan"
            oTable.TemplateStyle.RowSetting.FontTemplate.ShowAlternateColor = True
            Dim sFile As String = Path.Combine(msFolder, oTable.GeneratePresentation(msFolder))
            ' The selection sheet is inserted before the copy, so the sidebar copy carries the
            ' serialized presentation that format import reads.
            Presentation.InsertSelectionSheet(oTable, sFile, Presentation.PresentationType.Table)
            Presentation.SaveToSidebar(Path.Combine(msFolder, "Sidebar"), sFile, "Population - Table.xls", Presentation.PresentationType.Table)
            ' Format import (frmTable1.PageSetupAndSave.vb) reads the presentation back from the saved workbook.
            Dim sCopy As String = Path.Combine(msFolder, "Sidebar", "Table", "Population - Table.xls")
            ' Template name and alternate-color flag are read from the sidebar copy, not from the
            ' original workbook.
            Dim oImported As TablePresentation = TablePresentation.LoadFromSerializeText(Presentation.GetSerializedPresentationText(sCopy, Presentation.PresentationType.Table))
            Assert.Equal("Cyan", oImported.TemplateFileName)
            Assert.True(oImported.TemplateStyle.RowSetting.FontTemplate.ShowAlternateColor)
        End Sub

        <Fact>
        Public Sub GraphSheetIsWrittenIntoTheExistingWorkbook()
            Dim oTable As TablePresentation = NewTable()
            Dim oBook As IWorkbook = Factory.GetWorkbook()
            oBook.Worksheets(0).Name = "Graph"
            oBook.SaveAs(Path.Combine(msFolder, "Graph.xls"), FileFormat.Excel8)
            oTable.HideTitleSubtitleRows = True
            ' HideTitleSubtitleRows puts the header on row 0, and sheet index 1 writes the table
            ' beside the existing Graph sheet.
            oTable.XLSSheetIndex = 1
            ' Given an existing workbook name, GeneratePresentation must return that same name
            ' instead of creating a new file.
            Assert.Equal("Graph.xls", oTable.GeneratePresentation(msFolder, "Graph.xls"))
            oBook = Factory.GetWorkbook(Path.Combine(msFolder, "Graph.xls"))
            Assert.Equal("Graph", oBook.Worksheets(0).Name)
            Assert.Equal("2000", oBook.Worksheets(1).Cells(0, 4).Value)
            ' With no title rows, row 5 is the fifth data row under the header.
            Assert.Equal(408000.0, oBook.Worksheets(1).Cells(5, 4).Value)
        End Sub

        <Fact>
        Public Sub TableImageFitsTheRequestedSize()
            Dim oTable As TablePresentation = NewTable()
            Dim sFile As String = Path.Combine(msFolder, oTable.GeneratePresentation(msFolder))
            Using oImage As Image = TablePresentation.GetTableImage(sFile, New Size(160, 120))
                ' GetTableImage must return exactly the requested size, whatever the table's own
                ' size.
                Assert.Equal(New Size(160, 120), oImage.Size)
                Dim oBitmap As Bitmap = DirectCast(oImage, Bitmap)
                Dim iInk As Integer = 0
                For x As Integer = 0 To 159
                    For y As Integer = 0 To 119
                        If oBitmap.GetPixel(x, y).ToArgb() <> Color.White.ToArgb() Then iInk += 1
                    Next
                Next
                ' More than 500 of the 19200 pixels must be non-white, so a blank image fails.
                Assert.True(iInk > 500, "the table is drawn")
            End Using
        End Sub

        <Fact>
        Public Sub AutoFitReadsOnlyTheTableRows()
            Dim oTable As TablePresentation = NewTable()
            Dim sFile As String = Path.Combine(msFolder, oTable.GeneratePresentation(msFolder))
            ' The toolbar's AutoFit (frmTable1.Toolbar.vb) fits from row 3, below the title, to the table's end.
            Dim oExcel As New Global.GaltaRio.UC.DI_UCExcelControl.DIExcel(sFile)
            ' The fit covers rows from 3 to the table's row count and leaves out the extra
            ' columns. Text outside that range, below the table, must not widen column A.
            oExcel.AutoFitColumns(0, 3, 0, oTable.TableXLS.Rows.Count, oTable.TableXLS.Columns.Count - oTable.ExtraColumnCount)
            oExcel.Save()
            ' The workbook is reopened from disk so the test checks the widths that were saved.
            Dim oSheet As IWorksheet = Factory.GetWorkbook(sFile).Worksheets(0)
            ' Column A holds "Infant mortality rate" in the table and the longer source line under it.
            Assert.InRange(oSheet.Cells(0, 0).ColumnWidth, 15, 35)
        End Sub

    End Class

End Namespace
