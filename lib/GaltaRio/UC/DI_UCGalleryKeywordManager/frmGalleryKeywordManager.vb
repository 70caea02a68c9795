Namespace GaltaRio.UC.DI_UCGalleryKeywordManager

    ''' <summary>Edits the keywords of gallery presentations in the gallery catalogue.</summary>
    Public Class frmGalleryKeywordManager
        Inherits Form

        ''' <summary>The gallery catalogue database.</summary>
        Public GalleryDBPath As String = String.Empty
        ''' <summary>Comma-separated NIds of the presentations whose keywords are edited.</summary>
        Public PresNIdsForUpdate As String = String.Empty

        Protected Overrides Sub OnLoad(ByVal e As EventArgs)
            MyBase.OnLoad(e)
            ' The keyword editing belongs to the gallery job (F-J16).
            Throw New NotImplementedException()
        End Sub

    End Class

End Namespace
