Namespace GaltaRio.Lib.DI_LibBAL.UI.Presentations.Map

    <Serializable()> _
    Public Class Insets
        Inherits List(Of Inset)

        ''' <summary>Index of the inset shown in place of the main map; -1 shows the main map.</summary>
        Public Property SelIndex As Integer = -1

        ''' <summary>The inset of that name; Nothing when there is none.</summary>
        Default Public Overloads ReadOnly Property Item(ByVal name As String) As Inset
            Get
                Return Me.Find(Function(oInset) String.Compare(oInset.Name, name, True) = 0)
            End Get
        End Property

        ''' <summary>Removes an inset; the inset shown stays shown, and the main map comes back when the one shown is removed.</summary>
        Public Shadows Sub RemoveAt(ByVal index As Integer)
            MyBase.RemoveAt(index)
            If index = SelIndex Then
                SelIndex = -1
            ElseIf index < SelIndex Then
                SelIndex -= 1
            End If
        End Sub

    End Class

End Namespace
