Imports GaltaRio.Lib.DI_LibBAL.UI.Presentations

Namespace GaltaRio.Lib.DI_LibBAL.UI.Presentations.Gallery.Search.DBBuild

    ''' <summary>Writes the gallery catalogue (GalleryPresentation.mdb): presentations, DI books, DI videos and their keywords.</summary>
    Public Class GalleryDBBuild
        Implements IDisposable

        ''' <summary>Kinds of catalogue items.</summary>
        Public Enum PresentationType
            Presentation
            DIBook
            DIVideo
        End Enum

        Public Sub New()
        End Sub

        Public Sub New(ByVal galleryDatabase As String)
            Me.GalleryDatabase = galleryDatabase
        End Sub

        ''' <summary>Path of the catalogue database.</summary>
        Public Property GalleryDatabase As String = String.Empty

        ''' <summary>Catalogues a presentation just saved by a wizard; returns its id.</summary>
        Public Function AddPresentationToGalleryDatabase(ByVal presentationType As Presentation.PresentationType, ByVal title As String, ByVal keywords As String, ByVal presentationData As DataTable, ByVal presentationFileNameWPath As String) As Integer
            Throw New NotImplementedException()
        End Function

        ''' <summary>Catalogues a saved workbook with the user's keywords into the given database; returns its id.</summary>
        Public Function AddPresentationToGalleryDatabase(ByVal presentationFileNameWPath As String, ByVal userKeywords As String, ByVal targetDatabase As String) As Integer
            Throw New NotImplementedException()
        End Function

        Public Function AddPresentationToGalleryDatabase(ByVal presentationFileNameWPath As String, ByVal targetDatabase As String) As Integer
            Throw New NotImplementedException()
        End Function

        Public Sub DeletePresentationFromGalleryDatabase(ByVal presentationFileNameWPath As String)
            Throw New NotImplementedException()
        End Sub

        Public Function GetUserKeywordsFromDatabase(ByVal presentationId As Integer) As String
            Throw New NotImplementedException()
        End Function

        Public Sub UpdateUserKeywordInDatabase(ByVal presentationId As Integer, ByVal userKeywords As String)
            Throw New NotImplementedException()
        End Sub

        Public Function AddDIBookToGallery(ByVal bookFolder As String, ByVal galleryFolder As String) As Integer
            Throw New NotImplementedException()
        End Function

        Public Function AddDIVideoToGallery(ByVal videoFileNameWPath As String, ByVal galleryFolder As String) As Integer
            Throw New NotImplementedException()
        End Function

        Public Sub DeleteDiBookFromGalleryDatabase(ByVal bookFolder As String, ByVal galleryFolder As String)
            Throw New NotImplementedException()
        End Sub

        Public Sub DeleteDiVideoFromGalleryDatabase(ByVal videoFileNameWPath As String, ByVal galleryFolder As String)
            Throw New NotImplementedException()
        End Sub

        ''' <summary>Id of the catalogued presentation at that path; below 1 when it is not catalogued.</summary>
        Public Function GetPresNIdByPresPath(ByVal presentationFileNameWPath As String, ByVal presentationType As Presentation.PresentationType) As Integer
            Throw New NotImplementedException()
        End Function

        Public Function GetGalleryPresentationType(ByVal itemPath As String) As PresentationType
            Throw New NotImplementedException()
        End Function

        ''' <summary>Marks the gallery as the one used last.</summary>
        Public Sub UpdateLastUsedGallery(ByVal galleryId As Integer)
            Throw New NotImplementedException()
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub

    End Class

End Namespace
