Imports System.IO
Imports System.Xml.Serialization

Namespace GaltaRio.Lib.DI_LibBAL.Utility

    ''' <summary>
    ''' DIAdaptations.xml in the program folder: the adaptation used last and the registration
    ''' state of this installation.
    ''' </summary>
    <Serializable()> _
    Public Class DIAdaptations

        Public Const FILE_NAME As String = "DIAdaptations.xml"

        Public Property WorldWideUserRegisteredComplete As Boolean = False
        Public Property WorldwideUserGId As String = String.Empty
        ''' <summary>
        ''' Names of the adaptations already reported to the registration service.
        ''' </summary>
        Public Property WorldWideAdaptations As New List(Of String)
        Public Property LastUsedAdaptation As New AdaptationInfo

        <Serializable()> _
        Public Class AdaptationInfo
            Public Property AdaptationName As String = String.Empty
            Public Property AdaptationVersion As String = String.Empty
            Public Property AdaptationFolder As String = String.Empty
        End Class

        ''' <summary>
        ''' Reads the file; a missing file gives empty settings.
        ''' </summary>
        Public Shared Function Load(ByVal fileNameWPath As String) As DIAdaptations
            If Not File.Exists(fileNameWPath) Then Return New DIAdaptations
            Using oReader As New StreamReader(fileNameWPath)
                Return CType(New XmlSerializer(GetType(DIAdaptations)).Deserialize(oReader), DIAdaptations)
            End Using
        End Function

        Public Sub Save(ByVal fileNameWPath As String)
            Using oWriter As New StreamWriter(fileNameWPath, False, System.Text.Encoding.UTF8)
                Dim oSerializer As New XmlSerializer(GetType(DIAdaptations))
                oSerializer.Serialize(oWriter, Me)
            End Using
        End Sub

        ''' <summary>
        ''' Records the given adaptation as the one used last in DIAdaptations.xml of the program
        ''' folder.
        ''' </summary>
        Public Shared Sub SetDIAdaptations(ByVal applicationFolder As String, ByVal adaptationName As String, ByVal adaptationVersion As String, ByVal adaptationFolder As String)
            Dim sFile As String = Path.Combine(applicationFolder, FILE_NAME)
            Dim oAdaptations As DIAdaptations = Load(sFile)
            oAdaptations.LastUsedAdaptation.AdaptationName = adaptationName
            oAdaptations.LastUsedAdaptation.AdaptationVersion = adaptationVersion
            oAdaptations.LastUsedAdaptation.AdaptationFolder = adaptationFolder
            oAdaptations.Save(sFile)
        End Sub

    End Class

End Namespace
