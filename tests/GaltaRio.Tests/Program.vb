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

    Private moWatch As Threading.Thread

    Public Sub Start()
        If moWatch Is Nothing Then
            moWatch = New Threading.Thread(AddressOf CloseForgottenDialogs) With {.IsBackground = True}
            moWatch.Start()
        End If
        If [Global].goFrmMain IsNot Nothing Then Return
        Using oSplash As New frmSplash
            oSplash.ShowDialog()
        End Using
    End Sub

    ''' <summary>
    ''' A modal window that no test answers would stop the whole run: after a minute it is closed
    ''' and named on the console, and the test that left it goes on to its checks.
    ''' </summary>
    Private Sub CloseForgottenDialogs()
        Dim oSeen As New Dictionary(Of Form, Date)
        Do
            Threading.Thread.Sleep(5000)
            Try
                For Each oForm As Form In Application.OpenForms.Cast(Of Form)().ToArray()
                    If Not oForm.Modal Then Continue For
                    If Not oSeen.ContainsKey(oForm) Then oSeen(oForm) = Date.Now
                    If Date.Now - oSeen(oForm) > TimeSpan.FromMinutes(1) Then
                        Console.WriteLine("Closed a dialog no test answered: " & oForm.GetType().Name & " " & String.Join(" | ", oForm.Controls.Cast(Of Control)().Select(Function(c) c.Text)))
                        Dim oOpen As Form = oForm
                        oForm.BeginInvoke(New MethodInvoker(Sub() oOpen.Close()))
                        oSeen.Remove(oForm)
                    End If
                Next
            Catch ex As InvalidOperationException
                ' The list of open forms changed while it was read; the next round reads it again.
            End Try
        Loop
    End Sub

End Module
