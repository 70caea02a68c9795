Imports GaltaRio.Lib.DI_LibDAL.Connection
Imports GaltaRio.Lib.DI_LibDAL.Queries

Namespace GaltaRio.UC.DI_UCCommentsControl

    ''' <summary>
    ''' The notes (comments) pane of the data view: the approved notes of the data rows
    ''' di_prp_NIds, and the filter the data view applies from them (Apply: the data view's rows
    ''' with notes, or only the shown page marked; Related: the data of all notes; Reset: back to
    ''' the data view before).
    ''' </summary>
    Public Class CommentsControl
        Inherits UserControl

        ''' <summary>
        ''' Raised by the Reset button; unlike Apply and Related, it leaves the filter properties as
        ''' they were, so handlers still see the filter of the last Apply or Related.
        ''' </summary>
        Public Event uctNotes1_btnReset_Click()
        ''' <summary>
        ''' Raised by the Related button after SetFilter(False), so di_prp_IsDataview is False when
        ''' handlers run.
        ''' </summary>
        Public Event uctNotes1_ShwRelatedDetails()
        ''' <summary>
        ''' Raised by the Apply button after SetFilter(True); handlers read the filter from the
        ''' di_prp_ properties, which are current by then.
        ''' </summary>
        Public Event uctNotes1_btnApply_Click()

        ''' <summary>
        ''' Set only by LoadCommentsControl, together with moQueries; while it is Nothing, FillNotes
        ''' leaves the list empty, so di_prp_NIds may be set before loading.
        ''' </summary>
        Private moConnection As DIConnection
        Private moQueries As DIQueries
        ''' <summary>
        ''' Never Nothing, because the setter turns Nothing into an empty string; an empty list of
        ''' IDs means no notes are queried.
        ''' </summary>
        Private msNIds As String = String.Empty
        Private WithEvents moNotes As New ListView()
        Private WithEvents moClassification As New ComboBox()
        Private WithEvents moWithComments As New CheckBox()
        Private WithEvents moApply As New Button()
        Private WithEvents moRelated As New Button()
        Private WithEvents moReset As New Button()

        ''' <summary>Comma-separated Data_NIds whose notes are shown.</summary>
        Public Property di_prp_NIds() As String
            Get
                Return msNIds
            End Get
            Set(ByVal value As String)
                msNIds = If(value, String.Empty)
                ' Each assignment queries the notes again at once, with the classification chosen
                ' at that moment.
                FillNotes()
            End Set
        End Property

        ''' <summary>0 all notes, 1 the notes of one classification.</summary>
        Public Property di_prp_FilterCondition As Integer
        ''' <summary>True: within the data view's rows; False: the data of all notes.</summary>
        Public Property di_prp_IsDataview As Boolean
        ''' <summary>True: the data view keeps only its rows with notes; False: the page's rows with notes are marked.</summary>
        Public Property di_prp_WithComments As Boolean
        Public Property di_prp_ClassificationNId As String = String.Empty
        ''' <summary>
        ''' SetFilter fills it from the first highlighted note's Notes_NId, or "-1" when no note is
        ''' highlighted.
        ''' </summary>
        Public Property di_prp_NoteNId As String = String.Empty
        ''' <summary>
        ''' SetFilter sets it to "-1" on every Apply and Related.
        ''' </summary>
        Public Property di_prp_ProfileNId As String = String.Empty
        Public Property di_prp_Action As Integer = -1
        Public Property di_prp_DVNIdspath As String = String.Empty
        Public Property di_prp_LastProfileNId As String = String.Empty
        Public Property di_prp_UserIsAdmin As Boolean
        Public Property di_prp_giAppFontSize As Integer
        Public Property di_prp_giAppFontStyle As Integer
        Public Property di_prp_giButtonFontSize As Integer
        Public Property di_prp_giButtonFontStyle As Integer
        Public Property di_prp_gsAppFontName As String = String.Empty
        Public Property di_prp_gsButtonFont As String = String.Empty

        Public Sub New()
            Dim oBar As New FlowLayoutPanel()
            oBar.Dock = DockStyle.Bottom
            oBar.Height = 30
            moClassification.DropDownStyle = ComboBoxStyle.DropDownList
            moClassification.Width = 180
            moWithComments.AutoSize = True
            For Each oButton As Button In New Button() {moApply, moRelated, moReset}
                oButton.AutoSize = True
            Next
            oBar.Controls.AddRange(New Control() {moClassification, moWithComments, moApply, moRelated, moReset})
            moNotes.Dock = DockStyle.Fill
            moNotes.View = View.Details
            moNotes.FullRowSelect = True
            ' Headers start empty and ApplyLanguageSettings names them; FillNotes fills the three
            ' columns in this order: note, classification, date.
            moNotes.Columns.Add(String.Empty, 420)
            moNotes.Columns.Add(String.Empty, 160)
            moNotes.Columns.Add(String.Empty, 130)
            ' The list is added before the bar, so it is ahead in z-order and is docked last,
            ' taking only the space the bottom bar leaves.
            Me.Controls.Add(moNotes)
            Me.Controls.Add(oBar)
            ApplyLanguageSettings()
        End Sub

        ''' <summary>
        ''' Connects the pane to the database: the classifications of notes, after an "All"
        ''' entry (AllOption) or from the first one (FirstRow), and the notes of di_prp_NIds.
        ''' </summary>
        Public Sub LoadCommentsControl(ByVal dbConnection As DIConnection, ByVal dbQueries As DIQueries, ByVal mode As Mode)
            moConnection = dbConnection
            moQueries = dbQueries
            moClassification.Items.Clear()
            ' The "All" entry has the key "-1", the same value ChosenClassification returns with
            ' nothing selected, so both mean no classification filter.
            If mode = Mode.AllOption Then moClassification.Items.Add(New KeyValuePair(Of String, String)("-1", Common.CommonUtility.LanguageText("ALL", "All")))
            ' Classifications come from the language table of Notes_Classification, sorted by
            ' name; keys and names are both kept as strings.
            For Each oRow As DataRow In moConnection.ExecuteDataTable("SELECT Classification_NId, Classification_Name FROM " & moQueries.LanguageTableName("Notes_Classification") & " ORDER BY Classification_Name").Rows
                moClassification.Items.Add(New KeyValuePair(Of String, String)(oRow("Classification_NId").ToString(), oRow("Classification_Name").ToString()))
            Next
            ' The combo shows the Value (the name) of each KeyValuePair, and ChosenClassification
            ' reads back the Key (the NId).
            moClassification.DisplayMember = "Value"
            ' Moving the selection to the first entry raises SelectedIndexChanged, which already
            ' refills the notes with the new connection.
            If moClassification.Items.Count > 0 Then moClassification.SelectedIndex = 0
            moWithComments.Checked = di_prp_WithComments
            ' Still needed when there are no classifications: then no index is set and no event
            ' fires, so the notes are filled here with the "-1" filter.
            FillNotes()
        End Sub

        Public Sub ApplyLanguageSettings()
            Me.RightToLeft = If(GaltaRio.Lib.DI_LibBAL.Utility.DILanguage.IsRTL, System.Windows.Forms.RightToLeft.Yes, System.Windows.Forms.RightToLeft.No)
            moNotes.Columns(0).Text = Common.CommonUtility.LanguageText("COMMENTS", "Comments")
            moNotes.Columns(1).Text = Common.CommonUtility.LanguageText("CLASSIFICATION", "Classification")
            moNotes.Columns(2).Text = Common.CommonUtility.LanguageText("DATE", "Date")
            moWithComments.Text = Common.CommonUtility.LanguageText("WITHCOMMENTS", "Only data with comments")
            moApply.Text = Common.CommonUtility.LanguageText("APPLY", "Apply")
            moRelated.Text = Common.CommonUtility.LanguageText("RELATEDDATA", "All commented data")
            moReset.Text = Common.CommonUtility.LanguageText("RESET", "Reset")
        End Sub

        ''' <summary>The approved notes of di_prp_NIds, of the chosen classification.</summary>
        Private Sub FillNotes()
            moNotes.Items.Clear()
            ' Before LoadCommentsControl, or with no Data_NIds, the list is left empty.
            If moConnection Is Nothing OrElse String.IsNullOrEmpty(msNIds) Then Exit Sub
            Dim sClassification As String = ChosenClassification()
            ' "-1" is passed on as an empty classification, and only notes with
            ' CheckedStatus.Checked are asked for.
            Dim sSQL As String = moQueries.Notes.GetNotes_Data(String.Empty, msNIds, String.Empty, If(sClassification = "-1", String.Empty, sClassification), CheckedStatus.Checked)
            For Each oRow As DataRow In moConnection.ExecuteDataTable(sSQL).Rows
                Dim oItem As New ListViewItem(oRow("Notes").ToString())
                ' The name is looked up among the combo's entries; a classification not listed
                ' there shows an empty cell.
                oItem.SubItems.Add(ClassificationName(oRow("Classification_NId").ToString()))
                oItem.SubItems.Add(oRow("Notes_DateTime").ToString())
                ' The Tag keeps the Notes_NId that SetFilter reads into di_prp_NoteNId.
                oItem.Tag = oRow("Notes_NId").ToString()
                moNotes.Items.Add(oItem)
            Next
        End Sub

        Private Function ChosenClassification() As String
            If moClassification.SelectedItem Is Nothing Then Return "-1"
            ' Every entry is a KeyValuePair(Of String, String), as LoadCommentsControl adds them,
            ' so the cast holds.
            Return CType(moClassification.SelectedItem, KeyValuePair(Of String, String)).Key
        End Function

        Private Function ClassificationName(ByVal classificationNId As String) As String
            For Each oItem As KeyValuePair(Of String, String) In moClassification.Items
                If oItem.Key = classificationNId Then Return oItem.Value
            Next
            Return String.Empty
        End Function

        ''' <summary>The filter properties from the pane's choices.</summary>
        Private Sub SetFilter(ByVal isDataView As Boolean)
            di_prp_ClassificationNId = ChosenClassification()
            ' For example, the "All" entry gives "-1" and condition 0; a classification with NId 7
            ' gives "7" and condition 1.
            di_prp_FilterCondition = If(di_prp_ClassificationNId = "-1", 0, 1)
            di_prp_IsDataview = isDataView
            ' Read from the check box, so it may differ from the value the property had before
            ' LoadCommentsControl.
            di_prp_WithComments = moWithComments.Checked
            ' Only the first highlighted note counts; when none is highlighted the value is "-1".
            di_prp_NoteNId = If(moNotes.SelectedItems.Count > 0, CStr(moNotes.SelectedItems(0).Tag), "-1")
            di_prp_ProfileNId = "-1"
        End Sub

        Private Sub moClassification_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles moClassification.SelectedIndexChanged
            ' Each change of classification runs the notes query again.
            FillNotes()
        End Sub

        Private Sub moApply_Click(ByVal sender As Object, ByVal e As EventArgs) Handles moApply.Click
            ' The properties are set before the event so handlers read this click's choices.
            SetFilter(True)
            RaiseEvent uctNotes1_btnApply_Click()
        End Sub

        Private Sub moRelated_Click(ByVal sender As Object, ByVal e As EventArgs) Handles moRelated.Click
            SetFilter(False)
            RaiseEvent uctNotes1_ShwRelatedDetails()
        End Sub

        Private Sub moReset_Click(ByVal sender As Object, ByVal e As EventArgs) Handles moReset.Click
            RaiseEvent uctNotes1_btnReset_Click()
        End Sub

    End Class

End Namespace
