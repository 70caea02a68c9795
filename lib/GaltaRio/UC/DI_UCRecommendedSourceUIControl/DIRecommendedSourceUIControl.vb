Imports GaltaRio.Lib.DI_LibDAL.Connection
Imports GaltaRio.Lib.DI_LibDAL.Queries

Namespace GaltaRio.UC.DI_UCRecommendedSourceUIControl

    ''' <summary>Lists the recommended-source ranks or labels of a selection; the ones the user unticks are reported.</summary>
    Public Class DIRecommendedSourceUIControl
        Inherits UserControl

        Public Property RecommendedSourceType As RecommendedSourceType = RecommendedSourceType.GridBased
        ''' <summary>Comma-separated ranks the user unticked.</summary>
        Public Property DeletedRanks As String = String.Empty
        ''' <summary>Comma-separated labels the user unticked.</summary>
        Public Property DeletedLabels As String = String.Empty

        Public Sub LoadDIRecommendedSourceUIControl(ByVal userSelection As GaltaRio.Lib.DI_LibDAL.UserSelection.UserSelection, ByVal dbConnection As DIConnection, ByVal dbQueries As DIQueries)
            ' Listing the recommended sources belongs to the data view filter job (B 1.8).
            Throw New NotImplementedException()
        End Sub

        ''' <summary>Ticks everything again.</summary>
        Public Sub Reset()
            DeletedRanks = String.Empty
            DeletedLabels = String.Empty
        End Sub

        ''' <summary>Restores the unticked ranks (byRank) or labels saved before.</summary>
        Public Sub UndoChanges(ByVal deleted As String, ByVal byRank As Boolean)
            If byRank Then
                DeletedRanks = deleted
                DeletedLabels = String.Empty
            Else
                DeletedLabels = deleted
                DeletedRanks = String.Empty
            End If
        End Sub

    End Class

End Namespace
