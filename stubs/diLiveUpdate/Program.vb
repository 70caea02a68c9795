' Stand-in for the maker's live-update installer diLiveUpdate.exe (started by Global.InvokeUpdateClient).
' The program starts it from beside its exe as it exits, with "/u <update folder> /b <backup folder>
' /App <program folder>": each file that the About box's live update downloaded into the update
' folder goes into the program folder, and a program file it replaces is first moved into the
' backup folder (a move leaves the exiting program's open files as they are).
Namespace diLiveUpdate
    Module Program
        Sub Main(ByVal args As String())
            ' The folders come unquoted: a folder name with spaces arrives in several parts.
            Dim oFolders As New Dictionary(Of String, String)
            Dim sFlag As String = Nothing
            For Each sArg As String In args
                If Array.IndexOf({"/u", "/b", "/app"}, sArg.ToLowerInvariant()) >= 0 Then
                    sFlag = sArg.ToLowerInvariant()
                    oFolders(sFlag) = String.Empty
                ElseIf sFlag IsNot Nothing Then
                    oFolders(sFlag) = (oFolders(sFlag) & " " & sArg).Trim()
                End If
            Next
            If oFolders.Count < 3 OrElse Not IO.Directory.Exists(oFolders("/u")) Then Exit Sub

            Dim sUpdate As String = IO.Path.GetFullPath(oFolders("/u")).TrimEnd(IO.Path.DirectorySeparatorChar)
            For Each sFile As String In IO.Directory.GetFiles(sUpdate, "*", IO.SearchOption.AllDirectories)
                Dim sName As String = sFile.Substring(sUpdate.Length + 1)
                Dim sTarget As String = IO.Path.Combine(oFolders("/app"), sName)
                If IO.File.Exists(sTarget) Then
                    Dim sKept As String = IO.Path.Combine(oFolders("/b"), sName)
                    IO.Directory.CreateDirectory(IO.Path.GetDirectoryName(sKept))
                    IO.File.Delete(sKept)
                    IO.File.Move(sTarget, sKept)
                End If
                IO.Directory.CreateDirectory(IO.Path.GetDirectoryName(sTarget))
                IO.File.Copy(sFile, sTarget)
            Next
        End Sub
    End Module
End Namespace
