Namespace GaltaRio.UC.DI_UCNameDescriptionControl

    ''' <summary>A list of named items with a description, grouped by category; ids are kept as text.</summary>
    Public Class NameDescriptionControl
        Inherits UserControl

        ''' <summary>An item was activated (clicked or double-clicked).</summary>
        Public Event ItemClicked(ByVal Id As String)

        ''' <summary>
        ''' The one list of the control, with one item per AddItem call. Each item's Tag holds the
        ''' item's id as text. WithEvents lets lvItems_ItemActivate handle its ItemActivate event.
        ''' </summary>
        Private WithEvents lvItems As New ListView
        Private ReadOnly colName As New ColumnHeader
        ''' <summary>
        ''' The header is kept as a field so that ShowDescriptionColumn can remove the same object
        ''' and add it back. It keeps its caption and its width of 400.
        ''' </summary>
        Private ReadOnly colDescription As New ColumnHeader

        ''' <summary>
        ''' Builds a details view with whole-row, single selection. HideSelection = False keeps the
        ''' chosen row highlighted after focus leaves the list.
        ''' </summary>
        Public Sub New()
            lvItems.Dock = DockStyle.Fill
            lvItems.View = View.Details
            lvItems.FullRowSelect = True
            lvItems.HideSelection = False
            lvItems.MultiSelect = False
            colName.Text = "Name"
            colName.Width = 250
            colDescription.Text = "Description"
            colDescription.Width = 400
            lvItems.Columns.Add(colName)
            lvItems.Columns.Add(colDescription)
            Me.Controls.Add(lvItems)
        End Sub

        ''' <summary>Id of the selected item, "" when nothing is selected.</summary>
        Public ReadOnly Property SelectedID() As String
            Get
                ' MultiSelect is False, so at most one item is selected and index 0 is that item.
                If lvItems.SelectedItems.Count = 0 Then Return String.Empty
                Return CStr(lvItems.SelectedItems(0).Tag)
            End Get
        End Property

        Public Property ShowDescriptionColumn() As Boolean
            Get
                Return lvItems.Columns.Contains(colDescription)
            End Get
            Set(ByVal value As Boolean)
                ' Add appends the column at the end. With only two columns, it comes back after
                ' Name.
                If value AndAlso Not lvItems.Columns.Contains(colDescription) Then
                    lvItems.Columns.Add(colDescription)
                ElseIf Not value AndAlso lvItems.Columns.Contains(colDescription) Then
                    lvItems.Columns.Remove(colDescription)
                End If
            End Set
        End Property

        Public Property NameColumnCaption() As String
            Get
                Return colName.Text
            End Get
            Set(ByVal value As String)
                colName.Text = value
            End Set
        End Property

        Public Property RTL() As Boolean
            Get
                ' The getter reads only RightToLeftLayout. The setter sets both RightToLeft and
                ' RightToLeftLayout together.
                Return lvItems.RightToLeftLayout
            End Get
            Set(ByVal value As Boolean)
                lvItems.RightToLeft = If(value, System.Windows.Forms.RightToLeft.Yes, System.Windows.Forms.RightToLeft.No)
                lvItems.RightToLeftLayout = value
            End Set
        End Property

        Public Sub Clear()
            lvItems.Items.Clear()
            ' Groups are cleared too, so categories from an earlier load do not stay behind as
            ' empty group headers.
            lvItems.Groups.Clear()
        End Sub

        Public Sub AddItem(ByVal id As Integer, ByVal category As String, ByVal name As String, ByVal description As String)
            Dim oItem As New ListViewItem(name)
            oItem.SubItems.Add(description)
            ' The id is stored as text, so SelectedID, SelectItem and ItemClicked all work with
            ' strings. For example, AddItem(42, ...) stores "42", and SelectItem("42") finds it.
            oItem.Tag = id.ToString()
            ' A Nothing or empty category leaves the item outside every group.
            If Not String.IsNullOrEmpty(category) Then
                Dim oGroup As ListViewGroup = Nothing
                ' The loop searches the groups by header text. If none matches, a group is made
                ' with the category as both key and header, so later items of that category join
                ' it.
                For Each oExisting As ListViewGroup In lvItems.Groups
                    If oExisting.Header = category Then oGroup = oExisting
                Next
                If oGroup Is Nothing Then oGroup = lvItems.Groups.Add(category, category)
                oItem.Group = oGroup
            End If
            lvItems.Items.Add(oItem)
        End Sub

        Public Sub SelectItem(ByVal id As String)
            ' Every item is set, so earlier selections are cleared. An id that matches no Tag
            ' leaves nothing selected.
            For Each oItem As ListViewItem In lvItems.Items
                oItem.Selected = (CStr(oItem.Tag) = id)
                If oItem.Selected Then oItem.EnsureVisible()
            Next
        End Sub

        Private Sub lvItems_ItemActivate(ByVal sender As Object, ByVal e As EventArgs) Handles lvItems.ItemActivate
            ' ItemActivate follows the list's Activation setting. The event passes the selected
            ' item's Tag, the same text that SelectedID returns.
            If lvItems.SelectedItems.Count > 0 Then RaiseEvent ItemClicked(CStr(lvItems.SelectedItems(0).Tag))
        End Sub

    End Class

End Namespace
