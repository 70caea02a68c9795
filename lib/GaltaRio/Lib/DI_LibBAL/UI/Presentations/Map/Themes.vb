Namespace GaltaRio.Lib.DI_LibBAL.UI.Presentations.Map

    ''' <summary>The themes of a map, drawn in list order.</summary>
    <Serializable()> _
    Public Class Themes
        Inherits List(Of Theme)

        ''' <summary>The theme of that ID; Nothing when there is none.</summary>
        Default Public Overloads ReadOnly Property Item(ByVal id As String) As Theme
            Get
                Dim iIndex As Integer = ItemIndex(id)
                If iIndex = -1 Then Return Nothing
                Return Me(iIndex)
            End Get
        End Property

        Public Function ItemIndex(ByVal id As String) As Integer
            Return Me.FindIndex(Function(oTheme) oTheme.ID = id)
        End Function

        Public Overloads Sub Remove(ByVal index As Integer)
            Me.RemoveAt(index)
        End Sub

        ''' <summary>Moves the theme at fromIndex so that it ends at toIndex.</summary>
        Public Sub Move(ByVal fromIndex As Integer, ByVal toIndex As Integer)
            Dim oTheme As Theme = Me(fromIndex)
            Me.RemoveAt(fromIndex)
            Me.Insert(toIndex, oTheme)
        End Sub

        ''' <summary>The theme the map shows: the first visible one; Nothing when none is visible.</summary>
        Public Function GetActiveTheme() As Theme
            Return Me.Find(Function(oTheme) oTheme.Visible)
        End Function

    End Class

End Namespace
