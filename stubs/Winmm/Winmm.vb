' Stand-in for the Windows sound device (winmm.dll PlaySound), which Global.PlayMusic and
' Global.StopMusic call: a .wav file plays through System.Media.SoundPlayer, which under Mono
' plays through ALSA where there is a sound device and plays nothing where there is none.
' It stands in the global namespace, where the calls in the module Global find it.
Public Module Winmm

    Private Const SND_ASYNC As Integer = 1
    Private Const SND_LOOP As Integer = 8
    Private Const SND_PURGE As Integer = 64

    Private moPlayer As System.Media.SoundPlayer

    ''' <summary>
    ''' Stops the sound playing, then (unless the flags purge or no file is named) plays the file:
    ''' looped, in the background or to its end as the flags say. 0 when the file can't be played.
    ''' </summary>
    Public Function PlaySound(ByVal name As String, ByVal hmod As Integer, ByVal flags As Integer) As Integer
        SyncLock GetType(Winmm)
            If moPlayer IsNot Nothing Then moPlayer.Stop()
            moPlayer = Nothing
            If (flags And SND_PURGE) <> 0 OrElse String.IsNullOrEmpty(name) Then Return 1
            If Not IO.File.Exists(name) Then Return 0
            Try
                moPlayer = New System.Media.SoundPlayer(name)
                moPlayer.Load()
                If (flags And SND_LOOP) <> 0 Then
                    moPlayer.PlayLooping()
                ElseIf (flags And SND_ASYNC) <> 0 Then
                    moPlayer.Play()
                Else
                    moPlayer.PlaySync()
                End If
            Catch ex As InvalidOperationException
                ' Not a wave file.
                moPlayer = Nothing
                Return 0
            End Try
            Return 1
        End SyncLock
    End Function

End Module
