Imports System.IO
Imports GaltaRio.Lib.DI_LibBAL.UI.Presentations.Table
Imports GaltaRio.Lib.DI_LibDAL.Connection
Imports GaltaRio.Lib.DI_LibDAL.Queries
Imports GaltaRio.Lib.DI_LibDAL.UserSelection
Imports Xunit

Namespace Table

    ''' <summary>
    ''' A standard report's selection as the report settings dialog builds it (frmReportSettings:
    ''' GetSubNationals on Finish, UpdateTimePeriods when the time tab loads, the excluded periods
    ''' on Finish), on the sample database: Galtaria (1), its regions North (2), South (3), East (4)
    ''' and their districts (5 to 12); periods 2000 (1), 2005 (2), 2010 (3), 2015 (4), 2020 (5).
    ''' </summary>
    Public Class TableReportInfoTests

        Private Shared ReadOnly Adaptation As String = Path.GetFullPath(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "..", "..", "..", "bin", "Adaptation"))
        Private ReadOnly moConnection As New DIConnection(DIServerType.MSAccess, "", "", Path.Combine(Adaptation, "Data", "Sample.mdb"), "", "")
        Private ReadOnly moQueries As New DIQueries("UT_", "_en")

        <Fact>
        Public Sub SubNationalsAreTheAreasBelowAtTheIncludedLevels()
            Dim oSelection As New UserSelection()
            Dim oAreas As New AreaSelection()
            oAreas.GetSubNationals(moConnection, moQueries, oSelection, "2", "2,3")
            Assert.Equal("2,5,6,7", oSelection.AreaNIds)
            ' A level left out is skipped: the districts come under Galtaria without the regions.
            oAreas.GetSubNationals(moConnection, moQueries, oSelection, "1", "1,3")
            Assert.Equal("1,10,11,5,6,7,8,9,12", oSelection.AreaNIds)
        End Sub

        <Fact>
        Public Sub TimeRangeAndExcludedPeriodsGiveTheReportPeriods()
            Dim oPeriods As New TimePeriodSelection() With {.FromTimePeriod = "2005", .ToTimePeriod = "2015"}
            Dim oSelection As New UserSelection()
            Assert.Equal("2,3,4", oPeriods.UpdateTimePeriods(moConnection, moQueries, oSelection))
            oPeriods.IsToMRD = True
            Assert.Equal("2,3,4,5", oPeriods.UpdateTimePeriods(moConnection, moQueries, oSelection))
            oPeriods.FromTimePeriod = "1999"
            Assert.Equal("-1", oPeriods.UpdateTimePeriods(moConnection, moQueries, oSelection))

            ' With no periods chosen the exclusion applies to all the database's periods.
            oPeriods.ExcludeTimePeriods = "2000,2020"
            oPeriods.ExcludeTimePeriodsFromUserSelection(moConnection, moQueries, oSelection)
            Assert.Equal("2,3,4", oSelection.TimePeriodNIds)
            oPeriods.ExcludeTimePeriods = "2005,2010,2015"
            oPeriods.ExcludeTimePeriodsFromUserSelection(moConnection, moQueries, oSelection)
            Assert.Equal("-1", oSelection.TimePeriodNIds)
        End Sub

    End Class

End Namespace
