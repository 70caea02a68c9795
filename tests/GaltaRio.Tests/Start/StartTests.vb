Imports GaltaRio.DI_UserInterface
Imports Xunit

Namespace Start

    Public Class StartTests

        <Fact>
        Public Sub StartOpensTheSampleDatabaseAndTheHomePage()
            Program.Start()
            ' The title must end with the opened sample database's name after the dash, and
            ' frmHome must be among the MDI children.
            Assert.Equal("GaltaRio Lite 6.0 - Sample", [Global].goFrmMain.Text)
            Assert.Contains([Global].goFrmMain.MdiChildren, Function(f) TypeOf f Is frmHome)
        End Sub

    End Class

End Namespace
