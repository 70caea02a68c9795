' Stand-in for the maker's map animation player diVideo.exe (started by FrmMap.LunchMapdiVideo).
Namespace diVideo
    Module Program
        Sub Main(ByVal args As String())
        End Sub
    End Module
End Namespace
