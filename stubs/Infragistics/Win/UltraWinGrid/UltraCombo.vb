' Stand-in for the Infragistics UltraCombo: a drop-down list bound to a DataTable whose list shows
' the visible columns of each row side by side. Value is the ValueMember column of the chosen row.
Imports System.ComponentModel

Namespace Infragistics.Win.UltraWinGrid

    Public Class UltraCombo
        Inherits ComboBox
        Implements ISupportInitialize

        Private Const COLUMN_PADDING As Integer = 4

        Private ReadOnly moLayout As UltraGridLayout

        Public Sub New()
            moLayout = New UltraGridLayout(Nothing, AddressOf SetDropDownWidth)
            MyBase.DropDownStyle = ComboBoxStyle.DropDownList
            DrawMode = DrawMode.OwnerDrawFixed
        End Sub

        Public ReadOnly Property DisplayLayout() As UltraGridLayout
            Get
                Return moLayout
            End Get
        End Property

        ''' <summary>Held only; a drop-down list takes no typed text.</summary>
        Public Property CharacterCasing() As CharacterCasing

        Public Shadows Property DropDownStyle() As UltraComboStyle
            Get
                Return If(MyBase.DropDownStyle = ComboBoxStyle.DropDownList, UltraComboStyle.DropDownList, UltraComboStyle.Default)
            End Get
            Set(ByVal value As UltraComboStyle)
                MyBase.DropDownStyle = If(value = UltraComboStyle.DropDownList, ComboBoxStyle.DropDownList, ComboBoxStyle.DropDown)
            End Set
        End Property

        ''' <summary>The list shows at most 100 rows at once, as a combo box allows.</summary>
        Public Shadows Property MaxDropDownItems() As Integer
            Get
                Return MyBase.MaxDropDownItems
            End Get
            Set(ByVal value As Integer)
                MyBase.MaxDropDownItems = Math.Max(1, Math.Min(100, value))
            End Set
        End Property

        Public Shadows Property DataSource() As Object
            Get
                Return MyBase.DataSource
            End Get
            Set(ByVal value As Object)
                Dim table As DataTable = TryCast(value, DataTable)
                If table Is Nothing AndAlso TypeOf value Is DataView Then table = CType(value, DataView).Table
                moLayout.Bands(0).Bind(table)
                MyBase.DataSource = value
            End Set
        End Property

        Public ReadOnly Property Rows() As RowsCollection
            Get
                ' Each read wraps the items in new row objects, and SelectedRow does the same, so
                ' two reads never give the same row object. The library's combo keeps one object
                ' for each row.
                Return New RowsCollection(moLayout.Bands(0), Items.Cast(Of DataRowView)().Select(Function(r) New UltraGridRow(Nothing, moLayout.Bands(0), r.Row)).ToList())
            End Get
        End Property

        ''' <summary>The chosen row, or Nothing.</summary>
        Public ReadOnly Property SelectedRow() As UltraGridRow
            Get
                Dim item As DataRowView = TryCast(SelectedItem, DataRowView)
                If item Is Nothing Then Return Nothing
                Return New UltraGridRow(Nothing, moLayout.Bands(0), item.Row)
            End Get
        End Property

        ''' <summary>The ValueMember value of the chosen row; setting it chooses the row holding it.</summary>
        Public Property Value() As Object
            Get
                Dim item As DataRowView = TryCast(SelectedItem, DataRowView)
                If item Is Nothing OrElse String.IsNullOrEmpty(ValueMember) Then Return Nothing
                Return item(ValueMember)
            End Get
            Set(ByVal value As Object)
                For i As Integer = 0 To Items.Count - 1
                    Dim item As DataRowView = TryCast(Items(i), DataRowView)
                    If item IsNot Nothing AndAlso Convert.ToString(item(ValueMember)) = Convert.ToString(value) Then
                        SelectedIndex = i
                        Return
                    End If
                Next
                SelectedIndex = -1
            End Set
        End Property

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub

        Private Function VisibleColumns() As IEnumerable(Of UltraGridColumn)
            Return moLayout.Bands(0).Columns.Positions.Where(Function(c) Not c.Hidden)
        End Function

        ''' <summary>The list is as wide as its visible columns.</summary>
        Private Sub SetDropDownWidth()
            DropDownWidth = Math.Max(Width, VisibleColumns().Sum(Function(c) c.Width + COLUMN_PADDING) + SystemInformation.VerticalScrollBarWidth)
        End Sub

        ''' <summary>
        ''' The visible columns are drawn side by side with no header row, while the library's combo
        ''' drops down a grid with column headers.
        ''' </summary>
        Protected Overrides Sub OnDrawItem(ByVal e As DrawItemEventArgs)
            e.DrawBackground()
            If e.Index >= 0 Then
                Dim item As DataRowView = TryCast(Items(e.Index), DataRowView)
                Using brush As New SolidBrush(e.ForeColor)
                    If item Is Nothing OrElse (e.State And DrawItemState.ComboBoxEdit) <> 0 Then
                        e.Graphics.DrawString(GetItemText(Items(e.Index)), e.Font, brush, e.Bounds.Left, e.Bounds.Top)
                    Else
                        Dim x As Integer = e.Bounds.Left
                        For Each column As UltraGridColumn In VisibleColumns()
                            Dim bounds As New RectangleF(x, e.Bounds.Top, column.Width, e.Bounds.Height)
                            e.Graphics.DrawString(column.FormatValue(item(column.Key)), e.Font, brush, bounds)
                            x += column.Width + COLUMN_PADDING
                        Next
                    End If
                End Using
            End If
            e.DrawFocusRectangle()
            MyBase.OnDrawItem(e)
        End Sub

    End Class

End Namespace
