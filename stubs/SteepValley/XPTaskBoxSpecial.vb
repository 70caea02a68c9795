' Stand-in for SteepValley's themed XP task box (SteepValley.Windows.Forms.ThemedControls):
' a WinForms panel with a header band (icon, text, chevron) that collapses to the header and
' expands back when the header is clicked.
Namespace SteepValley.Windows.Forms.ThemedControls

    Public Class XPTaskBoxSpecial
        Inherits Panel

        Private Const HEADER_TOP As Integer = 12
        Private Const HEADER_HEIGHT As Integer = 25

        Public Event Expanded As EventHandler
        Public Event Collapsed As EventHandler

        Private msHeaderText As String = String.Empty
        Private moIcon As Icon
        Private mbIsExpanded As Boolean = True
        Private miExpandedHeight As Integer
        Private mbSettingHeight As Boolean
        Private mbHeaderHot As Boolean
        Private ReadOnly moThemeFormat As New ThemeFormat()

        Public Sub New()
            Me.SetStyle(ControlStyles.ResizeRedraw Or ControlStyles.OptimizedDoubleBuffer Or ControlStyles.SupportsTransparentBackColor, True)
        End Sub

#Region " Properties "

        Public Property HeaderText As String
            Get
                Return msHeaderText
            End Get
            Set(ByVal value As String)
                msHeaderText = value
                Me.Invalidate()
            End Set
        End Property

        Public Property Icon As Icon
            Get
                Return moIcon
            End Get
            Set(ByVal value As Icon)
                moIcon = value
                Me.Invalidate()
            End Set
        End Property

        <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Content)>
        Public ReadOnly Property ThemeFormat As ThemeFormat
            Get
                Return moThemeFormat
            End Get
        End Property

        ''' <summary>Collapsing keeps the header band only; expanding restores the height it had.</summary>
        Public Property IsExpanded As Boolean
            Get
                Return mbIsExpanded
            End Get
            Set(ByVal value As Boolean)
                If value = mbIsExpanded Then Return
                mbIsExpanded = value
                mbSettingHeight = True
                If value Then
                    Me.Height = Math.Max(miExpandedHeight, CollapsedHeight)
                Else
                    Me.Height = CollapsedHeight
                End If
                mbSettingHeight = False
                For Each loControl As Control In Me.Controls
                    loControl.Visible = value
                Next
                Me.Invalidate()
                If value Then
                    RaiseEvent Expanded(Me, EventArgs.Empty)
                Else
                    RaiseEvent Collapsed(Me, EventArgs.Empty)
                End If
            End Set
        End Property

        Private ReadOnly Property CollapsedHeight As Integer
            Get
                Return HEADER_TOP + HEADER_HEIGHT + 2
            End Get
        End Property

        Private ReadOnly Property HeaderBounds As Rectangle
            Get
                Return New Rectangle(0, HEADER_TOP, Me.Width - 1, HEADER_HEIGHT)
            End Get
        End Property

#End Region

#Region " Layout, mouse and painting "

        Protected Overrides Sub OnSizeChanged(ByVal e As EventArgs)
            If mbIsExpanded AndAlso Not mbSettingHeight Then miExpandedHeight = Me.Height
            MyBase.OnSizeChanged(e)
        End Sub

        Protected Overrides Sub OnControlAdded(ByVal e As ControlEventArgs)
            MyBase.OnControlAdded(e)
            If Not mbIsExpanded Then e.Control.Visible = False
        End Sub

        Protected Overrides Sub OnMouseClick(ByVal e As MouseEventArgs)
            MyBase.OnMouseClick(e)
            If e.Button = MouseButtons.Left AndAlso HeaderBounds.Contains(e.Location) Then
                Me.IsExpanded = Not mbIsExpanded
            End If
        End Sub

        Protected Overrides Sub OnMouseMove(ByVal e As MouseEventArgs)
            MyBase.OnMouseMove(e)
            Dim lbHot As Boolean = HeaderBounds.Contains(e.Location)
            If lbHot <> mbHeaderHot Then
                mbHeaderHot = lbHot
                Me.Cursor = If(lbHot, Cursors.Hand, Cursors.Default)
                Me.Invalidate(HeaderBounds)
            End If
        End Sub

        Protected Overrides Sub OnMouseLeave(ByVal e As EventArgs)
            MyBase.OnMouseLeave(e)
            If mbHeaderHot Then
                mbHeaderHot = False
                Me.Cursor = Cursors.Default
                Me.Invalidate(HeaderBounds)
            End If
        End Sub

        Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
            MyBase.OnPaint(e)
            Dim g As Graphics = e.Graphics
            Dim loHeader As Rectangle = HeaderBounds
            If loHeader.Width <= 0 Then Return

            If mbIsExpanded Then
                Dim loBody As New Rectangle(0, loHeader.Bottom, Me.Width - 1, Me.Height - loHeader.Bottom - 1)
                If loBody.Height > 0 Then
                    Using loBrush As New SolidBrush(moThemeFormat.BodyColor)
                        g.FillRectangle(loBrush, loBody)
                    End Using
                    Using loPen As New Pen(moThemeFormat.BorderColor)
                        g.DrawRectangle(loPen, loBody)
                    End Using
                End If
            End If

            Using loBrush As New Drawing2D.LinearGradientBrush(loHeader, moThemeFormat.LeftHeaderColor, moThemeFormat.RightHeaderColor, Drawing2D.LinearGradientMode.Horizontal)
                g.FillRectangle(loBrush, loHeader)
            End Using

            Dim liTextLeft As Integer = 6
            If moIcon IsNot Nothing Then
                Dim liSize As Integer = Math.Min(HEADER_HEIGHT + HEADER_TOP - 4, 32)
                g.DrawIcon(moIcon, New Rectangle(2, loHeader.Bottom - liSize, liSize, liSize))
                liTextLeft = liSize + 6
            End If

            Dim loChevron As Bitmap
            If mbIsExpanded Then
                loChevron = If(mbHeaderHot, moThemeFormat.ChevronUpHighlight, moThemeFormat.ChevronUp)
            Else
                loChevron = If(mbHeaderHot, moThemeFormat.ChevronDownHighlight, moThemeFormat.ChevronDown)
            End If
            Dim liTextRight As Integer
            If loChevron IsNot Nothing Then
                liTextRight = loHeader.Right - loChevron.Width - 4
                g.DrawImage(loChevron, liTextRight + 2, loHeader.Top + (loHeader.Height - loChevron.Height) \ 2, loChevron.Width, loChevron.Height)
            Else
                ' Without chevron images, a plain chevron pointing the way the box will move.
                liTextRight = loHeader.Right - 20
                Dim liX As Integer = loHeader.Right - 12, liY As Integer = loHeader.Top + loHeader.Height \ 2
                Dim liDirection As Integer = If(mbIsExpanded, -1, 1)
                Using loPen As New Pen(If(mbHeaderHot, moThemeFormat.HeaderTextHighlightColor, moThemeFormat.HeaderTextColor), 2)
                    g.DrawLines(loPen, New Point() {New Point(liX - 4, liY - 2 * liDirection), New Point(liX, liY + 2 * liDirection), New Point(liX + 4, liY - 2 * liDirection)})
                End Using
            End If

            Dim loTextBounds As New Rectangle(liTextLeft, loHeader.Top, Math.Max(0, liTextRight - liTextLeft), loHeader.Height)
            Dim loFlags As TextFormatFlags = TextFormatFlags.VerticalCenter Or TextFormatFlags.EndEllipsis
            If Me.RightToLeft = RightToLeft.Yes Then loFlags = loFlags Or TextFormatFlags.RightToLeft Or TextFormatFlags.Right
            TextRenderer.DrawText(g, msHeaderText, If(moThemeFormat.HeaderFont, Me.Font), loTextBounds, If(mbHeaderHot, moThemeFormat.HeaderTextHighlightColor, moThemeFormat.HeaderTextColor), loFlags)
        End Sub

#End Region

    End Class

    ''' <summary>The colours, fonts and chevron images a task box is drawn with.</summary>
    <System.ComponentModel.TypeConverter(GetType(System.ComponentModel.ExpandableObjectConverter))>
    Public Class ThemeFormat
        Public Property BodyColor As Color = SystemColors.Control
        Public Property BodyFont As Font
        Public Property BodyTextColor As Color = SystemColors.ControlText
        Public Property BorderColor As Color = SystemColors.ControlDark
        Public Property ChevronDown As Bitmap
        Public Property ChevronDownHighlight As Bitmap
        Public Property ChevronUp As Bitmap
        Public Property ChevronUpHighlight As Bitmap
        Public Property HeaderFont As Font
        Public Property HeaderTextColor As Color = SystemColors.ControlText
        Public Property HeaderTextHighlightColor As Color = SystemColors.GrayText
        Public Property LeftHeaderColor As Color = SystemColors.Window
        Public Property RightHeaderColor As Color = SystemColors.ControlLight
    End Class

End Namespace
