Imports GaltaRio.DI_UserInterface
Imports Xunit

Namespace DataView

    ''' <summary>The data page (frmData) reached from the program's start, as the top panel's Data button opens it.</summary>
    Public Class DataPageTests

        <Fact>
        Public Sub DataButtonShowsTheSelectionsRowsInTheGrid()
            Program.Start()
            With [Global].goUserPreference.UserSelection
                .ShowIUS = True
                .IndicatorNIds = "4,5,6"
                .AreaNIds = "1,2,3,4"
                .TimePeriodNIds = "3,4"
                .UserSelectionChanged = True
            End With
            [Global].goFrmMain.ShowRequiredPage("frmData")
            Dim oPage As frmData = [Global].GetfrmDataFromMdiChildForm()
            Assert.Equal(36, oPage.dgdata.Rows.Count)
            Assert.Equal("Selected (36)", oPage.lblRecordCount.Text)
            Assert.Equal({"TimePeriod", "Area_ID", "Area_Name", "Indicator_Name", "Data_Value"}, oPage.GetDataViewForExport().Table.Columns.Cast(Of DataColumn)().Take(5).Select(Function(c) c.ColumnName).ToArray())
        End Sub

        ''' <summary>
        ''' Sidebar special mode (D23) opens the presentation named on the command line; a path with
        ''' spaces comes in quoted, and frmData_Load only finds the file without the quotes.
        ''' </summary>
        <Fact>
        Public Sub QuotedSidebarPresentationPathIsTakenWithoutItsQuotes()
            Dim sArgs As String() = [Global].GetCommandLineArgs("DI_UserInterface.exe /a /data/A /p ""/data/di Sidebar/Graph/Population - Graph.xls"" /pt Graph")
            Assert.Equal({"/data/A", "/data/di Sidebar/Graph/Population - Graph.xls", "Graph"}, sArgs)
        End Sub

    End Class

End Namespace
