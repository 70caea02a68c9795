Namespace GaltaRio.UC.DI_UCRTLControl

    ''' <summary>A ListView that can be mirrored for right-to-left languages.</summary>
    Public Class RTLListView
        Inherits ListView

        Private mbMirrored As Boolean

        ''' <summary>
        ''' Sets RightToLeft and RightToLeftLayout together. The getter returns the stored flag, not
        ''' the control's current RightToLeft, which can still be changed directly.
        ''' </summary>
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

    End Class

End Namespace
