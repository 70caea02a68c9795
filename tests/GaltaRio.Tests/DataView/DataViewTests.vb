Imports System.IO
Imports GaltaRio.Lib.DI_LibBAL.Export
Imports GaltaRio.Lib.DI_LibBAL.UI.DataViewPage
Imports GaltaRio.Lib.DI_LibBAL.UI.UserPreference
Imports GaltaRio.Lib.DI_LibDAL.Connection
Imports GaltaRio.Lib.DI_LibDAL.Queries
Imports GaltaRio.Lib.DI_LibDAL.UserSelection
Imports Xunit

Namespace DataView

    ''' <summary>
    ''' The data view engine (DIDataView) as frmData and the presentations call it, on the sample
    ''' database: infant mortality (IUS 4, 5, 6) in Galtaria and its three regions gives 36 rows
    ''' (2010 from one survey, 2015 from a rank-1 and a rank-2 source).
    ''' </summary>
    Public Class DataViewTests

        ''' <summary>
        ''' Resolved from the test binaries' folder three levels up into bin/Adaptation; GetFullPath
        ''' folds the '..' parts away, and the Language and Data folders used below sit under it.
        ''' </summary>
        Friend Shared ReadOnly Adaptation As String = Path.GetFullPath(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "..", "..", "..", "bin", "Adaptation"))

        ''' <summary>
        ''' Each call gives a fresh preference, so filters one test sets never reach another; the
        ''' view reads its selection from this object, so tests change its filters after the view
        ''' exists and then call ApplyFilters.
        ''' </summary>
        Friend Shared Function NewPreference(ByVal iusNIds As String, ByVal areaNIds As String) As UserPreference
            Dim oPreference As New UserPreference(Path.Combine(Adaptation, "Language"))
            oPreference.UserSelection.ShowIUS = True
            oPreference.UserSelection.IndicatorNIds = iusNIds
            oPreference.UserSelection.AreaNIds = areaNIds
            Return oPreference
        End Function

        ''' <summary>
        ''' Opens the sample Access file with no user or password and queries the UT_ tables with
        ''' the _en language suffix; the first empty string is the mask folder, which
        ''' ClassificationAndMetadataColumnsFollowThePreferences sets to a real folder.
        ''' </summary>
        Friend Shared Function NewDataView(ByVal preference As UserPreference) As DIDataView
            Dim oConnection As New DIConnection(DIServerType.MSAccess, "", "", Path.Combine(Adaptation, "Data", "Sample.mdb"), "", "")
            Return New DIDataView(preference, oConnection, New DIQueries("UT_", "_en"), "", "")
        End Function

        Private Shared Function ImrPreference() As UserPreference
            ' 3 IUS × 4 areas × 3 values (one for 2010, two for 2015) gives the 36 rows that most
            ' counts below start from.
            Return NewPreference("4,5,6", "1,2,3,4")
        End Function

        <Fact>
        Public Sub SelectionGivesItsRowsWithTheDataViewColumns()
            Dim oView As DIDataView = NewDataView(ImrPreference())
            ' The test expects page 1 to hold all 36 rows; the page table has no FootNote column,
            ' while the presentation data read below does.
            Dim dtPage As DataTable = oView.GetPageData(1).Table
            Assert.Equal(36, oView.RecordCount)
            Assert.Equal(36, dtPage.Rows.Count)
            Assert.Equal("Data_NId", dtPage.Columns(0).ColumnName)
            Assert.False(dtPage.Columns.Contains("FootNote"))
            Assert.Equal(GetType(Boolean), dtPage.Columns("Area_Global").DataType)
            ' Subgroup columns are named by the Name in SubgroupInfo and captioned with the
            ' subgroup's display text, here Sex.
            Assert.Equal("Sex", dtPage.Columns(CStr(oView.SubgroupInfo.Rows(0)("Name"))).Caption)
            ' With nothing deleted, every row's Selected flag is ticked.
            Assert.True(dtPage.Rows.Cast(Of DataRow)().All(Function(r) CBool(r("Selected"))))
            ' Footnotes are found through FootNote_NId; three rows carry one, and the first holds
            ' the small-sample note.
            Dim oFootnoted As DataRow() = oView.GetPresentationData().Table.Select("FootNote_NId > 0")
            Assert.Equal(3, oFootnoted.Length)
            Assert.Equal("Estimate based on a small sample.", oFootnoted(0)("FootNote"))
        End Sub

        <Fact>
        Public Sub PagesReadFromTheDatabaseMatchTheSortedPagesAndTheBackgroundReadsTheRest()
            Dim oPreference As UserPreference = ImrPreference()
            ' Ten rows a page splits 36 rows into 4 pages (10, 10, 10, 6), so the last progress
            ' report must be 4/4.
            oPreference.General.PageSize = 10
            Dim oView As DIDataView = NewDataView(oPreference)
            ' Read before the background run, so the later check shows that a page fetched
            ' straight from the database has the same NIds, in the same order, as that page once
            ' the whole table is loaded.
            Dim sFirstPage As String = oView.GetPageDataNIds(1)
            Dim oReports As New List(Of String)
            Dim oDone As New Threading.ManualResetEvent(False)
            ' The wait is released only when the reported page equals the total, that is, on the
            ' last page.
            AddHandler oView.PagingProgress, Sub(iPage As Integer, iTotal As Integer)
                                                 oReports.Add(iPage & "/" & iTotal)
                                                 If iPage = iTotal Then oDone.Set()
                                             End Sub
            oView.RunBackgroundProcess()
            ' Fails rather than hangs if the background load has not reached its last page within
            ' 20 seconds.
            Assert.True(oDone.WaitOne(20000))
            Assert.Contains("4/4", oReports)
            ' After the background run MainDataTable holds all 36 rows, not only the first page.
            Assert.Equal(36, oView.MainDataTable.Rows.Count)
            Assert.Equal(sFirstPage, oView.GetPageDataNIds(1))
            ' The NId list has a trailing comma, hence the TrimEnd before Split in the loop below.
            Assert.EndsWith(",", sFirstPage)
            ' The assertion expects six rows, the 36 − 30 left after three full pages, when page 9
            ' is asked for.
            Assert.Equal(6, oView.GetPageData(9).Count)
            ' The union over all pages must reach 36 distinct NIds, so every row appears on some
            ' page.
            Dim oAll As New HashSet(Of String)
            For iPage As Integer = 1 To oView.PageCount
                oAll.UnionWith(oView.GetPageDataNIds(iPage).TrimEnd(","c).Split(","c))
            Next
            Assert.Equal(36, oAll.Count)
        End Sub

        <Fact>
        Public Sub PresentationDataCarriesTheApprovedCommentsOfEachValue()
            ' With empty IUS and area lists the test still finds rows 26 and 145: the first has an
            ' approved comment in Notes, the second has DBNull there, not an empty string.
            Dim oView As DIDataView = NewDataView(NewPreference("", ""))
            Dim dtData As DataTable = oView.GetPresentationData().Table
            Assert.Equal("Value checked against the district registers.", dtData.Select("Data_NId = 26")(0)("Notes"))
            Assert.True(IsDBNull(dtData.Select("Data_NId = 145")(0)("Notes")))
        End Sub

        <Fact>
        Public Sub SortByDataValueOrdersNumbersByValueAndTextAfterThem()
            ' IUS 7 in area 5 has numeric values and one textual value, <5.
            Dim oPreference As UserPreference = NewPreference("7", "5")
            ' DataType DESC puts numbers (1) before text (0); inside each group the numeric or
            ' textual field, descending, orders the rows.
            oPreference.DataView.SortFields = "DataType DESC,NumericData DESC,TextualData DESC"
            Dim oView As DIDataView = NewDataView(oPreference)
            ' ApplySort reorders MainDataTable, and the values below are read in that order.
            oView.ApplySort()
            Dim oValues As List(Of String) = oView.MainDataTable.Rows.Cast(Of DataRow)().Select(Function(r) r("Data_Value").ToString()).ToList()
            Assert.Equal("<5", oValues.Last())
            ' DataType is 1 for a number and 0 for text (the calculations take DataType = 1).
            Assert.Equal(0, CInt(oView.MainDataTable.Rows(oValues.Count - 1)("DataType")))
            Assert.True(oView.MainDataTable.Rows.Cast(Of DataRow)().Take(oValues.Count - 1).All(Function(r) CInt(r("DataType")) = 1))
            ' The textual last row is left out, since Val would read "<5" as 0 and spoil the order
            ' check.
            Dim oNumbers As List(Of Double) = oValues.Take(oValues.Count - 1).Select(Function(s) CDbl(Val(s))).ToList()
            Assert.Equal(oNumbers.OrderByDescending(Function(d) d).ToList(), oNumbers)
        End Sub

        <Fact>
        Public Sub FiltersDropDeletedSourcesRanksAndValuesOutsideTheCondition()
            ' Each filter is set alone and then cleared, so each count shows that filter's own
            ' effect on the 36 rows.
            Dim oPreference As UserPreference = ImrPreference()
            Dim oView As DIDataView = NewDataView(oPreference)
            With oPreference.UserSelection.DataViewFilters
                ' Deleted sources are given as quoted pairs in a comma list; this one removes 4
                ' rows, 36 → 32.
                .DeletedSourceNIds = "'5_37'"
                oView.ApplyFilters()
                Assert.Equal(32, oView.RecordCount)
                .DeletedSourceNIds = String.Empty
                ' Dropping rank 2 removes the second 2015 value of each of the 12 IUS and area
                ' pairs: 36 − 12 = 24.
                .DeletedRanks = "2"
                oView.ApplyFilters()
                Assert.Equal(24, oView.RecordCount)
                .DeletedRanks = String.Empty
                ' A NumericData > 50 condition; the range check only demands that some rows stay
                ' and some go, and the next check covers every kept row.
                .DataValueFilter.OpertorType = OpertorType.GreaterThan
                .DataValueFilter.FromDataValue = 50
                oView.ApplyFilters()
            End With
            Assert.InRange(oView.RecordCount, 1, 35)
            Assert.True(oView.MainDataTable.Rows.Cast(Of DataRow)().All(Function(r) CDbl(r("NumericData")) > 50))
        End Sub

        <Fact>
        Public Sub MostRecentDataKeepsTheLatestPeriodOfEachIUSAndArea()
            Dim oPreference As UserPreference = ImrPreference()
            Dim oView As DIDataView = NewDataView(oPreference)
            ' Set after the view is built; ApplyFilters makes it take effect.
            oPreference.UserSelection.DataViewFilters.MostRecentData = True
            oView.ApplyFilters()
            ' Only 2015 rows remain, both the rank-1 and rank-2 values of each of the 12 IUS and
            ' area pairs: 12 × 2 = 24.
            Assert.Equal(24, oView.RecordCount)
            Assert.True(oView.MainDataTable.Rows.Cast(Of DataRow)().All(Function(r) r("TimePeriod").ToString() = "2015"))
        End Sub

        <Fact>
        Public Sub GridFilterExpressionKeepsTheMatchingRows()
            Dim oPreference As UserPreference = ImrPreference()
            Dim oView As DIDataView = NewDataView(oPreference)
            ' Grid auto filters are keyed by column and hold a DataTable filter expression; North
            ' keeps 3 IUS × 3 values = 9 rows.
            oPreference.UserSelection.DataViewFilters.UltraWinGridAutoFilters.Add("Area_Name", "Area_Name = 'North'")
            oView.ApplyFilters()
            Assert.Equal(9, oView.RecordCount)
            Assert.True(oView.MainDataTable.Rows.Cast(Of DataRow)().All(Function(r) r("Area_Name").ToString() = "North"))
        End Sub

        <Fact>
        Public Sub DeletedRowStaysUntickedInThePageAndLeavesThePresentationData()
            Dim oPreference As UserPreference = ImrPreference()
            Dim oView As DIDataView = NewDataView(oPreference)
            ' The first row of page 1 is deleted by NId after the view is built, with no
            ' ApplyFilters call.
            Dim sNId As String = oView.GetPageData(1)(0)("Data_NId").ToString()
            oPreference.UserSelection.DataViewFilters.DeletedDataNIds = sNId
            ' The page still shows the row, unticked, and RecordCount stays 36; only the
            ' presentation count and data drop it (36 − 1 = 35), and the caption reports that
            ' figure.
            Assert.False(CBool(oView.GetPageData(1)(0)("Selected")))
            Assert.Equal(36, oView.RecordCount)
            Assert.Equal(35, oView.PresentationRecordCount)
            Assert.Empty(oView.GetPresentationData().Table.Select("Data_NId = " & sNId))
            Assert.Contains("35", oView.GetRecordCountCaption())
        End Sub

        <Fact>
        Public Sub ConditionOnOneIUSWithIncludeAreaKeepsTheOthersOnlyInAreasThatPass()
            ' IUS 4 and 10 in areas 1 to 4, with a condition on IUS 10 only: a value of at least
            ' 80.
            Dim oPreference As UserPreference = NewPreference("4,10", "1,2,3,4")
            oPreference.UserSelection.DataViewFilters.IndicatorDataValueFilters.Add(10, "", OpertorType.GreaterThenEqualTo, 80, 0)
            ' IncludeArea makes the condition choose areas, so IUS 4 rows survive only in areas
            ' where an IUS 10 value passed.
            oPreference.UserSelection.DataViewFilters.IndicatorDataValueFilters.IncludeArea = True
            Dim oView As DIDataView = NewDataView(oPreference)
            Dim oRows As DataRow() = oView.MainDataTable.Select()
            ' Three IUS 10 values pass; sorting them as text matches numeric order here because
            ' all have the same digit count.
            Assert.Equal({"82.2", "87.7", "93.2"}, oRows.Where(Function(r) CInt(r("IUSNId")) = 10).Select(Function(r) r("Data_Value").ToString()).OrderBy(Function(s) s).ToArray())
            ' Area 2 has no passing IUS 10 value, so IUS 4 keeps only areas 1, 3 and 4.
            Assert.Equal({1, 3, 4}, oRows.Where(Function(r) CInt(r("IUSNId")) = 4).Select(Function(r) CInt(r("Area_NId"))).Distinct().OrderBy(Function(i) i).ToArray())
        End Sub

        <Fact>
        Public Sub StatisticsOfAnIUSComeWithItsRows()
            ' IUS 10 in four areas gives 8 values, summed up in the first stats row.
            Dim dtStats As DataTable = NewDataView(NewPreference("10", "1,2,3,4")).GetStatsTable()
            Dim oRow As DataRow = dtStats.Rows(0)
            Assert.Equal(8, oRow("Count"))
            Assert.Equal(60.3, CDbl(oRow("Minimum")), 6)
            Assert.Equal(93.2, CDbl(oRow("Maximum")), 6)
            ' A mean of 76.725 over 8 values is a sum of 613.8.
            Assert.Equal(76.725, CDbl(oRow("Mean")), 6)
            ' Each stats row reaches its data rows through a relation named Data, which
            ' StatisticsTests also reads.
            Assert.Equal(8, oRow.GetChildRows("Data").Length)
        End Sub

        <Fact>
        Public Sub DeletedUnitsTurnIntoTheOtherFormWhenTheByIndicatorSwitchFlips()
            ' Area 1 only; the deleted-unit list takes one of two forms depending on
            ' ShowUnitByIndicator.
            Dim oPreference As UserPreference = NewPreference("4,5,6,10", "1")
            Dim oView As DIDataView = NewDataView(oPreference)
            With oPreference.UserSelection.DataViewFilters
                ' With the switch on, the list holds quoted pairs whose second part is the unit
                ' NId; '2_2' turns into plain NId 2, and unit 2 then shows unticked in Units.
                .ShowUnitByIndicator = True
                .DeletedUnitNIds = "'2_2'"
                Assert.Equal("2", oView.GetTransformedDeletedUnitNIDs(oPreference.UserSelection))
                Assert.False(CBool(oView.Units.Select("Unit_NId = 2")(0)("Selected")))
                ' With the switch off, plain unit NId 3 turns back into the quoted pair form
                ' '4_3'.
                .ShowUnitByIndicator = False
                .DeletedUnitNIds = "3"
                Assert.Equal("'4_3'", oView.GetTransformedDeletedUnitNIDs(oPreference.UserSelection))
            End With
        End Sub

        <Fact>
        Public Sub ClassificationAndMetadataColumnsFollowThePreferences()
            ' The mask files go in a temp folder that is passed to the view as its fourth
            ' argument.
            Dim sMasks As String = Path.Combine(Path.GetTempPath(), "dataview-masks")
            Directory.CreateDirectory(sMasks)
            ' An indicator mask naming field MD_IND_1, with a Category and an English caption.
            File.WriteAllText(Path.Combine(sMasks, "IndMask.xml"), "<Mask><Field><ID>MD_IND_1</ID><Category>Definition</Category><Caption lang=""en"">Definition</Caption></Field></Mask>")
            Dim oPreference As UserPreference = NewPreference("4", "1")
            ' Two classification columns and one indicator metadata column are requested by their
            ' field IDs.
            oPreference.DataView.ICFields = "CLS_SC_1,CLS_SC_2"
            oPreference.DataView.MetadataIndicatorField = "MD_IND_1"
            Dim oConnection As New DIConnection(DIServerType.MSAccess, "", "", Path.Combine(Adaptation, "Data", "Sample.mdb"), "", "")
            Dim oView As New DIDataView(oPreference, oConnection, New DIQueries("UT_", "_en"), sMasks, "")
            Dim oRow As DataRowView = oView.GetPageData(1)(0)
            Assert.Equal("Health", oRow("CLS_SC_1"))
            Assert.Equal("Child health", oRow("CLS_SC_2"))
            ' IUSICNIdInfo holds the classification NId (3 for Child health) under the same column
            ' name that the page uses for the classification's name.
            Assert.Equal(3, oView.IUSICNIdInfo.Rows(0)("CLS_SC_2"))
            Assert.Equal("Deaths under one year of age per 1,000 live births.", oRow("MD_IND_1"))
            ' The metadata column's caption comes from the mask's English caption.
            Assert.Equal("Definition", oView.MetadataIndicator.Columns("MD_IND_1").Caption)

            ' A mask without Category: the English caption names the category.
            File.WriteAllText(Path.Combine(sMasks, "IndMask.xml"), "<IndMask><Field><ID>MD_IND_1</ID><Caption lang=""en"">Definition</Caption></Field></IndMask>")
            ' Built again on the rewritten mask; the metadata value must still reach the page.
            oView = New DIDataView(oPreference, oConnection, New DIQueries("UT_", "_en"), sMasks, "")
            Assert.Equal("Deaths under one year of age per 1,000 live births.", oView.GetPageData(1)(0)("MD_IND_1"))
        End Sub

        <Fact>
        Public Sub ExportsWriteTheRowsInEachFormat()
            Dim oConnection As New DIConnection(DIServerType.MSAccess, "", "", Path.Combine(Adaptation, "Data", "Sample.mdb"), "", "")
            Dim oQueries As New DIQueries("UT_", "_en")
            Dim oView As New DIDataView(ImrPreference(), oConnection, oQueries, "", "")
            Dim sFolder As String = Path.Combine(Path.GetTempPath(), "dataview-export")
            Directory.CreateDirectory(sFolder)
            ' Four columns copied into a fresh table: the area name, the value, and the two
            ' Boolean global flags.
            Dim dvRows As System.Data.DataView = oView.GetPresentationData().ToTable(False, "Area_Name", "Data_Value", "Indicator_Global", "Area_Global").DefaultView

            ' The XLS file is read back with NPOI's HSSF reader.
            DIExport.ExportDataView(dvRows, False, Nothing, Nothing, Color.Navy, DIExportOutputType.XLS, Path.Combine(sFolder, "rows.xls"))
            Using oStream As New FileStream(Path.Combine(sFolder, "rows.xls"), FileMode.Open, FileAccess.Read)
                Dim oSheet As NPOI.SS.UserModel.ISheet = New NPOI.HSSF.UserModel.HSSFWorkbook(oStream).GetSheetAt(0)
                ' Row 0 is the header, written from the column captions rather than the column
                ' names.
                Assert.Equal(dvRows.Table.Columns("Area_Name").Caption, oSheet.GetRow(0).GetCell(0).StringCellValue)
                ' LastRowNum is zero-based, so 36 means a header plus 36 data rows.
                Assert.Equal(36, oSheet.LastRowNum)
                ' Values are written as numbers, so the numeric cell equals the first row's value.
                Assert.Equal(CDbl(dvRows(0)("Data_Value")), oSheet.GetRow(1).GetCell(1).NumericCellValue)
            End Using

            ' The PDF is checked only by its version header and by a %%EOF trailer that ends in a
            ' single LF.
            DIExport.ExportDataViewToPDF(dvRows, False, "", "Sample.mdb", New Font("Arial", 10), New Font("Arial", 8), Color.Navy, Path.Combine(sFolder, "rows.pdf"))
            Dim sPdf As String = File.ReadAllText(Path.Combine(sFolder, "rows.pdf"), Text.Encoding.ASCII)
            Assert.StartsWith("%PDF-1.4", sPdf)
            Assert.EndsWith("%%EOF" & vbLf, sPdf)

            ' All presentation columns go to the SDMX and data entry exports.
            Dim dtAll As DataTable = oView.GetPresentationData().ToTable()
            Call New GaltaRio.Lib.DI_LibSDMX.Utility().GenerateDataML(dtAll, sFolder, "rows.xml")
            Dim oSdmx As New Xml.XmlDocument()
            oSdmx.Load(Path.Combine(sFolder, "rows.xml"))
            ' The 36 observations come grouped in 12 series, both counted in the SDMX 2.0 generic
            ' namespace.
            Assert.Equal(12, oSdmx.GetElementsByTagName("Series", "http://www.SDMX.org/resources/SDMXML/schemas/v2_0/generic").Count)
            Assert.Equal(36, oSdmx.GetElementsByTagName("Obs", "http://www.SDMX.org/resources/SDMXML/schemas/v2_0/generic").Count)

            ' Sector and class columns are added to dtAll before the data entry spreadsheet
            ' export; the last check reads the class back.
            DIExport.AddSectorClassInDataTable(dtAll, oConnection, oQueries)
            Call New DIExport().ExportDataEntrySpreadsheet(False, dtAll.DefaultView, True, Nothing, Path.Combine(sFolder, "des.xls"), Path.Combine(Adaptation, "Language", "DI_English [en].xml"))
            Using oStream As New FileStream(Path.Combine(sFolder, "des.xls"), FileMode.Open, FileAccess.Read)
                ' The sheet is named after the indicator; row 1 holds the unit, and row 4 holds
                ' the class in the last column of row 3.
                Dim oSheet As NPOI.SS.UserModel.ISheet = New NPOI.HSSF.UserModel.HSSFWorkbook(oStream).GetSheet("Infant mortality rate")
                Assert.Equal("Deaths per 1,000 live births", oSheet.GetRow(1).GetCell(1).StringCellValue)
                Assert.Equal("Child health", oSheet.GetRow(4).GetCell(oSheet.GetRow(3).LastCellNum - 1).StringCellValue)
            End Using
        End Sub

        <Fact>
        Public Sub DatabaseExportKeepsOnlyTheDataViewsRowsAndWhatTheyUse()
            Dim oConnection As New DIConnection(DIServerType.MSAccess, "", "", Path.Combine(Adaptation, "Data", "Sample.mdb"), "", "")
            Dim oQueries As New DIQueries("UT_", "_en")
            ' MostRecentData on the selection drops the 2010 values, as it does in the data view,
            ' leaving 24 data rows.
            Dim oSelection As UserSelection = ImrPreference().UserSelection
            oSelection.DataViewFilters.MostRecentData = True
            Dim sFile As String = Path.Combine(Path.GetTempPath(), "dataview-export.mdb")
            DIExport.ExportDatabase(oSelection, oConnection, oQueries, False, sFile, Path.GetTempPath())
            Using oExported As New DIConnection(DIServerType.MSAccess, "", "", sFile, "", "")
                ' The new file keeps only the rows the filtered view keeps, the 3 IUS they use,
                ' one indicator row in the French table, and a data set named after the file.
                Assert.Equal(24, oExported.ExecuteDataTable("SELECT COUNT(*) FROM UT_Data").Rows(0)(0))
                Assert.Equal(3, oExported.ExecuteDataTable("SELECT COUNT(*) FROM UT_Indicator_Unit_Subgroup").Rows(0)(0))
                Assert.Equal(1, oExported.ExecuteDataTable("SELECT COUNT(*) FROM UT_Indicator_fr").Rows(0)(0))
                Assert.Equal("dataview-export.mdb", oExported.DIDataSets().Rows(0)("AvlDB_Name"))
            End Using
        End Sub

        ''' <summary>
        ''' On a saved server connection (PostgreSQL holding the sample; test.sh starts it and sets
        ''' PGHOST, PGPORT, PGDATABASE and PGUSER) the data view gives what the file gives, sorted
        ''' by value too, and the database export writes a new file from it.
        ''' </summary>
        <Fact>
        Public Sub ServerConnectionGivesTheSameDataViewAndExportsADatabaseFile()
            ' Host, port, database and user come from the environment that test.sh sets; the
            ' password is empty.
            Dim oDetails As New DIConnectionDetails(DIServerType.SqlServerExpress, Environment.GetEnvironmentVariable("PGHOST"), Environment.GetEnvironmentVariable("PGPORT"), Environment.GetEnvironmentVariable("PGDATABASE"), Environment.GetEnvironmentVariable("PGUSER"), "")
            Dim oServer As New DIConnection(oDetails)
            Dim oQueries As New DIQueries("UT_", "_en")
            ' Default order, by value, and by area and then period: each order must give the same
            ' result from the server as from the file.
            For Each sSort As String In {"", "DataType DESC,NumericData DESC,TextualData DESC", "Area_Name DESC,TimePeriod ASC"}
                Dim oFilePreference As UserPreference = ImrPreference()
                Dim oServerPreference As UserPreference = ImrPreference()
                oFilePreference.DataView.SortFields = sSort
                oServerPreference.DataView.SortFields = sSort
                ' With ten rows a page, page 1 is a real page, so the NId comparison checks the
                ' server's paging and ordering.
                oFilePreference.General.PageSize = 10
                oServerPreference.General.PageSize = 10
                Dim oFileView As DIDataView = NewDataView(oFilePreference)
                Dim oServerView As New DIDataView(oServerPreference, oServer, oQueries, "", "")
                Assert.Equal(oFileView.RecordCount, oServerView.RecordCount)
                Assert.Equal(oFileView.GetPageDataNIds(1), oServerView.GetPageDataNIds(1))
                Dim oColumns() As String = {"Data_NId", "Data_Value", "DataType", "Area_Name", "TimePeriod", "IC_Name", "Subgroup_Type_1", "Notes"}
                ' Rows flattens each view to text in invariant culture, so the comparison does not
                ' depend on the machine's culture.
                Assert.Equal(Rows(oFileView.GetPresentationData(), oColumns), Rows(oServerView.GetPresentationData(), oColumns))
            Next

            Dim sFile As String = Path.Combine(Path.GetTempPath(), "dataview-server-export.mdb")
            Dim oSelection As UserSelection = ImrPreference().UserSelection
            oSelection.DataViewFilters.MostRecentData = True
            ' The same export from the server connection; the written file is then opened as an
            ' Access database.
            DIExport.ExportDatabase(oSelection, oServer, oQueries, False, sFile, Path.GetTempPath())
            Using oExported As New DIConnection(DIServerType.MSAccess, "", "", sFile, "", "")
                Assert.Equal(24, CInt(oExported.ExecuteDataTable("SELECT COUNT(*) FROM UT_Data").Rows(0)(0)))
                Assert.Equal(3, CInt(oExported.ExecuteDataTable("SELECT COUNT(*) FROM UT_Indicator_Unit_Subgroup").Rows(0)(0)))
                Assert.Equal(1, CInt(oExported.ExecuteDataTable("SELECT COUNT(*) FROM UT_Indicator_fr").Rows(0)(0)))
                Assert.Equal("dataview-server-export.mdb", oExported.DIDataSets().Rows(0)("AvlDB_Name"))
                Dim oPreference As UserPreference = ImrPreference()
                oPreference.UserSelection.DataViewFilters.MostRecentData = True
                ' Opened as a data view source, the exported file gives the same 24 rows.
                Assert.Equal(24, New DIDataView(oPreference, oExported, oQueries, "", "").RecordCount)
            End Using
        End Sub

        ''' <summary>
        ''' Writes one line per row, with each chosen column after a |, so two views compare as one
        ''' string and a mismatch shows the row it is in.
        ''' </summary>
        Private Shared Function Rows(ByVal view As System.Data.DataView, ByVal columns() As String) As String
            Dim sText As New Text.StringBuilder()
            For Each oRow As DataRowView In view
                For Each sColumn As String In columns
                    sText.Append("|").Append(Convert.ToString(oRow(sColumn), Globalization.CultureInfo.InvariantCulture))
                Next
                sText.AppendLine()
            Next
            Return sText.ToString()
        End Function


    End Class

End Namespace
