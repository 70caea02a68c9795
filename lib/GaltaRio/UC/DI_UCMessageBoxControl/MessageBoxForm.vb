Imports GaltaRio.Lib.DI_LibBAL.Utility

Namespace GaltaRio.UC.DI_UCMessageBoxControl

    ''' <summary>The modal window behind MessageBoxControl.</summary>
    Friend Class MessageBoxForm
        Inherits Form

        ''' <summary>
        ''' This is the result when the window is closed without pressing a button, e.g. by its
        ''' close box. The OK-only case in the constructor replaces it with OK.
        ''' </summary>
        Private meResult As Msg_Buttons = Msg_Buttons.CANCEL
        Private mbUseLanguageFile As Boolean
        Private WithEvents pnlButtons As New FlowLayoutPanel

        Public Sub New(ByVal text As String, ByVal icon As Msg_IconType, ByVal buttons As Msg_ButtonType, ByVal useLanguageFile As Boolean)
            mbUseLanguageFile = useLanguageFile
            Me.Text = DICommon.ApplicationName
            Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
            Me.MaximizeBox = False
            Me.MinimizeBox = False
            Me.ShowInTaskbar = False
            Me.StartPosition = FormStartPosition.CenterScreen
            ' With GrowAndShrink the window takes the size of its layout. The label's MaximumSize
            ' of 420 wide and 0 high wraps long text at 420 pixels and lets it grow downwards
            ' without limit.
            Me.AutoSize = True
            Me.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
            Me.Padding = New Padding(12)
            Me.Font = New Font(Common.CommonUtility.AppFontName, Common.CommonUtility.AppFontSize)
            ' For a right-to-left language the whole dialog, including the icon, text and button
            ' row, is mirrored.
            If DILanguage.IsRTL Then
                Me.RightToLeft = System.Windows.Forms.RightToLeft.Yes
                Me.RightToLeftLayout = True
            End If

            Dim oLayout As New TableLayoutPanel
            oLayout.AutoSize = True
            oLayout.ColumnCount = 2
            oLayout.RowCount = 2
            Dim oIcon As New PictureBox
            oIcon.Size = New Size(32, 32)
            oIcon.Image = GetIcon(icon).ToBitmap()
            oIcon.Margin = New Padding(0, 0, 12, 0)
            Dim lblText As New Label
            lblText.AutoSize = True
            lblText.MaximumSize = New Size(420, 0)
            lblText.Text = text
            lblText.Margin = New Padding(0, 8, 0, 12)
            oLayout.Controls.Add(oIcon, 0, 0)
            oLayout.Controls.Add(lblText, 1, 0)

            pnlButtons.AutoSize = True
            pnlButtons.FlowDirection = FlowDirection.RightToLeft
            pnlButtons.Dock = DockStyle.Fill
            oLayout.Controls.Add(pnlButtons, 0, 1)
            ' The button row sits in the second row and spans both columns, under the icon and the
            ' text.
            oLayout.SetColumnSpan(pnlButtons, 2)
            Me.Controls.Add(oLayout)

            ' FlowDirection.RightToLeft: the last button added stands leftmost.
            Select Case buttons
                Case Msg_ButtonType.CancelOK
                    AddButton("CANCEL", "Cancel", Msg_Buttons.CANCEL)
                    AddButton("OK", "OK", Msg_Buttons.OK)
                Case Msg_ButtonType.YesNo
                    AddButton("NO", "No", Msg_Buttons.NO)
                    AddButton("YES", "Yes", Msg_Buttons.YES)
                Case Msg_ButtonType.YESNOCANCEL
                    AddButton("CANCEL", "Cancel", Msg_Buttons.CANCEL)
                    AddButton("NO", "No", Msg_Buttons.NO)
                    AddButton("YES", "Yes", Msg_Buttons.YES)
                Case Else
                    ' An OK-only box reports OK however it is closed, including by its close box.
                    meResult = Msg_Buttons.OK
                    AddButton("OK", "OK", Msg_Buttons.OK)
            End Select
        End Sub

        Public ReadOnly Property Result() As Msg_Buttons
            Get
                Return meResult
            End Get
        End Property

        Private Sub AddButton(ByVal languageKey As String, ByVal englishCaption As String, ByVal result As Msg_Buttons)
            Dim btn As New Button
            Dim sCaption As String = String.Empty
            If mbUseLanguageFile Then sCaption = DILanguage.GetLanguageString(languageKey)
            If String.IsNullOrEmpty(sCaption) Then sCaption = englishCaption
            btn.Text = sCaption
            btn.Tag = result
            btn.MinimumSize = New Size(75, 23)
            btn.AutoSize = True
            AddHandler btn.Click, AddressOf Button_Click
            pnlButtons.Controls.Add(btn)
            ' AndAlso binds tighter than OrElse, so a Cancel button always becomes CancelButton,
            ' and an OK button does only when no button holds it yet. CancelOK: Cancel is added
            ' first and keeps it. OK-only: OK gets it, so Esc returns OK. YesNo: no button gets
            ' it, so Esc does nothing, and the close box returns the default CANCEL.
            If result = Msg_Buttons.CANCEL OrElse result = Msg_Buttons.OK AndAlso Me.CancelButton Is Nothing Then Me.CancelButton = btn
            ' Each call overwrites AcceptButton, so Enter presses the button added last. That is
            ' the leftmost one: OK in CancelOK, Yes in YesNo and YESNOCANCEL.
            Me.AcceptButton = btn
        End Sub

        Private Sub Button_Click(ByVal sender As Object, ByVal e As EventArgs)
            ' The Tag set in AddButton carries the Msg_Buttons value. Callers read it through
            ' Result, because every button sets the same DialogResult.
            meResult = CType(CType(sender, Button).Tag, Msg_Buttons)
            Me.DialogResult = DialogResult.OK
            Me.Close()
        End Sub

        Private Shared Function GetIcon(ByVal icon As Msg_IconType) As Icon
            ' Select Case compares values, so any alias of an icon chooses the same system icon,
            ' e.g. Critical and mICritical (3) give the error icon. A value outside 1 to 4 gets
            ' the information icon.
            Select Case icon
                Case Msg_IconType.Question
                    Return SystemIcons.Question
                Case Msg_IconType.Error
                    Return SystemIcons.Error
                Case Msg_IconType.Warning
                    Return SystemIcons.Warning
                Case Else
                    Return SystemIcons.Information
            End Select
        End Function

    End Class

End Namespace
