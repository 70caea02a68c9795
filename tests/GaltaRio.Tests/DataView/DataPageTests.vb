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

    End Class

End Namespace
