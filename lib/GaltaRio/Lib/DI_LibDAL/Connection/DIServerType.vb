Namespace GaltaRio.Lib.DI_LibDAL.Connection

    ''' <summary>
    ''' Kind of database a connection opens. Names that callers use for the same kind share a value.
    ''' </summary>
    Public Enum DIServerType
        MSAccess = 0
        Access = 0
        JET = 0
        MicrosoftSQLServer2000 = 1
        MicrosoftSQLServer2005 = 2
        SqlServerExpress = 3
        MSAccessSqlExpress = 3
        Oracle = 4
    End Enum

End Namespace
