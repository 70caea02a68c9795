Namespace GaltaRio.UC.DI_UCWaitControl

    ''' <summary>Busy indicator: a wait cursor and a small "please wait" window while long work runs.</summary>
    Public Class WaitControl

        Private moWindow As Form

        Public Sub ShowWaitAnimator()
            Cursor.Current = Cursors.WaitCursor
            If moWindow Is Nothing Then moWindow = CreateWindow()
            If Not moWindow.Visible Then moWindow.Show()
            moWindow.Refresh()
        End Sub

        ''' <summary>
        ''' The window is disposed, not hidden: under Mono a modeless window shown while a modal
        ''' dialog runs stays on screen when hidden or closed.
        ''' </summary>
        Public Sub HideWaitAnimator()
            Cursor.Current = Cursors.Default
            If moWindow IsNot Nothing Then moWindow.Dispose()
            moWindow = Nothing
        End Sub

        Private Function CreateWindow() As Form
            Dim oForm As New Form
            oForm.FormBorderStyle = FormBorderStyle.FixedSingle
            oForm.ControlBox = False
            oForm.ShowInTaskbar = False
            oForm.StartPosition = FormStartPosition.CenterScreen
            oForm.ClientSize = New Size(220, 40)
            oForm.UseWaitCursor = True
            Dim oBar As New ProgressBar
            oBar.Style = ProgressBarStyle.Marquee
            oBar.Dock = DockStyle.Fill
            oForm.Padding = New Padding(10)
            oForm.Controls.Add(oBar)
            Return oForm
        End Function

    End Class

End Namespace
