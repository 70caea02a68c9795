Imports GaltaRio.Lib.DI_LibBAL.Controls
Imports GaltaRio.Lib.DI_LibBAL.UI.UserPreference
Imports GaltaRio.Lib.DI_LibDAL.Connection
Imports GaltaRio.Lib.DI_LibDAL.Queries
Imports GaltaRio.UC.Common

Namespace GaltaRio.UC.DI_UCDISelectionControl

    ''' <summary>
    ''' The selection pane of the time page: the time periods of the database (available) and the
    ''' chosen ones (SelectedNids). Every change is written to UserSelection.TimePeriodNIds of
    ''' UserPreferences before ItemChanged is raised.
    ''' </summary>
    Public Class DISelectionControl
        Inherits UserControl

        ''' <summary>The selected list changed.</summary>
        Public Event ItemChanged()

        Public Property SelectionType As DISelectionBAL.DISelectionType
        ''' <summary>
        ''' Every change is written to UserSelection.TimePeriodNIds of this object; when it is
        ''' Nothing, the lists still update and ItemChanged is still raised.
        ''' </summary>
        Public Property UserPreferences As UserPreference
        Public Property GlobalColor As Color = Color.Black
        Public Property DockToHorizontal As Boolean
        ''' <summary>More than one period may be selected; otherwise a new pick replaces the old one.</summary>
        Public Property MultiSelect As Boolean = True
        Public Property ShowAutoSelector As Boolean
        Public Property ShowAssociatedIcons As Boolean
        Public Property StartDateEndDateVisible As Boolean
        Public Property XmlLanguageFileNameWPath As String

        ''' <summary>
        ''' The selection itself, keyed by TimePeriod_NId with the period's text as value; FillLists
        ''' splits the database rows between the two lists by its keys, so the lists only show it.
        ''' </summary>
        Private moSelectedNids As New Dictionary(Of Integer, String)
        ' TimePeriod_NId, TimePeriod, StartDate, EndDate of the database.
        Private mdtTimePeriods As DataTable
        ''' <summary>
        ''' Both lists start sorted descending by the TimePeriod column.
        ''' </summary>
        Private meSortOrder As SortOrder = SortOrder.Descending
        Private mbShowStartDateEndDate As Boolean
        Private ReadOnly lblAvailable As New Label
        Private ReadOnly lblSelected As New Label
        Private WithEvents lvwAvailable As New ListView
        Private WithEvents lvwSelected As New ListView
        Private WithEvents btnSelectHighlighted As New Button
        Private WithEvents btnSelectAll As New Button
        Private WithEvents btnRemoveHighlighted As New Button
        Private WithEvents btnRemoveAll As New Button
        Private ReadOnly tipButtons As New ToolTip

        Public Sub New()
            Dim tlpLayout As New TableLayoutPanel
            tlpLayout.Dock = DockStyle.Fill
            tlpLayout.ColumnCount = 3
            tlpLayout.RowCount = 2
            tlpLayout.ColumnStyles.Add(New ColumnStyle(SizeType.Percent, 50))
            ' The 48-pixel middle column holds the four 38-pixel buttons; the two lists share the
            ' rest equally.
            tlpLayout.ColumnStyles.Add(New ColumnStyle(SizeType.Absolute, 48))
            tlpLayout.ColumnStyles.Add(New ColumnStyle(SizeType.Percent, 50))
            ' Row 0 (22 pixels) holds the two captions, and row 1 holds the lists and the buttons.
            tlpLayout.RowStyles.Add(New RowStyle(SizeType.Absolute, 22))
            tlpLayout.RowStyles.Add(New RowStyle(SizeType.Percent, 100))
            For Each lvwList As ListView In New ListView() {lvwAvailable, lvwSelected}
                lvwList.Dock = DockStyle.Fill
                lvwList.View = View.Details
                lvwList.FullRowSelect = True
                ' Keeps highlighted rows visible while focus is on a button, so the user sees what
                ' > and < will move.
                lvwList.HideSelection = False
                lvwList.Columns.Add(String.Empty, 120)
                ' The start and end date columns begin at width 0, hidden until
                ' ShowStartDateEndDate is set to True.
                lvwList.Columns.Add(String.Empty, 0)
                lvwList.Columns.Add(String.Empty, 0)
            Next
            Dim pnlButtons As New FlowLayoutPanel
            pnlButtons.Dock = DockStyle.Fill
            pnlButtons.FlowDirection = FlowDirection.TopDown
            btnSelectHighlighted.Text = ">"
            btnSelectAll.Text = ">>"
            btnRemoveHighlighted.Text = "<"
            btnRemoveAll.Text = "<<"
            For Each btn As Button In New Button() {btnSelectHighlighted, btnSelectAll, btnRemoveHighlighted, btnRemoveAll}
                btn.Width = 38
                pnlButtons.Controls.Add(btn)
            Next
            lblAvailable.Dock = DockStyle.Fill
            lblSelected.Dock = DockStyle.Fill
            tlpLayout.Controls.Add(lblAvailable, 0, 0)
            tlpLayout.Controls.Add(lblSelected, 2, 0)
            tlpLayout.Controls.Add(lvwAvailable, 0, 1)
            tlpLayout.Controls.Add(pnlButtons, 1, 1)
            tlpLayout.Controls.Add(lvwSelected, 2, 1)
            Me.Controls.Add(tlpLayout)
            ' Fills the captions, headers and tool tips, which the constructor left empty.
            ApplyLanguageSettings()
        End Sub

