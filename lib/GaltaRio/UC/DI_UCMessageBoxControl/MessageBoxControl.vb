Imports GaltaRio.Lib.DI_LibBAL.Utility

Namespace GaltaRio.UC.DI_UCMessageBoxControl

    ''' <summary>Shows the application's modal message box, its texts from the language file.</summary>
    Public NotInheritable Class MessageBoxControl

        ''' <summary>The language file the application opened through DILanguage.</summary>
        Public Shared XmlLanguageFilePath As String = String.Empty

        ''' <summary>
        ''' Shows a message. With useLanguageFile the message is a DIMessage constant (or another
        ''' enum) whose name is looked up in the language file; without it, the message is shown as
        ''' it is. An exception, when given, is shown instead.
        ''' </summary>
        Public Shared Function ShowMsg(ByVal message As Object, _
                                       Optional ByVal icon As Msg_IconType = Msg_IconType.Information, _
                                       Optional ByVal buttons As Msg_ButtonType = Msg_ButtonType.OK, _
                                       Optional ByVal useLanguageFile As Boolean = True, _
                                       Optional ByVal ex As Exception = Nothing) As Msg_Buttons
            Dim sText As String
            If ex IsNot Nothing Then
                sText = ex.Message
            ElseIf useLanguageFile Then
                sText = GetMessageText(message)
            Else
                sText = Convert.ToString(message)
            End If
            Return ShowBox(sText, icon, buttons, useLanguageFile)
        End Function

        ''' <summary>Shows the given text.</summary>
        Public Shared Function ShowCustomMsg(ByVal text As String, _
                                             Optional ByVal icon As Msg_IconType = Msg_IconType.Information, _
                                             Optional ByVal buttons As Msg_ButtonType = Msg_ButtonType.OK, _
                                             Optional ByVal useLanguageFile As Boolean = True) As Msg_Buttons
            Return ShowBox(text, icon, buttons, useLanguageFile)
        End Function

        Public Shared Sub ShowErrorMessage(ByVal ex As Exception)
            ShowMsg(-1, Msg_IconType.Error, Msg_ButtonType.OK, False, ex)
        End Sub

        ''' <summary>The language text of a message; its key when the language file has none.</summary>
        Private Shared Function GetMessageText(ByVal message As Object) As String
            Dim sKey As String
            If TypeOf message Is [Enum] Then
                sKey = message.ToString()
            Else
                sKey = DIMessage.GetName(CInt(message))
                If sKey.Length = 0 Then Return Convert.ToString(message)
            End If
            Dim sText As String = DILanguage.GetLanguageString(sKey)
            If String.IsNullOrEmpty(sText) Then sText = sKey
            Return sText
        End Function

        Private Shared Function ShowBox(ByVal text As String, ByVal icon As Msg_IconType, ByVal buttons As Msg_ButtonType, ByVal useLanguageFile As Boolean) As Msg_Buttons
            Using oForm As New MessageBoxForm(text, icon, buttons, useLanguageFile)
                oForm.ShowDialog()
                Return oForm.Result
            End Using
        End Function

    End Class

End Namespace
