Imports System.Globalization
Imports System.IO
Imports System.Net.Sockets
Imports Microsoft.Win32
Imports GaltaRio.Lib.DI_LibDAL.Connection
Imports GaltaRio.Lib.DI_LibBAL.UI.Presentations

Namespace GaltaRio.Lib.DI_LibBAL.Utility

    ''' <summary>
    ''' Shared helpers: string and number handling, file names, database checks, the presence of
    ''' Office programs and of the internet service the program talks to.
    ''' </summary>
    Public Class DICommon

        ''' <summary>
        ''' Folders the program keeps beside its executable.
        ''' </summary>
        Public Class DefaultFolder
            Public Const DIBMapFolder As String = "DIB Maps"
        End Class

        ''' <summary>
        ''' Longest full path a presentation file may have.
        ''' </summary>
        Private Const MAX_PATH_LENGTH As Integer = 259
        Private Const CONNECT_TIMEOUT_MS As Integer = 3000
        Private Const PRESENTATION_EXTENSION As String = ".xls"

        Private Shared msApplicationName As String = String.Empty

        ''' <summary>
        ''' Name and version of the running program, as shown in captions.
        ''' </summary>
        Public Shared Property ApplicationName() As String
            Get
                Return msApplicationName
            End Get
            Set(ByVal value As String)
                msApplicationName = value
            End Set
        End Property

#Region " Strings and numbers "

        ''' <summary>
        ''' Splits a text on a delimiter of any length; an empty text gives an empty array.
        ''' </summary>
        Public Shared Function SplitString(ByVal text As String, ByVal delimiter As String) As String()
            If String.IsNullOrEmpty(text) Then Return New String() {}
            If String.IsNullOrEmpty(delimiter) Then Return New String() {text}
            Return text.Split(New String() {delimiter}, StringSplitOptions.None)
        End Function

        ''' <summary>
        ''' True when the text is a number in the current culture.
        ''' </summary>
        Public Shared Function IsNumeric(ByVal text As String) As Boolean
            Return IsNumeric(text, CultureInfo.CurrentCulture)
        End Function

        Public Shared Function IsNumeric(ByVal text As String, ByVal culture As CultureInfo) As Boolean
            Dim dValue As Double
            If String.IsNullOrEmpty(text) Then Return False
            Return Double.TryParse(text.Trim(), NumberStyles.Float Or NumberStyles.AllowThousands, culture, dValue)
        End Function

        ''' <summary>
        ''' Rounds a number to the given decimals away from zero (12.341 with 2 gives 12.35); a
        ''' text that is not a number comes back unchanged.
        ''' </summary>
        Public Shared Function RoundDecimalValueAwayFromZero(ByVal text As String, ByVal decimals As Integer) As String
            Dim dValue As Decimal
            If Not Decimal.TryParse(text, NumberStyles.Float, CultureInfo.CurrentCulture, dValue) Then Return text
            Dim dFactor As Decimal = CDec(Math.Pow(10, Math.Max(decimals, 0)))
            Dim dResult As Decimal = Math.Sign(dValue) * Math.Ceiling(Math.Abs(dValue) * dFactor) / dFactor
            Return dResult.ToString("F" & Math.Max(decimals, 0).ToString(), CultureInfo.CurrentCulture)
        End Function

        ''' <summary>
        ''' Cuts a number to the given decimals towards zero (12.349 with 2 gives 12.34); a text
        ''' that is not a number comes back unchanged.
        ''' </summary>
        Public Shared Function RoundDecimalValueTowardsZero(ByVal text As String, ByVal decimals As Integer) As String
            Dim dValue As Decimal
            If Not Decimal.TryParse(text, NumberStyles.Float, CultureInfo.CurrentCulture, dValue) Then Return text
            Dim dFactor As Decimal = CDec(Math.Pow(10, Math.Max(decimals, 0)))
            Dim dResult As Decimal = Math.Truncate(dValue * dFactor) / dFactor
            Return dResult.ToString("F" & Math.Max(decimals, 0).ToString(), CultureInfo.CurrentCulture)
        End Function

        ''' <summary>
        ''' Doubles single quotes so the text can stand inside an SQL string literal.
        ''' </summary>
        Public Shared Function RemoveQuotes(ByVal text As String) As String
            If text Is Nothing Then Return String.Empty
            Return text.Replace("'", "''")
        End Function

        ''' <summary>
        ''' Encloses the LIKE wildcards of a name in brackets so they match themselves.
        ''' </summary>
        Public Shared Function EscapeWildcardChar(ByVal text As String) As String
            If text Is Nothing Then Return String.Empty
            Dim oResult As New System.Text.StringBuilder
            For Each chText As Char In text
                Select Case chText
                    Case "["c, "%"c, "_"c, "*"c, "?"c, "#"c
                        oResult.Append("[").Append(chText).Append("]")
                    Case Else
                        oResult.Append(chText)
                End Select
            Next
            Return oResult.ToString()
        End Function

#End Region

#Region " Files "

        ''' <summary>
        ''' Removes the characters a file name may not contain.
        ''' </summary>
        Public Shared Function GetValidFileName(ByVal fileName As String) As String
            If fileName Is Nothing Then Return String.Empty
            Dim oResult As New System.Text.StringBuilder
            Dim cInvalid() As Char = Path.GetInvalidFileNameChars()
            For Each chText As Char In fileName
                If Array.IndexOf(cInvalid, chText) < 0 AndAlso "\/:*?""<>|".IndexOf(chText) < 0 Then
                    oResult.Append(chText)
                End If
            Next
            Return oResult.ToString().Trim()
        End Function

        ''' <summary>
        ''' Shortens a presentation file name so that the folder, the name and the presentation
        ''' file extension (.xls) fit in the longest path allowed.
        ''' </summary>
        Public Shared Function GetValidLengthFileName(ByVal folderPath As String, ByVal fileName As String, ByVal presentationType As Presentation.PresentationType) As String
            If String.IsNullOrEmpty(fileName) Then Return String.Empty
            Dim sExtension As String = String.Empty
            Dim sName As String = fileName
            If String.Compare(Path.GetExtension(fileName), PRESENTATION_EXTENSION, True) = 0 Then
                sExtension = Path.GetExtension(fileName)
                sName = Path.GetFileNameWithoutExtension(fileName)
            End If
            Dim iFolderLength As Integer = 0
            If Not String.IsNullOrEmpty(folderPath) Then iFolderLength = folderPath.TrimEnd("\"c, "/"c).Length + 1
            Dim iAllowed As Integer = MAX_PATH_LENGTH - iFolderLength - PRESENTATION_EXTENSION.Length
            If iAllowed > 0 AndAlso sName.Length > iAllowed Then
                sName = sName.Substring(0, iAllowed).TrimEnd()
            End If
            Return sName & sExtension
        End Function

        ''' <summary>
        ''' Looks for a file in a folder and its sub-folders and returns the folder that holds it,
        ''' or an empty string.
        ''' </summary>
        Public Shared Function SearchFile(ByVal folderPath As String, ByVal fileName As String) As String
            If String.IsNullOrEmpty(folderPath) OrElse Not Directory.Exists(folderPath) Then Return String.Empty
            Try
                If File.Exists(Path.Combine(folderPath, fileName)) Then Return folderPath
                For Each sFolder As String In Directory.GetDirectories(folderPath)
                    Dim sFound As String = SearchFile(sFolder, fileName)
                    If Not String.IsNullOrEmpty(sFound) Then Return sFound
                Next
            Catch ex As UnauthorizedAccessException
            End Try
            Return String.Empty
        End Function

        ''' <summary>
        ''' Link time written by the compiler into the executable's header.
        ''' </summary>
        Public Shared Function GetCompileDateTime(ByVal exeFilePath As String) As String
            Const PE_HEADER_OFFSET As Integer = 60
            Const LINKER_TIMESTAMP_OFFSET As Integer = 8
            Dim bBuffer(2047) As Byte
            Using oStream As New FileStream(exeFilePath, FileMode.Open, FileAccess.Read, FileShare.ReadWrite)
                oStream.Read(bBuffer, 0, bBuffer.Length)
            End Using
            Dim iHeader As Integer = BitConverter.ToInt32(bBuffer, PE_HEADER_OFFSET)
            Dim iSeconds As Integer = BitConverter.ToInt32(bBuffer, iHeader + LINKER_TIMESTAMP_OFFSET)
            Dim dtLinked As DateTime = New DateTime(1970, 1, 1, 0, 0, 0, DateTimeKind.Utc).AddSeconds(iSeconds).ToLocalTime()
            Return dtLinked.ToString("dd-MMM-yyyy HH:mm", CultureInfo.CurrentCulture)
        End Function

#End Region

#Region " Fonts "

        ''' <summary>
        ''' The styles a font family offers, one per row in column 0 ("Regular", "Bold"...).
        ''' </summary>
        Public Shared Function GetFontStyle(ByVal fontName As String) As DataTable
            Dim dtStyles As New DataTable
            dtStyles.Columns.Add("FontStyle", GetType(String))
            Try
                Using oFamily As New FontFamily(fontName)
                    For Each eStyle As FontStyle In New FontStyle() {FontStyle.Regular, FontStyle.Bold, FontStyle.Italic, FontStyle.Underline, FontStyle.Strikeout}
                        If oFamily.IsStyleAvailable(eStyle) Then
                            dtStyles.Rows.Add(eStyle.ToString())
                        End If
                    Next
                End Using
            Catch ex As ArgumentException
                ' not an installed font: no styles
            End Try
            Return dtStyles
        End Function

#End Region

#Region " Data "

        ''' <summary>
        ''' Source entries ('IUSNId_IC_NId', quoted) of the IUS/source table that are not the
        ''' recommended source of their IUS (IC_IUS_Order other than 1) and are not yet in the
        ''' selection's deleted sources.
        ''' </summary>
        Public Shared Function GetDeletedSourceNIds(ByVal userSelection As DI_LibDAL.UserSelection.UserSelection, ByVal iusSources As DataTable) As String
            Dim sDeleted As New List(Of String)
            Dim sExisting() As String = SplitString(userSelection.DataViewFilters.DeletedSourceNIds, ",")
            If iusSources Is Nothing OrElse Not iusSources.Columns.Contains("IC_IUS_Order") Then Return String.Empty
            For Each oRow As DataRow In iusSources.Rows
                If Not IsDBNull(oRow("IC_IUS_Order")) AndAlso CInt(oRow("IC_IUS_Order")) = 1 Then Continue For
                Dim sEntry As String = "'" & oRow("IUSNId").ToString() & "_" & oRow("IC_NId").ToString() & "'"
                If Array.IndexOf(sExisting, sEntry) < 0 AndAlso Not sDeleted.Contains(sEntry) Then
                    sDeleted.Add(sEntry)
                End If
            Next
            Return String.Join(",", sDeleted.ToArray())
        End Function

        ''' <summary>
        ''' True when the database opens and lists at least one dataset.
        ''' </summary>
        Public Shared Function ISVaildGaltaRioDatabase(ByVal connectionDetails As DIConnectionDetails) As Boolean
            Dim oConnection As DIConnection = Nothing
            Try
                oConnection = New DIConnection(connectionDetails)
                Dim dtDatasets As DataTable = oConnection.DIDataSets
                Return dtDatasets IsNot Nothing AndAlso dtDatasets.Rows.Count > 0
            Catch ex As Exception
                Return False
            Finally
                If oConnection IsNot Nothing Then oConnection.Dispose()
            End Try
        End Function

        ''' <summary>
        ''' True when the database file is in the current format: its default dataset has the
        ''' language table, which the older format lacks.
        ''' </summary>
        Public Shared Function ISGaltaRio6Database(ByVal databaseFilePath As String) As Boolean
            Dim oConnection As DIConnection = Nothing
            If String.IsNullOrEmpty(databaseFilePath) OrElse Not File.Exists(databaseFilePath) Then Return False
            Try
                oConnection = New DIConnection(DIServerType.MSAccess, String.Empty, String.Empty, databaseFilePath, String.Empty, String.Empty)
                oConnection.DILanguages(oConnection.DIDataSetDefault())
                Return True
            Catch ex As Exception
                Return False
            Finally
                If oConnection IsNot Nothing Then oConnection.Dispose()
            End Try
        End Function

#End Region

#Region " Environment "

        ''' <summary>
        ''' True when an Office program ("excel", "powerpoint"...) is registered on this machine, or
        ''' the program can make it by its ProgId ("Excel.Application").
        ''' </summary>
        Public Shared Function IsOfficeApplicationExist(ByVal applicationName As String) As Boolean
            Try
                Using oKey As RegistryKey = Registry.ClassesRoot.OpenSubKey(applicationName & ".Application\CLSID")
                    If oKey IsNot Nothing Then Return True
                End Using
                Return CreateObject(applicationName & ".Application") IsNot Nothing
            Catch ex As Exception
                Return False
            End Try
        End Function

        ''' <summary>
        ''' True when the program's internet service answers. Its address is the DIWorldwideUrl
        ''' setting of the program's configuration file; without one the program is offline.
        ''' </summary>
        Public Shared ReadOnly Property CheckInternetConnectivity() As Boolean
            Get
                Dim oAddress As Uri = DIWorldwide.ServiceAddress
                If oAddress Is Nothing Then Return False
                Try
                    Using oClient As New TcpClient()
                        Dim oResult As IAsyncResult = oClient.BeginConnect(oAddress.Host, oAddress.Port, Nothing, Nothing)
                        If Not oResult.AsyncWaitHandle.WaitOne(CONNECT_TIMEOUT_MS) Then Return False
                        oClient.EndConnect(oResult)
                        Return oClient.Connected
                    End Using
                Catch ex As Exception
                    Return False
                End Try
            End Get
        End Property

#End Region

    End Class

End Namespace
