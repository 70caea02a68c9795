Imports System.IO
Imports GaltaRio.Lib.DI_LibBAL.Controls
Imports GaltaRio.Lib.DI_LibBAL.UI.UserPreference
Imports GaltaRio.Lib.DI_LibDAL.Connection
Imports GaltaRio.Lib.DI_LibDAL.Queries
Imports GaltaRio.UC.DI_UCDISelectionControl
Imports GaltaRio.UC.DI_UCTreeControl
Imports GaltaRio.UC.DI_UCTreeSelectionControl
Imports Xunit

Namespace Selection

    ''' <summary>
    ''' The selection controls of the indicator, area, time and source pages, loaded on the sample
    ''' database as the pages' ActivateForm loads them; a check in the tree stands for the user's click.
    ''' </summary>
    Public Class SelectionControlTests

        ''' <summary>
        ''' The adaptation folder is found three levels above the test output folder, under
        ''' bin/Adaptation; Path.GetFullPath resolves the ".." steps. The sample database and the
        ''' language files are both read from there.
        ''' </summary>
        Private Shared ReadOnly Adaptation As String = Path.GetFullPath(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "..", "..", "..", "bin", "Adaptation"))
        ''' <summary>
        ''' xUnit builds a new instance of the class for each test, so every test gets its own
        ''' connection, queries and preference. Selections written by one test therefore do not leak
        ''' into another.
        ''' </summary>
        Private ReadOnly moConnection As New DIConnection(DIServerType.MSAccess, "", "", Path.Combine(Adaptation, "Data", "Sample.mdb"), "", "")
        ''' <summary>
        ''' The queries use the "UT_" table prefix and the "_en" language suffix, which match table
        ''' names such as UT_Indicator_en.
        ''' </summary>
        Private ReadOnly moQueries As New DIQueries("UT_", "_en")
        ''' <summary>
        ''' The controls write what is checked into this preference's UserSelection, and most
        ''' asserts read it back from there.
        ''' </summary>
        Private ReadOnly moPreference As New UserPreference(Path.Combine(Adaptation, "Language"))

        ''' <summary>
        ''' The tree type and classification are set before LoadTreeSelectionControl, because the
        ''' load builds the tree from them. Each test then reads the tree that this load produced.
        ''' </summary>
        Private Function LoadTree(ByVal treeType As TreeType, ByVal icType As ICType) As TreeSelectionControl
            Dim oControl As New TreeSelectionControl
            oControl.TreeType = treeType
            oControl.IndicatorClassificationType = icType
            oControl.LoadTreeSelectionControl(moConnection, moQueries, "", Path.GetTempPath(), moPreference)
            Return oControl
        End Function

        ''' <summary>
        ''' The TreeView is taken as the first child control of DITreeControl, so a change in that
        ''' control's child order would break every lookup here.
        ''' </summary>
        Private Shared Function Tree(ByVal control As TreeSelectionControl) As TreeView
            Return CType(control.DITreeControl.Controls(0), TreeView)
        End Function

        ''' <summary>
        ''' Only the captions of the given level are returned, in display order, so the asserts
        ''' check the order as well as the content.
        ''' </summary>
        Private Shared Function Names(ByVal nodes As TreeNodeCollection) As String()
            Return nodes.Cast(Of TreeNode)().Select(Function(n) n.Text).ToArray()
        End Function

        <Fact>
        Public Sub IndicatorTreeFollowsTheClassificationClicked()
            Dim oControl As TreeSelectionControl = LoadTree(TreeType.IndicatorTreeControl, ICType.Sector)
            Assert.Equal({"Population", "Health", "Education", "Water and sanitation"}, Names(Tree(oControl).Nodes))
            ' Setting the classification after the load rebuilds the tree without a further load
            ' call. The goal tree nests its targets one level down, so the first target is the
            ' first child of the first node.
            oControl.IndicatorClassificationType = ICType.Goal
            Assert.Equal("Target 1.1: Fewer child deaths", Tree(oControl).Nodes(0).Nodes(0).Text)
            Assert.Equal(3, Tree(oControl).Nodes(0).Nodes(0).Nodes.Count)
        End Sub

        <Fact>
        Public Sub CheckingAClassificationSelectsItsIUSAndTheIUSButtonTurnsThemIntoIndicators()
            Dim oControl As TreeSelectionControl = LoadTree(TreeType.IndicatorTreeControl, ICType.Sector)
            Dim sShown As New List(Of Boolean)
            ' Each IUSStateChanged argument is recorded, so the test can check that turning the
            ' button off raises the event exactly once, with False.
            AddHandler oControl.IUSStateChanged, Sub(bShowIUS) sShown.Add(bShowIUS)
            ' Setting Checked in code raises the tree's check handling just as a click does.
            Tree(oControl).Nodes(0).Checked = True
            ' The stored selection starts in IUS mode, so checking the classification stores the
            ' IUS numbers under it, not indicator numbers.
            Assert.Equal("1,2,3,17", moPreference.UserSelection.IndicatorNIds)
            ' Turning the IUS button off converts the stored IUS numbers into their indicator (1
            ' here) and clears ShowIUS.
            oControl.ShowIUSButton = False
            Assert.Equal("1", moPreference.UserSelection.IndicatorNIds)
            Assert.False(moPreference.UserSelection.ShowIUS)
            Assert.Equal({False}, sShown)
            ' With IUS off, the selected-items table lists indicators, so its first row names the
            ' indicator itself.
            Assert.Equal("Population", oControl.GetSelectedItemsDataTable().Rows(0)("Indicator_Name"))
        End Sub

        <Fact>
        Public Sub StoredSelectionIsShownAndRemovedItemsLeaveTheUserSelection()
            ' This is set before the load so that the load reads it; SelectedNIds keeps the stored
            ' order "5", "2".
            moPreference.UserSelection.AreaNIds = "5,2"
            Dim oControl As TreeSelectionControl = LoadTree(TreeType.Area, ICType.All)
            Assert.Equal({"5", "2"}, oControl.SelectedNIds)
            Assert.True(Tree(oControl).Nodes(0).Nodes(0).Checked)
            ' Unchecking this node leaves only "5" in the store, so the node stood for area 2.
            Tree(oControl).Nodes(0).Nodes(0).Checked = False
            Assert.Equal("5", moPreference.UserSelection.AreaNIds)
            ' SetItemsIntoSelectedList replaces the whole list. The table then names the areas in
            ' the order the ids were given, 3 then 4.
            oControl.SetItemsIntoSelectedList("3,4")
            Assert.Equal({"East", "South"}, oControl.GetSelectedItemsDataTable().Rows.Cast(Of DataRow)().Select(Function(r) r("Area_Name").ToString()).ToArray())
            ' Clearing the list writes an empty string to the store, not Nothing.
            oControl.ClearAllSelectedItems()
            Assert.Equal("", moPreference.UserSelection.AreaNIds)
        End Sub

        <Fact>
        Public Sub AreaLevelListsOneLevelAndSearchKeepsTheFoundAreasUnderTheirParents()
            Dim oControl As TreeSelectionControl = LoadTree(TreeType.Area, ICType.All)
            ' Level 3 with name sorting takes effect on the explicit LoadTree that follows. The
            ' result is a flat, alphabetical list of the areas of that level.
            oControl.DITreeControl.AreaLevel = 3
            oControl.DITreeControl.AreaTreeSortingType = TreeSelectionBAL.AreaTreeSortType.Sort_By_Name
            oControl.DITreeControl.LoadTree()
            Assert.Equal({"Eastport", "Greenvale", "Highmoor", "Lakeside", "Pinecrest", "Riverbend", "Saltmarsh", "Stonebridge"}, Names(Tree(oControl).Nodes))
            ' Level 0 goes back to the full hierarchy. The search then keeps only the path from
            ' the root down to the area found, so the root has a single child.
            oControl.DITreeControl.AreaLevel = 0
            oControl.SetSearchResults("8")
            Assert.Equal("Riverbend", Tree(oControl).Nodes(0).Nodes(0).Nodes(0).Text)
            Assert.Equal(1, Tree(oControl).Nodes(0).Nodes.Count)
            ' A new search (Global.NewSearch clears the selection) lists every area again.
            oControl.ClearAllSelectedItems()
            ' After the clear, the root again shows all three of its children.
            Assert.Equal(3, Tree(oControl).Nodes(0).Nodes.Count)
        End Sub

        <Fact>
        Public Sub AClickOnTheAreaMapSelectsTheAreaDrawnThere()
            Dim oControl As TreeSelectionControl = LoadTree(TreeType.Area, ICType.All)
            ' The control is given a real size and an undocked vertical layout so that the map
            ' panel has width and height, and the centre click lands inside the drawing.
            oControl.Size = New Size(800, 400)
            oControl.DockToHorizontal = False
            oControl.SpatialFolderPath = Path.Combine(Path.GetTempPath(), "SelectionMapTest")
            oControl.DITreeControl.AreaLevel = 1
            ' Showing the map adds the map panel to Panel1 of the control's first SplitContainer.
            ' It is found as the visible Panel that is not a FlowLayoutPanel.
            oControl.ShowAreaMapForSelection = True
            Dim oMap As Control = CType(oControl.Controls(0), SplitContainer).Panel1.Controls.Cast(Of Control)().First(Function(c) c.Visible AndAlso TypeOf c Is Panel AndAlso Not TypeOf c Is FlowLayoutPanel)
            ' OnMouseClick is protected, so reflection calls it directly to stand in for a mouse
            ' click.
            Dim oClick As Reflection.MethodInfo = oMap.GetType().GetMethod("OnMouseClick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
            ' A click at the centre of the map selects the level-1 area drawn there.
            oClick.Invoke(oMap, {New MouseEventArgs(MouseButtons.Left, 1, oMap.Width \ 2, oMap.Height \ 2, 0)})
            Assert.Equal("1", moPreference.UserSelection.AreaNIds)
            ' A click near the top-left corner leaves the selection as it was, rather than
            ' clearing it or adding to it.
            oClick.Invoke(oMap, {New MouseEventArgs(MouseButtons.Left, 1, 1, 1, 0)})
            Assert.Equal("1", moPreference.UserSelection.AreaNIds)
        End Sub

        <Fact>
        Public Sub CheckingAPublisherSelectsItsSources()
            ' With the IUS classification type, the source tree lists publishers at the top level,
            ' and checking a publisher stores the numbers of every source under it.
            Dim oControl As TreeSelectionControl = LoadTree(TreeType.Source, ICType.IUS)
            Assert.Equal({"National Statistics Office", "Ministry of Health"}, Names(Tree(oControl).Nodes))
            Tree(oControl).Nodes(1).Checked = True
            Assert.Equal("36,37", moPreference.UserSelection.SourceNIds)
        End Sub

        <Fact>
        Public Sub TimePeriodsAreListedNewestFirstAndThePicksAreWritten()
            Dim oControl As New DISelectionControl
            ' Only 2 of the stored "2,99" survives the load into SelectedNids; 99 is not kept.
            moPreference.UserSelection.TimePeriodNIds = "2,99"
            oControl.LoadDISelectionControl(DISelectionBAL.DISelectionType.TimePeriodScreen, moPreference, moConnection, moQueries, True)
            Assert.Equal({2}, oControl.SelectedNids.Keys)
            ' The picks are written to the store in the order given. The table lists the later
            ' period first, so the rows come out in the reverse order of the ids "1,3".
            oControl.SetItemsIntoSelectedList("1,3")
            Assert.Equal("1,3", moPreference.UserSelection.TimePeriodNIds)
            Assert.Equal({"2010", "2000"}, oControl.GetSelectedItemsDataTable().Rows.Cast(Of DataRow)().Select(Function(r) r("TimePeriod").ToString()).ToArray())
        End Sub

        <Fact>
        Public Sub MetadataShowsTheCategoriesOfIndicatorAreaLayerAndSource()
            ' The Using block disposes the form. The text is read from the form's first
            ' RichTextBox, which gathers the texts of the indicator, area layer and source.
            Using oForm As New GaltaRio.UC.DI_UCMetadataInfoControl.MetaDataInformationForm
                oForm.DBConnection = moConnection
                oForm.DBQueries = moQueries
                oForm.DisplayMetaInfo(2, 5, 36)
                Dim sText As String = oForm.Controls.OfType(Of RichTextBox)().First().Text
                Assert.Contains("Infant mortality rate", sText)
                Assert.Contains("Deaths under one year of age per 1,000 live births.", sText)
                Assert.Contains("District boundaries of Galtaria.", sText)
                Assert.Contains("Demographic and health survey of 2015.", sText)
            End Using
        End Sub

    End Class

End Namespace