#Region " Properties "

        ''' <summary>The selected elements: NId and name.</summary>
        Public Property SelectedNids() As Dictionary(Of Integer, String)
            Get
                Return moSelectedNids
            End Get
            Set(ByVal value As Dictionary(Of Integer, String))
                ' Nothing becomes an empty dictionary; otherwise the caller's dictionary itself
                ' becomes the selection, shared with the caller. The lists, the user selection and
                ' ItemChanged are not updated here.
                moSelectedNids = If(value, New Dictionary(Of Integer, String))
            End Set
        End Property

        ''' <summary>Order of the time periods in both lists.</summary>
        Public Property SortTimePeriods() As SortOrder
            Get
                Return meSortOrder
            End Get
            Set(ByVal value As SortOrder)
                meSortOrder = value
                ' The lists are rebuilt in the new order; before LoadDISelectionControl, FillLists
                ' does nothing.
                FillLists()
            End Set
        End Property

        ''' <summary>Shows the start and end dates of the periods beside them.</summary>
        Public Property ShowStartDateEndDate() As Boolean
            Get
                Return mbShowStartDateEndDate
            End Get
            Set(ByVal value As Boolean)
                mbShowStartDateEndDate = value
                For Each lvwList As ListView In New ListView() {lvwAvailable, lvwSelected}
                    ' Both date columns of both lists are either shown at 90 pixels or hidden at
                    ' 0.
                    lvwList.Columns(1).Width = If(value, 90, 0)
                    lvwList.Columns(2).Width = If(value, 90, 0)
                Next
            End Set
        End Property

#End Region

#Region " Methods "

        ''' <summary>Lists the time periods of the database and selects those of the user selection.</summary>
        Public Sub LoadDISelectionControl(ByVal selectionType As DISelectionBAL.DISelectionType, ByVal userPreference As UserPreference, ByVal dbConnection As DIConnection, ByVal dbQueries As DIQueries, ByVal autoFill As Boolean)
            Me.SelectionType = selectionType
            UserPreferences = userPreference
            ' The periods must be read before SelectNIds, which keeps only NIds found in this
            ' table.
            mdtTimePeriods = dbConnection.ExecuteDataTable(dbQueries.Timeperiod.GetTimePeriod(FilterFieldType.None, String.Empty))
            ApplyLanguageSettings()
            ' Loading only shows the stored selection: it neither writes TimePeriodNIds back nor
            ' raises ItemChanged.
            SelectNIds(userPreference.UserSelection.TimePeriodNIds)
            FillLists()
        End Sub

        Public Sub SetItemsIntoSelectedList(ByVal nids As String)
            ' Unlike loading, this replaces the selection, writes it back to the user selection
            ' and raises ItemChanged.
            SelectNIds(nids)
            SelectionChanged()
        End Sub

        ''' <summary>Gives the two lists their context menus (the main window's list menus).</summary>
        Public Sub SetListMenus(ByVal availableMenu As ContextMenu, ByVal selectedMenu As ContextMenu)
            lvwAvailable.ContextMenu = availableMenu
            lvwSelected.ContextMenu = selectedMenu
        End Sub

        ''' <summary>Moves the highlighted items, or all, into the selected list or out of it, as the buttons do.</summary>
        Public Sub MoveItems(ByVal intoSelection As Boolean, ByVal highlightedOnly As Boolean)
            If intoSelection Then
                ' One side is cast to IEnumerable so that both collection types fit the If
                ' operator; it passes either the highlighted rows or every row of the list.
                AddItems(If(highlightedOnly, CType(lvwAvailable.SelectedItems, IEnumerable), lvwAvailable.Items))
            Else
                RemoveItems(If(highlightedOnly, CType(lvwSelected.SelectedItems, IEnumerable), lvwSelected.Items))
            End If
        End Sub

        ''' <summary>
        ''' Empties the selection, writes an empty TimePeriodNIds and raises ItemChanged.
        ''' </summary>
        Public Sub ClearSelectedList()
            moSelectedNids.Clear()
            SelectionChanged()
        End Sub

        ''' <summary>The selected periods: TimePeriod_NId, TimePeriod, StartDate, EndDate.</summary>
        Public Function GetSelectedItemsDataTable() As DataTable
            ' Returns Nothing before LoadDISelectionControl.
            If mdtTimePeriods Is Nothing Then Return Nothing
            ' Clone copies only the columns, so the result has the database table's schema and
            ' just the selected rows, in the lists' sort order.
            Dim dtSelected As DataTable = mdtTimePeriods.Clone()
            For Each oRow As DataRow In SortedRows()
                If moSelectedNids.ContainsKey(CInt(oRow("TimePeriod_NId"))) Then dtSelected.ImportRow(oRow)
            Next
            Return dtSelected
        End Function

        Public Sub ApplyLanguageSettings()
            Me.RightToLeft = If(GaltaRio.Lib.DI_LibBAL.Utility.DILanguage.IsRTL, System.Windows.Forms.RightToLeft.Yes, System.Windows.Forms.RightToLeft.No)
            lblAvailable.Text = CommonUtility.LanguageText("AVAILABLE", "Available")
            lblSelected.Text = CommonUtility.LanguageText("SELECTED", "Selected")
            For Each lvwList As ListView In New ListView() {lvwAvailable, lvwSelected}
                lvwList.Columns(0).Text = CommonUtility.LanguageText("TIMEPERIOD", "Time Period")
                lvwList.Columns(1).Text = CommonUtility.LanguageText("STARTDATE", "Start date")
                lvwList.Columns(2).Text = CommonUtility.LanguageText("ENDDATE", "End date")
            Next
            tipButtons.SetToolTip(btnSelectHighlighted, CommonUtility.LanguageText("SELECTHIGHLIGHTED", "Select highlighted"))
            tipButtons.SetToolTip(btnSelectAll, CommonUtility.LanguageText("SELECTALL", "Select all"))
            tipButtons.SetToolTip(btnRemoveHighlighted, CommonUtility.LanguageText("REMOVEHIGHLIGHTED", "Remove highlighted"))
            tipButtons.SetToolTip(btnRemoveAll, CommonUtility.LanguageText("REMOVEALL", "Remove all"))
        End Sub

