Namespace GaltaRio.Lib.DI_LibDAL.Queries

    ''' <summary>
    ''' SQL for the notes (comments) users attach to data values.
    ''' </summary>
    Public Class NotesQueries

        Private moQueries As DIQueries

        Friend Sub New(ByVal queries As DIQueries)
            moQueries = queries
        End Sub

        Public Function GetNotes_Data(ByVal notesNIds As String, ByVal dataNIds As String, ByVal status As CheckedStatus) As String
            Return GetNotes_Data(notesNIds, dataNIds, String.Empty, String.Empty, status)
        End Function

        ''' <summary>
        ''' Notes and the data they belong to: Data_NId, Notes_NId, Notes, Profile_NId,
        ''' Classification_NId, Notes_DateTime, Notes_Approved. An empty list does not filter;
        ''' Checked keeps approved notes only.
        ''' </summary>
        Public Function GetNotes_Data(ByVal notesNIds As String, ByVal dataNIds As String, ByVal profileNIds As String, ByVal classificationNIds As String, ByVal status As CheckedStatus) As String
            Dim sSQL As String = "SELECT ND.Data_NId, ND.Notes_NId, N.Notes, N.Profile_NId, N.Classification_NId, N.Notes_DateTime, N.Notes_Approved" _
                & " FROM " & moQueries.TableName("Notes_Data") & " ND INNER JOIN " & moQueries.LanguageTableName("Notes") & " N ON N.Notes_NId = ND.Notes_NId WHERE 1 = 1"
            If SqlText.SplitList(notesNIds).Count > 0 Then sSQL &= " AND " & SqlText.InFilter("ND.Notes_NId", notesNIds)
            If SqlText.SplitList(dataNIds).Count > 0 Then sSQL &= " AND " & SqlText.InFilter("ND.Data_NId", dataNIds)
            If SqlText.SplitList(profileNIds).Count > 0 Then sSQL &= " AND " & SqlText.InFilter("N.Profile_NId", profileNIds)
            If SqlText.SplitList(classificationNIds).Count > 0 Then sSQL &= " AND " & SqlText.InFilter("N.Classification_NId", classificationNIds)
            If status = CheckedStatus.Checked Then sSQL &= " AND N.Notes_Approved <> " & SqlText.Value(False)
            Return sSQL & " ORDER BY ND.Data_NId, ND.Notes_NId"
        End Function

    End Class

End Namespace
