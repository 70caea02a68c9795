Namespace GaltaRio.UC.Common

    ''' <summary>
    ''' What the three previews of the data view share: a picture (the thumbnail, a loader or a
    ''' placeholder), a "full mode" button and an optional save button.
    ''' </summary>
    Public MustInherit Class PreviewPanel
        Inherits UserControl

        ''' <summary>The preview was clicked.</summary>
        Public Event Clicked(ByVal sender As Object)
        ''' <summary>A new preview was drawn.</summary>
        Public Event PreviewGenerated(ByVal sender As Object)

        Protected ReadOnly picPreview As New PictureBox
        Protected WithEvents btnFullMode As New Button
        Protected WithEvents btnSave As New Button
        Private ReadOnly pnlButtons As New FlowLayoutPanel

        Public Property LastSavedPresentationLocation As String = String.Empty

        Public Sub New()
            picPreview.Dock = DockStyle.Fill
            picPreview.SizeMode = PictureBoxSizeMode.Zoom
            AddHandler picPreview.Click, AddressOf picPreview_Click
            pnlButtons.Dock = DockStyle.Bottom
            pnlButtons.AutoSize = True
            btnFullMode.Text = LanguageText("FULL_MODE", "Open")
            btnFullMode.AutoSize = True
            btnSave.Text = LanguageText("SAVE", "Save")
            btnSave.AutoSize = True
            btnSave.Visible = False
            pnlButtons.Controls.Add(btnFullMode)
            pnlButtons.Controls.Add(btnSave)
            Me.Controls.Add(picPreview)
            Me.Controls.Add(pnlButtons)
        End Sub

        Private Shared Function LanguageText(ByVal key As String, ByVal englishText As String) As String
            Return CommonUtility.LanguageText(key, englishText)
        End Function

        Public Property DisplaySaveButton() As Boolean
            Get
                Return btnSave.Visible
            End Get
            Set(ByVal value As Boolean)
                btnSave.Visible = value
            End Set
        End Property

        ''' <summary>Shows that a preview is being made.</summary>
        Public Sub ShowLoaderImage()
            picPreview.Image = Nothing
            picPreview.BackColor = SystemColors.ControlLight
            picPreview.Refresh()
        End Sub

        Public Sub Clear()
            picPreview.Image = Nothing
            picPreview.BackColor = Color.Transparent
        End Sub

        Public Overridable Sub ApplyLanguageSettings()
            btnFullMode.Text = LanguageText("FULL_MODE", "Open")
            btnSave.Text = LanguageText("SAVE", "Save")
            Me.RightToLeft = If(GaltaRio.Lib.DI_LibBAL.Utility.DILanguage.IsRTL, System.Windows.Forms.RightToLeft.Yes, System.Windows.Forms.RightToLeft.No)
        End Sub

        Protected Overridable Sub OnFullModeClicked()
        End Sub

        ''' <summary>Shows a new preview picture and reports it.</summary>
        Protected Sub ShowPreview(ByVal image As Image)
            picPreview.BackColor = Color.Transparent
            picPreview.Image = image
            RaiseEvent PreviewGenerated(Me)
        End Sub

        Private Sub picPreview_Click(ByVal sender As Object, ByVal e As EventArgs)
            RaiseEvent Clicked(Me)
        End Sub

        Private Sub btnFullMode_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnFullMode.Click
            OnFullModeClicked()
        End Sub

        ''' <summary>The workbook of the previewed presentation, or an empty string when there is none.</summary>
        Protected MustOverride Function PresentationFile() As String

        ''' <summary>Saves a copy of the previewed presentation where the user chooses (last place first).</summary>
        Private Sub btnSave_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnSave.Click
            Dim sFile As String = PresentationFile()
            If String.IsNullOrEmpty(sFile) OrElse Not IO.File.Exists(sFile) Then Exit Sub
            Using oDialog As New SaveFileDialog()
                oDialog.InitialDirectory = LastSavedPresentationLocation
                oDialog.FileName = IO.Path.GetFileName(sFile)
                oDialog.Filter = "Microsoft Excel Files(*.xls)|*.xls"
                If oDialog.ShowDialog() <> DialogResult.OK Then Exit Sub
                IO.File.Copy(sFile, oDialog.FileName, True)
                LastSavedPresentationLocation = IO.Path.GetDirectoryName(oDialog.FileName)
            End Using
        End Sub

    End Class

End Namespace
