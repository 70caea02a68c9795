Imports GaltaRio.Lib.DI_LibBAL.Controls
Imports GaltaRio.Lib.DI_LibBAL.UI.UserPreference
Imports GaltaRio.Lib.DI_LibDAL.Connection
Imports GaltaRio.Lib.DI_LibDAL.Queries
Imports GaltaRio.Lib.DI_LibDAL.UserSelection

Namespace GaltaRio.UC.DI_UCListViewControl

    ''' <summary>
    ''' A checked list of areas (of one level) or time periods; the checked NIds are written into
    ''' the user selection of the preference it was loaded with.
    ''' </summary>
    Public Class ListViewControl
        Inherits UserControl

        ''' <summary>
        ''' Fills a ListView with the areas of one level or with the time periods, checks the NIds
        ''' already in the preference's user selection, and writes every later change of checks back
        ''' into that selection as a comma-separated NId list. LoadListViewControl must come first:
        ''' it stores the connection, queries and preference used by the check handler and
        ''' ShowMetaDataInfo. Its mbLoading flag turns the checks made while filling into one write
        ''' at the end.
        ''' </summary>
        Public Property ListType As ListViewBAL.ListViewType
        Public Property SortType As ListViewBAL.ListViewSortType
        Public Property IndicatorDisplayType As IndicatorDisplayType
        Public Property DIUserPreference As UserPreference
        Public Property AreaLevel As Integer
        Public Property AutoFill As Boolean
        Public Property AutoSizeSearchPanel As Boolean
        Public Property CheckedIfSingleItemAvailable As Boolean
        Public Property Enable As Boolean = True
        Public Property EnableAreaLevelCombo As Boolean
        Public Property FilterString As String = String.Empty
        Public Property GlobalColor As Color = Color.Black
        Public Property IsRTL As Boolean
        Public Property ISSearchEnable As Boolean
        Public Property LanguageFileNameWPath As String = String.Empty
        Public Property ShowMostRecentTimeperiods As Boolean
        Public Property ShowMostRecentTimeperiodCheckBox As Boolean
        Public Property ShowPlusMinus As Boolean
        Public Property ShowSearchPanel As Boolean
        Public Property ShowSelectAllCheckBox As Boolean
        Public Property TempFolderPath As String = String.Empty

        Private WithEvents lvItems As New ListView
        Private moConnection As DIConnection
        Private moQueries As DIQueries
        Private moPreference As UserPreference
        ''' <summary>Set while the list is filled, so the checks made then are not written back.</summary>
        Private mbLoading As Boolean

        Public Sub New()
            lvItems.Dock = DockStyle.Fill
            lvItems.View = View.List
            lvItems.CheckBoxes = True
            Me.Controls.Add(lvItems)
        End Sub

        ''' <summary>
        ''' Lists the areas of AreaLevel, or the time periods, in SortType order (with AutoFill only
        ''' those with data for the rest of the preference's user selection) and checks those of the
        ''' selection, or those of rangeNIds. The checked items, and the checks the user makes, go
        ''' into the selection.
        ''' </summary>
        Public Sub LoadListViewControl(ByVal listType As ListViewBAL.ListViewType, ByVal dbConnection As DIConnection, ByVal dbQueries As DIQueries, ByVal showCheckBoxes As Boolean, ByVal userPreference As UserPreference, Optional ByVal rangeNIds As String = "")
            moConnection = dbConnection
            moQueries = dbQueries
            moPreference = userPreference
            Me.ListType = listType
            ' The copy, with this list's own NIds cleared, filters the AutoFill query by the rest
            ' of the selection only, so values not yet chosen can still be listed.
            Dim oSelection As UserSelection = CType(userPreference.UserSelection.Clone(), UserSelection)
            Dim dtItems As DataTable
            Dim sNIdColumn, sTextColumn, sChecked As String
            If listType = ListViewBAL.ListViewType.Area Then
                dtItems = dbConnection.ExecuteDataTable(dbQueries.Area.GetAreaByAreaLevel(AreaLevel.ToString()))
                sNIdColumn = "Area_NId" : sTextColumn = "Area_Name"
                sChecked = userPreference.UserSelection.AreaNIds
                oSelection.AreaNIds = String.Empty
            Else
                dtItems = dbConnection.ExecuteDataTable(dbQueries.Timeperiod.GetTimePeriod(FilterFieldType.None, String.Empty))
                sNIdColumn = "TimePeriod_NId" : sTextColumn = "TimePeriod"
                ' For time periods a non-empty rangeNIds replaces the selection's NIds as the ones
                ' to check.
                sChecked = If(String.IsNullOrEmpty(rangeNIds), userPreference.UserSelection.TimePeriodNIds, rangeNIds)
                oSelection.TimePeriodNIds = String.Empty
            End If
            Dim oWithData As New List(Of String)
            If AutoFill Then
                ' Collects the NIds that have at least one data row matching the rest of the
                ' selection; with AutoFill only these are listed.
                For Each oRow As DataRow In dbConnection.ExecuteDataTable("SELECT DISTINCT D." & sNIdColumn & dbQueries.DataIUSFrom() & " WHERE " & dbQueries.SelectionFilter(oSelection)).Rows
                    oWithData.Add(oRow(0).ToString())
                Next
            End If
            Dim oChecked As List(Of String) = SqlText.SplitList(sChecked)

            ' Without the flag ItemChecked would rewrite the selection for every item checked
            ' while filling.
            mbLoading = True
            lvItems.BeginUpdate()
            lvItems.Items.Clear()
            lvItems.CheckBoxes = showCheckBoxes
            ' DataTable.Select sorts by the display text, e.g. "Area_Name ASC", or DESC when
            ' SortType is Descending.
            For Each oRow As DataRow In dtItems.Select("", sTextColumn & If(SortType = ListViewBAL.ListViewSortType.Descending, " DESC", " ASC"))
                Dim sNId As String = oRow(sNIdColumn).ToString()
                If AutoFill AndAlso Not oWithData.Contains(sNId) Then Continue For
                Dim oItem As ListViewItem = lvItems.Items.Add(oRow(sTextColumn).ToString())
                ' The Name keeps the NId, which the check handler and ShowMetaDataInfo read back.
                oItem.Name = sNId
                oItem.Checked = oChecked.Contains(sNId)
                ' Only area tables may have Area_Global; a missing column or DBNull leaves the
                ' default colour.
                If dtItems.Columns.Contains("Area_Global") AndAlso Not IsDBNull(oRow("Area_Global")) AndAlso CBool(oRow("Area_Global")) Then oItem.ForeColor = GlobalColor
            Next
            ' A single remaining item, e.g. after AutoFill, is checked even if the selection did
            ' not contain it.
            If CheckedIfSingleItemAvailable AndAlso lvItems.Items.Count = 1 Then lvItems.Items(0).Checked = True
            lvItems.EndUpdate()
            mbLoading = False
            ' One explicit write replaces the selection's NIds with the checked listed ones, so
            ' NIds not listed, e.g. filtered out by AutoFill, are dropped from the selection.
            lvItems_ItemChecked(lvItems, Nothing)
        End Sub

        ''' <summary>The checked NIds written into the user selection.</summary>
        Private Sub lvItems_ItemChecked(ByVal sender As Object, ByVal e As ItemCheckedEventArgs) Handles lvItems.ItemChecked
            ' Skipped while filling and before any load, when there is no preference to write to.
            If mbLoading OrElse moPreference Is Nothing Then Exit Sub
            ' Checked NIds in list order, e.g. items 12 and 40 give "12,40"; none checked gives an
            ' empty string.
            Dim sNIds As String = String.Join(",", lvItems.CheckedItems.Cast(Of ListViewItem)().Select(Function(i) i.Name).ToArray())
            If ListType = ListViewBAL.ListViewType.Area Then
                moPreference.UserSelection.AreaNIds = sNIds
            Else
                moPreference.UserSelection.TimePeriodNIds = sNIds
            End If
        End Sub

        Public Sub ClearFilterString()
            FilterString = String.Empty
        End Sub

        Public Sub SelectAll()
            ' Each change raises ItemChecked, so the selection is rewritten once per item, ending
            ' with every NId.
            For Each oItem As ListViewItem In lvItems.Items
                oItem.Checked = True
            Next
        End Sub

        Public Sub DeselectAll()
            For Each oItem As ListViewItem In lvItems.Items
                oItem.Checked = False
            Next
        End Sub

        ''' <summary>The metadata of the highlighted area.</summary>
        Public Sub ShowMetaDataInfo()
            ' Only areas have metadata here; with nothing highlighted it does nothing.
            If lvItems.SelectedItems.Count = 0 OrElse ListType <> ListViewBAL.ListViewType.Area Then Exit Sub
            Using frmMetadata As New DI_UCMetadataInfoControl.MetaDataInformationForm
                frmMetadata.DBConnection = moConnection
                frmMetadata.DBQueries = moQueries
                frmMetadata.TempFolderPath = TempFolderPath
                ' The item's Name holds the area NId, passed as the middle argument.
                frmMetadata.DisplayMetaInfo(0, CInt(lvItems.SelectedItems(0).Name), 0)
                frmMetadata.ShowDialog(Me.FindForm())
            End Using
        End Sub

    End Class

End Namespace
