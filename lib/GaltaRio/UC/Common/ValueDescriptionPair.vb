Namespace GaltaRio.UC.Common

    ''' <summary>A list item that shows a text and carries a value.</summary>
    Public Class ValueDescriptionPair

        Private msDescription As String
        Private moItemData As Object

        Public Sub New(ByVal description As String, ByVal itemData As Object)
            msDescription = description
            moItemData = itemData
        End Sub

        Public ReadOnly Property ItemData() As Object
            Get
                Return moItemData
            End Get
        End Property

        ''' <summary>
        ''' List controls with no DisplayMember show each item through ToString, so the user sees
        ''' the description, while ItemData returns the very object given to the constructor.
        ''' </summary>
        Public Overrides Function ToString() As String
            Return msDescription
        End Function

    End Class

End Namespace
