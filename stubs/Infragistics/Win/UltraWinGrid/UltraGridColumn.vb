' Stand-in for the Infragistics UltraGridColumn and its column header: one column of the bound
' table as the grid stand-in shows it.
Namespace Infragistics.Win.UltraWinGrid

    Public Class UltraGridColumn

        Private ReadOnly moBand As UltraGridBand
        Private ReadOnly moDataColumn As DataColumn
        Private ReadOnly moBag As SettingBag
        Private ReadOnly moHeader As UltraGridColumnHeader
        Private meSortIndicator As SortIndicator = SortIndicator.None
        Private mbGroupBy As Boolean

        Friend Sub New(ByVal band As UltraGridBand, ByVal dataColumn As DataColumn)
            moBand = band
            moDataColumn = dataColumn
            moBag = New SettingBag(AddressOf band.Layout.OnChanged)
            moHeader = New UltraGridColumnHeader(Me, dataColumn.Caption)
        End Sub

        Friend ReadOnly Property Band() As UltraGridBand
            Get
                Return moBand
            End Get
        End Property

        Friend ReadOnly Property DataColumn() As DataColumn
            Get
                Return moDataColumn
            End Get
        End Property

        Friend Sub SetSort(ByVal indicator As SortIndicator, ByVal groupBy As Boolean)
            meSortIndicator = indicator
            mbGroupBy = groupBy
        End Sub

        Public ReadOnly Property Key() As String
            Get
                Return moDataColumn.ColumnName
            End Get
        End Property

        Public ReadOnly Property Index() As Integer
            Get
                Return moDataColumn.Ordinal
            End Get
        End Property

        Public ReadOnly Property DataType() As Type
            Get
                Return moDataColumn.DataType
            End Get
        End Property

        Public ReadOnly Property Header() As UltraGridColumnHeader
            Get
                Return moHeader
            End Get
        End Property

        Public ReadOnly Property IsGroupByColumn() As Boolean
            Get
                Return mbGroupBy
            End Get
        End Property

        ''' <summary>Disabled (or None) takes the column out of the sort and stops header-click sorting.</summary>
        Public Property SortIndicator() As SortIndicator
            Get
                Return meSortIndicator
            End Get
            Set(ByVal value As SortIndicator)
                If value = SortIndicator.None OrElse value = SortIndicator.Disabled Then
                    moBand.SortedColumns.Forget(Me)
                    mbGroupBy = False
                End If
                meSortIndicator = value
                moBand.Layout.OnChanged()
            End Set
        End Property

        Public Property Hidden() As Boolean
            Get
                Return moBag.GetValue("Hidden", False)
            End Get
            Set(ByVal value As Boolean)
                moBag.SetValue("Hidden", value)
            End Set
        End Property

        Public Property Width() As Integer
            Get
                Return moBag.GetValue("Width", 100)
            End Get
            Set(ByVal value As Integer)
                moBag.SetValue("Width", value)
            End Set
        End Property

        ''' <summary>Kept in step with the width the user drags on screen.</summary>
        Friend Sub SetWidthFromView(ByVal value As Integer)
            If value <> Width Then moBag.SetValue("Width", value)
        End Sub

        ''' <summary>A .NET format string for the cell text, e.g. "#.##".</summary>
        Public Property Format() As String
            Get
                Return moBag.GetValue(Of String)("Format", Nothing)
            End Get
            Set(ByVal value As String)
                moBag.SetValue("Format", value)
            End Set
        End Property

        Public Property CellActivation() As Activation
            Get
                Return moBag.GetValue("CellActivation", Activation.AllowEdit)
            End Get
            Set(ByVal value As Activation)
                moBag.SetValue("CellActivation", value)
            End Set
        End Property

        Public Property AllowRowFiltering() As DefaultableBoolean
            Get
                Return moBag.GetValue("AllowRowFiltering", DefaultableBoolean.Default)
            End Get
            Set(ByVal value As DefaultableBoolean)
                moBag.SetValue("AllowRowFiltering", value)
            End Set
        End Property

        Public Property CellAppearance() As Appearance
            Get
                Return moBag.GetAppearance("CellAppearance")
            End Get
            Set(ByVal value As Appearance)
                moBag.SetAppearance("CellAppearance", value)
            End Set
        End Property

        ''' <summary>The text shown for a value of this column.</summary>
        Friend Function FormatValue(ByVal value As Object) As String
            If value Is Nothing OrElse IsDBNull(value) Then Return String.Empty
            Dim formattable As IFormattable = TryCast(value, IFormattable)
            ' Formats with the current culture because this stub passes no format provider,
            ' whereas Infragistics also applies the column's FormatInfo when one is set.
            If formattable IsNot Nothing AndAlso Not String.IsNullOrEmpty(Format) Then Return formattable.ToString(Format, Nothing)
            Return value.ToString()
        End Function

    End Class

    Public Class UltraGridColumnHeader

        Private ReadOnly moColumn As UltraGridColumn
        Private ReadOnly moBag As SettingBag

        Friend Sub New(ByVal column As UltraGridColumn, ByVal caption As String)
            moColumn = column
            moBag = New SettingBag(AddressOf column.Band.Layout.OnChanged)
            moBag.SetValue("Caption", caption)
        End Sub

        Public ReadOnly Property Column() As UltraGridColumn
            Get
                Return moColumn
            End Get
        End Property

        Public Property Caption() As String
            Get
                Return moBag.GetValue("Caption", "")
            End Get
            Set(ByVal value As String)
                moBag.SetValue("Caption", value)
            End Set
        End Property

        Public Property Tag() As Object

        Public Property Appearance() As Appearance
            Get
                Return moBag.GetAppearance("Appearance")
            End Get
            Set(ByVal value As Appearance)
                moBag.SetAppearance("Appearance", value)
            End Set
        End Property

        ''' <summary>
        ''' The column's place among all the band's columns, hidden ones included. Setting it moves
        ''' the column there and shifts the others, so positions stay 0 to Count - 1.
        ''' </summary>
        Public Property VisiblePosition() As Integer
            Get
                Return moColumn.Band.Columns.Positions.IndexOf(moColumn)
            End Get
            Set(ByVal value As Integer)
                Dim positions As List(Of UltraGridColumn) = moColumn.Band.Columns.Positions
                positions.Remove(moColumn)
                positions.Insert(Math.Max(0, Math.Min(value, positions.Count)), moColumn)
                moColumn.Band.Layout.OnChanged()
            End Set
        End Property

    End Class

End Namespace
