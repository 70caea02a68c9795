Imports GaltaRio.Lib.DI_LibBAL.UI.UserPreference
Imports GaltaRio.Lib.DI_LibDAL.Connection
Imports GaltaRio.Lib.DI_LibDAL.Queries
Imports GaltaRio.UC.Common
Imports GaltaRio.UC.DI_UCTreeControl

Namespace GaltaRio.UC.DI_UCTreeSelectionControl

    ''' <summary>
    ''' The selection pane of the indicator, area and source pages: a tree of available elements
    ''' (or, for areas, a map to click on) and the list of the selected ones (SelectedNIds). Every
    ''' change is written to the user selection of UserPrefences (IndicatorNIds, AreaNIds or
    ''' SourceNIds) before ItemChanged is raised.
    ''' </summary>
    Public Class TreeSelectionControl
        Inherits UserControl

        ''' <summary>The selected list changed.</summary>
        Public Event ItemChanged()
        ''' <summary>The IUS button switched between indicators and indicator-unit-subgroup rows.</summary>
        Public Event IUSStateChanged(ByVal showIUS As Boolean)

        Public Property GlobalColor As Color = Color.Black
        Public Property IsAutoFill As Boolean
        Public Property IsRTL As Boolean
        Public Property LinesPerPage As Integer = 50
        Public Property Paging As Boolean
        Public Property ShowSearchIcon As Boolean
        Public Property TempFolderPath As String
        ''' <summary>
        ''' Assigned by LoadTreeSelectionControl. While it is Nothing, selection changes are neither
        ''' read from nor written to a user selection.
        ''' </summary>
        Public Property UserPrefences As UserPreference
        Public Property MapIconFolderPath As String
        ''' <summary>
        ''' The folder LoadMap reads shapefiles from. Shapefiles are extracted from the database
        ''' into this folder when one is missing.
        ''' </summary>
        Public Property SpatialFolderPath As String
        Public Property CanvasColor As Color = Color.White
        ''' <summary>
        ''' Passed to the map on every LoadMap and on every ShowSelection while the map is visible.
        ''' </summary>
        Public Property SelectionColorForMap As Color = Color.Orange
        Public Property LayerColor As Color = Color.LightBlue

        ''' <summary>
        ''' Owns the tree of available elements. Its inner TreeView is taken into tvTree in New, so
        ''' this control can handle its AfterCheck.
        ''' </summary>
        Private ReadOnly moTree As New TreeControl
        Private ReadOnly moMap As New AreaMapPanel
        ''' <summary>
        ''' Selected NIds in the order they were added, which is also the order of the selected
        ''' list. Each add site except SetItemsIntoSelectedList checks Contains first.
        ''' </summary>
        Private ReadOnly moSelectedNIds As New List(Of String)
        ' Captions of the selected NIds.
        Private ReadOnly moNames As New Dictionary(Of String, String)
        Private ReadOnly scMain As New SplitContainer
        Private ReadOnly pnlAvailableTop As New FlowLayoutPanel
        Private ReadOnly lblAvailable As New Label
        Private ReadOnly lblSelected As New Label
        Private WithEvents chkIUS As New CheckBox
        Private WithEvents cboAreaLevel As New ComboBox
        Private WithEvents lvwSelected As New ListView
        Private WithEvents btnRemove As New Button
        Private WithEvents btnRemoveAll As New Button
        Private WithEvents btnAutoSelect As New Button
        Private WithEvents tvTree As TreeView
        Private moConnection As DIConnection
        Private moQueries As DIQueries
        Private meTreeType As TreeType = TreeType.IUS
        Private meICType As ICType = ICType.Sector
        Private mbShowIUS As Boolean
        Private mbDockToHorizontal As Boolean
        Private mbShowAreaLevelSelector As Boolean
        Private mbShowAreaMap As Boolean
        Private mbShowAutoSelector As Boolean
        ' Set while the code itself checks tree nodes or fills the level list.
        Private mbUpdating As Boolean

        Public Sub New()
            ' tvTree is declared WithEvents, so assigning it here attaches the Handles
            ' tvTree.AfterCheck handler below.
            tvTree = moTree.Tree
            moTree.DisplayCheckboxes = True
            moTree.Dock = DockStyle.Fill
            moMap.Dock = DockStyle.Fill
            moMap.Visible = False
            AddHandler moMap.AreaClicked, AddressOf moMap_AreaClicked

            pnlAvailableTop.Dock = DockStyle.Top
            pnlAvailableTop.AutoSize = True
            pnlAvailableTop.WrapContents = False
            lblAvailable.AutoSize = True
            lblAvailable.Margin = New Padding(3, 7, 3, 3)
            chkIUS.AutoSize = True
            chkIUS.Visible = False
            cboAreaLevel.DropDownStyle = ComboBoxStyle.DropDownList
            cboAreaLevel.Width = 160
            cboAreaLevel.Visible = False
            btnAutoSelect.AutoSize = True
            btnAutoSelect.Visible = False
            pnlAvailableTop.Controls.AddRange(New Control() {lblAvailable, chkIUS, cboAreaLevel, btnAutoSelect})
            ' The Fill controls are added before the Top panel so that the panel claims its strip
            ' first. WinForms docks the last-added control first, and the tree or map then fills
            ' the rest.
            scMain.Panel1.Controls.Add(moTree)
            scMain.Panel1.Controls.Add(moMap)
            scMain.Panel1.Controls.Add(pnlAvailableTop)

            lblSelected.Dock = DockStyle.Top
            lblSelected.Height = 24
            lblSelected.TextAlign = ContentAlignment.MiddleLeft
            lvwSelected.Dock = DockStyle.Fill
            lvwSelected.View = View.Details
            lvwSelected.FullRowSelect = True
            lvwSelected.HideSelection = False
            lvwSelected.HeaderStyle = ColumnHeaderStyle.None
            lvwSelected.Columns.Add(String.Empty, 400)
            Dim pnlButtons As New FlowLayoutPanel
            pnlButtons.Dock = DockStyle.Bottom
            pnlButtons.AutoSize = True
            btnRemove.AutoSize = True
            btnRemoveAll.AutoSize = True
            pnlButtons.Controls.AddRange(New Control() {btnRemove, btnRemoveAll})
            ' Same docking order: the list fills what the bottom buttons and the top label leave.
            scMain.Panel2.Controls.Add(lvwSelected)
            scMain.Panel2.Controls.Add(pnlButtons)
            scMain.Panel2.Controls.Add(lblSelected)

            scMain.Dock = DockStyle.Fill
            Me.Controls.Add(scMain)
            ApplyLanguageSettings()
        End Sub

#Region " Properties "

        ''' <summary>The tree of available elements.</summary>
        Public ReadOnly Property DITreeControl() As TreeControl
            Get
                Return moTree
            End Get
        End Property

        ''' <summary>NIds of the selected elements.</summary>
        Public ReadOnly Property SelectedNIds() As List(Of String)
            Get
                Return moSelectedNIds
            End Get
        End Property

        Public Property TreeType() As TreeType
            Get
                Return meTreeType
            End Get
            Set(ByVal value As TreeType)
                meTreeType = value
                moTree.TreeType = value
                ' The IUS button is offered only for the classification indicator tree. A
                ' TreeType.IUS tree always lists IUS rows, so it has nothing to switch.
                chkIUS.Visible = IsIndicatorTree() AndAlso value <> TreeType.IUS
                cboAreaLevel.Visible = mbShowAreaLevelSelector AndAlso IsAreaTree()
            End Set
        End Property

        ''' <summary>The kind of classification the indicator tree is built on; a loaded tree follows it.</summary>
        Public Property IndicatorClassificationType() As ICType
            Get
                Return meICType
            End Get
            Set(ByVal value As ICType)
                meICType = value
                ' Before a connection exists the value is only stored, and
                ' LoadTreeSelectionControl applies it later. A tree is reloaded only when its kind
                ' actually changes.
                If IsIndicatorTree() AndAlso moTree.IndicatorClassificationType <> value Then
                    moTree.IndicatorClassificationType = value
                    If moConnection IsNot Nothing Then ReloadTree()
                End If
            End Set
        End Property

        ''' <summary>
        ''' The IUS button is down: the indicator tree lists indicator-unit-subgroup rows and the
        ''' selection holds IUSNIds (UserSelection.ShowIUS). Switching it turns the selected
        ''' indicators into their IUS, or the selected IUS into their indicators.
        ''' </summary>
        Public Property ShowIUSButton() As Boolean
            Get
                Return mbShowIUS
            End Get
            Set(ByVal value As Boolean)
                ' Setting chkIUS.Checked below raises CheckedChanged, which sets this property
                ' again. This guard ends that loop.
                If value = mbShowIUS Then Exit Property
                mbShowIUS = value
                chkIUS.Checked = value
                ' Without a connection, or outside the classification indicator tree, only the
                ' flag and the check box change. The selection is not converted.
                If moConnection Is Nothing OrElse Not IsIndicatorTree() OrElse meTreeType = TreeType.IUS Then Exit Property
                ' The old NIds are joined before the list is cleared, because the query needs
                ' them.
                Dim sOld As String = String.Join(",", moSelectedNIds.ToArray())
                moSelectedNIds.Clear()
                moNames.Clear()
                If sOld.Length > 0 Then
                    ' Example: indicators "5,7" switched on query IUS rows by indicator and
                    ' collect every IUSNId of 5 and 7. Switched off, IUS NIds are queried by NId
                    ' and their Indicator_NIds are collected. Several IUS of one indicator
                    ' collapse into one entry through the Contains check.
                    Dim sColumn As String = If(value, "IUSNId", "Indicator_NId")
                    Dim eFilter As FilterFieldType = If(value, FilterFieldType.Indicator, FilterFieldType.NId)
                    For Each oRow As DataRow In moConnection.ExecuteDataTable(moQueries.IUS.GetIUS(eFilter, sOld, FieldSelection.Minimum)).Rows
                        If Not moSelectedNIds.Contains(oRow(sColumn).ToString()) Then moSelectedNIds.Add(oRow(sColumn).ToString())
                    Next
                End If
                ' The tree's mode is set before ReloadTree so the tree lists the new kind.
                ' SelectionChanged then writes the converted NIds into IndicatorNIds.
                moTree.ShowIUS = value
                If UserPrefences IsNot Nothing Then UserPrefences.UserSelection.ShowIUS = value
                ReloadTree()
                RaiseEvent IUSStateChanged(value)
                SelectionChanged()
            End Set
        End Property

        ''' <summary>Lays the available and selected lists one above the other instead of side by side.</summary>
        Public Property DockToHorizontal() As Boolean
            Get
                Return mbDockToHorizontal
            End Get
            Set(ByVal value As Boolean)
                mbDockToHorizontal = value
                scMain.Orientation = If(value, Orientation.Horizontal, Orientation.Vertical)
                ' Starts at half the height or width, depending on the orientation. Panel1MinSize
                ' is the floor while the control has no size yet.
                scMain.SplitterDistance = Math.Max(scMain.Panel1MinSize, If(value, scMain.Height, scMain.Width) \ 2)
            End Set
        End Property

        ''' <summary>Shows the list of area levels, which narrows the tree (or the map) to one level.</summary>
        Public Property ShowAreaLevelSelector() As Boolean
            Get
                Return mbShowAreaLevelSelector
            End Get
            Set(ByVal value As Boolean)
                mbShowAreaLevelSelector = value
                ' The level list appears only on area trees, even when this flag is set.
                cboAreaLevel.Visible = value AndAlso IsAreaTree()
            End Set
        End Property

        ''' <summary>Shows the auto-select button, which selects the listed elements that have data for the rest of the user selection.</summary>
        Public Property ShowAutoSelector() As Boolean
            Get
                Return mbShowAutoSelector
            End Get
            Set(ByVal value As Boolean)
                mbShowAutoSelector = value
                btnAutoSelect.Visible = value
            End Set
        End Property

        ''' <summary>Areas are picked by clicking them on the map of the area level instead of in the tree.</summary>
        Public Property ShowAreaMapForSelection() As Boolean
            Get
                Return mbShowAreaMap
            End Get
            Set(ByVal value As Boolean)
                mbShowAreaMap = value
                moTree.Visible = Not value
                moMap.Visible = value
                ' The map is drawn at once only after a connection exists. Otherwise
                ' LoadTreeSelectionControl draws it.
                If value AndAlso moConnection IsNot Nothing Then LoadMap()
            End Set
        End Property

#End Region

#Region " Methods "

        ''' <summary>
        ''' Lists the elements of the TreeType from the database and selects those of the user
        ''' selection of the preference given (which becomes UserPrefences).
        ''' </summary>
        Public Sub LoadTreeSelectionControl(ByVal dbConnection As DIConnection, ByVal dbQueries As DIQueries, ByVal languageFile As String, ByVal tempFolder As String, ByVal userPreference As UserPreference)
            moConnection = dbConnection
            moQueries = dbQueries
            TempFolderPath = tempFolder
            UserPrefences = userPreference
            With moTree
                .TreeType = meTreeType
                .DBConnection = dbConnection
                .DBQueries = dbQueries
                .DIUserPreference = userPreference
                .IndicatorClassificationType = meICType
                .SearchNIds = Nothing
            End With
            ' Only the classification indicator tree reads ShowIUS from the preference. The field
            ' is set directly, bypassing ShowIUSButton, so the stored NIds are taken as already of
            ' the right kind.
            If meTreeType = TreeType.IndicatorTreeControl Then mbShowIUS = userPreference.UserSelection.ShowIUS
            chkIUS.Checked = mbShowIUS
            moTree.ShowIUS = mbShowIUS
            ' Needs moConnection, which is assigned above. It also resets the tree to all levels.
            If IsAreaTree() Then FillAreaLevels()

            moSelectedNIds.Clear()
            moNames.Clear()
            ' The starting selection comes from the preference field of this tree's kind.
            moSelectedNIds.AddRange(TreeControl.SplitNIds(UserSelectionNIds()))
            ApplyLanguageSettings()
            ' ReloadTree ends in ShowSelection, which checks the nodes and fills the list. LoadMap
            ' comes last, so the map gets the loaded selection.
            ReloadTree()
            If mbShowAreaMap Then LoadMap()
        End Sub

        ''' <summary>Selects the elements of a comma-separated NId list.</summary>
        Public Sub SetItemsIntoSelectedList(ByVal nids As String)
            moSelectedNIds.Clear()
            moSelectedNIds.AddRange(TreeControl.SplitNIds(nids))
            ' The NIds are taken as given, without removing duplicates. SelectionChanged writes
            ' them back to the preference.
            SelectionChanged()
        End Sub

        ''' <summary>Gives the selected list its context menu (the main window's menu of selected lists).</summary>
        Public Sub SetListMenu(ByVal selectedMenu As ContextMenu)
            lvwSelected.ContextMenu = selectedMenu
        End Sub

        ''' <summary>Removes the highlighted selected items, or all, as the buttons do.</summary>
        Public Sub RemoveFromSelected(ByVal highlightedOnly As Boolean)
            If highlightedOnly Then
                ' Reuses the button handler, which removes the NIds held in the highlighted items'
                ' Name.
                btnRemove_Click(Me, EventArgs.Empty)
            Else
                ClearAllSelectedItems()
            End If
        End Sub

        ''' <summary>Empties the selection and lists the whole tree again (a new search starts from all elements).</summary>
        Public Sub ClearAllSelectedItems()
            moSelectedNIds.Clear()
            ' The tree is reloaded only when a search filter was in effect. Otherwise only the
            ' selection is emptied.
            If moTree.SearchNIds IsNot Nothing Then
                moTree.SearchNIds = Nothing
                ReloadTree()
            End If
            SelectionChanged()
        End Sub

        ''' <summary>Shows only the elements a free-text search found (indicator NIds for the indicator tree).</summary>
        Public Sub SetSearchResults(ByVal nids As String)
            moTree.SearchNIds = TreeControl.SplitNIds(nids)
            ReloadTree()
            moTree.LoadAllNodes()
        End Sub

        ''' <summary>
        ''' The selected elements with their names: Indicator_NId, Indicator_Name (IUS add IUSNId,
        ''' Unit_Name and Subgroup_Val); Area_NId, Area_ID, Area_Name, Area_Level; or IC_NId and
        ''' IC_Name of the sources.
        ''' </summary>
        Public Function GetSelectedItemsDataTable() As DataTable
            ' Returns Nothing until LoadTreeSelectionControl has given a connection.
            If moConnection Is Nothing Then Return Nothing
            Return moConnection.ExecuteDataTable(SelectedItemsQuery(String.Join(",", moSelectedNIds.ToArray())))
        End Function

        ''' <summary>The metadata of the highlighted element: in the selected list, else in the tree.</summary>
        Public Sub ShowMetadataInfo()
            Dim sNId As String = Nothing
            If lvwSelected.SelectedItems.Count > 0 Then
                sNId = lvwSelected.SelectedItems(0).Name
            ElseIf tvTree.SelectedNode IsNot Nothing AndAlso tvTree.SelectedNode.Name.StartsWith(TreeControl.ELEMENT_NODE) Then
                sNId = CType(tvTree.SelectedNode.Tag, NodeInfo).NId.ToString()
            End If
            If sNId Is Nothing OrElse moConnection Is Nothing Then Exit Sub

            ' Exactly one of the three IDs is set, and the others stay 0 for DisplayMetaInfo.
            Dim iIndicator, iArea, iSource As Integer
            If IsIndicatorTree() Then
                ' IUS NIds are turned into their indicator. An IUSNId without a row gives 0.
                iIndicator = CInt(If(mbShowIUS OrElse meTreeType = TreeType.IUS, IndicatorOfIUS(sNId), sNId))
            ElseIf IsAreaTree() Then
                iArea = CInt(sNId)
            Else
                iSource = CInt(sNId)
            End If
            Using frmMetadata As New DI_UCMetadataInfoControl.MetaDataInformationForm
                frmMetadata.DBConnection = moConnection
                frmMetadata.DBQueries = moQueries
                frmMetadata.TempFolderPath = TempFolderPath
                frmMetadata.DisplayMetaInfo(iIndicator, iArea, iSource)
                frmMetadata.ShowDialog(Me.FindForm())
            End Using
        End Sub

        Public Sub HideIUSButtonOnly()
            chkIUS.Visible = False
        End Sub

        Public Sub ApplyLanguageSettings()
            Me.RightToLeft = If(IsRTL, System.Windows.Forms.RightToLeft.Yes, System.Windows.Forms.RightToLeft.No)
            lblAvailable.Text = CommonUtility.LanguageText("AVAILABLE", "Available")
            lblSelected.Text = CommonUtility.LanguageText("SELECTED", "Selected")
            btnRemove.Text = CommonUtility.LanguageText("REMOVEHIGHLIGHTED", "Remove highlighted")
            btnRemoveAll.Text = CommonUtility.LanguageText("REMOVEALL", "Remove all")
            chkIUS.Text = CommonUtility.LanguageText("IUS", "IUS")
            btnAutoSelect.Text = CommonUtility.LanguageText("AUTO_SELECT", "Auto select")
        End Sub

#End Region

#Region " Private "

        Private Function IsIndicatorTree() As Boolean
            Return meTreeType = TreeType.IndicatorTreeControl OrElse meTreeType = TreeType.IUS
        End Function

        Private Function IsAreaTree() As Boolean
            ' The CheckBox tree type is treated as an area tree throughout.
            Return meTreeType = TreeType.Area OrElse meTreeType = TreeType.CheckBox
        End Function

        ''' <summary>The NIds of this tree's kind in the user selection.</summary>
        Private Function UserSelectionNIds() As String
            If UserPrefences Is Nothing Then Return String.Empty
            If IsIndicatorTree() Then Return UserPrefences.UserSelection.IndicatorNIds
            If IsAreaTree() Then Return UserPrefences.UserSelection.AreaNIds
            ' Any other tree type, Source or ListDataFilterTree, uses the source NIds.
            Return UserPrefences.UserSelection.SourceNIds
        End Function

        ''' <summary>The rows of the NIds given, with their names (GetSelectedItemsDataTable).</summary>
        Private Function SelectedItemsQuery(ByVal nids As String) As String
            If IsIndicatorTree() Then
                ' IUS rows include Unit_Name, which ItemCaption uses to tell them from indicator
                ' rows.
                If mbShowIUS OrElse meTreeType = TreeType.IUS Then Return moQueries.IUS.GetIUS(FilterFieldType.NId, nids, FieldSelection.Minimum)
                Return moQueries.Indicators.GetIndicator(FilterFieldType.NId, nids, FieldSelection.Minimum)
            ElseIf IsAreaTree() Then
                Return moQueries.Area.GetArea(FilterFieldType.NId, nids)
            End If
            Return moQueries.IndicatorClassification.GetIC(FilterFieldType.NId, nids, ICType.Source, FieldSelection.Minimum)
        End Function

        Private Function IndicatorOfIUS(ByVal iusNId As String) As String
            Dim dtIUS As DataTable = moConnection.ExecuteDataTable(moQueries.IUS.GetIUS(FilterFieldType.NId, iusNId, FieldSelection.Minimum))
            ' A missing IUS row gives "0", so the CInt in ShowMetadataInfo does not fail.
            If dtIUS.Rows.Count = 0 Then Return "0"
            Return dtIUS.Rows(0)("Indicator_NId").ToString()
        End Function

        Private Sub ReloadTree()
            ' The flag is set while LoadTree runs, so check events raised during loading do not
            ' change the selection.
            mbUpdating = True
            Try
                moTree.LoadTree()
                If IsAreaTree() Then
                    ' The top-level nodes of area trees are expanded after each load.
                    For Each oNode As TreeNode In tvTree.Nodes
                        oNode.Expand()
                    Next
                End If
            Finally
                mbUpdating = False
            End Try
            ' Called after the flag is reset, because ShowSelection sets and clears the flag
            ' itself.
            ShowSelection()
        End Sub

        ''' <summary>Writes the selection to the user selection, shows it and raises ItemChanged.</summary>
        Private Sub SelectionChanged()
            ' The preference is updated before ItemChanged, so handlers read the new NIds from it.
            If UserPrefences IsNot Nothing Then
                Dim sNIds As String = String.Join(",", moSelectedNIds.ToArray())
                If IsIndicatorTree() Then
                    UserPrefences.UserSelection.IndicatorNIds = sNIds
                ElseIf IsAreaTree() Then
                    UserPrefences.UserSelection.AreaNIds = sNIds
                Else
                    UserPrefences.UserSelection.SourceNIds = sNIds
                End If
            End If
            ShowSelection()
            RaiseEvent ItemChanged()
        End Sub

        ''' <summary>Checks the tree nodes of the selection (a group when all its elements are) and fills the selected list.</summary>
        Private Sub ShowSelection()
            ' Does nothing before a connection exists, and the list then stays empty.
            If moConnection Is Nothing Then Exit Sub
            Dim oMissing As New List(Of String)
            For Each sNId As String In moSelectedNIds
                ' Only NIds without a cached caption are queried, all in one query.
                If Not moNames.ContainsKey(sNId) Then oMissing.Add(sNId)
            Next
            If oMissing.Count > 0 Then
                Dim dtItems As DataTable = moConnection.ExecuteDataTable(SelectedItemsQuery(String.Join(",", oMissing.ToArray())))
                For Each oRow As DataRow In dtItems.Rows
                    ' The first column of each query result is taken as the NId key.
                    moNames(oRow(0).ToString()) = ItemCaption(oRow)
                Next
            End If

            mbUpdating = True
            Try
                ' Flag set so that changing Checked here does not run tvTree_AfterCheck.
                CheckNodes(tvTree.Nodes)
            Finally
                mbUpdating = False
            End Try

            lvwSelected.BeginUpdate()
            lvwSelected.Items.Clear()
            For Each sNId As String In moSelectedNIds
                Dim sName As String = Nothing
                ' An NId for which the database returned no row stays selected but is not listed.
                If Not moNames.TryGetValue(sNId, sName) Then Continue For
                lvwSelected.Items.Add(sNId, sName, -1)
            Next
            lvwSelected.EndUpdate()
            If moMap.Visible Then moMap.SetSelection(moSelectedNIds, SelectionColorForMap)
        End Sub

        Private Function ItemCaption(ByVal row As DataRow) As String
            ' IUS rows are recognised by the Unit_Name column, and their caption is "indicator,
            ' unit, subgroup".
            If IsIndicatorTree() AndAlso row.Table.Columns.Contains("Unit_Name") Then
                Return row("Indicator_Name").ToString() & ", " & row("Unit_Name").ToString() & ", " & row("Subgroup_Val").ToString()
            ElseIf IsIndicatorTree() Then
                Return row("Indicator_Name").ToString()
            ElseIf IsAreaTree() Then
                Return row("Area_Name").ToString()
            End If
            Return row("IC_Name").ToString()
        End Function

        ''' <summary>Checks the selected elements; a group is checked when it holds elements, all selected.</summary>
        Private Function CheckNodes(ByVal nodes As TreeNodeCollection) As Boolean
            ' Example: a group with element A selected and element B not gets A checked, B
            ' unchecked and itself unchecked. An empty group is never checked.
            Dim bAll As Boolean = True
            For Each oNode As TreeNode In nodes
                Dim bChecked As Boolean
                If oNode.Name.StartsWith(TreeControl.ELEMENT_NODE) Then
                    ' The children of an element are checked recursively, but their result does
                    ' not decide the element's own check.
                    CheckNodes(oNode.Nodes)
                    bChecked = moSelectedNIds.Contains(CType(oNode.Tag, NodeInfo).NId.ToString())
                Else
                    bChecked = oNode.Nodes.Count > 0 AndAlso CheckNodes(oNode.Nodes)
                End If
                ' Checked is assigned only when it differs, which avoids extra AfterCheck events.
                If oNode.Checked <> bChecked Then oNode.Checked = bChecked
                bAll = bAll AndAlso bChecked
            Next
            Return bAll
        End Function

        ''' <summary>The elements of a node: itself, or for a group every element below it.</summary>
        Private Shared Sub CollectElements(ByVal node As TreeNode, ByVal nids As List(Of String))
            If node.Name.StartsWith(TreeControl.ELEMENT_NODE) Then
                Dim sNId As String = CType(node.Tag, NodeInfo).NId.ToString()
                ' Each element is added at most once, even if it appears under several groups.
                If Not nids.Contains(sNId) Then nids.Add(sNId)
            Else
                For Each oChild As TreeNode In node.Nodes
                    CollectElements(oChild, nids)
                Next
            End If
        End Sub

        Private Sub tvTree_AfterCheck(ByVal sender As Object, ByVal e As TreeViewEventArgs) Handles tvTree.AfterCheck
            ' Ignores checks made by ReloadTree and ShowSelection.
            If mbUpdating Then Exit Sub
            Dim oNIds As New List(Of String)
            ' Checking a group adds all its elements, and unchecking it removes all of them.
            CollectElements(e.Node, oNIds)
            For Each sNId As String In oNIds
                If e.Node.Checked AndAlso Not moSelectedNIds.Contains(sNId) Then
                    moSelectedNIds.Add(sNId)
                ElseIf Not e.Node.Checked Then
                    moSelectedNIds.Remove(sNId)
                End If
            Next
            ' Rechecks the nodes, so group checks follow from their elements.
            SelectionChanged()
        End Sub

        Private Sub btnRemove_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnRemove.Click
            ' Only moSelectedNIds changes inside the loop. The list is rebuilt afterwards by
            ' SelectionChanged.
            For Each oItem As ListViewItem In lvwSelected.SelectedItems
                moSelectedNIds.Remove(oItem.Name)
            Next
            SelectionChanged()
        End Sub

        Private Sub lvwSelected_DoubleClick(ByVal sender As Object, ByVal e As EventArgs) Handles lvwSelected.DoubleClick
            btnRemove_Click(sender, e)
        End Sub

        Private Sub btnRemoveAll_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnRemoveAll.Click
            ClearAllSelectedItems()
        End Sub

        ''' <summary>
        ''' Selects the listed elements that have data for the rest of the user selection: the
        ''' areas with data of the selected indicators, time periods and sources, and so on.
        ''' </summary>
        Private Sub btnAutoSelect_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnAutoSelect.Click
            If moConnection Is Nothing OrElse UserPrefences Is Nothing Then Exit Sub
            ' Works on a clone so the preference is untouched. This tree's own NIds are emptied,
            ' so only the other parts of the user selection restrict the data.
            Dim oRest As Global.GaltaRio.Lib.DI_LibDAL.UserSelection.UserSelection = CType(UserPrefences.UserSelection.Clone(), Global.GaltaRio.Lib.DI_LibDAL.UserSelection.UserSelection)
            Dim sColumn As String
            If IsIndicatorTree() Then
                oRest.IndicatorNIds = String.Empty
                ' The names carry the table aliases used by NIdsWithData's query: D for data and
                ' IUS for indicator-unit-subgroup.
                sColumn = If(mbShowIUS OrElse meTreeType = TreeType.IUS, "D.IUSNId", "IUS.Indicator_NId")
            ElseIf IsAreaTree() Then
                oRest.AreaNIds = String.Empty
                sColumn = "D.Area_NId"
            Else
                oRest.SourceNIds = String.Empty
                sColumn = "D.Source_NId"
            End If
            Dim oWithData As List(Of String) = moTree.NIdsWithData(sColumn, oRest)
            ' Replaces the selection. Only elements present as nodes in the tree, under the
            ' current search and level, can be selected.
            moSelectedNIds.Clear()
            For Each oNode As TreeNode In TreeControl.AllNodes(tvTree.Nodes)
                If Not oNode.Name.StartsWith(TreeControl.ELEMENT_NODE) Then Continue For
                Dim sNId As String = CType(oNode.Tag, NodeInfo).NId.ToString()
                If oWithData.Contains(sNId) AndAlso Not moSelectedNIds.Contains(sNId) Then moSelectedNIds.Add(sNId)
            Next
            SelectionChanged()
        End Sub

        Private Sub chkIUS_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles chkIUS.CheckedChanged
            ' The property setter does the conversion. The guard in the setter stops repeats.
            ShowIUSButton = chkIUS.Checked
        End Sub

        ''' <summary>All levels, then each area level of the database (its number in the item's Tag).</summary>
        Private Sub FillAreaLevels()
            ' Flag set so that clearing the list and setting SelectedIndex do not reload the tree.
            mbUpdating = True
            cboAreaLevel.Items.Clear()
            ' Level 0 stands for all levels, here and in the tree's AreaLevel.
            cboAreaLevel.Items.Add(New AreaLevelItem(0, CommonUtility.LanguageText("ALL", "All")))
            For Each oRow As DataRow In moConnection.ExecuteDataTable(moQueries.Area.GetAreaLevel(FilterFieldType.None, String.Empty)).Rows
                cboAreaLevel.Items.Add(New AreaLevelItem(CInt(oRow("Area_Level")), oRow("Area_Level").ToString() & " - " & oRow("Area_Level_Name").ToString()))
            Next
            cboAreaLevel.SelectedIndex = 0
            moTree.AreaLevel = 0
            mbUpdating = False
        End Sub

        Private Sub cboAreaLevel_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles cboAreaLevel.SelectedIndexChanged
            If mbUpdating OrElse cboAreaLevel.SelectedItem Is Nothing Then Exit Sub
            ' The chosen level is applied to the tree, and to the map when the map is shown.
            moTree.AreaLevel = CType(cboAreaLevel.SelectedItem, AreaLevelItem).Level
            ReloadTree()
            If mbShowAreaMap Then LoadMap()
        End Sub

        ''' <summary>
        ''' Draws the map layers of the chosen area level (the deepest level for all levels) from
        ''' the shapefiles in SpatialFolderPath, extracted from the database when missing.
        ''' </summary>
        Private Sub LoadMap()
            Dim iLevel As Integer = moTree.AreaLevel
            ' All levels draw the deepest level. Example: levels 1, 2 and 3 in the list give 3.
            If iLevel = 0 Then
                For Each oItem As AreaLevelItem In cboAreaLevel.Items
                    iLevel = Math.Max(iLevel, oItem.Level)
                Next
            End If
            Dim dtLayers As DataTable = moConnection.ExecuteDataTable(moQueries.Area.GetAreaMapLayer(Global.GaltaRio.Lib.DI_LibDAL.Queries.Area.Select.MapFilterFieldType.Area_Level, iLevel.ToString(), FieldSelection.Minimum))
            Dim oLayerNames As New List(Of String)
            For Each oRow As DataRow In dtLayers.Rows
                If Not IsDBNull(oRow("Layer_Name")) Then oLayerNames.Add(oRow("Layer_Name").ToString())
            Next
            Dim sFolder As String = SpatialFolderPath
            For Each sName As String In oLayerNames
                ' A single missing layer file triggers one extraction of all shapefiles into the
                ' folder.
                If Not IO.File.Exists(IO.Path.Combine(sFolder, sName & ".shp")) Then
                    Global.GaltaRio.Lib.DI_LibBAL.UI.Presentations.Map.Map.ExtractAllShapeFiles(moConnection, moQueries, sFolder)
                    Exit For
                End If
            Next
            Dim oAreaNIds As New Dictionary(Of String, String)
            ' Maps each Area_ID of the level to its Area_NId, which is how LoadLayers matches
            ' shapes to areas.
            For Each oRow As DataRow In moConnection.ExecuteDataTable(moQueries.Area.GetAreaByAreaLevel(iLevel.ToString())).Rows
                oAreaNIds(oRow("Area_ID").ToString()) = oRow("Area_NId").ToString()
            Next
            moMap.LoadLayers(sFolder, oLayerNames, oAreaNIds, CanvasColor, LayerColor)
            ' The current selection is applied to the newly drawn map.
            moMap.SetSelection(moSelectedNIds, SelectionColorForMap)
        End Sub

        Private Sub moMap_AreaClicked(ByVal areaNId As String)
            ' A click toggles the area in or out of the selection.
            If moSelectedNIds.Contains(areaNId) Then
                moSelectedNIds.Remove(areaNId)
            Else
                moSelectedNIds.Add(areaNId)
            End If
            SelectionChanged()
        End Sub

        ''' <summary>An item of the area level list.</summary>
        Private Class AreaLevelItem
            Public ReadOnly Level As Integer
            Private ReadOnly msText As String
            Public Sub New(ByVal level As Integer, ByVal text As String)
                Me.Level = level
                msText = text
            End Sub
            ''' <summary>
            ''' The combo box shows this text, while Level carries the number.
            ''' </summary>
            Public Overrides Function ToString() As String
                Return msText
            End Function
        End Class

#End Region

    End Class

End Namespace
