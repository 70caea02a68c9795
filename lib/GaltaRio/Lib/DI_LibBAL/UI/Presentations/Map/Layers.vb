Namespace GaltaRio.Lib.DI_LibBAL.UI.Presentations.Map

    ''' <summary>The layers of a map, drawn in list order: index 0 first ("top" of this list), the last one over the others.</summary>
    <Serializable()> _
    Public Class Layers
        Inherits List(Of Layer)

        ''' <summary>The layer of that ID; Nothing when there is none.</summary>
        Default Public Overloads ReadOnly Property Item(ByVal id As String) As Layer
            Get
                Dim iIndex As Integer = LayerIndex(id)
                If iIndex = -1 Then Return Nothing
                Return Me(iIndex)
            End Get
        End Property

        Public Function LayerIndex(ByVal id As String) As Integer
            Return Me.FindIndex(Function(oLayer) String.Compare(oLayer.ID, id, True) = 0)
        End Function

        Public Sub MoveToTop(ByVal index As Integer)
            MoveTo(index, 0)
        End Sub

        Public Sub MoveUp(ByVal index As Integer)
            MoveTo(index, index - 1)
        End Sub

        Public Sub MoveDown(ByVal index As Integer)
            MoveTo(index, index + 1)
        End Sub

        Public Sub MoveToBottom(ByVal index As Integer)
            MoveTo(index, Me.Count - 1)
        End Sub

        Private Sub MoveTo(ByVal index As Integer, ByVal newIndex As Integer)
            If index < 0 OrElse index >= Me.Count OrElse newIndex < 0 OrElse newIndex >= Me.Count Then Exit Sub
            Dim oLayer As Layer = Me(index)
            Me.RemoveAt(index)
            Me.Insert(newIndex, oLayer)
        End Sub

        ''' <summary>Reads the shapefile &lt;folder&gt;\&lt;name&gt;.shp extracted from the database and adds it
        ''' as a layer with that ID; Nothing when it cannot be read.</summary>
        Public Function AddSpatialLayer(ByVal folder As String, ByVal name As String) As Layer
            Return AddShapeFile(folder, name)
        End Function

        ''' <summary>Reads the shapefile &lt;folder&gt;\&lt;name&gt;.shp and adds it as a layer with that ID;
        ''' Nothing when it cannot be read.</summary>
        Public Function AddShapeFile(ByVal folder As String, ByVal name As String) As Layer
            Dim oLayer As Layer
            Try
                oLayer = ShapeFileReader.ReadShapefile(folder, name)
            Catch ex As Exception
                Return Nothing
            End Try
            Me.Add(oLayer)
            Return oLayer
        End Function

        Public Function Clone() As Layers
            Return MapUtility.DeepClone(Me)
        End Function

    End Class

End Namespace
