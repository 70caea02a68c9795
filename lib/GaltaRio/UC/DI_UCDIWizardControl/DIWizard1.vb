Imports GaltaRio.Lib.DI_LibBAL.UI.DataViewPage
Imports GaltaRio.Lib.DI_LibBAL.UI.UserPreference
Imports GaltaRio.Lib.DI_LibDAL.Connection
Imports GaltaRio.Lib.DI_LibDAL.Queries
Imports GaltaRio.Lib.DI_LibExcel
Imports GaltaRio.UC.DI_UCGraphPreviewControl
Imports GaltaRio.UC.DI_UCMapPreviewControl
Imports GaltaRio.UC.DI_UCTablePreviewControl

Namespace GaltaRio.UC.DI_UCDIWizardControl

    ''' <summary>
    ''' The data wizard: the user picks indicators, areas and time periods, sees the data with its
    ''' table, graph and map previews, and opens one of them in its wizard.
    ''' </summary>
    Public Class DIWizard1
        Inherits UserControl

        Public Event AboutUsInvoke(ByVal sender As Object, ByVal e As EventArgs)
        Public Event DatabaseBrowserInvoke(ByVal sender As Object, ByVal e As EventArgs)
        Public Event GalleryInvoke(ByVal sender As Object, ByVal e As EventArgs)
        Public Event InvokeDITour(ByVal sender As Object, ByVal e As EventArgs)
        Public Event ReportInvoke(ByVal sender As Object, ByVal e As EventArgs)
        Public Event LaunchDataWizardEvent()
        Public Event LaunchGalleryEvent(ByVal Keywords As String)
        Public Event LaunchTablePresentation(ByVal TablePreview As TablePreviewControl)
        Public Event LaunchGraphPresentation(ByVal GraphPreview As GraphPreviewControl)
        Public Event LaunchMapPresentation(ByVal MapPreview As MapPreviewControl)

        Public Property MsExcel As clsExcel
        Public Property DbConnection As DIConnection
        Public Property DbQueries As DIQueries
        Public Property UserPreference As UserPreference
        Public Property LastUsedGalleryLocation As String = String.Empty

        Private moDataView As DIDataView

        ''' <summary>The data view the wizard built.</summary>
        Public ReadOnly Property DbDataview() As DIDataView
            Get
                Return moDataView
            End Get
        End Property

        Public Sub LoadDIWizardControl(ByVal startupPath As String, ByVal graphTemplateFolder As String)
            ' The wizard's pages belong to the data wizard job (A-J12).
            Throw New NotImplementedException()
        End Sub

    End Class

End Namespace
