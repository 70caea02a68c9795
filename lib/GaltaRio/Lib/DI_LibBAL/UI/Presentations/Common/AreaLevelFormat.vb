Namespace GaltaRio.Lib.DI_LibBAL.UI.Presentations.Common

    ''' <summary>Format of the table rows of one area level (key: the level, e.g. "1").</summary>
    Public Class AreaLevelFormat

        Public Sub New()
        End Sub

        Public Sub New(ByVal levelName As String, ByVal fontSetting As FontSetting)
            Me.LevelName = levelName
            Me.FontSetting = fontSetting
        End Sub

        Public Property LevelName As String
        Public Property FontSetting As FontSetting = New FontSetting()

        ''' <summary>Whether the data values of this level are shown.</summary>
        Public Property ShowDataValues As Boolean = True

        ''' <summary>Same flag as ShowDataValues.</summary>
        <System.Xml.Serialization.XmlIgnore()>
        Public Property Show As Boolean
            Get
                Return ShowDataValues
            End Get
            Set(ByVal value As Boolean)
                ShowDataValues = value
            End Set
        End Property

    End Class

    ''' <summary>Area level formats keyed by level name; the key lookup gives Nothing for a missing level.</summary>
    Public Class AreaLevelFormats
        Implements IEnumerable(Of AreaLevelFormat)

        Private ReadOnly moItems As New List(Of AreaLevelFormat)

        Public ReadOnly Property Count As Integer
            Get
                Return moItems.Count
            End Get
        End Property

        Default Public ReadOnly Property Item(ByVal levelName As String) As AreaLevelFormat
            Get
                Return moItems.Find(Function(f) String.Equals(f.LevelName, levelName, StringComparison.OrdinalIgnoreCase))
            End Get
        End Property

        Default Public ReadOnly Property Item(ByVal index As Integer) As AreaLevelFormat
            Get
                If index < 0 OrElse index >= moItems.Count Then Return Nothing
                Return moItems(index)
            End Get
        End Property

        Public Function Contains(ByVal levelName As String) As Boolean
            Return Item(levelName) IsNot Nothing
        End Function

        ''' <summary>Adds the format; one already stored for the same level is replaced.</summary>
        Public Sub Add(ByVal format As AreaLevelFormat)
            Dim iIndex As Integer = moItems.FindIndex(Function(f) String.Equals(f.LevelName, format.LevelName, StringComparison.OrdinalIgnoreCase))
            If iIndex >= 0 Then
                moItems(iIndex) = format
            Else
                moItems.Add(format)
            End If
        End Sub

        Public Function GetEnumerator() As IEnumerator(Of AreaLevelFormat) Implements IEnumerable(Of AreaLevelFormat).GetEnumerator
            Return moItems.GetEnumerator()
        End Function

        Private Function GetEnumerator1() As IEnumerator Implements IEnumerable.GetEnumerator
            Return moItems.GetEnumerator()
        End Function

    End Class

End Namespace
