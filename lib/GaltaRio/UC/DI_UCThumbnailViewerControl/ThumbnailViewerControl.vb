Imports System.IO

Namespace GaltaRio.UC.DI_UCThumbnailViewerControl

    ''' <summary>A gallery tile: a thumbnail picture with a caption and a check box.</summary>
    Public Class ThumbnailViewerControl
        Inherits UserControl

        Public Event ThumbnailViewer_Clicked(ByVal sender As Object)
        Public Event ThumbnailViewer_RightClicked(ByVal sender As Object)
        Public Event ThumbnailViewer_ChkStateChanged(ByVal state As Boolean)

        Public Property IsGalleryFolderThumbnail As Boolean
        Public Property IsDIBookThumbnail As Boolean
        Public Property IsDIVideoThumbnail As Boolean
        Public Property PresentaionPath As String = String.Empty
        Public Property ThumbnailImagePath As String = String.Empty

        Private WithEvents picThumbnail As New PictureBox
        Private WithEvents lblText As New Label
        Private WithEvents chkSelect As New CheckBox
        Private moButtonSize As Size

        Public Sub New()
            picThumbnail.Dock = DockStyle.Fill
            picThumbnail.SizeMode = PictureBoxSizeMode.Zoom
            lblText.Dock = DockStyle.Bottom
            lblText.TextAlign = ContentAlignment.MiddleCenter
            lblText.AutoEllipsis = True
            chkSelect.Location = New Point(2, 2)
            chkSelect.AutoSize = True
            ' Docking is laid out from the last-added control backwards. So lblText, added last,
            ' takes the bottom strip first, and picThumbnail fills what is left. chkSelect is not
            ' docked and stays at its fixed corner.
            Me.Controls.Add(chkSelect)
            Me.Controls.Add(picThumbnail)
            Me.Controls.Add(lblText)
            ' The check box shares its corner with the filled picture. Bringing it to the front
            ' keeps it drawn over the image and clickable.
            chkSelect.BringToFront()
        End Sub

#Region " Properties "

        Public Property ShowCheckBox() As Boolean
            Get
                Return chkSelect.Visible
            End Get
            Set(ByVal value As Boolean)
                chkSelect.Visible = value
            End Set
        End Property

        Public Property ThumbnailViewerSize() As Size
            Get
                Return Me.Size
            End Get
            Set(ByVal value As Size)
                Me.Size = value
            End Set
        End Property

        ''' <summary>Size of the picture part of the tile.</summary>
        Public Property ThumbnailBtnSize() As Size
            Get
                Return moButtonSize
            End Get
            Set(ByVal value As Size)
                moButtonSize = value
                ' The caption takes the tile height left under the picture, with 16 as the floor.
                ' For example, a 120-high tile with a 100-high button gives 20, and a 110-high
                ' button gives 10, which becomes 16. The result depends on the current tile
                ' height, so set ThumbnailViewerSize before this.
                lblText.Height = Math.Max(16, Me.Height - value.Height)
            End Set
        End Property

        Public Property ThumbnailText() As String
            Get
                Return lblText.Text
            End Get
            Set(ByVal value As String)
                lblText.Text = value
            End Set
        End Property

        ''' <summary>The tile's check state.</summary>
        Public Property ThumbnailSelected() As Boolean
            Get
                Return chkSelect.Checked
            End Get
            Set(ByVal value As Boolean)
                chkSelect.Checked = value
            End Set
        End Property

        Public Property ShowThumbnailTextInBold() As Boolean
            Get
                Return lblText.Font.Bold
            End Get
            Set(ByVal value As Boolean)
                ' The new font is built from the control's own font. Any other style the caption
                ' had is dropped, and the getter reads only Bold back.
                lblText.Font = New Font(Me.Font, If(value, FontStyle.Bold, FontStyle.Regular))
            End Set
        End Property

#End Region

        ''' <summary>Shows the picture and caption; selected marks the tile as the chosen one.</summary>
        Public Sub LoadThumbnailViewerControl(ByVal imagePath As String, ByVal caption As String, ByVal selected As Boolean)
            ThumbnailImagePath = imagePath
            ThumbnailText = caption
            SetThumbnailImage()
            ' The chosen tile gets the gradient colour and all others go transparent.
            ' ClearSelectedView is the way to undo the mark later.
            Me.BackColor = If(selected, Common.CommonUtility.GradientBackColor2, Color.Transparent)
        End Sub

        ''' <summary>Loads ThumbnailImagePath without locking the file.</summary>
        Public Sub SetThumbnailImage()
            ' The old image is cleared first, so a missing or empty path leaves the tile blank
            ' instead of still showing the previous picture.
            ClearImage()
            If String.IsNullOrEmpty(ThumbnailImagePath) OrElse Not File.Exists(ThumbnailImagePath) Then Exit Sub
            picThumbnail.Image = DI_UCBottomPanelControl.BottomPanelControl.LoadImage(ThumbnailImagePath)
        End Sub

        Public Sub ClearImage()
            If picThumbnail.Image IsNot Nothing Then
                ' The tile owns the bitmap it loaded. It is disposed before the reference is
                ' dropped, so each reload frees the previous image.
                picThumbnail.Image.Dispose()
                picThumbnail.Image = Nothing
            End If
        End Sub

        ''' <summary>Takes the chosen-tile mark away.</summary>
        Public Sub ClearSelectedView()
            Me.BackColor = Color.Transparent
        End Sub

        ''' <summary>
        ''' Only the picture and caption raise these events; clicks on the check box go through
        ''' chkSelect_CheckedChanged instead. The right button raises RightClicked, and every other
        ''' button raises Clicked.
        ''' </summary>
        Private Sub Tile_MouseClick(ByVal sender As Object, ByVal e As MouseEventArgs) Handles picThumbnail.MouseClick, lblText.MouseClick
            If e.Button = MouseButtons.Right Then
                RaiseEvent ThumbnailViewer_RightClicked(Me)
            Else
                RaiseEvent ThumbnailViewer_Clicked(Me)
            End If
        End Sub

        Private Sub chkSelect_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles chkSelect.CheckedChanged
            ' This fires on any change of the check state, including one made through
            ' ThumbnailSelected in code, not only on user clicks.
            RaiseEvent ThumbnailViewer_ChkStateChanged(chkSelect.Checked)
        End Sub

    End Class

End Namespace
