Imports GaltaRio.Lib.DI_LibDAL.Connection
Imports GaltaRio.Lib.DI_LibDAL.Queries

Namespace GaltaRio.UC.DI_UCRecommendedSourceUIControl

    ''' <summary>Lists the recommended-source ranks or labels of a selection; the ones the user unticks are reported.</summary>
    Public Class DIRecommendedSourceUIControl
        Inherits UserControl

        Private WithEvents moByRank As New RadioButton()
        Private WithEvents moByLabel As New RadioButton()
        Private WithEvents moList As New CheckedListBox()
        ''' <summary>
        ''' Distinct ranks found by the last load, sorted by their numeric value. They are shown
        ''' while the rank button is checked.
        ''' </summary>
        Private moRanks As New List(Of String)
        ''' <summary>
        ''' Distinct labels found by the last load, sorted as text. They are shown while the label
        ''' button is checked.
        ''' </summary>
        Private moLabels As New List(Of String)
        ''' <summary>
        ''' True while FillList rebuilds the list. Any ItemCheck events raised as items are added
        ''' are then ignored and do not overwrite DeletedRanks or DeletedLabels.
        ''' </summary>
        Private mbFilling As Boolean

        ''' <summary>Comma-separated ranks the user unticked.</summary>
        Public Property DeletedRanks As String = String.Empty
        ''' <summary>Comma-separated labels the user unticked.</summary>
        Public Property DeletedLabels As String = String.Empty

        Public Sub New()
            ' A strip across the top holds the two radio buttons, and the checked list fills the
            ' rest.
            Dim oTop As New FlowLayoutPanel()
            oTop.Dock = DockStyle.Top
            oTop.Height = 26
            moByRank.AutoSize = True
            moByRank.Text = Common.CommonUtility.LanguageText("RANK", "Rank")
            ' Rank is the starting choice, so a new control reports GridBased until told
            ' otherwise.
            moByRank.Checked = True
            moByLabel.AutoSize = True
            moByLabel.Text = Common.CommonUtility.LanguageText("LABEL", "Label")
            oTop.Controls.Add(moByRank)
            oTop.Controls.Add(moByLabel)
            moList.Dock = DockStyle.Fill
            moList.CheckOnClick = True
            moList.IntegralHeight = False
            ' The list is added before the top strip. WinForms docks the last-added control first,
            ' so the strip takes the top edge and the list fills what is left.
            Me.Controls.Add(moList)
            Me.Controls.Add(oTop)
        End Sub

        ''' <summary>By rank (GridBased) or by label (LabelBased); setting it shows that list.</summary>
        Public Property RecommendedSourceType() As RecommendedSourceType
            Get
                ' Anything but the label button counts as GridBased. Subgroup is therefore never
                ' returned, and MultiSource shares GridBased's value.
                Return If(moByLabel.Checked, RecommendedSourceType.LabelBased, RecommendedSourceType.GridBased)
            End Get
            Set(ByVal value As RecommendedSourceType)
                ' Any value other than LabelBased, Subgroup included, selects rank. CheckedChanged
                ' already refills the list when the button state changes; the explicit FillList
                ' covers the case where the button was already checked but the deleted strings
                ' have changed.
                If value = RecommendedSourceType.LabelBased Then moByLabel.Checked = True Else moByRank.Checked = True
                FillList()
            End Set
        End Property

        ''' <summary>
        ''' The ranks (IC_IUS_Order) and labels (IC_IUS_Label) of the sources of the selection's
        ''' data; the ones in the selection's DeletedRanks are unticked.
        ''' </summary>
        Public Sub LoadDIRecommendedSourceUIControl(ByVal userSelection As GaltaRio.Lib.DI_LibDAL.UserSelection.UserSelection, ByVal dbConnection As DIConnection, ByVal dbQueries As DIQueries)
            ' With ShowIUS set, or with no ids at all, the selection's ids are passed on
            ' unchanged. Otherwise they are replaced by the ids found by the indicator lookup
            ' below.
            Dim sIUSNIds As String = userSelection.IndicatorNIds
            If Not userSelection.ShowIUS AndAlso Not String.IsNullOrEmpty(sIUSNIds) Then
                ' The query takes IUS: those of the selected indicators.
                Dim oIUS As New List(Of String)
                For Each oRow As DataRow In dbConnection.ExecuteDataTable(dbQueries.IUS.GetIUSFromIndicator(sIUSNIds)).Rows
                    oIUS.Add(oRow("IUSNId").ToString())
                Next
                ' If the indicators have no IUS rows, this becomes an empty string, and the source
                ' query receives that.
                sIUSNIds = String.Join(",", oIUS.ToArray())
            End If
            ' Both lists are rebuilt from scratch on every load, so values from an earlier
            ' selection do not linger.
            moRanks.Clear()
            moLabels.Clear()
            With userSelection
                For Each oRow As DataRow In dbConnection.ExecuteDataTable(dbQueries.RecommendedSources.GetForRecommendedSourceEntries(sIUSNIds, .TimePeriodNIds, .AreaNIds, .SourceNIds)).Rows
                    ' Null values are skipped. Each rank or label is kept once however many rows
                    ' share it; at this point they are compared as text.
                    If Not IsDBNull(oRow("IC_IUS_Order")) AndAlso Not moRanks.Contains(oRow("IC_IUS_Order").ToString()) Then moRanks.Add(oRow("IC_IUS_Order").ToString())
                    If Not IsDBNull(oRow("IC_IUS_Label")) AndAlso Not moLabels.Contains(oRow("IC_IUS_Label").ToString()) Then moLabels.Add(oRow("IC_IUS_Label").ToString())
                Next
            End With
            ' Ranks sort by integer value, so "2" comes before "10" (as text, "10" would come
            ' first). Every rank must therefore convert with CInt.
            moRanks.Sort(Function(a, b) CInt(a).CompareTo(CInt(b)))
            moLabels.Sort()
            ' The saved deletions belong to the selection's chosen mode. UndoChanges puts them in
            ' the matching property, clears the other property and shows that mode's list.
            UndoChanges(userSelection.DataViewFilters.DeletedRanks, userSelection.DataViewFilters.ShowRecommendedSourceByRank)
        End Sub

        ''' <summary>Ticks everything again.</summary>
        Public Sub Reset()
            ' Clearing both strings before FillList ticks every item of the shown list. The chosen
            ' mode stays as it was.
            DeletedRanks = String.Empty
            DeletedLabels = String.Empty
            FillList()
        End Sub

        ''' <summary>Restores the unticked ranks (byRank) or labels saved before.</summary>
        Public Sub UndoChanges(ByVal deleted As String, ByVal byRank As Boolean)
            ' Only one mode's deletions survive. Restoring ranks wipes the labels, and restoring
            ' labels wipes the ranks.
            If byRank Then
                DeletedRanks = deleted
                DeletedLabels = String.Empty
            Else
                DeletedLabels = deleted
                DeletedRanks = String.Empty
            End If
            ' Setting the type calls FillList, which ticks every item not named in the restored
            ' string.
            RecommendedSourceType = If(byRank, RecommendedSourceType.GridBased, RecommendedSourceType.LabelBased)
        End Sub

        ''' <summary>The ranks or labels, ticked unless deleted.</summary>
        Private Sub FillList()
            ' Splitting gives exact strings to match. For example, "1,3" unticks items "1" and "3"
            ' but not "13". An empty string splits into one empty entry, which matches no
            ' non-empty item.
            Dim sDeleted As New List(Of String)(DeletedItems.Split(","c))
            mbFilling = True
            moList.Items.Clear()
            ' Which list is shown depends on the label radio button as it stands at this moment.
            For Each sItem As String In If(moByLabel.Checked, moLabels, moRanks)
                moList.Items.Add(sItem, Not sDeleted.Contains(sItem))
            Next
            mbFilling = False
        End Sub

        Private ReadOnly Property DeletedItems() As String
            Get
                Return If(moByLabel.Checked, DeletedLabels, DeletedRanks)
            End Get
        End Property

        Private Sub moByRank_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles moByRank.CheckedChanged, moByLabel.CheckedChanged
            ' Both buttons share this handler, and it fires for the button being unchecked as well
            ' as the one being checked. Acting only on Checked rebuilds the list once per switch.
            If CType(sender, RadioButton).Checked Then FillList()
        End Sub

        ''' <summary>Keeps the unticked items of the list shown.</summary>
        Private Sub moList_ItemCheck(ByVal sender As Object, ByVal e As ItemCheckEventArgs) Handles moList.ItemCheck
            ' Skip the events raised while FillList is adding items.
            If mbFilling Then Exit Sub
            Dim oUnticked As New List(Of String)
            For i As Integer = 0 To moList.Items.Count - 1
                ' ItemCheck fires before the new state is stored, so the clicked item's state
                ' comes from e.NewValue and the others come from the list. For example, with items
                ' 1, 2 and 3 all ticked, unticking 2 gives "2".
                Dim bChecked As Boolean = If(i = e.Index, e.NewValue = CheckState.Checked, moList.GetItemChecked(i))
                If Not bChecked Then oUnticked.Add(moList.Items(i).ToString())
            Next
            ' Only the shown mode's string is replaced; the other mode's string keeps its value.
            If moByLabel.Checked Then DeletedLabels = String.Join(",", oUnticked.ToArray()) Else DeletedRanks = String.Join(",", oUnticked.ToArray())
        End Sub

    End Class

End Namespace
