Imports System.Collections.Concurrent
Imports System.Text.RegularExpressions

Namespace GaltaRio.Lib.DI_LibDAL.Queries

    ''' <summary>
    ''' Puts the values that the callers hand to the query builders into SQL text as placeholders
    ''' (@dal1, @dal2 ...), unique in the process; DIConnection binds the recorded values as
    ''' command parameters wherever the text is run. The builders still return plain SQL text, which
    ''' callers may extend.
    ''' </summary>
    Friend NotInheritable Class SqlText

        Private Shared mlLastPlaceholder As Long
        Private Shared ReadOnly moValues As New ConcurrentDictionary(Of String, Object)
        Private Shared ReadOnly moPlaceholder As New Regex("@dal[0-9]+\b", RegexOptions.CultureInvariant)

        Private Sub New()
        End Sub

        ''' <summary>
        ''' A new placeholder for one value.
        ''' </summary>
        Public Shared Function Value(ByVal data As Object) As String
            Dim sName As String = "@dal" & Threading.Interlocked.Increment(mlLastPlaceholder).ToString(Globalization.CultureInfo.InvariantCulture)
            moValues(sName) = data
            Return sName
        End Function

        ''' <summary>
        ''' The placeholders in the text with their values; text without placeholders (the
        ''' program's own SQL) gives none.
        ''' </summary>
        Public Shared Function Parameters(ByVal sql As String) As Dictionary(Of String, Object)
            Dim oParameters As New Dictionary(Of String, Object)
            For Each oMatch As Match In moPlaceholder.Matches(sql)
                Dim oValue As Object = Nothing
                If Not oParameters.ContainsKey(oMatch.Value) AndAlso moValues.TryGetValue(oMatch.Value, oValue) Then oParameters.Add(oMatch.Value, oValue)
            Next
            Return oParameters
        End Function

        ''' <summary>
        ''' Letters, digits and underscores only, for prefixes and suffixes of table names.
        ''' </summary>
        Public Shared Function Identifier(ByVal name As String) As String
            Dim sResult As New Text.StringBuilder()
            For Each chValue As Char In CStr(name)
                If Char.IsLetterOrDigit(chValue) OrElse chValue = "_"c Then sResult.Append(chValue)
            Next
            Return sResult.ToString()
        End Function

        ''' <summary>
        ''' The items of a comma list, as the callers write it: plain ("1,2,") or quoted
        ''' ("'a','b''s'"). Empty items are dropped; quoted items lose their quotes.
        ''' </summary>
        Public Shared Function SplitList(ByVal list As String) As List(Of String)
            Dim oItems As New List(Of String)
            Dim sText As String = CStr(list)
            Dim i As Integer = 0
            While i < sText.Length
                While i < sText.Length AndAlso (sText(i) = ","c OrElse Char.IsWhiteSpace(sText(i)))
                    i += 1
                End While
                If i >= sText.Length Then Exit While
                Dim sItem As New Text.StringBuilder()
                If sText(i) = "'"c Then
                    i += 1
                    While i < sText.Length
                        If sText(i) = "'"c Then
                            If i + 1 < sText.Length AndAlso sText(i + 1) = "'"c Then
                                sItem.Append("'"c)
                                i += 2
                            Else
                                i += 1
                                Exit While
                            End If
                        Else
                            sItem.Append(sText(i))
                            i += 1
                        End If
                    End While
                    While i < sText.Length AndAlso sText(i) <> ","c
                        i += 1
                    End While
                    oItems.Add(sItem.ToString())
                Else
                    While i < sText.Length AndAlso sText(i) <> ","c
                        sItem.Append(sText(i))
                        i += 1
                    End While
                    If sItem.ToString().Trim().Length > 0 Then oItems.Add(sItem.ToString().Trim())
                End If
            End While
            Return oItems
        End Function

        ''' <summary>
        ''' A list for IN (...): one placeholder per item. An empty list gives NULL, which matches
        ''' nothing.
        ''' </summary>
        Public Shared Function InList(ByVal list As String) As String
            Dim oValues As New List(Of String)
            For Each sItem As String In SplitList(list)
                oValues.Add(Value(sItem))
            Next
            If oValues.Count = 0 Then Return "NULL"
            Return String.Join(",", oValues.ToArray())
        End Function

        ''' <summary>
        ''' "column IN (list)".
        ''' </summary>
        Public Shared Function InFilter(ByVal column As String, ByVal list As String) As String
            Return column & " IN (" & InList(list) & ")"
        End Function

        ''' <summary>
        ''' One LIKE per item, joined with OR; the items are patterns with the wildcards escaped
        ''' by the caller.
        ''' </summary>
        Public Shared Function LikeFilter(ByVal column As String, ByVal list As String) As String
            Dim oTerms As New List(Of String)
            For Each sItem As String In SplitList(list)
                oTerms.Add(column & " LIKE " & Value(sItem))
            Next
            If oTerms.Count = 0 Then Return "1 = 0"
            Return "(" & String.Join(" OR ", oTerms.ToArray()) & ")"
        End Function

        ''' <summary>
        ''' Only a plain ORDER BY list: column names, commas, ASC and DESC.
        ''' </summary>
        Public Shared Function OrderBy(ByVal orderList As String) As String
            Dim sResult As New Text.StringBuilder()
            For Each chValue As Char In CStr(orderList)
                If Char.IsLetterOrDigit(chValue) OrElse chValue = "_"c OrElse chValue = ","c OrElse chValue = " "c OrElse chValue = "."c Then sResult.Append(chValue)
            Next
            Return sResult.ToString().Trim()
        End Function

    End Class

End Namespace
