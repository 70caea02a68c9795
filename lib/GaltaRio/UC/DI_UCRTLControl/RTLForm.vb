Namespace GaltaRio.UC.DI_UCRTLControl

    ''' <summary>A Form that can be mirrored for right-to-left languages.</summary>
    Public Class RTLForm
        Inherits Form

        Private mbMirrored As Boolean
        Private mbCreatingHandle As Boolean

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
        ''' A form that ShowDialog shows and that disposes itself, as a wizard does in its Load when
        ''' there is nothing to show, is only closed: Mono's modal loop still needs its window and
        ''' would otherwise leave the other windows disabled. ShowDialog then returns Cancel, and the
        ''' caller's Dispose disposes it.
        ''' </summary>
        Protected Overrides Sub Dispose(ByVal disposing As Boolean)
            If disposing AndAlso Modal Then
                Close()
            Else
                MyBase.Dispose(disposing)
            End If
        End Sub

    End Class

End Namespace
