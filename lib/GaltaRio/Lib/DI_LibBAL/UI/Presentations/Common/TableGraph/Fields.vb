Namespace GaltaRio.Lib.DI_LibBAL.UI.Presentations.Common.TableGraph

    ''' <summary>
    ''' The fields of a table or graph: All of them, and the Available, Rows and Columns axes (a
    ''' field stands in one of these three only), plus the Sort order.
    ''' </summary>
    Public Class Fields

        ''' <summary>Raised when the row fields change, so the sort candidates are to be shown again.</summary>
        Public Event ChangeSortEvent()

        ''' <summary>Raised when the column fields change.</summary>
        Friend Event ChangeColumnsEvent()

        Public Sub New()
            All = New FieldCollection(Me, FieldCollection.AxisKind.All)
            Available = New FieldCollection(Me, FieldCollection.AxisKind.Axis)
            Rows = New FieldCollection(Me, FieldCollection.AxisKind.Axis)
            Columns = New FieldCollection(Me, FieldCollection.AxisKind.Axis)
            Sort = New FieldCollection(Me, FieldCollection.AxisKind.Sort)
        End Sub

        Public ReadOnly Property All As FieldCollection
        Public ReadOnly Property Available As FieldCollection
        Public ReadOnly Property Rows As FieldCollection
        Public ReadOnly Property Columns As FieldCollection
        Public ReadOnly Property Sort As FieldCollection

        ''' <summary>A field added to one axis leaves the other two; one that leaves the rows leaves the sort order too.</summary>
        Friend Sub OnFieldAdded(ByVal target As FieldCollection, ByVal field As Field)
            If target.Kind <> FieldCollection.AxisKind.Axis Then Exit Sub
            If target IsNot Rows AndAlso Rows(field.FieldID) IsNot Nothing Then Sort.RemoveSilently(field.FieldID)
            For Each oAxis As FieldCollection In New FieldCollection() {Available, Rows, Columns}
                If oAxis IsNot target Then oAxis.RemoveSilently(field.FieldID)
            Next
        End Sub

        Friend Sub OnChanged(ByVal changed As FieldCollection)
            If changed Is Rows OrElse changed Is Available Then RaiseEvent ChangeSortEvent()
            If changed Is Columns OrElse changed Is Available Then RaiseEvent ChangeColumnsEvent()
        End Sub

    End Class

    ''' <summary>
    ''' An ordered list of fields, looked up by position or by FieldID (case-insensitive); a missing
    ''' position or id gives Nothing.
    ''' </summary>
    Public Class FieldCollection
        Implements IEnumerable(Of Field)

        Friend Enum AxisKind
            All
            Axis
            Sort
        End Enum

        Private ReadOnly moItems As New List(Of Field)
        Private ReadOnly moOwner As Fields
        Friend ReadOnly Kind As AxisKind

        Public Sub New()
        End Sub

        Friend Sub New(ByVal owner As Fields, ByVal kind As AxisKind)
            moOwner = owner
            Me.Kind = kind
        End Sub

#Region "Lookup"

        Public ReadOnly Property Count As Integer
            Get
                Return moItems.Count
            End Get
        End Property

        Default Public ReadOnly Property Item(ByVal index As Integer) As Field
            Get
                If index < 0 OrElse index >= moItems.Count Then Return Nothing
                Return moItems(index)
            End Get
        End Property

        Default Public ReadOnly Property Item(ByVal fieldID As String) As Field
            Get
                Dim iIndex As Integer = IndexOf(fieldID)
                If iIndex < 0 Then Return Nothing
                Return moItems(iIndex)
            End Get
        End Property

        Private Function IndexOf(ByVal fieldID As String) As Integer
            Return moItems.FindIndex(Function(f) String.Equals(f.FieldID, fieldID, StringComparison.OrdinalIgnoreCase))
        End Function

#End Region

#Region "Changes"

        ''' <summary>Appends the field (once); on an axis it leaves the other axes.</summary>
        Public Sub Add(ByVal field As Field)
            If field Is Nothing OrElse IndexOf(field.FieldID) >= 0 Then Exit Sub
            If moOwner IsNot Nothing Then moOwner.OnFieldAdded(Me, field)
            moItems.Add(field)
            Changed()
        End Sub

        Public Sub Remove(ByVal field As Field)
            If field IsNot Nothing AndAlso RemoveSilently(field.FieldID) Then Changed()
        End Sub

        Public Sub RemoveAt(ByVal index As Integer)
            moItems.RemoveAt(index)
            Changed()
        End Sub

        Public Sub RemoveRange(ByVal index As Integer, ByVal count As Integer)
            moItems.RemoveRange(index, count)
            Changed()
        End Sub

        Public Sub Clear()
            moItems.Clear()
            Changed()
        End Sub

        ''' <summary>Moves the field one place up; the index is used when the field is not found by id.</summary>
        Public Sub MoveUp(ByVal index As Integer, ByVal field As Field)
            Move(FindIndex(index, field), -1)
        End Sub

        Public Sub MoveDown(ByVal index As Integer, ByVal field As Field)
            Move(FindIndex(index, field), 1)
        End Sub

        Public Sub MoveToTop(ByVal field As Field)
            Dim iIndex As Integer = FindIndex(-1, field)
            If iIndex > 0 Then Move(iIndex, -iIndex)
        End Sub

        Private Function FindIndex(ByVal index As Integer, ByVal field As Field) As Integer
            If field IsNot Nothing AndAlso IndexOf(field.FieldID) >= 0 Then Return IndexOf(field.FieldID)
            Return index
        End Function

        Private Sub Move(ByVal index As Integer, ByVal offset As Integer)
            Dim iTarget As Integer = index + offset
            If index < 0 OrElse index >= moItems.Count OrElse iTarget < 0 OrElse iTarget >= moItems.Count Then Exit Sub
            Dim oField As Field = moItems(index)
            moItems.RemoveAt(index)
            moItems.Insert(iTarget, oField)
            Changed()
        End Sub

        Friend Function RemoveSilently(ByVal fieldID As String) As Boolean
            Dim iIndex As Integer = IndexOf(fieldID)
            If iIndex < 0 Then Return False
            moItems.RemoveAt(iIndex)
            If moOwner IsNot Nothing Then moOwner.OnChanged(Me)
            Return True
        End Function

        Private Sub Changed()
            If moOwner IsNot Nothing Then moOwner.OnChanged(Me)
        End Sub

#End Region

        Public Function GetEnumerator() As IEnumerator(Of Field) Implements IEnumerable(Of Field).GetEnumerator
            Return moItems.GetEnumerator()
        End Function

        Private Function GetEnumerator1() As IEnumerator Implements IEnumerable.GetEnumerator
            Return moItems.GetEnumerator()
        End Function

    End Class

End Namespace
