Imports System.Text.RegularExpressions
Imports Mono.Data.Sqlite

Namespace GaltaRio.Lib.DI_LibDAL.Connection

    ''' <summary>
    ''' SQLite's LIKE replaced by one that also knows the MS Access wildcards the program's SQL
    ''' uses: * and % for any text, ? and _ for one character, # for one digit, [abc], [a-z] and
    ''' [!abc] for one character of (or not of) a set. Letters match without regard to case.
    ''' </summary>
    <SqliteFunction(Name:="like", Arguments:=2, FuncType:=FunctionType.Scalar)> _
    Friend Class LikeFunction
        Inherits SqliteFunction

        ''' <summary>
        ''' Compiled regexes keyed by the exact pattern text and shared by every instance, so each
        ''' read or write goes through the lock in GetRegex. Each distinct pattern stays cached for
        ''' as long as the process runs.
        ''' </summary>
        Private Shared ReadOnly moPatterns As New Dictionary(Of String, Regex)

        ''' <param name="args">SQLite calls like(pattern, text) for "text LIKE pattern".</param>
        Public Overrides Function Invoke(ByVal args() As Object) As Object
            ' args(0) is the pattern and args(1) the text. A null on either side gives NULL rather
            ' than 0, as SQL LIKE does.
            If args(0) Is Nothing OrElse IsDBNull(args(0)) OrElse args(1) Is Nothing OrElse IsDBNull(args(1)) Then Return DBNull.Value
            ' The result is 1 or 0 because SQLite has no boolean type. Both values are turned into
            ' text with the invariant culture, so the number 1.5 is matched as "1.5" on every
            ' machine.
            Return If(GetRegex(Convert.ToString(args(0), Globalization.CultureInfo.InvariantCulture)).IsMatch(Convert.ToString(args(1), Globalization.CultureInfo.InvariantCulture)), 1, 0)
        End Function

        Private Shared Function GetRegex(ByVal pattern As String) As Regex
            SyncLock moPatterns
                Dim oRegex As Regex = Nothing
                ' Dictionary keys are case-sensitive, so "A%" and "a%" are compiled and stored
                ' separately even though they match the same texts.
                If Not moPatterns.TryGetValue(pattern, oRegex) Then
                    ' IgnoreCase gives the case-blind matching; Singleline lets "." and ".*" also
                    ' match line breaks in the text.
                    oRegex = New Regex(ToRegexPattern(pattern), RegexOptions.IgnoreCase Or RegexOptions.Singleline Or RegexOptions.CultureInvariant)
                    moPatterns.Add(pattern, oRegex)
                End If
                Return oRegex
            End SyncLock
        End Function

        Friend Shared Function ToRegexPattern(ByVal pattern As String) As String
            ' The ^ here and the $ at the end make the whole text match, as LIKE does. For example
            ' "A?#*" becomes "^A.[0-9].*$".
            Dim sResult As New Text.StringBuilder("^")
            Dim i As Integer = 0
            While i < pattern.Length
                Dim chValue As Char = pattern(i)
                Select Case chValue
                    Case "*"c, "%"c
                        sResult.Append(".*")
                    Case "?"c, "_"c
                        sResult.Append(".")
                    Case "#"c
                        sResult.Append("[0-9]")
                    Case "["c
                        ' Searching from i + 2 lets a "]" right after "[" be a member of the set:
                        ' "[]a]" gives the set "]a". With no closing bracket, the "[" is matched
                        ' literally.
                        Dim iClose As Integer = pattern.IndexOf("]"c, i + 2)
                        If iClose < 0 Then
                            sResult.Append(Regex.Escape(chValue.ToString()))
                        Else
                            Dim sSet As String = pattern.Substring(i + 1, iClose - i - 1)
                            sResult.Append("[")
                            ' A lone "!" is kept as a literal, so "[!]" matches "!" and does not
                            ' become an empty negated set.
                            If sSet.StartsWith("!") AndAlso sSet.Length > 1 Then
                                sResult.Append("^")
                                sSet = sSet.Substring(1)
                            End If
                            For j As Integer = 0 To sSet.Length - 1
                                ' A hyphen between two characters keeps its range meaning; at
                                ' either end it is escaped, so "[a-]" becomes "[a\-]".
                                If sSet(j) = "-"c AndAlso j > 0 AndAlso j < sSet.Length - 1 Then
                                    sResult.Append("-")
                                ElseIf "\]^-[".IndexOf(sSet(j)) >= 0 Then
                                    sResult.Append("\").Append(sSet(j))
                                Else
                                    sResult.Append(sSet(j))
                                End If
                            Next
                            sResult.Append("]")
                            ' The i += 1 below then moves past the closing bracket.
                            i = iClose
                        End If
                    Case Else
                        sResult.Append(Regex.Escape(chValue.ToString()))
                End Select
                i += 1
            End While
            Return sResult.Append("$").ToString()
        End Function

    End Class

End Namespace
