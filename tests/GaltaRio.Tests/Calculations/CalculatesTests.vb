Imports System.Collections.Specialized
Imports System.Globalization
Imports System.IO
Imports GaltaRio.Lib.DI_LibBAL.UI.Calculates
Imports GaltaRio.Lib.DI_LibDAL.Connection
Imports Xunit

Namespace Calculations

    ''' <summary>
    ''' The six calculations of the Calculate wizard (the engine the form calls on the log step),
    ''' its data-entry sheet and the records it writes, on the sample database: net primary
    ''' enrolment total (IUS 7, "3_1") and infant mortality total (IUS 4, "2_1") in Galtaria (1),
    ''' its regions (2 to 4) and the district Highmoor (5, enrolment only), 2015 from source 36.
    ''' </summary>
    Public Class CalculatesTests

        <Fact>
        Public Sub PercentDividesTheLatestValuesOfEachArea()
            ' The same percent run feeds both tests, so they read the same summary rows.
            Dim oCalculates As Calculates = PercentOfEnrolmentToMortality()
            ' Summary from row 13: area, numerator, its total, denominator, its total, percent.
            Assert.Equal({"GAL", "GAL001", "GAL001001", "GAL002", "GAL003"}, Column(oCalculates.TempLogFilePath, 0, 13, 1))
            ' 2015 (86.3 / 42.6) rather than 2005/2010; Highmoor has no denominator, so no value.
            Assert.Equal(New Object() {202.6, 202.4, Nothing, 202.4, 202.3}, Column(oCalculates.TempLogFilePath, 0, 13, 7))
            ' Cell counts from 1, so row 13, column 3 is the sheet's Cells(12, 2): Galtaria's 2015
            ' numerator. With it, 86.3 / 42.6 * 100 = 202.58, which one decimal makes the 202.6
            ' above.
            Assert.Equal(86.3, Cell(oCalculates.TempLogFilePath, 0, 13, 3))
        End Sub

        <Fact>
        Public Sub DataEntrySheetTakesTheEditedLogAndTheNewRecordsGoIntoTheDatabase()
            Dim oCalculates As Calculates = PercentOfEnrolmentToMortality()
            ' The user sets 0 decimals and types a value of his own (in his culture) into the log.
            Dim oLog As SpreadsheetGear.IWorkbook = SpreadsheetGear.Factory.GetWorkbook(oCalculates.TempLogFilePath)
            ' These Cells indexes count from 0, so (6, 1) is row 7, column 2 of the log; setting
            ' it to 0 is read back as DecimalUpDownControlValue 0 below.
            oLog.Worksheets(0).Cells(6, 1).Value = 0.0
            ' 0-based (13, 6) is row 14, column 7: the percent of the second summary area, GAL001.
            ' "150,4" is written with a German decimal comma.
            oLog.Worksheets(0).Cells(13, 6).Value = "150,4"
            ' The log is saved to disk because GetDESheetDataFromSummarySheet reads the file and
            ' not this workbook object.
            oLog.Save()
            ' The typed text is parsed in the culture passed here, so "150,4" reads as 150.4.
            oCalculates.GetDESheetDataFromSummarySheet(New CultureInfo("de-DE"))
            Assert.Equal(0D, oCalculates.DecimalUpDownControlValue)
            ' These names and GIds are the ones FillDESheetData writes into the data-entry sheet
            ' and that InsertNewRecords later stores. The classification is left empty.
            With oCalculates.DESheetInformation
                .Indicator = "Enrolment per mortality" : .IndicatorGUID = "IND_NEW"
                .Unit = "Percent" : .UnitGUID = "UNIT_PCT"
                .SubgroupGUID = {"SGV_TOTAL"}
                .SectorName = "Education" : .SectorGUID = "SC_EDU" : .ClassName = "" : .ClassGUID = ""
            End With
            Dim sPanel As String = Nothing
            ' The event hands back the panel name that was passed to FillDESheetData, which the
            ' next assertion compares.
            AddHandler oCalculates.FillDESheetDataCompleted, Sub(p) sPanel = p
            oCalculates.FillDESheetData("pnl1_5")
            Assert.Equal("pnl1_5", sPanel)
            ' The data rows start at row 11, so the five areas fill rows 11 to 15.
            Assert.Equal(15, oCalculates.DESLastDataRowIndex)
            Assert.Equal("IND_NEW", Cell(oCalculates.TempDESFilePath, 0, 5, 12))
            ' 202.58 rounded again to 0 decimals; the typed value as typed, then rounded.
            Assert.Equal(New Object() {203.0, 150.0, Nothing, 202.0, 202.0}, Column(oCalculates.TempDESFilePath, 0, 11, 4))

            ' The records go into a copy of the sample placed in the run's own temp folder, so the
            ' shared Sample.mdb stays as it was.
            Dim sDatabase As String = Path.Combine(Path.GetDirectoryName(oCalculates.LogFilePath), "Result.mdb")
            File.Copy(SampleDatabase, sDatabase)
            Using oDatabase As New DIConnection(DIServerType.MSAccess, "", "", sDatabase, "", "")
                ' The same sheet is inserted twice. The counts below show the second insert adds
                ' no data, French indicator or classification rows.
                oCalculates.InsertNewRecords(oCalculates.TempDESFilePath, oDatabase)
                oCalculates.InsertNewRecords(oCalculates.TempDESFilePath, oDatabase)
                ' C.IC_GId is joined on D.Source_NId, so the last field is the GId of the source
                ' each value is recorded under.
                Dim dtData As DataTable = oDatabase.ExecuteDataTable("SELECT A.Area_ID, D.Data_Value, T.TimePeriod, S.Subgroup_Val_GId, C.IC_GId FROM ((((UT_Data D INNER JOIN UT_Indicator_Unit_Subgroup IUS ON IUS.IUSNId = D.IUSNId) INNER JOIN UT_Indicator_en I ON I.Indicator_NId = IUS.Indicator_NId) INNER JOIN UT_Area_en A ON A.Area_NId = D.Area_NId) INNER JOIN UT_TimePeriod T ON T.TimePeriod_NId = D.TimePeriod_NId) INNER JOIN UT_Subgroup_Vals_en S ON S.Subgroup_Val_NId = IUS.Subgroup_Val_NId INNER JOIN UT_Indicator_Classifications_en C ON C.IC_NId = D.Source_NId WHERE I.Indicator_GId = 'IND_NEW' ORDER BY A.Area_ID")
                ' Four areas with a value (Highmoor has none), once each although inserted twice.
                Assert.Equal({"GAL|203|2015|SGV_TOTAL|SRC_MOH_HS2015", "GAL001|150|2015|SGV_TOTAL|SRC_MOH_HS2015"}, dtData.Rows.Cast(Of DataRow)().Take(2).Select(Function(r) String.Join("|", r.ItemArray)).ToArray())
                ' There are four rows because Highmoor's empty percent gives no record.
                Assert.Equal(4, dtData.Rows.Count)
                Assert.Equal(1, CInt(oDatabase.ExecuteDataTable("SELECT COUNT(*) FROM UT_Indicator_fr WHERE Indicator_GId = 'IND_NEW'").Rows(0)(0)))
                Assert.Equal(1, CInt(oDatabase.ExecuteDataTable("SELECT COUNT(*) FROM UT_Indicator_Classifications_IUS CI INNER JOIN UT_Indicator_Unit_Subgroup IUS ON IUS.IUSNId = CI.IUSNId INNER JOIN UT_Indicator_en I ON I.Indicator_NId = IUS.Indicator_NId WHERE I.Indicator_GId = 'IND_NEW' AND CI.IC_NId = 4").Rows(0)(0)))
            End Using
        End Sub

        <Fact>
        Public Sub HundredMinusTakesEveryValueWithItsSubgroup()
            ' 100 Minus works on one indicator with no subgroup chosen, so each of its subgroups'
            ' values in the period is taken.
            Dim oCalculates As Calculates = NewCalculates(Calculates.WizardType._100Minus, "4,5", "1", "3")
            oCalculates.Step1SelectionDataTable = Selection("2")
            oCalculates.Fill100MinusSummaryLog()
            ' 2010 in Galtaria: total 46.6 and female 42.8.
            Assert.Equal({53.0, 57.0}, Column(oCalculates.TempLogFilePath, 0, 11, 4).Cast(Of Double)().OrderBy(Function(v) v).ToArray())
            ' Subgroup names and GIds are parallel arrays, so Zip pairs them by position.
            ' NewCalculates set a single empty entry, and here it must have been replaced by both
            ' subgroups.
            Dim oSubgroups = oCalculates.DESheetInformation.Subgroup.Zip(oCalculates.DESheetInformation.SubgroupGUID, Function(s, g) s & "=" & g)
            Assert.Equal({"Female=SGV_FEMALE", "Total=SGV_TOTAL"}, oSubgroups.OrderBy(Function(s) s).ToArray())
        End Sub

        <Fact>
        Public Sub CompositeIndexImputesTheMeanAndScalesTheWeightedScores()
            Dim oCalculates As Calculates = NewCalculates(Calculates.WizardType.CompositeIndex, "7,4", "1,2,3,4,5", "4", "36")
            oCalculates.Step1SelectionDataTable = Selection("3_1", "2_1")
            Dim dtWeights As New DataTable()
            ' The fill reads one row per selected indicator, in selection order. Mortality has
            ' HighIsGood False, so a high value lowers its score.
            dtWeights.Columns.Add("Indicator") : dtWeights.Columns.Add("Weight", GetType(Integer)) : dtWeights.Columns.Add("HighIsGood", GetType(Boolean))
            dtWeights.Rows.Add("Enrolment", 50, True)
            dtWeights.Rows.Add("Mortality", 50, False)
            ' 0 and 100 are the range the weighted scores are stretched to, which is why the
            ' lowest area shows 0 and the highest 100.
            oCalculates.FillCompositeIndexSummaryLog(dtWeights, 0, 100, True, "Total")
            ' Highmoor's missing mortality is the mean of the four others.
            Assert.Equal(41.2, CDbl(Cell(oCalculates.TempLogFilePath, 0, 18, 4)), 6)
            ' Lowest score (South) 0, highest (Highmoor) 100, the others between.
            Assert.Equal(New Object() {12.0, 33.0, 100.0, 0.0, 22.0}, Column(oCalculates.TempLogFilePath, 0, 16, 7))
        End Sub

        <Fact>
        Public Sub SubtotalAddsTheDistrictsUpUnlessAnAreaHasItsOwnValue()
            Dim dtLevels As New DataTable()
            ' Only the checked levels get subtotals. Both country and region are checked, so the
            ' regions are summed first and then the country from them.
            dtLevels.Columns.Add("Area_Level") : dtLevels.Columns.Add("Area_Level_Name") : dtLevels.Columns.Add("Checked", GetType(Boolean))
            dtLevels.Rows.Add("1", "Country", True)
            dtLevels.Rows.Add("2", "Region", True)
            Dim oCalculates As Calculates = NewCalculates(Calculates.WizardType.PopulationSummary, "1", "5,6,7,8,9,10,11,12", "5")
            oCalculates.Step1SelectionDataTable = Selection("1")
            oCalculates.FillSubtotalSummaryLog(NewPreference("1", "5,6,7,8,9,10,11,12"), 3, dtLevels)
            ' North, South, East as the sums of their districts (2020), then Galtaria as theirs.
            Assert.Equal(New Object() {1306800.0, 712800.0, 1254000.0, 3273600.0}, Column(oCalculates.TempLogFilePath, 0, 12, 3))
            ' North's own 2020 value replaces the sum of its districts.
            oCalculates = NewCalculates(Calculates.WizardType.PopulationSummary, "1", "2,5,6,7,8,9,10,11,12", "5")
            oCalculates.Step1SelectionDataTable = Selection("1")
            ' Area 2 (North) is now selected as well, so its own value replaces its district sum:
            ' 1716000 + 712800 + 1254000 = 3682800.
            oCalculates.FillSubtotalSummaryLog(NewPreference("1", "2,5,6,7,8,9,10,11,12"), 3, dtLevels)
            Assert.Equal(New Object() {1716000.0, 712800.0, 1254000.0, 3682800.0}, Column(oCalculates.TempLogFilePath, 0, 12, 3))
        End Sub

        <Fact>
        Public Sub TransformUnitMultipliesEachValueByTheFactorOfItsUnit()
            Dim oCalculates As Calculates = NewCalculates(Calculates.WizardType.TransformUnit, "1,17", "1", "5")
            oCalculates.Step1SelectionDataTable = Selection("1")
            oCalculates.DecimalUpDownControlValue = 3
            Dim dtFactors As New DataTable()
            ' Each Factor belongs to a unit NId, and "Thousands" is chosen as the target unit
            ' below.
            dtFactors.Columns.Add("Unit_NId") : dtFactors.Columns.Add("Unit") : dtFactors.Columns.Add("Factor", GetType(Single))
            dtFactors.Rows.Add("1", "Number", 1)
            dtFactors.Rows.Add("4", "Thousands", 0.001)
            oCalculates.FillTransformUnitSummaryLog("Thousands", dtFactors)
            ' The values are sorted because the row order is not asserted. 3.542 keeps the three
            ' decimals set on DecimalUpDownControlValue.
            Assert.Equal({3.542, 3960.0, 3960000.0}, Column(oCalculates.TempLogFilePath, 0, 11, 6).Cast(Of Double)().OrderBy(Function(v) v).ToArray())
        End Sub

        <Fact>
        Public Sub UserFormulaTakesAMissingOperandAsZeroAndLeavesAnErrorEmpty()
            Dim oCalculates As Calculates = NewCalculates(Calculates.WizardType.UserDefinedFormula, "7,4", "1,2,3,4,5", "4", "36")
            oCalculates.Step1SelectionDataTable = Selection("3_1", "2_1")
            ' Selection labels its operands A, B, … in order, so with this order A is enrolment
            ' and B is mortality in "( A - B ) / B".
            oCalculates.SelectedNids = New ArrayList({"3_1", "2_1"})
            oCalculates.DecimalUpDownControlValue = 2
            oCalculates.FillUserDefinedFormulaSummaryLog("({Enrolment} - {Mortality}) / {Mortality}", "( A - B ) / B", True, "Total", New ArrayList({0, 1}), New StringCollection())
            ' Highmoor has no mortality: B is 0 and the division gives no value.
            Assert.Equal(New Object() {1.03, 1.02, Nothing, 1.02, 1.02}, Column(oCalculates.TempLogFilePath, 0, 12, 5))
            Dim oValues As New Dictionary(Of Char, Double) From {{"A"c, 6}, {"B"c, 4}}
            ' -(6 + 4) / 4 = -2.5: unary minus applies to the bracket before the division.
            Assert.Equal(-2.5, Calculates.Evaluate("-(A+B)/4", oValues))
            ' An unclosed bracket gives Nothing rather than throwing.
            Assert.Null(Calculates.Evaluate("A*(B", oValues))
        End Sub

        ''' <summary>
        ''' Enrolment is the step 1 numerator and mortality the step 2 denominator, with one decimal
        ''' and the "Total" subgroup.
        ''' </summary>
        Private Shared Function PercentOfEnrolmentToMortality() As Calculates
            Dim oCalculates As Calculates = NewCalculates(Calculates.WizardType.Percent, "7,4", "1,2,3,4,5", "", "32,36")
            oCalculates.Step1SelectionDataTable = Selection("3_1")
            oCalculates.Step2SelectionDataTable = Selection("2_1")
            oCalculates.DecimalUpDownControlValue = 1
            oCalculates.FillPercentSummaryLog("Total")
            Return oCalculates
        End Function

    End Class

End Namespace
