Imports GaltaRio.Lib.DI_LibDAL.Connection
Imports GaltaRio.Lib.DI_LibDAL.Queries

Namespace GaltaRio.UC.DI_UCMetadataInfoControl

    ''' <summary>Shows the metadata of an indicator, an area and a source.</summary>
    Public Class MetaDataInformationForm
        Inherits Form

        Public DBConnection As DIConnection
        Public DBQueries As DIQueries
        Public TempFolderPath As String = String.Empty

        ''' <summary>Fills the window with the metadata of the three elements.</summary>
        Public Sub DisplayMetaInfo(ByVal indicatorNId As Integer, ByVal areaNId As Integer, ByVal sourceNId As Integer)
            ' The metadata tables and their rendering belong to the metadata job.
            Throw New NotImplementedException()
        End Sub

    End Class

End Namespace