#End Region

#Region " Private "

        ''' <summary>Selects the periods of the NId list that the database has.</summary>
        Private Sub SelectNIds(ByVal nids As String)
            moSelectedNids.Clear()
            If mdtTimePeriods Is Nothing Then Exit Sub
            ' For example, "3, 5,x,3,99" keeps 3 and 5 if the table has them: "x" does not parse,
            ' the second 3 is a duplicate, and 99 is dropped when no row has it. An empty string
            ' gives an empty selection.
            For Each sNId As String In CStr(nids).Split(","c)
                Dim iNId As Integer
                If Not Integer.TryParse(sNId.Trim(), iNId) OrElse moSelectedNids.ContainsKey(iNId) Then Continue For
                ' iNId is a parsed integer, so the filter expression is always a plain comparison
                ' with a number.
                Dim oRows() As DataRow = mdtTimePeriods.Select("TimePeriod_NId = " & iNId.ToString())
                ' The value kept is the TimePeriod text of the first matching row.
                If oRows.Length > 0 Then moSelectedNids.Add(iNId, oRows(0)("TimePeriod").ToString())
            Next
        End Sub

        Private Function SortedRows() As DataRow()
            ' An empty filter takes every row, so only the sort by the TimePeriod column is
            ' applied.
            Return mdtTimePeriods.Select(String.Empty, "TimePeriod" & If(meSortOrder = SortOrder.Descending, " DESC", " ASC"))
        End Function

        ''' <summary>Writes the selection to the user selection, shows it and raises ItemChanged.</summary>
        Private Sub SelectionChanged()
            If UserPreferences IsNot Nothing Then
                Dim oNIds As New List(Of String)
                For Each iNId As Integer In moSelectedNids.Keys
                    oNIds.Add(iNId.ToString())
                Next
                ' Keys are joined in the dictionary's enumeration order, so keys 5 and 3 give
                ' "5,3"; an empty selection gives an empty string.
                UserPreferences.UserSelection.TimePeriodNIds = String.Join(",", oNIds.ToArray())
            End If
            ' The lists are rebuilt before ItemChanged, so handlers see them in step with the
            ' selection.
            FillLists()
            RaiseEvent ItemChanged()
        End Sub

        Private Sub FillLists()
            If mdtTimePeriods Is Nothing Then Exit Sub
            ' BeginUpdate and EndUpdate stop the lists from redrawing for each added item.
            lvwAvailable.BeginUpdate()
            lvwSelected.BeginUpdate()
            lvwAvailable.Items.Clear()
            lvwSelected.Items.Clear()
            For Each oRow As DataRow In SortedRows()
                Dim oItem As New ListViewItem(oRow("TimePeriod").ToString())
                ' The Name carries the NId that AddItems and RemoveItems read back with CInt.
                oItem.Name = oRow("TimePeriod_NId").ToString()
                oItem.SubItems.Add(DateText(oRow("StartDate")))
                oItem.SubItems.Add(DateText(oRow("EndDate")))
                ' Each row goes into exactly one of the two lists.
                If moSelectedNids.ContainsKey(CInt(oRow("TimePeriod_NId"))) Then
                    lvwSelected.Items.Add(oItem)
                Else
                    lvwAvailable.Items.Add(oItem)
                End If
            Next
            lvwAvailable.EndUpdate()
            lvwSelected.EndUpdate()
        End Sub

        Private Shared Function DateText(ByVal value As Object) As String
            ' Empty cells (DBNull) show nothing, dates use the short date format of the current
            ' culture, and other values show their text.
            If IsDBNull(value) OrElse value Is Nothing Then Return String.Empty
            If TypeOf value Is Date Then Return CDate(value).ToShortDateString()
            Return value.ToString()
        End Function

        Private Sub AddItems(ByVal items As IEnumerable)
            ' Only the dictionary changes during the loop; SelectionChanged rebuilds the list
            ' collection being walked afterwards, so it is not modified while it is enumerated.
            For Each oItem As ListViewItem In items
                ' In single-select mode the selection is cleared before each item, so only the
                ' last item stays: >> over three rows keeps the third in list order, and earlier
                ' picks are dropped.
                If Not MultiSelect Then moSelectedNids.Clear()
                ' Assigning through the indexer adds or overwrites, so adding an NId that is
                ' already selected raises no error.
                moSelectedNids(CInt(oItem.Name)) = oItem.Text
            Next
            ' Called even when no item was moved, so ItemChanged is raised for an empty highlight
            ' too.
            SelectionChanged()
        End Sub

        Private Sub RemoveItems(ByVal items As IEnumerable)
            For Each oItem As ListViewItem In items
                ' Removing an NId that is not in the selection leaves the dictionary unchanged.
                moSelectedNids.Remove(CInt(oItem.Name))
            Next
            SelectionChanged()
        End Sub

        ''' <summary>
        ''' A double-click on the available list works as the &gt; button.
        ''' </summary>
        Private Sub btnSelectHighlighted_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnSelectHighlighted.Click, lvwAvailable.DoubleClick
            AddItems(lvwAvailable.SelectedItems)
        End Sub

        Private Sub btnSelectAll_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnSelectAll.Click
            AddItems(lvwAvailable.Items)
        End Sub

        ''' <summary>
        ''' A double-click on the selected list works as the &lt; button.
        ''' </summary>
        Private Sub btnRemoveHighlighted_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnRemoveHighlighted.Click, lvwSelected.DoubleClick
            RemoveItems(lvwSelected.SelectedItems)
        End Sub

        Private Sub btnRemoveAll_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnRemoveAll.Click
            RemoveItems(lvwSelected.Items)
        End Sub

#End Region

    End Class

End Namespace
