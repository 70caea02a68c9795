' Stand-in for the event arguments of the Infragistics grid events the program handles.
Namespace Infragistics.Win.UltraWinGrid

    ''' <summary>
    ''' Empty here, while the library's InitializeLayoutEventArgs carries the Layout being
    ''' initialized.
    ''' </summary>
    Public Class InitializeLayoutEventArgs
        Inherits EventArgs
    End Class

    Public Class InitializeRowEventArgs
        Inherits EventArgs

        Private ReadOnly moRow As UltraGridRow

        Friend Sub New(ByVal row As UltraGridRow)
            moRow = row
        End Sub

        Public ReadOnly Property Row() As UltraGridRow
            Get
                Return moRow
            End Get
        End Property

    End Class

    Public Class InitializeGroupByRowEventArgs
        Inherits EventArgs

        Private ReadOnly moRow As UltraGridGroupByRow

        Friend Sub New(ByVal row As UltraGridGroupByRow)
            moRow = row
        End Sub

        Public ReadOnly Property Row() As UltraGridGroupByRow
            Get
                Return moRow
            End Get
        End Property

    End Class

    ''' <summary>
    ''' Empty here, while the library's BandEventArgs carries the Band whose sort changed.
    ''' </summary>
    Public Class BandEventArgs
        Inherits EventArgs
    End Class

    Public Class AfterRowFilterChangedEventArgs
        Inherits EventArgs

        Private ReadOnly moFilter As ColumnFilter

        Friend Sub New(ByVal filter As ColumnFilter)
            moFilter = filter
        End Sub

        Public ReadOnly Property NewColumnFilter() As ColumnFilter
            Get
                Return moFilter
            End Get
        End Property

    End Class

    Public Class CancelableCellEventArgs
        Inherits System.ComponentModel.CancelEventArgs

        Private ReadOnly moCell As UltraGridCell

        Friend Sub New(ByVal cell As UltraGridCell)
            moCell = cell
        End Sub

        Public ReadOnly Property Cell() As UltraGridCell
            Get
                Return moCell
            End Get
        End Property

    End Class

    Public Class BeforeCellUpdateEventArgs
        Inherits System.ComponentModel.CancelEventArgs

        Private ReadOnly moCell As UltraGridCell
        Private ReadOnly moNewValue As Object

        Friend Sub New(ByVal cell As UltraGridCell, ByVal newValue As Object)
            moCell = cell
            moNewValue = newValue
        End Sub

        Public ReadOnly Property Cell() As UltraGridCell
            Get
                Return moCell
            End Get
        End Property

        Public ReadOnly Property NewValue() As Object
            Get
                Return moNewValue
            End Get
        End Property

    End Class

    Public Class CellDataErrorEventArgs
        Inherits EventArgs

        ''' <summary>True puts the cell's old value back; False keeps the cell in edit mode.</summary>
        Public Property RestoreOriginalValue() As Boolean = True

        ''' <summary>True shows the conversion error to the user.</summary>
        Public Property RaiseErrorEvent() As Boolean = True

    End Class

End Namespace
