Imports System.IO
Imports System.Text.RegularExpressions
Imports Mono.Data.Sqlite

Namespace GaltaRio.Lib.DI_LibBAL.UI.Presentations.Gallery.Search

    ''' <summary>
    ''' The gallery catalogue (GalleryPresentation.mdb, here an SQLite file, made with its tables
    ''' when it does not exist yet): the gallery folders, the presentations in them (a workbook by
    ''' its name without ".xls", a DI book or video by its path), their user keywords, and the word
    ''' index the search reads. Values always go in as parameters.
    ''' </summary>
    Friend NotInheritable Class GalleryCatalogue
        Implements IDisposable

        ''' <summary>Type letters of the catalogue: table, graph, map, other workbook, DI book, DI video.</summary>
        Friend Const TYPE_TABLE As String = "t"
        Friend Const TYPE_GRAPH As String = "g"
        Friend Const TYPE_MAP As String = "m"
        Friend Const TYPE_WORKBOOK As String = "x"
        Friend Const TYPE_BOOK As String = "b"
        Friend Const TYPE_VIDEO As String = "v"

        Private Const SCHEMA As String =
            "CREATE TABLE IF NOT EXISTS Gallery (GalleryFolderNId INTEGER PRIMARY KEY AUTOINCREMENT, GalleryFolder TEXT NOT NULL, LastUsed INTEGER NOT NULL DEFAULT 0);" &
            "CREATE TABLE IF NOT EXISTS Presentation (Pres_NId INTEGER PRIMARY KEY AUTOINCREMENT, GalleryFolderNId INTEGER NOT NULL, Pres_Name TEXT NOT NULL, Pres_Type TEXT NOT NULL, Pres_Text TEXT NOT NULL DEFAULT '', UserKeywords TEXT NOT NULL DEFAULT '');" &
            "CREATE TABLE IF NOT EXISTS PresentationWord (Pres_NId INTEGER NOT NULL, Word TEXT NOT NULL, IsKeyword INTEGER NOT NULL);" &
            "CREATE INDEX IF NOT EXISTS PresentationWord_Word ON PresentationWord (Word);"

        Private ReadOnly moConnection As SqliteConnection

        Friend Sub New(ByVal databaseFile As String)
            Dim sFile As String = databaseFile
            If Path.DirectorySeparatorChar = "/"c Then sFile = sFile.Replace("\"c, "/"c)
            Dim sFolder As String = Path.GetDirectoryName(Path.GetFullPath(sFile))
            If Not Directory.Exists(sFolder) Then Directory.CreateDirectory(sFolder)
            moConnection = New SqliteConnection("Data Source=" & sFile & ";Version=3")
            moConnection.Open()
            Execute(SCHEMA)
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            moConnection.Dispose()
        End Sub

#Region " SQL "

        Private Function Command(ByVal sql As String, ByVal values As Object()) As SqliteCommand
            Dim oCommand As New SqliteCommand(sql, moConnection)
            For i As Integer = 0 To values.Length - 1
                oCommand.Parameters.AddWithValue("@p" & i.ToString(), values(i))
            Next
            Return oCommand
        End Function

        ''' <summary>Runs a statement; its values are @p0, @p1, ... in order.</summary>
        Friend Function Execute(ByVal sql As String, ByVal ParamArray values As Object()) As Integer
            Using oCommand As SqliteCommand = Command(sql, values)
                Return oCommand.ExecuteNonQuery()
            End Using
        End Function

        Friend Function Scalar(ByVal sql As String, ByVal ParamArray values As Object()) As Object
            Using oCommand As SqliteCommand = Command(sql, values)
                Dim oValue As Object = oCommand.ExecuteScalar()
                If IsDBNull(oValue) Then Return Nothing
                Return oValue
            End Using
        End Function

        ''' <summary>The rows of a query, as a table of the given column types.</summary>
        Friend Function Table(ByVal columns As String(), ByVal types As Type(), ByVal sql As String, ByVal ParamArray values As Object()) As DataTable
            Dim dtResult As New DataTable()
            For i As Integer = 0 To columns.Length - 1
                dtResult.Columns.Add(columns(i), types(i))
            Next
            Using oCommand As SqliteCommand = Command(sql, values), oReader As SqliteDataReader = oCommand.ExecuteReader()
                While oReader.Read()
                    Dim oRow As DataRow = dtResult.NewRow()
                    For i As Integer = 0 To columns.Length - 1
                        oRow(i) = Convert.ChangeType(oReader.GetValue(i), types(i), Globalization.CultureInfo.InvariantCulture)
                    Next
                    dtResult.Rows.Add(oRow)
                End While
            End Using
            Return dtResult
        End Function

#End Region

#Region " Galleries and presentations "

        ''' <summary>A folder path as the catalogue keeps it: full, without a closing separator.</summary>
        Friend Shared Function FolderKey(ByVal folder As String) As String
            Dim sFolder As String = folder
            If Path.DirectorySeparatorChar = "/"c Then sFolder = sFolder.Replace("\"c, "/"c)
            sFolder = Path.GetFullPath(sFolder)
            If sFolder.Length > 1 Then sFolder = sFolder.TrimEnd(Path.DirectorySeparatorChar)
            Return sFolder
        End Function

        ''' <summary>Id of the gallery of that folder, registered when it is new.</summary>
        Friend Function GalleryId(ByVal folder As String) As Integer
            Dim sFolder As String = FolderKey(folder)
            Dim oId As Object = Scalar("SELECT GalleryFolderNId FROM Gallery WHERE GalleryFolder = @p0", sFolder)
            If oId Is Nothing Then
                Execute("INSERT INTO Gallery (GalleryFolder, LastUsed) VALUES (@p0, 0)", sFolder)
                oId = Scalar("SELECT last_insert_rowid()")
            End If
            Return Convert.ToInt32(oId)
        End Function

        ''' <summary>The catalogue's folder and name of an item: a workbook by its name, a book or video by its path.</summary>
        Friend Shared Sub ItemKey(ByVal itemPath As String, ByVal itemType As String, ByRef folder As String, ByRef name As String)
            Dim sPath As String = itemPath
            If Path.DirectorySeparatorChar = "/"c Then sPath = sPath.Replace("\"c, "/"c)
            sPath = FolderKey(sPath)
            folder = Path.GetDirectoryName(sPath)
            If itemType = TYPE_BOOK OrElse itemType = TYPE_VIDEO Then
                name = sPath
            Else
                name = Path.GetFileNameWithoutExtension(sPath)
            End If
        End Sub

        ''' <summary>Id of the catalogued item; 0 when it is not catalogued.</summary>
        Friend Function PresentationId(ByVal itemPath As String, ByVal itemType As String) As Integer
            Dim sFolder As String = String.Empty, sName As String = String.Empty
            ItemKey(itemPath, itemType, sFolder, sName)
            Dim sTypeTest As String = If(itemType = TYPE_BOOK OrElse itemType = TYPE_VIDEO, "p.Pres_Type = @p2", "p.Pres_Type NOT IN ('b', 'v')")
            Dim oId As Object = Scalar("SELECT p.Pres_NId FROM Presentation p INNER JOIN Gallery g ON g.GalleryFolderNId = p.GalleryFolderNId WHERE g.GalleryFolder = @p0 AND p.Pres_Name = @p1 AND " & sTypeTest, sFolder, sName, itemType)
            If oId Is Nothing Then Return 0
            Return Convert.ToInt32(oId)
        End Function

        ''' <summary>
        ''' Catalogues an item with its indexed text (or indexes it again when it is catalogued
        ''' already) and returns its id. Keywords Nothing keeps the keywords it has.
        ''' </summary>
        Friend Function AddPresentation(ByVal itemPath As String, ByVal itemType As String, ByVal text As String, ByVal keywords As String) As Integer
            Dim sFolder As String = String.Empty, sName As String = String.Empty
            ItemKey(itemPath, itemType, sFolder, sName)
            Dim iGallery As Integer = GalleryId(sFolder)
            Dim iId As Integer = PresentationId(itemPath, itemType)
            If iId = 0 Then
                Execute("INSERT INTO Presentation (GalleryFolderNId, Pres_Name, Pres_Type, Pres_Text, UserKeywords) VALUES (@p0, @p1, @p2, @p3, @p4)", iGallery, sName, itemType, text, If(keywords, String.Empty))
                iId = Convert.ToInt32(Scalar("SELECT last_insert_rowid()"))
            Else
                Execute("UPDATE Presentation SET Pres_Type = @p0, Pres_Text = @p1 WHERE Pres_NId = @p2", itemType, text, iId)
                If keywords IsNot Nothing Then Execute("UPDATE Presentation SET UserKeywords = @p0 WHERE Pres_NId = @p1", keywords, iId)
            End If
            IndexWords(iId, text, False)
            If keywords IsNot Nothing Then IndexWords(iId, keywords, True)
            Return iId
        End Function

        Friend Sub DeletePresentation(ByVal presentationId As Integer)
            Execute("DELETE FROM PresentationWord WHERE Pres_NId = @p0", presentationId)
            Execute("DELETE FROM Presentation WHERE Pres_NId = @p0", presentationId)
        End Sub

        Friend Function GetKeywords(ByVal presentationId As Integer) As String
            Return If(CStr(Scalar("SELECT UserKeywords FROM Presentation WHERE Pres_NId = @p0", presentationId)), String.Empty)
        End Function

        Friend Sub SetKeywords(ByVal presentationId As Integer, ByVal keywords As String)
            Execute("UPDATE Presentation SET UserKeywords = @p0 WHERE Pres_NId = @p1", If(keywords, String.Empty), presentationId)
            IndexWords(presentationId, If(keywords, String.Empty), True)
        End Sub

        ''' <summary>Replaces the indexed words of one kind (text or keywords) of a presentation.</summary>
        Private Sub IndexWords(ByVal presentationId As Integer, ByVal text As String, ByVal isKeyword As Boolean)
            Execute("DELETE FROM PresentationWord WHERE Pres_NId = @p0 AND IsKeyword = @p1", presentationId, If(isKeyword, 1, 0))
            Using oTransaction As SqliteTransaction = moConnection.BeginTransaction()
                For Each sWord As String In Words(text)
                    Execute("INSERT INTO PresentationWord (Pres_NId, Word, IsKeyword) VALUES (@p0, @p1, @p2)", presentationId, sWord, If(isKeyword, 1, 0))
                Next
                oTransaction.Commit()
            End Using
        End Sub

        ''' <summary>The distinct words of a text, in lower case.</summary>
        Friend Shared Function Words(ByVal text As String) As List(Of String)
            Dim oWords As New List(Of String)
            For Each oMatch As Match In Regex.Matches(If(text, String.Empty).ToLowerInvariant(), "[\p{L}\p{N}]+")
                If Not oWords.Contains(oMatch.Value) Then oWords.Add(oMatch.Value)
            Next
            Return oWords
        End Function

#End Region

    End Class

End Namespace
