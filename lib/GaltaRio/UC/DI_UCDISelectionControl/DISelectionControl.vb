Imports GaltaRio.Lib.DI_LibBAL.Controls
Imports GaltaRio.Lib.DI_LibBAL.UI.UserPreference
Imports GaltaRio.Lib.DI_LibDAL.Connection
Imports GaltaRio.Lib.DI_LibDAL.Queries

Namespace GaltaRio.UC.DI_UCDISelectionControl

    ''' <summary>The selection pane of the time page: available and selected lists (SelectedNids).</summary>
    Public Class DISelectionControl
        Inherits UserControl

        ''' <summary>The selected list changed.</summary>
        Public Event ItemChanged()

        Public Property SelectionType As DISelectionBAL.DISelectionType
        Public Property UserPreferences As UserPreference
        Public Property GlobalColor As Color = Color.Black
        Public Property DockToHorizontal As Boolean
        Public Property MultiSelect As Boolean = True
        Public Property ShowAutoSelector As Boolean
        Public Property ShowAssociatedIcons As Boolean
        Public Property ShowStartDateEndDate As Boolean
        Public Property StartDateEndDateVisible As Boolean
        Public Property SortTimePeriods As SortOrder = SortOrder.Descending
        Public Property XmlLanguageFileNameWPath As String

        Private moSelectedNids As New Dictionary(Of Integer, String)

        ''' <summary>The selected elements: NId and name.</summary>
        Public Property SelectedNids() As Dictionary(Of Integer, String)
            Get
                Return moSelectedNids
            End Get
            Set(ByVal value As Dictionary(Of Integer, String))
                moSelectedNids = If(value, New Dictionary(Of Integer, String))
            End Set
        End Property

        Public Sub LoadDISelectionControl(ByVal selectionType As DISelectionBAL.DISelectionType, ByVal userPreference As UserPreference, ByVal dbConnection As DIConnection, ByVal dbQueries As DIQueries, ByVal autoFill As Boolean)
            ' Listing the time periods belongs to the time page jobs (B T1-T5).
            Throw New NotImplementedException()
        End Sub

        Public Sub SetItemsIntoSelectedList(ByVal nids As String)
            moSelectedNids.Clear()
            If Not String.IsNullOrEmpty(nids) Then
                For Each sNId As String In nids.Split(","c)
                    Dim iNId As Integer
                    ' The names come with the lists when the control is loaded.
                    If Integer.TryParse(sNId.Trim(), iNId) AndAlso Not moSelectedNids.ContainsKey(iNId) Then moSelectedNids.Add(iNId, String.Empty)
                Next
            End If
            RaiseEvent ItemChanged()
        End Sub

        Public Sub ClearSelectedList()
            moSelectedNids.Clear()
            RaiseEvent ItemChanged()
        End Sub

        Public Function GetSelectedItemsDataTable() As DataTable
            Throw New NotImplementedException()
        End Function

        Public Sub ApplyLanguageSettings()
            Me.RightToLeft = If(GaltaRio.Lib.DI_LibBAL.Utility.DILanguage.IsRTL, System.Windows.Forms.RightToLeft.Yes, System.Windows.Forms.RightToLeft.No)
        End Sub

    End Class

End Namespace
