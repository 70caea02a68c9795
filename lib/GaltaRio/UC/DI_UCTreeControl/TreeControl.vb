Imports GaltaRio.Lib.DI_LibBAL.Controls
Imports GaltaRio.Lib.DI_LibBAL.UI.UserPreference
Imports GaltaRio.Lib.DI_LibDAL.Connection
Imports GaltaRio.Lib.DI_LibDAL.Queries
Imports GaltaRio.Lib.DI_LibDAL.UserSelection

Namespace GaltaRio.UC.DI_UCTreeControl

    ''' <summary>
    ''' A tree of database elements (classifications, areas, indicators) with check boxes; its
    ''' nodes carry NodeInfo tags.
    ''' </summary>
    Public Class TreeControl
        Inherits UserControl

        ''' <summary>Name prefix of the nodes that stand for a selectable element (indicator, IUS, area, source).</summary>
        Friend Const ELEMENT_NODE As String = "E"
        ''' <summary>Name prefix of the nodes that only group elements (classifications, publishers).</summary>
        Friend Const GROUP_NODE As String = "G"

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

        ''' <summary>Indicator trees list IUS (indicator, unit, subgroup) under the classifications instead of indicators.</summary>
        Friend Property ShowIUS As Boolean
        ''' <summary>When set, only the elements of these NIds (indicator NIds for indicator trees) are listed.</summary>
        Friend Property SearchNIds As List(Of String)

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

        Friend ReadOnly Property Tree() As TreeView
            Get
                Return tvTree
            End Get
        End Property

        ''' <summary>Builds the tree of the TreeType from the database, every level at once.</summary>
        Public Sub LoadTree()
            tvTree.BeginUpdate()
            Try
                tvTree.Nodes.Clear()
                Select Case TreeType
                    Case TreeType.Area, TreeType.CheckBox
                        LoadAreas()
                    Case TreeType.Source
                        AddRows(DBConnection.ExecuteDataTable(DBQueries.IndicatorClassification.GetIC(FilterFieldType.None, String.Empty, ICType.Source, FieldSelection.Minimum)), "IC_NId", "IC_Parent_NId", "IC_Name", True, 0)
                    Case Else
                        LoadClassifications()
                End Select
            Finally
                tvTree.EndUpdate()
            End Try
        End Sub

        ''' <summary>Shows every level below the top one (LoadTree reads them all).</summary>
        Public Sub LoadAllNodes()
            tvTree.ExpandAll()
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

        Friend Shared Function AllNodes(ByVal nodes As TreeNodeCollection) As List(Of TreeNode)
            Dim oResult As New List(Of TreeNode)
            For Each oNode As TreeNode In nodes
                oResult.Add(oNode)
                oResult.AddRange(AllNodes(oNode.Nodes))
            Next
            Return oResult
        End Function

