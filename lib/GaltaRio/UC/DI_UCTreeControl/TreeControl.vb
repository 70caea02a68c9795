Imports GaltaRio.Lib.DI_LibBAL.Controls
Imports GaltaRio.Lib.DI_LibBAL.UI.UserPreference
Imports GaltaRio.Lib.DI_LibDAL.Connection
Imports GaltaRio.Lib.DI_LibDAL.Queries

Namespace GaltaRio.UC.DI_UCTreeControl

    ''' <summary>
    ''' A tree of database elements (classifications, areas, indicators) with check boxes; its
    ''' nodes carry NodeInfo tags.
    ''' </summary>
    Public Class TreeControl
        Inherits UserControl

        Public Property TreeType As TreeType = TreeType.IUS
        Public Property DBConnection As DIConnection
        Public Property DBQueries As DIQueries
        Public Property GlobalColor As Color = Color.Black
        Public Property IndicatorClassificationType As ICType = ICType.Sector
        Public Property ICMaxTreeLevel As Integer
        Public Property AreaLevel As Integer
        Public Property AreaTreeSortingType As TreeSelectionBAL.AreaTreeSortType
        Public Property AreaTreeDisplay As TreeDisplayType = TreeDisplayType.All
        Public Property DIUserPreference As UserPreference
        Public Property EnableContextMenu As Boolean
        Public Property IsAutoFill As Boolean

        Private ReadOnly tvTree As New TreeView

        Public Sub New()
            tvTree.Dock = DockStyle.Fill
            tvTree.HideSelection = False
            Me.Controls.Add(tvTree)
        End Sub

        Public Property DisplayCheckboxes() As Boolean
            Get
                Return tvTree.CheckBoxes
            End Get
            Set(ByVal value As Boolean)
                tvTree.CheckBoxes = value
            End Set
        End Property

        ''' <summary>Builds the top level of the tree from the database.</summary>
        Public Sub LoadTree()
            ' Reading the element hierarchies belongs to the selection jobs (B, C-J2).
            Throw New NotImplementedException()
        End Sub

        ''' <summary>Loads every level below the top one.</summary>
        Public Sub LoadAllNodes()
            Throw New NotImplementedException()
        End Sub

        ''' <summary>Checks the nodes whose NIds are given.</summary>
        Public Sub CheckedTreeNodes(ByVal nids As List(Of String))
            For Each oNode As TreeNode In AllNodes(tvTree.Nodes)
                Dim oInfo As NodeInfo = TryCast(oNode.Tag, NodeInfo)
                If oInfo IsNot Nothing AndAlso nids.Contains(oInfo.NId.ToString()) Then oNode.Checked = True
            Next
        End Sub

        Public Sub CheckedAllNodes()
            For Each oNode As TreeNode In AllNodes(tvTree.Nodes)
                oNode.Checked = True
            Next
        End Sub

        Public Sub UncheckedAllNodes()
            For Each oNode As TreeNode In AllNodes(tvTree.Nodes)
                oNode.Checked = False
            Next
        End Sub

        ''' <summary>The checked nodes.</summary>
        Public Function SelectedNodesInfo() As List(Of NodeInfo)
            Dim oResult As New List(Of NodeInfo)
            For Each oNode As TreeNode In AllNodes(tvTree.Nodes)
                Dim oInfo As NodeInfo = TryCast(oNode.Tag, NodeInfo)
                If oNode.Checked AndAlso oInfo IsNot Nothing Then oResult.Add(oInfo)
            Next
            Return oResult
        End Function

        Private Shared Function AllNodes(ByVal nodes As TreeNodeCollection) As List(Of TreeNode)
            Dim oResult As New List(Of TreeNode)
            For Each oNode As TreeNode In nodes
                oResult.Add(oNode)
                oResult.AddRange(AllNodes(oNode.Nodes))
            Next
            Return oResult
        End Function

    End Class

End Namespace
