Namespace GaltaRio.UC.DI_UCRTLControl

    ''' <summary>A ToolBar that can be mirrored for right-to-left languages.</summary>
    Public Class RTLToolBar
        Inherits ToolBar

        ''' <summary>
        ''' Backing value of Mirrored. It is kept apart from RightToLeft, so changing RightToLeft
        ''' directly does not update it.
        ''' </summary>
        Private mbMirrored As Boolean

        Public Property Mirrored() As Boolean
            Get
                Return mbMirrored
            End Get
            Set(ByVal value As Boolean)
                mbMirrored = value
                ' Only the text direction is switched for the tool bar. No RightToLeftLayout
                ' mirroring is set here.
                If value Then
                    Me.RightToLeft = System.Windows.Forms.RightToLeft.Yes
                Else
                    Me.RightToLeft = System.Windows.Forms.RightToLeft.No
                End If
            End Set
        End Property

    End Class

End Namespace
