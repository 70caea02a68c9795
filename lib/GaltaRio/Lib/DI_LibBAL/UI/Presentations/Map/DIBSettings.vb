Namespace GaltaRio.Lib.DI_LibBAL.UI.Presentations.Map

    ''' <summary>Names of the files, in the disputed-boundaries folder, that hold the style of its layers.</summary>
    Public Class DIBSettings

        Public Shared DIBSettingFileName As String = "DIBSettings.xml"
        Public Shared DIBDefaultFileName As String = "DIBDefaultSettings.xml"

    End Class

End Namespace
