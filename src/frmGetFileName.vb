' Asks the user for a file name, using a caption key that the caller can choose. The caller may
' preset sFileName as the initial text and CaptionVariable as the language key. Load copies the
' preset into the text box and then clears the field. After the form closes, sFileName therefore
' holds the accepted name on OK, or an empty string on cancel or any other close. Handlers for
' keystrokes and text changes keep the listed characters out of the name.
Imports System.Windows.Forms
Imports GaltaRio.UC

Public Class frmGetFileName
    Inherits GaltaRio.UC.DI_UCRTLControl.RTLForm
    Private msFilename As String = ""
    ''' <summary>
    ''' Language key for both the caption and the header; it stays FILENAME unless the caller sets
    ''' CaptionVariable before Load.
    ''' </summary>
    Private msCaptionVariable As String = "FILENAME"

#Region "Constructor"
    Public Sub New()
        MyBase.New()
        Me.InitializeComponent()
        Me.Mirrored = [Global].gbRTL
        Me.pnlMain.Mirrored = [Global].gbRTL
        Me.txtFileName.RightToLeft = Math.Abs(CInt([Global].gbRTL))

    End Sub
#End Region
    Public Property sFileName() As String
        Get
            Return msFilename
        End Get
        Set(ByVal Value As String)
            msFilename = Value
        End Set
    End Property

    Public WriteOnly Property CaptionVariable() As String
        Set(ByVal Value As String)
            msCaptionVariable = Value
        End Set
    End Property

    Private Sub frmGetFileName_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Try
            Dim objLang As Xml.XmlDocument

            objLang = [Global].GetLanguageFile()

            Me.Text = [Global].GetLngStringValue(objLang, msCaptionVariable)
            Me.lblHeader.Text = [Global].GetLngStringValue(objLang, msCaptionVariable)

            Dim ttpMsgs As New System.Windows.Forms.ToolTip
            ttpMsgs.SetToolTip(btnCancel, [Global].GetLngStringValue(objLang, "CANCEL"))
            ttpMsgs.SetToolTip(btnOk, [Global].GetLngStringValue(objLang, "OK"))
            ttpMsgs = Nothing

            objLang = Nothing


            Me.txtFileName.Text = msFilename
            txtFileName.Focus()
            ' Cleared so that closing the form by any route other than OK leaves sFileName empty.
            msFilename = ""


        Catch ex As Exception
            ' If the language lookup fails, the preset is still shown and the field is still
            ' cleared, so the result rules are the same as on success.
            Me.txtFileName.Text = msFilename
            msFilename = ""
        End Try

    End Sub

    Private Sub btnOk_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnOk.Click
        ' Whitespace-only input counts as empty: a trimmed length of zero shows a warning and
        ' keeps the form open. Otherwise the untrimmed text is stored.
        If txtFileName.Text.Trim.Length <= 0 Then
            GaltaRio.UC.DI_UCMessageBoxControl.MessageBoxControl.ShowMsg(GaltaRio.UC.DI_UCMessageBoxControl.DIMessage.FILENAME_UNSPECIFIED, GaltaRio.UC.DI_UCMessageBoxControl.Msg_IconType.Warning, GaltaRio.UC.DI_UCMessageBoxControl.Msg_ButtonType.OK, True)
        Else
            msFilename = txtFileName.Text
            Me.Close()
        End If

    End Sub
    Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        msFilename = ""
        Me.Close()
    End Sub

    Private Sub txtFileName_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtFileName.KeyPress
        Dim iKeyChar As Char
        iKeyChar = e.KeyChar

        ' Setting Handled stops the typed character from reaching the text box.
        Select Case iKeyChar
            Case Chr(Keys.Delete), Chr(46), Chr(47), Chr(91), Chr(92), Chr(93), Chr(42), Chr(34), Chr(63), Chr(124), Chr(60), Chr(62), Chr(58), Chr(35)
                'PDF file creation does not support some characters in the file name
                e.Handled = True
            Case Else
                ' Do Nothing
        End Select


    End Sub

    Private Sub txtFileName_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtFileName.TextChanged
        ' Pasted text bypasses KeyPress, so the same characters are dropped here while the user edits.
        If Not txtFileName.Focused Then Exit Sub
        Dim sClean As String = txtFileName.Text
        For Each c As Char In New Char() {Chr(46), Chr(47), Chr(91), Chr(92), Chr(93), Chr(42), Chr(34), Chr(63), Chr(124), Chr(60), Chr(62), Chr(58), Chr(35)}
            sClean = sClean.Replace(c.ToString(), "")
        Next
        If sClean <> txtFileName.Text Then
            Dim iPos As Integer = txtFileName.SelectionStart
            txtFileName.Text = sClean
            ' Restores the caret, clamped to the shorter text. For example, with the caret at 8
            ' after a 10-character paste that loses 3 characters, the caret lands at 7.
            txtFileName.SelectionStart = Math.Min(iPos, sClean.Length)
        End If
    End Sub

End Class
