Imports Microsoft.Win32

Namespace GaltaRio.Lib.DI_LibBAL.Utility

    ''' <summary>
    ''' Settings other GaltaRio programs keep in the registry.
    ''' </summary>
    Public Class DIRegistry

        Private Const DATA_ADMIN_KEY As String = "Software\GaltaRio\DI Data Admin"
        Private Const DATA_ADMIN_PATH_VALUE As String = "Path"

        ''' <summary>
        ''' Folder of the installed data administration program (it holds da.xml), or an empty
        ''' string when it is not installed.
        ''' </summary>
        Public Shared Function GetGaltaRioDataAdminPath() As String
            For Each oRoot As RegistryKey In New RegistryKey() {Registry.CurrentUser, Registry.LocalMachine}
                Try
                    Using oKey As RegistryKey = oRoot.OpenSubKey(DATA_ADMIN_KEY)
                        If oKey IsNot Nothing Then
                            Dim oValue As Object = oKey.GetValue(DATA_ADMIN_PATH_VALUE)
                            If oValue IsNot Nothing AndAlso Not String.IsNullOrEmpty(oValue.ToString()) Then
                                Return oValue.ToString()
                            End If
                        End If
                    End Using
                Catch ex As Exception
                End Try
            Next
            Return String.Empty
        End Function

    End Class

End Namespace
