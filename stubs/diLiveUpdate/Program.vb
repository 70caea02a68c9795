' Stand-in for the maker's live-update installer diLiveUpdate.exe (started by Global.InvokeUpdateClient).
Namespace diLiveUpdate
    Module Program
        Sub Main(ByVal args As String())
        End Sub
    End Module
End Namespace