#Region " Loading "

        ''' <summary>
        ''' Areas under their parents, ordered by ID or name; one level only as a flat list when
        ''' AreaLevel is set; only the user's areas for UserSelectedAreas.
        ''' </summary>
        Private Sub LoadAreas()
            Dim eOrder As Global.GaltaRio.Lib.DI_LibDAL.Queries.Area.Select.OrderBy = If(AreaTreeSortingType = TreeSelectionBAL.AreaTreeSortType.Sort_By_Name, Global.GaltaRio.Lib.DI_LibDAL.Queries.Area.Select.OrderBy.AreaName, Global.GaltaRio.Lib.DI_LibDAL.Queries.Area.Select.OrderBy.OrderById)
            Dim dtAreas As DataTable = DBConnection.ExecuteDataTable(DBQueries.Area.GetArea(FilterFieldType.None, String.Empty, eOrder))
            If AreaTreeDisplay = TreeDisplayType.ID_Name Then
                For Each oRow As DataRow In dtAreas.Rows
                    oRow("Area_Name") = oRow("Area_ID").ToString() & " - " & oRow("Area_Name").ToString()
                Next
            End If
            If AreaTreeDisplay = TreeDisplayType.UserSelectedAreas AndAlso DIUserPreference IsNot Nothing Then
                Dim oUserAreas As List(Of String) = SplitNIds(DIUserPreference.UserSelection.AreaNIds)
                For Each oRow As DataRow In dtAreas.Select()
                    If Not oUserAreas.Contains(oRow("Area_NId").ToString()) Then dtAreas.Rows.Remove(oRow)
                Next
            End If
            If AreaLevel > 0 Then
                For Each oRow As DataRow In dtAreas.Select()
                    If CInt(oRow("Area_Level")) <> AreaLevel Then dtAreas.Rows.Remove(oRow)
                Next
            End If
            AddRows(dtAreas, "Area_NId", "Area_Parent_NId", "Area_Name", False, 0)
        End Sub

        ''' <summary>
        ''' The classifications of IndicatorClassificationType (ICMaxTreeLevel levels deep when set)
        ''' and, except for the list-data-filter tree, their indicators or IUS as elements.
        ''' </summary>
        Private Sub LoadClassifications()
            Dim dtIC As DataTable = DBConnection.ExecuteDataTable(DBQueries.IndicatorClassification.GetIC(FilterFieldType.None, String.Empty, IndicatorClassificationType, FieldSelection.Minimum))
            Dim oICNodes As Dictionary(Of String, TreeNode) = AddRows(dtIC, "IC_NId", "IC_Parent_NId", "IC_Name", False, ICMaxTreeLevel)
            For Each oNode As TreeNode In oICNodes.Values
                oNode.Name = GROUP_NODE & oNode.Name.Substring(1)
            Next
            If TreeType = TreeType.ListDataFilterTree Then Exit Sub

            Dim bIUS As Boolean = ShowIUS OrElse TreeType = TreeType.IUS
            ' Without "show indicators with missing data" only the indicators (IUS) that have data are listed.
            Dim oWithData As List(Of String) = Nothing
            If DIUserPreference IsNot Nothing AndAlso DIUserPreference.Indicator.ShowIndicatorWithData Then oWithData = NIdsWithData(If(bIUS, "D.IUSNId", "IUS.Indicator_NId"), New UserSelection)
            For Each oRow As DataRow In DBConnection.ExecuteDataTable(DBQueries.IUS.GetIUSOfICType(IndicatorClassificationType)).Rows
                Dim oParent As TreeNode = Nothing
                If Not oICNodes.TryGetValue(oRow("IC_NId").ToString(), oParent) Then Continue For
                Dim sIndicator As String = oRow("Indicator_NId").ToString()
                If SearchNIds IsNot Nothing AndAlso Not SearchNIds.Contains(sIndicator) Then Continue For
                Dim sNId As String = If(bIUS, oRow("IUSNId").ToString(), sIndicator)
                If oWithData IsNot Nothing AndAlso Not oWithData.Contains(sNId) Then Continue For
                If oParent.Nodes.ContainsKey(ELEMENT_NODE & sNId) Then Continue For
                Dim sName As String = oRow("Indicator_Name").ToString()
                If bIUS Then sName &= ", " & oRow("Unit_Name").ToString() & ", " & oRow("Subgroup_Val").ToString()
                AddNode(oParent.Nodes, ELEMENT_NODE & sNId, sName, CInt(sNId), CInt(oRow("IC_NId")))
            Next
            If SearchNIds IsNot Nothing Then RemoveEmptyGroups(tvTree.Nodes)
        End Sub

        ''' <summary>
        ''' Adds rows under their parents (a row whose parent is absent becomes a root), to
        ''' maxLevel levels when it is above 0. Nodes that get children are groups when
        ''' childrenGroup is set (the leaves are the elements); otherwise every node is an element.
        ''' After a search of areas or sources, only the found ones and the nodes above them stay.
        ''' </summary>
        Private Function AddRows(ByVal rows As DataTable, ByVal nidColumn As String, ByVal parentColumn As String, ByVal nameColumn As String, ByVal childrenGroup As Boolean, ByVal maxLevel As Integer) As Dictionary(Of String, TreeNode)
            Dim oParents As New Dictionary(Of String, String)
            For Each oRow As DataRow In rows.Rows
                oParents(oRow(nidColumn).ToString()) = oRow(parentColumn).ToString()
            Next
            Dim oNodes As New Dictionary(Of String, TreeNode)
            For Each oRow As DataRow In rows.Rows
                Dim sNId As String = oRow(nidColumn).ToString()
                If maxLevel > 0 AndAlso Depth(sNId, oParents) >= maxLevel Then Continue For
                oNodes(sNId) = NewNode(ELEMENT_NODE & sNId, oRow(nameColumn).ToString(), CInt(oRow(nidColumn)), CInt(oRow(parentColumn)))
            Next
            For Each oRow As DataRow In rows.Rows
                Dim oNode As TreeNode = Nothing
                If Not oNodes.TryGetValue(oRow(nidColumn).ToString(), oNode) Then Continue For
                Dim oParent As TreeNode = Nothing
                If oNodes.TryGetValue(oRow(parentColumn).ToString(), oParent) Then
                    oParent.Nodes.Add(oNode)
                Else
                    tvTree.Nodes.Add(oNode)
                End If
            Next
            If SearchNIds IsNot Nothing AndAlso (TreeType = TreeType.Area OrElse TreeType = TreeType.CheckBox OrElse TreeType = TreeType.Source) Then RemoveUnfound(tvTree.Nodes)
            If childrenGroup Then
                For Each oNode As TreeNode In AllNodes(tvTree.Nodes)
                    If oNode.Nodes.Count > 0 Then oNode.Name = GROUP_NODE & oNode.Name.Substring(1)
                Next
            End If
            Return oNodes
        End Function

        ''' <summary>How many parents a row has among the rows.</summary>
        Private Shared Function Depth(ByVal nid As String, ByVal parents As Dictionary(Of String, String)) As Integer
            Dim iDepth As Integer = 0
            Dim sParent As String = parents(nid)
            While parents.ContainsKey(sParent) AndAlso iDepth < parents.Count
                iDepth += 1
                sParent = parents(sParent)
            End While
            Return iDepth
        End Function

        ''' <summary>Drops the nodes that were not found and have no found node below them.</summary>
        Private Sub RemoveUnfound(ByVal nodes As TreeNodeCollection)
            For Each oNode As TreeNode In New List(Of TreeNode)(nodes.Cast(Of TreeNode)())
                RemoveUnfound(oNode.Nodes)
                If oNode.Nodes.Count = 0 AndAlso Not SearchNIds.Contains(CType(oNode.Tag, NodeInfo).NId.ToString()) Then oNode.Remove()
            Next
        End Sub

        ''' <summary>Drops the classifications that hold no element after a search.</summary>
        Private Sub RemoveEmptyGroups(ByVal nodes As TreeNodeCollection)
            For Each oNode As TreeNode In New List(Of TreeNode)(nodes.Cast(Of TreeNode)())
                RemoveEmptyGroups(oNode.Nodes)
                If oNode.Nodes.Count = 0 AndAlso oNode.Name.StartsWith(GROUP_NODE) Then oNode.Remove()
            Next
        End Sub

        Private Shared Function NewNode(ByVal key As String, ByVal name As String, ByVal nid As Integer, ByVal parentNId As Integer) As TreeNode
            Dim oNode As New TreeNode(name)
            oNode.Name = key
            oNode.Tag = New NodeInfo With {.NId = nid, .Name = name, .ParentNId = parentNId}
            Return oNode
        End Function

        Private Shared Sub AddNode(ByVal nodes As TreeNodeCollection, ByVal key As String, ByVal name As String, ByVal nid As Integer, ByVal parentNId As Integer)
            nodes.Add(NewNode(key, name, nid, parentNId))
        End Sub

        ''' <summary>
        ''' The distinct values of a column of the data (D.Area_NId, D.IUSNId, IUS.Indicator_NId,
        ''' D.Source_NId) that the selection given holds.
        ''' </summary>
        Friend Function NIdsWithData(ByVal column As String, ByVal selection As UserSelection) As List(Of String)
            Dim oNIds As New List(Of String)
            For Each oRow As DataRow In DBConnection.ExecuteDataTable("SELECT DISTINCT " & column & DBQueries.DataIUSFrom() & " WHERE " & DBQueries.SelectionFilter(selection)).Rows
                oNIds.Add(oRow(0).ToString())
            Next
            Return oNIds
        End Function

        Friend Shared Function SplitNIds(ByVal nids As String) As List(Of String)
            Dim oResult As New List(Of String)
            For Each sNId As String In CStr(nids).Split(","c)
                If sNId.Trim().Length > 0 AndAlso Not oResult.Contains(sNId.Trim()) Then oResult.Add(sNId.Trim())
            Next
            Return oResult
        End Function

#End Region

    End Class

End Namespace
