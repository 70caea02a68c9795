Namespace GaltaRio.Lib.DI_LibDAL.Connection

    ''' <summary>
    ''' What a DIConnection needs to open a database. Saved inside the preferences file.
    ''' </summary>
    <Serializable()> _
    Public Class DIConnectionDetails

        ''' <summary>
        ''' Leaves every property at its declared default (MSAccess and empty strings), so two
        ''' instances built this way compare equal through Equals.
        ''' </summary>
        Public Sub New()
        End Sub

        ''' <summary>
        ''' Each argument is stored exactly as passed; the port stays text and is never parsed or
        ''' checked.
        ''' </summary>
        Public Sub New(ByVal serverType As DIServerType, ByVal serverName As String, ByVal portNo As String, ByVal dbName As String, ByVal userName As String, ByVal password As String)
            Me.ServerType = serverType
            Me.ServerName = serverName
            Me.PortNo = portNo
            Me.DbName = dbName
            Me.UserName = userName
            Me.Password = password
        End Sub

        Public Property ServerType As DIServerType = DIServerType.MSAccess
        Public Property ServerName As String = String.Empty
        Public Property PortNo As String = String.Empty
        Public Property DbName As String = String.Empty
        Public Property UserName As String = String.Empty
        Public Property Password As String = String.Empty

        ''' <summary>
        ''' Same server type, server, port, database and user (names compared without case).
        ''' </summary>
        Public Overrides Function Equals(ByVal obj As Object) As Boolean
            Dim oOther As DIConnectionDetails = TryCast(obj, DIConnectionDetails)
            If oOther Is Nothing Then Return False
            ' Password is left out of the comparison, so details that differ only in password are
            ' equal. ServerType compares the enum value, so Access, JET and MSAccess all match one
            ' another. String.Compare with ignoreCase True treats two Nothing names as equal.
            Return oOther.ServerType = Me.ServerType _
                AndAlso String.Compare(oOther.ServerName, Me.ServerName, True) = 0 _
                AndAlso String.Compare(oOther.PortNo, Me.PortNo, True) = 0 _
                AndAlso String.Compare(oOther.DbName, Me.DbName, True) = 0 _
                AndAlso String.Compare(oOther.UserName, Me.UserName, True) = 0
        End Function

    End Class

End Namespace
