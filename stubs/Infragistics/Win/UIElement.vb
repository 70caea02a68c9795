' Stand-in for the Infragistics.Win UIElement: a place on the grid stand-in, found from a point,
' that tells which column lies there.
Imports Infragistics.Win.UltraWinGrid

Namespace Infragistics.Win

    Public Class UIElement

        Private ReadOnly moGrid As UltraGrid
        Private ReadOnly moColumn As UltraGridColumn

        Friend Sub New(ByVal grid As UltraGrid, ByVal column As UltraGridColumn)
            moGrid = grid
            moColumn = column
        End Sub

        ''' <summary>The element under a point given in the grid's client coordinates.</summary>
        Public Function ElementFromPoint(ByVal point As Point) As UIElement
            Return moGrid.HitTestElement(point)
        End Function

        Public Function GetContext(ByVal type As Type) As Object
            If type Is GetType(UltraGridColumn) Then Return moColumn
            Return Nothing
        End Function

    End Class

End Namespace
