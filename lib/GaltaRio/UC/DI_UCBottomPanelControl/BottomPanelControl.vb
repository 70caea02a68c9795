Imports System.IO
Imports GaltaRio.Lib.DI_LibBAL.UI.UserPreference
Imports GaltaRio.Lib.DI_LibBAL.Utility

Namespace GaltaRio.UC.DI_UCBottomPanelControl

    ''' <summary>The main window's bottom strip: one button per button of the adaptation's bottom panel.</summary>
    Public Class BottomPanelControl
        Inherits UserControl

        ''' <summary>A button was clicked; buttonId is its ID in the adaptation.</summary>
        Public Event ButtonClicked(ByVal buttonId As String)

        Private ReadOnly pnlButtons As New FlowLayoutPanel

        Public Sub New()
            pnlButtons.Dock = DockStyle.Fill
            pnlButtons.FlowDirection = FlowDirection.LeftToRight
            pnlButtons.WrapContents = False
            pnlButtons.BackColor = Color.Transparent
            Me.Controls.Add(pnlButtons)
        End Sub

        ''' <summary>Builds the buttons; their pictures come from the BottomPanel folder of the adaptation images.</summary>
        Public Sub LoadBottomPanelControl(ByVal adaptationImagesFolder As String, ByVal adaptation As Adaptation)
            pnlButtons.Controls.Clear()
            If adaptation Is Nothing Then Exit Sub
            For Each oButton As Adaptation.BottomPanelButton In adaptation.BottomPanel.Buttons
                Dim btn As New PanelButton
                btn.Tag = oButton.ID
                btn.FlatStyle = FlatStyle.Flat
                btn.FlatAppearance.BorderSize = 0
                btn.AutoSize = True
                btn.Height = Math.Max(24, Me.Height - 8)
                btn.TextImageRelation = TextImageRelation.ImageAboveText
                Dim sCaption As String = DILanguage.GetLanguageString(oButton.Caption)
                If sCaption.Length = 0 Then sCaption = oButton.Caption
                btn.Text = sCaption
                If Not String.IsNullOrEmpty(oButton.Image) Then
                    Dim sImage As String = Path.Combine(Path.Combine(adaptationImagesFolder, "BottomPanel"), oButton.Image)
                    If File.Exists(sImage) Then btn.Image = LoadImage(sImage)
                End If
                AddHandler btn.Click, AddressOf Button_Click
                pnlButtons.Controls.Add(btn)
            Next
        End Sub

        Private Sub Button_Click(ByVal sender As Object, ByVal e As EventArgs)
            RaiseEvent ButtonClicked(CStr(CType(sender, Button).Tag))
        End Sub

        ''' <summary>Reads an image without keeping its file locked.</summary>
        Friend Shared Function LoadImage(ByVal fileName As String) As Image
            Using oStream As New MemoryStream(File.ReadAllBytes(fileName))
                Return New Bitmap(Image.FromStream(oStream))
            End Using
        End Function

    End Class

    ''' <summary>
    ''' A button of the top and bottom panels. It takes no focus, so the page the user works on
    ''' stays the main window's active control (the preference-change handlers look for it there).
    ''' </summary>
    Friend Class PanelButton
        Inherits Button

        Public Sub New()
            SetStyle(ControlStyles.Selectable, False)
        End Sub

    End Class

End Namespace
