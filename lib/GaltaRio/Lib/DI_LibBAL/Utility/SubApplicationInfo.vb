Namespace GaltaRio.Lib.DI_LibBAL.Utility

    ''' <summary>
    ''' How the program runs, for the libraries: a Lite (portable) copy and its folders.
    ''' </summary>
    Public Class SubApplicationInfo

        Private Shared mbIsDILiteSetup As Boolean = False
        Private Shared msLiteAdaptationPath As String = String.Empty
        Private Shared msAdaptationFolderPath As String = String.Empty

        Public Shared Property IsDILiteSetup() As Boolean
            Get
                Return mbIsDILiteSetup
            End Get
            Set(ByVal value As Boolean)
                mbIsDILiteSetup = value
            End Set
        End Property

        ''' <summary>
        ''' Writable copy of the adaptation in the temporary folder (Lite only).
        ''' </summary>
        Public Shared Property LiteAdaptationPath() As String
            Get
                Return msLiteAdaptationPath
            End Get
            Set(ByVal value As String)
                msLiteAdaptationPath = value
            End Set
        End Property

        ''' <summary>
        ''' Installed adaptation folder.
        ''' </summary>
        Public Shared Property AdaptationFolderPath() As String
            Get
                Return msAdaptationFolderPath
            End Get
            Set(ByVal value As String)
                msAdaptationFolderPath = value
            End Set
        End Property

    End Class

End Namespace
