Namespace GaltaRio.UC.DI_UCRTLControl

    ''' <summary>A Form that can be mirrored for right-to-left languages.</summary>
    Public Class RTLForm
        Inherits Form

        Private mbMirrored As Boolean
        Private mbCreatingHandle As Boolean
        Private mbDisposedWhileModal As Boolean

        Public Property Mirrored() As Boolean
            Get
                Return mbMirrored
            End Get
            Set(ByVal value As Boolean)
                mbMirrored = value
                If value Then
                    Me.RightToLeft = System.Windows.Forms.RightToLeft.Yes
                Else
                    Me.RightToLeft = System.Windows.Forms.RightToLeft.No
                End If
                Me.RightToLeftLayout = value
            End Set
        End Property

        ''' <summary>
        ''' A designer sets the client size, then ControlBox = False, then the caption. Mono works
        ''' out the outer size from the styles of the moment, and a form without control box and
        ''' caption has no title bar, so the title bar that the caption brings later would come out
        ''' of the client area. Until the window is made, the title bar is counted.
        ''' </summary>
        Protected Overrides ReadOnly Property CreateParams() As CreateParams
            Get
                Dim oParams As CreateParams = MyBase.CreateParams
                If Not ControlBox AndAlso String.IsNullOrEmpty(Text) AndAlso Not mbCreatingHandle AndAlso FormBorderStyle <> FormBorderStyle.None Then
                    oParams.Style = oParams.Style Or &H400000
                End If
                Return oParams
            End Get
        End Property

        Protected Overrides Sub CreateHandle()
            mbCreatingHandle = True
            MyBase.CreateHandle()
            mbCreatingHandle = False
        End Sub

        ''' <summary>
        ''' A form that disposes itself while ShowDialog shows it, as the wizards do in their Load when
        ''' there is nothing to show, is only closed: Mono's modal loop still needs its window and
        ''' would otherwise leave the other windows disabled. Like a disposed form, it raises no
        ''' closing events. ShowDialog then returns Cancel, and the caller's Dispose disposes it.
        ''' </summary>
        Protected Overrides Sub Dispose(ByVal disposing As Boolean)
            If disposing AndAlso Modal Then
                mbDisposedWhileModal = True
                Close()
            Else
                MyBase.Dispose(disposing)
            End If
        End Sub

        Protected Overrides Sub OnClosing(ByVal e As System.ComponentModel.CancelEventArgs)
            If Not mbDisposedWhileModal Then MyBase.OnClosing(e)
        End Sub

        Protected Overrides Sub OnFormClosing(ByVal e As FormClosingEventArgs)
            If Not mbDisposedWhileModal Then MyBase.OnFormClosing(e)
        End Sub

    End Class

End Namespace
