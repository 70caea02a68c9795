Imports GaltaRio.DI_UserInterface
Imports Xunit

Namespace Start

    ''' <summary>The start job reads its adaptation folder and modes from the command line (Global.GetCommandLineArgs).</summary>
    Public Class CommandLineTests

        ''' <summary>
        ''' The folder after /a keeps its leading separator and loses only the trailing one. With no
        ''' /t the second element is empty.
        ''' </summary>
        <Fact>
        Public Sub AdaptationFolderLosesOneTrailingSeparator()
            Dim sArgs As String() = [Global].GetCommandLineArgs("DI_UserInterface.exe /a /data/MyAdapt/")
            Assert.Equal({"/data/MyAdapt", ""}, sArgs)
        End Sub

        <Fact>
        Public Sub SidebarWordFollowsTheFolder()
            ' The letters after /t are joined with their spaces removed: "D X N" gives "DXN".
            Dim sArgs As String() = [Global].GetCommandLineArgs("DI_UserInterface.exe /a /data/MyAdapt /t D X N")
            Assert.Equal({"/data/MyAdapt", "DXN"}, sArgs)
        End Sub

        <Fact>
        Public Sub NoFlagMeansLiteMode()
            ' With no flags, both elements come back as empty strings.
            Assert.Equal({"", ""}, [Global].GetCommandLineArgs("DI_UserInterface.exe"))
        End Sub

    End Class

End Namespace
