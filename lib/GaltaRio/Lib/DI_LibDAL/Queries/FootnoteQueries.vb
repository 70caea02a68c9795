Namespace GaltaRio.Lib.DI_LibDAL.Queries

    ''' <summary>
    ''' SQL for footnotes.
    ''' </summary>
    Public Class FootnoteQueries

        Private moQueries As DIQueries

        Friend Sub New(ByVal queries As DIQueries)
            moQueries = queries
        End Sub

        ''' <summary>
        ''' The footnote of data values: Data_NId, FootNote_NId, FootNote.
        ''' </summary>
        Public Function GetFootnoteFromDataNId(ByVal dataNIds As String) As String
            Return "SELECT D.Data_NId, F.FootNote_NId, F.FootNote FROM " & moQueries.TableName("Data") & " D INNER JOIN " & moQueries.LanguageTableName("FootNote") & " F ON F.FootNote_NId = D.FootNote_NId WHERE " & SqlText.InFilter("D.Data_NId", dataNIds)
        End Function

    End Class

End Namespace
