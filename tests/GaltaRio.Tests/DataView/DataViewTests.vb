Imports System.IO
Imports GaltaRio.Lib.DI_LibBAL.UI.DataViewPage
Imports GaltaRio.Lib.DI_LibBAL.UI.UserPreference
Imports GaltaRio.Lib.DI_LibDAL.Connection
Imports GaltaRio.Lib.DI_LibDAL.Queries
Imports GaltaRio.Lib.DI_LibDAL.UserSelection
Imports Xunit

Namespace DataView

    ''' <summary>The data view engine (DIDataView) on the sample database, as frmData and the presentations call it.</summary>
    Public Class DataViewTests

        Friend Shared ReadOnly Adaptation As String = Path.GetFullPath(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "..", "..", "..", "bin", "Adaptation"))

        ''' <summary>A preference with the selection: IUS (ShowIUS), areas and periods as comma lists.</summary>
        Friend Shared Function NewPreference(ByVal iusNIds As String, ByVal areaNIds As String, ByVal timePeriodNIds As String) As UserPreference
            Dim oPreference As New UserPreference(Path.Combine(Adaptation, "Language"))
            oPreference.UserSelection.ShowIUS = True
            oPreference.UserSelection.IndicatorNIds = iusNIds
            oPreference.UserSelection.AreaNIds = areaNIds
            oPreference.UserSelection.TimePeriodNIds = timePeriodNIds
            Return oPreference
        End Function

        Friend Shared Function NewDataView(ByVal preference As UserPreference) As DIDataView
            Dim oConnection As New DIConnection(DIServerType.MSAccess, "", "", Path.Combine(Adaptation, "Data", "Sample.mdb"), "", "")
            Return New DIDataView(preference, oConnection, New DIQueries("UT_", "_en"), "", "")
        End Function

        <Fact>
        Public Sub Scratch()
            Dim oPreference As UserPreference = NewPreference("1,2,3,4,5,6", "", "")
            oPreference.General.PageSize = 20
            Dim oView As DIDataView = NewDataView(oPreference)
            Dim dvPage As System.Data.DataView = oView.GetPageData(1)
            Console.WriteLine("records {0} pages {1} page rows {2}", oView.RecordCount, oView.PageCount, dvPage.Count)
            For Each c As System.Data.DataColumn In dvPage.Table.Columns
                Console.Write(c.ColumnName & "(" & c.DataType.Name & ":" & c.Caption & ") ")
            Next
            Console.WriteLine()
            For i As Integer = 0 To 4
                Console.WriteLine(String.Join("|", dvPage(i).Row.ItemArray.Select(Function(o) o.ToString()).ToArray()))
            Next
            Console.WriteLine(oView.GetPageDataNIds(2))
            oView.GenerateAllPages()
            Console.WriteLine("records {0} pages {1}", oView.RecordCount, oView.PageCount)
            oPreference.UserSelection.DataViewFilters.MostRecentData = True
            oView.ApplyFilters()
            Console.WriteLine("MRD records {0} pages {1}", oView.RecordCount, oView.PageCount)
            Console.WriteLine(oView.IUSSource.Rows.Count & " " & oView.Units.Rows.Count & " " & oView.SubgroupInfo.Rows.Count)
            Console.WriteLine(oView.GetRecordCountCaption())
            Dim dt = oView.GetStatsTable()
            For Each r As System.Data.DataRow In dt.Rows
                Console.WriteLine(String.Join("|", r.ItemArray.Select(Function(o) o.ToString()).ToArray()))
            Next
        End Sub

    End Class

End Namespace
