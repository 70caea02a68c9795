Imports System.IO
Imports System.Text.RegularExpressions

Namespace Language

    ''' <summary>
    ''' The language keys that the code of src/ and lib/ reads by a literal name: the keys handed
    ''' to the lookups (Global.GetLngStringValue, DILanguage.GetLanguageString) or to a method
    ''' that hands its parameter on to a lookup, and the messages named through DIMessage (the
    ''' message box looks a message up by its name). A key is a string literal, a Split list, an
    ''' enum member's ToString or the names of an enum, or a constant, variable, array or
    ''' collection that the code fills with such values.
    ''' </summary>
    Friend Class LanguageKeyScan

        ''' <summary>A key and where it is read; ById: through XmlDocument.GetElementById, in capitals.</summary>
        Friend Class Key
            ''' <summary>
            ''' Name is the key as written at the call site or in the declaration. For a key read
            ''' ById, the test upper-cases it before calling GetElementById.
            ''' </summary>
            Public Name As String
            Public ById As Boolean
            ''' <summary>
            ''' The file path relative to the root and the first physical line of the statement. The
            ''' test reports only the first Place of each missing key.
            ''' </summary>
            Public Place As String
        End Class

        ''' <summary>
        ''' Every position stored in Classes and Methods is an index into Text, not into the file on
        ''' disk.
        ''' </summary>
        Private Class SourceFile
            Public Name As String
            ''' <summary>
            ''' One logical statement per line, each ended by vbLf, with comments removed and
            ''' continued lines joined.
            ''' </summary>
            Public Text As String
            Public LineOf() As Integer
            ''' <summary>
            ''' One entry for each start or end of a class, module or structure: the match position
            ''' and the innermost type still open after it, empty at file level.
            ''' </summary>
            Public Classes As New List(Of KeyValuePair(Of Integer, String))
            ''' <summary>
            ''' Position, name and parameter names of each Function, Sub or Property declaration.
            ''' Code is credited to the nearest declaration before it.
            ''' </summary>
            Public Methods As New List(Of Tuple(Of Integer, String, List(Of String)))
        End Class

        ''' <summary>A lookup: the class it is declared in, its key parameter (-1: the last) and how it reads.</summary>
        Private Class Lookup
            ''' <summary>
            ''' Compared with the call's qualifier, or with the enclosing class when the call is
            ''' unqualified or goes through Me, MyBase or MyClass.
            ''' </summary>
            Public Owner As String
            ''' <summary>
            ''' Counts from 0 among the call's arguments; -1 takes the last argument, whatever the
            ''' count.
            ''' </summary>
            Public Index As Integer
            ''' <summary>
            ''' Nothing means the key is read by ID only when the call has exactly two arguments;
            ''' True or False fixes it for every call.
            ''' </summary>
            Public ById As Boolean?
        End Class

        Private Const Literal As String = """(?:[^""]|"""")*"""
        ''' <summary>
        ''' Any run of declaration modifiers, so the patterns below match "Public Shared Function"
        ''' as well as "Function".
        ''' </summary>
        Private Const Modifiers As String = "(?:(?:Partial|Public|Private|Friend|Protected|Shared|NotInheritable|MustInherit|Overrides|Overridable|Overloads|ReadOnly|WriteOnly|Default|Static)\s+)*"
        Private ReadOnly moFiles As New List(Of SourceFile)
        ''' <summary>
        ''' Case-insensitive; enums of the same name in several files pool their members under one
        ''' entry.
        ''' </summary>
        Private ReadOnly moEnums As New Dictionary(Of String, List(Of String))(StringComparer.OrdinalIgnoreCase)
        ''' <summary>
        ''' Types whose members can be called without a qualifier. An unqualified call that no
        ''' lookup of its own class explains is credited to lookups owned by one of these.
        ''' </summary>
        Private ReadOnly moModules As New HashSet(Of String)(StringComparer.OrdinalIgnoreCase) From {"DILanguage"}
        ''' <summary>
        ''' Maps a method name to its lookups, one per owner, key parameter and ById setting.
        ''' ScanCalls adds to it as it finds methods that pass their parameter on.
        ''' </summary>
        Private ReadOnly moLookups As New Dictionary(Of String, List(Of Lookup))(StringComparer.OrdinalIgnoreCase)
        Public ReadOnly Keys As New List(Of Key)

        ''' <summary>
        ''' Root must have no trailing separator, since each file's Name is cut from its full path
        ''' at root.Length + 1.
        ''' </summary>
        Public Sub New(ByVal root As String)
            For Each sFolder As String In {"src", "lib"}
                For Each sPath As String In Directory.GetFiles(Path.Combine(root, sFolder), "*.vb", SearchOption.AllDirectories)
                    moFiles.Add(Read(sPath, sPath.Substring(root.Length + 1)))
                Next
            Next
            For Each oFile As SourceFile In moFiles
                ' Singleline lets the lazy body span the enum's lines. A member is a line that
                ' starts with a name, bracketed or not, followed by "=" or the end of the line.
                For Each m As Match In Regex.Matches(oFile.Text, "^\s*" & Modifiers & "Enum\s+(\w+)(.*?)^\s*End\s+Enum", RegexOptions.Multiline Or RegexOptions.Singleline Or RegexOptions.IgnoreCase)
                    If Not moEnums.ContainsKey(m.Groups(1).Value) Then moEnums(m.Groups(1).Value) = New List(Of String)
                    moEnums(m.Groups(1).Value).AddRange(Regex.Matches(m.Groups(2).Value, "^\s*\[?(\w+)\]?\s*(?:=|$)", RegexOptions.Multiline).Cast(Of Match)().Select(Function(n) n.Groups(1).Value))
                Next
                For Each m As Match In Regex.Matches(oFile.Text, "^\s*" & Modifiers & "Module\s+\[?(\w+)", RegexOptions.Multiline Or RegexOptions.IgnoreCase)
                    moModules.Add(m.Groups(1).Value)
                Next
            Next
            ' Global.GetLngStringValue takes its key as the second argument and always reads it by
            ' ID. DILanguage.GetLanguageString takes the last argument and reads by ID only when
            ' there are two.
            moLookups("GetLngStringValue") = New List(Of Lookup) From {New Lookup With {.Owner = "Global", .Index = 1, .ById = True}}
            moLookups("GetLanguageString") = New List(Of Lookup) From {New Lookup With {.Owner = "DILanguage", .Index = -1}}
            ' Each pass builds its call pattern from the lookups known when it starts, so a lookup
            ' found during a pass is matched only on the next. A pass that finds something new has
            ' its keys dropped. The loop ends after the first pass that adds no lookup, and that
            ' pass's keys stand.
            Do While ScanCalls()
                Keys.Clear()
            Loop
            ' In every file but DIMessage.vb, DIMessage.Name or DIMessage.MsgNum.Name names a
            ' message, recorded without ById. GetName and MsgNum themselves are skipped.
            For Each oFile As SourceFile In moFiles.Where(Function(f) Not f.Name.EndsWith("DIMessage.vb"))
                For Each m As Match In Regex.Matches(oFile.Text, "\bDIMessage\.(?:MsgNum\.)?(\w+)")
                    If m.Groups(1).Value <> "GetName" AndAlso m.Groups(1).Value <> "MsgNum" Then Keys.Add(New Key With {.Name = m.Groups(1).Value, .Place = Place(oFile, m.Index)})
                Next
            Next
        End Sub

        ''' <summary>The file without comments, continued lines joined, with the first line number of each line.</summary>
        Private Shared Function Read(ByVal filePath As String, ByVal name As String) As SourceFile
            Dim oFile As New SourceFile With {.Name = name}
            Dim oText As New Text.StringBuilder, oLines As New List(Of Integer)
            Dim sPending As String = String.Empty, iFirst As Integer = 0, iLine As Integer = 0
            For Each sLine As String In File.ReadAllLines(filePath)
                iLine += 1
                ' Keeps whole literals and any characters other than quotes and apostrophes, so it
                ' stops at the first apostrophe outside a string and cuts off a trailing comment.
                Dim sCode As String = Regex.Match(sLine, "^(?:[^'""]|" & Literal & ")*").Value.TrimEnd()
                If Regex.IsMatch(sCode, "^\s*REM\s", RegexOptions.IgnoreCase) Then sCode = String.Empty
                ' iFirst marks where a statement begins, so it moves only when no continued line
                ' is pending.
                If sPending.Length = 0 Then iFirst = iLine
                ' Only the underscore is dropped and the space before it stays: "Foo(a, _"
                ' followed by "b)" becomes "Foo(a,  b)".
                If sCode.EndsWith(" _") OrElse sCode.EndsWith(vbTab & "_") Then
                    sPending &= sCode.Substring(0, sCode.Length - 1)
                    Continue For
                End If
                ' A line without code still adds an empty line and a LineOf entry, which keeps
                ' Place's line count aligned.
                oText.Append(sPending & sCode).Append(vbLf)
                oLines.Add(iFirst)
                sPending = String.Empty
            Next
            oFile.Text = oText.ToString()
            oFile.LineOf = oLines.ToArray()
            Dim oStack As New Stack(Of String)
            ' A start pushes its name and an End pops it. Each entry stores the type open after
            ' the match, so once a nested class ends, the outer one is current again.
            For Each m As Match In Regex.Matches(oFile.Text, "^\s*" & Modifiers & "(?:Class|Module|Structure)\s+\[?(\w+)|^\s*End\s+(?:Class|Module|Structure)\b", RegexOptions.Multiline Or RegexOptions.IgnoreCase)
                If m.Groups(1).Success Then oStack.Push(m.Groups(1).Value) Else If oStack.Count > 0 Then oStack.Pop()
                oFile.Classes.Add(New KeyValuePair(Of Integer, String)(m.Index, If(oStack.Count > 0, oStack.Peek(), String.Empty)))
            Next
            For Each m As Match In Regex.Matches(oFile.Text, "^\s*" & Modifiers & "(?:Function|Sub|Property)\s+(\w+)\s*(?:\((.*?)\))?", RegexOptions.Multiline Or RegexOptions.IgnoreCase)
                ' Commas inside parentheses don't split. Each parameter keeps the first word after
                ' its modifiers, so "Optional ByVal n As Integer = 0" gives n. Empty or missing
                ' parentheses give one empty name.
                Dim oParameters As List(Of String) = Regex.Split(m.Groups(2).Value, ",(?![^(]*\))").Select(Function(p) Regex.Match(p, "^\s*(?:(?:Optional|ByVal|ByRef|ParamArray)\s+)*\[?(\w*)").Groups(1).Value).ToList()
                oFile.Methods.Add(Tuple.Create(m.Index, m.Groups(1).Value, oParameters))
            Next
            Return oFile
        End Function

        Private Shared Function Place(ByVal file As SourceFile, ByVal position As Integer) As String
            ' The number of line feeds before position is the index into LineOf.
            Return file.Name & ":" & file.LineOf(file.Text.Substring(0, position).Count(Function(c) c = vbLf))
        End Function

        Private Shared Function ClassAt(ByVal file As SourceFile, ByVal position As Integer) As String
            ' Before the first entry, the default pair has no Value, so an empty name is returned.
            Dim oLast = file.Classes.LastOrDefault(Function(c) c.Key <= position)
            Return If(oLast.Value, String.Empty)
        End Function

        Private Shared Function MethodAt(ByVal file As SourceFile, ByVal position As Integer) As Tuple(Of Integer, String, List(Of String))
            ' The nearest preceding declaration, or Nothing before the first one.
            Return file.Methods.LastOrDefault(Function(m) m.Item1 <= position)
        End Function

        ''' <summary>The files of a class (a form's partial files, a module); the file itself when it declares none.</summary>
        Private Function ClassFiles(ByVal file As SourceFile, ByVal className As String) As IEnumerable(Of SourceFile)
            ' Gathers every file with an entry naming the class, so a field declared in another
            ' partial file is found too. The calling file is placed first.
            Dim oFiles As List(Of SourceFile) = moFiles.Where(Function(f) f.Classes.Any(Function(c) String.Equals(c.Value, className, StringComparison.OrdinalIgnoreCase))).ToList()
            If Not oFiles.Contains(file) Then oFiles.Insert(0, file)
            Return oFiles
        End Function

        ''' <summary>Reads the keys at every call of a lookup; True when a new lookup (a method handing its parameter on) was found.</summary>
        Private Function ScanCalls() As Boolean
            Dim bNew As Boolean = False
            ' The lookahead leaves m.Index + m.Length on the opening parenthesis, which is where
            ' Arguments must start. The dotted prefix captures the qualifier chain, brackets
            ' included.
            Dim oCall As New Regex("(?<![\w])((?:[\w\[\]]+\.)*)(" & String.Join("|", moLookups.Keys) & ")\s*(?=\()", RegexOptions.IgnoreCase)
            For Each oFile As SourceFile In moFiles
                For Each m As Match In oCall.Matches(oFile.Text)
                    Dim iLineStart As Integer = oFile.Text.LastIndexOf(vbLf, Math.Max(0, m.Index - 1)) + 1
                    ' Skips a method's own declaration, where the name follows Function or Sub on
                    ' the same line.
                    If Regex.IsMatch(oFile.Text.Substring(iLineStart, m.Groups(2).Index - iLineStart), "\b(Function|Sub)\s+$", RegexOptions.IgnoreCase) Then Continue For
                    ' Only the last segment counts: "GaltaRio.Global.GetLngStringValue(" gives
                    ' Global, and "[DILanguage].GetLanguageString(" gives DILanguage.
                    Dim sQualifier As String = m.Groups(1).Value.TrimEnd("."c).Split("."c).Last().Trim("["c, "]"c)
                    Dim sClass As String = ClassAt(oFile, m.Index)
                    Dim oCandidates As List(Of Lookup) = moLookups(m.Groups(2).Value)
                    Dim oPicked As IEnumerable(Of Lookup)
                    ' An explicit qualifier must equal the owner. Otherwise the enclosing class's
                    ' own lookups win, with lookups owned by modules as the fallback.
                    If sQualifier.Length > 0 AndAlso Not {"Me", "MyBase", "MyClass"}.Contains(sQualifier, StringComparer.OrdinalIgnoreCase) Then
                        oPicked = oCandidates.Where(Function(l) String.Equals(l.Owner, sQualifier, StringComparison.OrdinalIgnoreCase))
                    Else
                        oPicked = oCandidates.Where(Function(l) String.Equals(l.Owner, sClass, StringComparison.OrdinalIgnoreCase))
                        If Not oPicked.Any() Then oPicked = oCandidates.Where(Function(l) moModules.Contains(l.Owner))
                    End If
                    Dim oArguments As List(Of String) = Arguments(oFile.Text, m.Index + m.Length)
                    ' ToList takes a snapshot, since the loop may add to this same list when the
                    ' enclosing method has the lookup's name.
                    For Each oLookup As Lookup In oPicked.ToList()
                        Dim iIndex As Integer = If(oLookup.Index < 0, oArguments.Count - 1, oLookup.Index)
                        ' A call with too few arguments for this lookup's key position gives no
                        ' key.
                        If iIndex < 0 OrElse iIndex >= oArguments.Count Then Continue For
                        ' With no fixed setting, a two-argument call such as
                        ' GetLanguageString(sName, x) reads its key by ID.
                        Dim bById As Boolean = If(oLookup.ById, oArguments.Count = 2)
                        Dim oParameter As Tuple(Of String, Integer) = Nothing
                        ' Evaluate sets oParameter when the argument is a parameter of the
                        ' enclosing method.
                        For Each sKey As String In Evaluate(oArguments(iIndex), oFile, m.Index, oParameter)
                            If sKey.Length > 0 Then Keys.Add(New Key With {.Name = sKey, .ById = bById, .Place = Place(oFile, m.Index)})
                        Next
                        If oParameter Is Nothing Then Continue For
                        ' The enclosing method becomes a lookup owned by its class, with its key
                        ' at that parameter and read the same way; its callers are scanned on the
                        ' next pass.
                        If Not moLookups.ContainsKey(oParameter.Item1) Then moLookups(oParameter.Item1) = New List(Of Lookup)
                        ' An identical lookup is neither added again nor counted as new, which
                        ' lets the loop in New end.
                        If moLookups(oParameter.Item1).Any(Function(l) l.Owner = sClass AndAlso l.Index = oParameter.Item2 AndAlso l.ById = bById) Then Continue For
                        moLookups(oParameter.Item1).Add(New Lookup With {.Owner = sClass, .Index = oParameter.Item2, .ById = bById})
                        bNew = True
                    Next
                Next
            Next
            Return bNew
        End Function

        ''' <summary>The arguments of the call whose parenthesis opens at start, split at its own commas.</summary>
        Private Shared Function Arguments(ByVal text As String, ByVal start As Integer) As List(Of String)
            ' Parentheses and braces share one depth count. iFrom starts just after the opening
            ' parenthesis.
            Dim oArguments As New List(Of String), iDepth As Integer = 0, bString As Boolean = False, iFrom As Integer = start + 1
            For i As Integer = start To text.Length - 1
                Dim c As Char = text(i)
                If c = """"c Then bString = Not bString
                If bString Then Continue For
                If c = "("c OrElse c = "{"c Then
                    iDepth += 1
                ElseIf c = ")"c OrElse c = "}"c Then
                    iDepth -= 1
                    ' Returning to depth 0 ends the call and adds the last argument; if the text
                    ' ends first, that argument is lost. "(""a"", F(x, y), {1, 2})" gives three
                    ' arguments, and "()" gives one empty argument.
                    If iDepth = 0 Then oArguments.Add(text.Substring(iFrom, i - iFrom).Trim()) : Exit For
                ElseIf c = ","c AndAlso iDepth = 1 Then
                    oArguments.Add(text.Substring(iFrom, i - iFrom).Trim())
                    iFrom = i + 1
                End If
            Next
            Return oArguments
        End Function

        ''' <summary>The keys an expression names; a parameter of the method it stands in is returned in parameter.</summary>
        Private Function Evaluate(ByVal expression As String, ByVal file As SourceFile, ByVal position As Integer, ByRef parameter As Tuple(Of String, Integer)) As List(Of String)
            Dim sExpression As String = expression.Trim(), bToString As Boolean = False
            Do
                Dim sPrevious As String = sExpression
                ' Outer parentheses come off only when they enclose everything: "(a) & (b)" keeps
                ' them, because its single argument "a" is shorter than the text minus two.
                If sExpression.StartsWith("(") AndAlso Arguments(sExpression, 0).Count = 1 AndAlso Arguments(sExpression, 0)(0).Length = sExpression.Length - 2 Then sExpression = sExpression.Substring(1, sExpression.Length - 2).Trim()
                ' Case and trim calls don't change which key is named. ToString is remembered
                ' because only then is an enum member read as its name.
                Dim oCall As Match = Regex.Match(sExpression, "\.(ToUpper|ToUpperInvariant|Trim|ToString)(\(\))?$", RegexOptions.IgnoreCase)
                If oCall.Success Then
                    bToString = bToString OrElse oCall.Groups(1).Value.Equals("ToString", StringComparison.OrdinalIgnoreCase)
                    sExpression = sExpression.Substring(0, oCall.Index)
                End If
                ' Repeats until nothing changes: "(x.ToString()).ToUpper" loses ToUpper, then the
                ' parentheses and ToString, then stops on x in the third round.
                If sExpression = sPrevious Then Exit Do
            Loop
            If Regex.IsMatch(sExpression, "^" & Literal & "$") Then Return New List(Of String) From {Unquote(sExpression)}
            ' Split("Open,Save", ",")(i) names both pieces, Open and Save. The trailing index must
            ' be present but is not read.
            Dim oSplit As Match = Regex.Match(sExpression, "^Split\((" & Literal & ")\s*,\s*(" & Literal & ")\)\s*\(.*\)$", RegexOptions.IgnoreCase)
            If oSplit.Success Then Return Unquote(oSplit.Groups(1).Value).Split({Unquote(oSplit.Groups(2).Value)}, StringSplitOptions.None).ToList()
            If bToString Then
                Dim sMember As String = EnumMember(sExpression)
                If sMember IsNot Nothing Then Return New List(Of String) From {sMember}
            End If
            ' A plain name, optionally indexed as aTexts(i, 1); the index goes on to Values to
            ' pick a column. Any other form gives no key.
            Dim oName As Match = Regex.Match(sExpression, "^(\w+)(?:\((.*)\))?$")
            If Not oName.Success Then Return New List(Of String)
            Dim sName As String = oName.Groups(1).Value
            Dim oMethod = MethodAt(file, position)
            ' A parameter names no key itself. The method's name and the parameter's position go
            ' back to ScanCalls.
            If oMethod IsNot Nothing AndAlso oMethod.Item3.Contains(sName, StringComparer.OrdinalIgnoreCase) Then
                parameter = Tuple.Create(oMethod.Item2, oMethod.Item3.FindIndex(Function(p) String.Equals(p, sName, StringComparison.OrdinalIgnoreCase)))
                Return New List(Of String)
            End If
            Dim sBefore As String = file.Text.Substring(0, position)
            ' Searches backwards from the call for the nearest For Each over this name, whose
            ' collection is the rest of that line, or a Select lambda with this parameter, whose
            ' collection is what precedes .Select.
            Dim oLoop As Match = Regex.Match(sBefore, "\bFor\s+Each\s+" & sName & "\b(?:\s+As\s+[\w.]+)?\s+In\s+(.*)$|([\w.]+)\.Select\(Function\(" & sName & "\b", RegexOptions.Multiline Or RegexOptions.IgnoreCase Or RegexOptions.RightToLeft)
            If oLoop.Success Then Return Collection(If(oLoop.Groups(1).Success, oLoop.Groups(1).Value, oLoop.Groups(2).Value), file, oLoop.Index)
            ' Neither a parameter nor a loop variable, so the name must be a constant, variable or
            ' collection of the class.
            Return Values(sName, oName.Groups(2).Value, file, position)
        End Function

        ''' <summary>The names an enum lists, or the keys the collection expression holds.</summary>
        Private Function Collection(ByVal expression As String, ByVal file As SourceFile, ByVal position As Integer) As List(Of String)
            ' Enum.GetNames(GetType(T)), with or without System. or brackets, gives T's member
            ' names.
            Dim oNames As Match = Regex.Match(expression.Trim(), "^(?:System\.)?\[?Enum\]?\.GetNames\(GetType\(([\w.]+)\)\)$", RegexOptions.IgnoreCase)
            If oNames.Success Then Return EnumNames(oNames.Groups(1).Value)
            ' Nothing is passed for the parameter, so looping over a method parameter doesn't make
            ' that method a lookup.
            Return Evaluate(expression, file, position, Nothing)
        End Function

        Private Function EnumNames(ByVal typeName As String) As List(Of String)
            Dim oNames As List(Of String) = Nothing
            ' Only the last segment of a qualified type name is looked up. An enum not declared
            ' under src or lib gives an empty list.
            Return If(moEnums.TryGetValue(typeName.Split("."c).Last(), oNames), oNames, New List(Of String))
        End Function

        ''' <summary>The member named by Enum.Member (qualified or not), or Nothing.</summary>
        Private Function EnumMember(ByVal expression As String) As String
            ' "Shapes.Colour.Red" splits into Shapes, Colour and Red. The next-to-last part must
            ' be a known enum, and the member comes back in the enum's own spelling, matched
            ' without regard to case.
            Dim sParts() As String = expression.Split("."c).Select(Function(p) p.Trim("["c, "]"c)).ToArray()
            If sParts.Length < 2 OrElse Not sParts.All(Function(p) Regex.IsMatch(p, "^\w+$")) Then Return Nothing
            Return EnumNames(sParts(sParts.Length - 2)).FirstOrDefault(Function(n) String.Equals(n, sParts.Last(), StringComparison.OrdinalIgnoreCase))
        End Function

        ''' <summary>
        ''' The keys a constant, variable or collection of the class holds: the literals of its
        ''' declaration (the index's column of a two-dimensional array, the values of a dictionary),
        ''' the literals assigned or added to it, and those assigned to the property it is set from.
        ''' </summary>
        Private Function Values(ByVal name As String, ByVal index As String, ByVal file As SourceFile, ByVal position As Integer) As List(Of String)
            Dim oKeys As New List(Of String)
            For Each oFile As SourceFile In ClassFiles(file, ClassAt(file, position))
                ' A declaration is a line that starts with one or more of these keywords and then
                ' the name; the rest of the line is read as its initializer.
                For Each m As Match In Regex.Matches(oFile.Text, "^\s*(?:(?:Const|Dim|ReadOnly|Private|Public|Friend|Shared|Static|Protected)\s+)+" & name & "\b(.*)$", RegexOptions.Multiline Or RegexOptions.IgnoreCase)
                    Dim sDeclaration As String = m.Groups(1).Value
                    ' An index such as "i, 1" selects column 1 of a two-dimensional array, and the
                    ' row variable is ignored.
                    Dim oColumn As Match = Regex.Match(index, "^\w+\s*,\s*(\d+)$")
                    Dim oNames As Match = Regex.Match(sDeclaration, "GetNames\(GetType\(([\w.]+)\)\)", RegexOptions.IgnoreCase)
                    If oNames.Success Then
                        oKeys.AddRange(EnumNames(oNames.Groups(1).Value))
                    ElseIf oColumn.Success OrElse Regex.IsMatch(sDeclaration, "\bFrom\s*\{", RegexOptions.IgnoreCase) Then
                        For Each oRow As Match In Regex.Matches(sDeclaration, "\{([^{}]*)\}")
                            Dim oCells As List(Of String) = Arguments("(" & oRow.Groups(1).Value & ")", 0)
                            Dim sCell As String = If(oColumn.Success, oCells.ElementAtOrDefault(CInt(oColumn.Groups(1).Value)), oCells.Last())
                            If sCell Is Nothing Then Continue For
                            ' Here an enum member counts as a key even without ToString.
                            If Regex.IsMatch(sCell, "^" & Literal & "$") Then oKeys.Add(Unquote(sCell)) Else If EnumMember(sCell) IsNot Nothing Then oKeys.Add(EnumMember(sCell))
                        Next
                    Else
                        ' Any other declaration gives every literal on its line.
                        oKeys.AddRange(Regex.Matches(sDeclaration, Literal).Cast(Of Match)().Select(Function(l) Unquote(l.Value)))
                    End If
                Next
                ' Later statements that assign a lone literal to the name or Add a literal to it.
                For Each m As Match In Regex.Matches(oFile.Text, "^\s*" & name & "\s*=\s*(" & Literal & ")\s*$|\b" & name & "\.Add\((" & Literal & ")\)", RegexOptions.Multiline Or RegexOptions.IgnoreCase)
                    oKeys.Add(Unquote(If(m.Groups(1).Success, m.Groups(1).Value, m.Groups(2).Value)))
                Next
                ' A field set from a property's Value: the property is the declaration enclosing
                ' that line, and every literal assigned to that property in any file, directly or
                ' after a dot as in a With block, counts as a key.
                For Each m As Match In Regex.Matches(oFile.Text, "^\s*" & name & "\s*=\s*Value\s*$", RegexOptions.Multiline Or RegexOptions.IgnoreCase)
                    Dim sProperty As String = MethodAt(oFile, m.Index).Item2
                    For Each oSetter As SourceFile In moFiles
                        oKeys.AddRange(Regex.Matches(oSetter.Text, "(?:^|\.)\s*" & sProperty & "\s*=\s*(" & Literal & ")", RegexOptions.Multiline Or RegexOptions.IgnoreCase).Cast(Of Match)().Select(Function(s) Unquote(s.Groups(1).Value)))
                    Next
                Next
            Next
            Return oKeys
        End Function

        Private Shared Function Unquote(ByVal literal As String) As String
            ' Drops the outer quotes and turns each doubled quote into one: "a ""b""" gives a "b".
            Return literal.Substring(1, literal.Length - 2).Replace("""""", """")
        End Function

    End Class

End Namespace
