Imports GaltaRio.DI_UserInterface
Imports Xunit

' The tests share the program's module state and its forms, so they run one at a time.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Starts the program once per test run, as Global.Main does up to the main window: the splash
''' runs the start path (adaptation beside the runner, preferences, database, main window, home
''' page). Tests of later jobs begin from this state.
''' </summary>
Public Module Program

    Public Sub Start()
        If [Global].goFrmMain IsNot Nothing Then Return
        Using oSplash As New frmSplash
            oSplash.ShowDialog()
        End Using
    End Sub

End Module
