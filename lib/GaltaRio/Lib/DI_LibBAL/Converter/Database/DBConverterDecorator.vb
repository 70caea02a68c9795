Imports GaltaRio.Lib.DI_LibDAL.Connection
Imports GaltaRio.Lib.DI_LibDAL.Queries

Namespace GaltaRio.Lib.DI_LibBAL.Converter.Database

    ''' <summary>
    ''' Brings a database into the current format. A database is current when its dataset list
    ''' can be read; such a database needs no conversion.
    ''' </summary>
    Public Class DBConverterDecorator

        ''' <summary>
        ''' Raised once with the number of steps of the conversion.
        ''' </summary>
        Public Event ProcessStarted(ByVal maximumValue As Integer)
        ''' <summary>
        ''' Raised after each step with the number of steps done; equal to the maximum at the end.
        ''' </summary>
        Public Event ProcessInfo(ByVal currentValue As Integer)

        Private moConnection As DIConnection
        Private moQueries As DIQueries
        Private msDatabasePath As String = String.Empty

        ''' <summary>
        ''' For an open database.
        ''' </summary>
        Public Sub New(ByVal dbConnection As DIConnection, ByVal dbQueries As DIQueries)
            moConnection = dbConnection
            moQueries = dbQueries
        End Sub

        ''' <summary>
        ''' For a database file (a copy the caller may change).
        ''' </summary>
        Public Sub New(ByVal databaseFilePath As String)
            msDatabasePath = databaseFilePath
        End Sub

        ''' <summary>
        ''' Converts the database if needed; True when it is in the current format afterwards.
        ''' </summary>
        Public Function DoConversion(ByVal showProgress As Boolean) As Boolean
            Const STEPS As Integer = 1
            RaiseEvent ProcessStarted(STEPS)
            If IsCurrentFormat() Then
                RaiseEvent ProcessInfo(STEPS)
                Return True
            End If
            Throw New NotImplementedException("Converting a database of an older format belongs to the database conversion job.")
        End Function

        Private Function IsCurrentFormat() As Boolean
            Dim oConnection As DIConnection = moConnection
            Try
                If oConnection Is Nothing Then
                    oConnection = New DIConnection(DIServerType.MSAccess, String.Empty, String.Empty, msDatabasePath, String.Empty, String.Empty)
                End If
                Return oConnection.DIDataSets IsNot Nothing
            Catch ex As Exception
                Return False
            Finally
                If oConnection IsNot Nothing AndAlso oConnection IsNot moConnection Then oConnection.Dispose()
            End Try
        End Function

    End Class

End Namespace
