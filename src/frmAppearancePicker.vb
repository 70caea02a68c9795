Public Class frmAppearancePicker

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    Public Sub ShowMe(ByVal objAppearance As Object, ByVal strCaption As String)

        propertyGrid.SelectedObject = objAppearance
        Me.Text = "Appearance properties - " & strCaption

        'Set Alternate Row Color for Data View
        Me.ShowDialog()
        ' This runs only after ShowDialog returns, so it saves whatever colour the user left in
        ' the grid. The caption match ignores case, and objAppearance must then be an Infragistics
        ' Appearance or the cast throws.
        If strCaption.ToLower = "Row Alternate Appearance".ToLower = True Then
            gouserpreference.DataView.DataviewAlternateColor = System.Drawing.ColorTranslator.ToHtml(CType(objAppearance, Infragistics.Win.Appearance).BackColor)
        End If

    End Sub

    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click

        ' Ending the dialog by its result hides it; Mono leaves the other windows disabled after
        ' a dialog that is only hidden.
        Me.DialogResult = DialogResult.OK

    End Sub

    Private Sub frmAppearancePicker_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.TopMost = True
        ' Mono scales the dialog for its font before Load: the form first, then the controls the
        ' Resize below had already placed, which pushes OK below the bottom edge. Place them again.
        frmAppearancePicker_Resize(Me, EventArgs.Empty)
    End Sub

    Private Sub frmAppearancePicker_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize

        Dim intOK_X As Integer
        Dim intOK_Y As Integer

        Dim intPProp_H As Integer

        intOK_X = Me.Size.Width / 2 - cmdOK.Size.Width / 2
        intOK_Y = Me.ClientSize.Height - (cmdOK.Size.Height + 10)
        cmdOK.SetBounds(intOK_X, intOK_Y, cmdOK.Size.Width, cmdOK.Size.Height)

        ' Leaves room for the button plus 20 px of margin, e.g. 399 - 23 - 20 = 356.
        intPProp_H = Me.ClientSize.Height - cmdOK.Size.Height - 20

        propertyGrid.SetBounds(propertyGrid.Location.X, propertyGrid.Location.Y, propertyGrid.Size.Width, intPProp_H)

    End Sub

End Class
