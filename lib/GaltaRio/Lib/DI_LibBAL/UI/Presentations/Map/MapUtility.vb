Imports System.IO
Imports System.Runtime.Serialization
Imports System.Runtime.Serialization.Formatters.Binary

Namespace GaltaRio.Lib.DI_LibBAL.UI.Presentations.Map

    Friend Module MapUtility

        ''' <summary>Types that appear behind Object in the saved map state (Hashtable and dictionary values, fonts).</summary>
        Private ReadOnly moKnownTypes As Type() = { _
            GetType(Themes), GetType(Theme), GetType(Legends), GetType(Legend), GetType(AreaInfo), _
            GetType(Layers), GetType(Layer), GetType(Shape), GetType(Insets), GetType(Inset), _
            GetType(List(Of CustomFeature)), GetType(CustomFeature), GetType(FeatureInfo), GetType(CustomLabel), _
            GetType(CustomLabelSetting), GetType(LabelEffectSetting), GetType(Table.Orientation), _
            GetType(Color), GetType(RectangleF), GetType(PointF), GetType(Font), GetType(FontStyle), GetType(GraphicsUnit), GetType(Bitmap)}

        ''' <summary>The XML serializer of the map's own objects (Serializable classes with Hashtables, fonts and colours).</summary>
        Friend Function CreateSerializer(ByVal rootType As Type) As DataContractSerializer
            Return New DataContractSerializer(rootType, moKnownTypes)
        End Function

        ''' <summary>A copy of a serializable object graph that shares nothing with the original.</summary>
        Friend Function DeepClone(Of T)(ByVal value As T) As T
            Using oStream As New MemoryStream()
                Dim oFormatter As New BinaryFormatter()
                oFormatter.Serialize(oStream, value)
                oStream.Position = 0
                Return CType(oFormatter.Deserialize(oStream), T)
            End Using
        End Function

    End Module

End Namespace
