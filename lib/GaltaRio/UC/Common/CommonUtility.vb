Namespace GaltaRio.UC.Common

    ''' <summary>Fonts and colours of the adaptation, shared by every control of the UC library.</summary>
    Public NotInheritable Class CommonUtility

        Public Shared AppFontName As String = "Arial"
        Public Shared AppFontSize As Single = 8.25F
        Public Shared AppFontStyle As FontStyle = FontStyle.Regular

        Public Shared ButtonFont As String = "Arial"
        Public Shared ButtonFontSize As Single = 8.25F
        Public Shared ButtonFontStyle As FontStyle = FontStyle.Regular

        ''' <summary>HTML colour of the separator lines.</summary>
        Public Shared SeparatorColor As String = "#808080"
        Public Shared GradientBackColor As Color = Color.White
        Public Shared GradientBackColor1 As Color = Color.White
        Public Shared GradientBackColor2 As Color = Color.Gainsboro
        Public Shared GradientBackColorToolbar1 As Color = Color.White
        Public Shared GradientBackColorToolbar2 As Color = Color.Gainsboro

        ''' <summary>Gives the control and all its children the application font (buttons the button font).</summary>
        Public Shared Sub ApplyFont(ByVal ctrl As Control)
            If ctrl Is Nothing Then Exit Sub
            Try
                If TypeOf ctrl Is ButtonBase Then
                    ctrl.Font = New Font(ButtonFont, ButtonFontSize, ButtonFontStyle)
                Else
                    ctrl.Font = New Font(AppFontName, AppFontSize, AppFontStyle)
                End If
            Catch ex As ArgumentException
                ' A font that this machine lacks leaves the control's own font.
            End Try
            For Each oChild As Control In ctrl.Controls
                ApplyFont(oChild)
            Next
        End Sub

        ''' <summary>Text of a language key; the English text when the language file has none.</summary>
        Friend Shared Function LanguageText(ByVal key As String, ByVal englishText As String) As String
            Dim sText As String = GaltaRio.Lib.DI_LibBAL.Utility.DILanguage.GetLanguageString(key)
            If String.IsNullOrEmpty(sText) Then Return englishText
            Return sText
        End Function

        ''' <summary>Paints a two-colour gradient over the rectangle.</summary>
        Friend Shared Sub PaintGradient(ByVal g As Graphics, ByVal rect As Rectangle, ByVal color1 As Color, ByVal color2 As Color)
            If rect.Width <= 0 OrElse rect.Height <= 0 Then Exit Sub
            Using oBrush As New Drawing2D.LinearGradientBrush(rect, color1, color2, Drawing2D.LinearGradientMode.Vertical)
                g.FillRectangle(oBrush, rect)
            End Using
        End Sub

    End Class

End Namespace
