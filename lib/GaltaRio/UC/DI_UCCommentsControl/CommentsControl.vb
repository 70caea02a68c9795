Imports GaltaRio.Lib.DI_LibDAL.Connection
Imports GaltaRio.Lib.DI_LibDAL.Queries

Namespace GaltaRio.UC.DI_UCCommentsControl

    ''' <summary>The notes (comments) pane of the data view: the notes of the data rows di_prp_NIds.</summary>
    Public Class CommentsControl
        Inherits UserControl

        Public Event uctNotes1_btnReset_Click()
        Public Event uctNotes1_ShwRelatedDetails()
        Public Event uctNotes1_btnApply_Click()

        ''' <summary>Comma-separated Data_NIds whose notes are shown.</summary>
        Public Property di_prp_NIds As String = String.Empty
        Public Property di_prp_FilterCondition As Integer
        Public Property di_prp_IsDataview As Boolean
        Public Property di_prp_WithComments As Boolean
        Public Property di_prp_ClassificationNId As String = String.Empty
        Public Property di_prp_NoteNId As String = String.Empty
        Public Property di_prp_ProfileNId As String = String.Empty
        Public Property di_prp_Action As Integer = -1
        Public Property di_prp_DVNIdspath As String = String.Empty
        Public Property di_prp_LastProfileNId As String = String.Empty
        Public Property di_prp_UserIsAdmin As Boolean
        Public Property di_prp_giAppFontSize As Integer
        Public Property di_prp_giAppFontStyle As Integer
        Public Property di_prp_giButtonFontSize As Integer
        Public Property di_prp_giButtonFontStyle As Integer
        Public Property di_prp_gsAppFontName As String = String.Empty
        Public Property di_prp_gsButtonFont As String = String.Empty

        Public Sub LoadCommentsControl(ByVal dbConnection As DIConnection, ByVal dbQueries As DIQueries, ByVal mode As Mode)
            ' Listing and filtering the notes belongs to the data view comments job (B D21).
            Throw New NotImplementedException()
        End Sub

        Public Sub ApplyLanguageSettings()
            Me.RightToLeft = If(GaltaRio.Lib.DI_LibBAL.Utility.DILanguage.IsRTL, System.Windows.Forms.RightToLeft.Yes, System.Windows.Forms.RightToLeft.No)
        End Sub

    End Class

End Namespace
