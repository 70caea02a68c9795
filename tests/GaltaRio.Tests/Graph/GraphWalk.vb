Imports GaltaRio.DI_UserInterface
Imports GaltaRio.Lib.DI_LibBAL.UI.DataViewPage
Imports Xunit

Namespace Graph

    Public Class GraphWalk

        <Fact>
        Public Sub Walk()
            If Environment.GetEnvironmentVariable("GRAPH_WALK") Is Nothing Then Return
            Program.Start()
            [Global].goUserPreference.UserSelection.ShowIUS = True
            [Global].goUserPreference.UserSelection.IndicatorNIds = "1,2"
            [Global].goUserPreference.UserSelection.AreaNIds = "2,3,4"
            [Global].goUserPreference.UserSelection.TimePeriodNIds = "1,2,3"
            Dim oView As New DIDataView([Global].goUserPreference, [Global].goDIConnection, [Global].goDIQueries, "", "")
            Dim oPreview As New GaltaRio.UC.DI_UCGraphPreviewControl.GraphPreviewControl()
            [Global].LaunchGraphWizard([Global].goDIConnection, [Global].goDIQueries, oView, [Global].goUserPreference, oPreview, False)
        End Sub

    End Class

End Namespace
