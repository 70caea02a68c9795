Imports GaltaRio.UC.DI_UCToolbarControl

Namespace GaltaRio.UC.DI_UCGalleryObjectPreviewControl

    ''' <summary>
    ''' Shows a gallery presentation in a preview window beside the gallery, with back/next and a
    ''' toolbar of actions on it.
    ''' </summary>
    Public Class GalleryObjectPreviewControl

        Public Event BackNextClicked(ByVal ControlIndex As Int32, ByVal Forward As Boolean)
        Public Event ToolbarBtnClicked(ByVal PresPath As String, ByVal BtnType As ButtonTypes)

        Private ReadOnly msGalleryDatabasePath As String
        Private ReadOnly moThumbnailSize As Size
        Private moPreviewForm As Form

        ''' <summary>The window that owns the preview window.</summary>
        Public OwnerForm As Form

        Public Sub New(ByVal galleryDatabasePath As String, ByVal thumbnailSize As Size)
            msGalleryDatabasePath = galleryDatabasePath
            moThumbnailSize = thumbnailSize
        End Sub

        ''' <summary>Shows the presentation presentationNId, item index of count in the gallery.</summary>
        Public Sub Show(ByVal presentationNId As Integer, ByVal index As Integer, ByVal count As Integer)
            ' Reading the presentation from the gallery catalogue and previewing it belongs to the gallery job (F-J5).
            Throw New NotImplementedException()
        End Sub

        Public Sub Hide()
            If moPreviewForm IsNot Nothing AndAlso Not moPreviewForm.IsDisposed Then moPreviewForm.Hide()
        End Sub

        Public Sub ClosePreviewForm()
            If moPreviewForm IsNot Nothing AndAlso Not moPreviewForm.IsDisposed Then moPreviewForm.Close()
            moPreviewForm = Nothing
        End Sub

        Public Sub ApplyLanguageSettings()
            If moPreviewForm IsNot Nothing AndAlso Not moPreviewForm.IsDisposed Then
                moPreviewForm.RightToLeft = If(GaltaRio.Lib.DI_LibBAL.Utility.DILanguage.IsRTL, System.Windows.Forms.RightToLeft.Yes, System.Windows.Forms.RightToLeft.No)
            End If
        End Sub

    End Class

End Namespace
