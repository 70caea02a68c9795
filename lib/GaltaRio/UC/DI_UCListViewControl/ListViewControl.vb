Imports GaltaRio.Lib.DI_LibBAL.Controls
Imports GaltaRio.Lib.DI_LibBAL.UI.UserPreference
Imports GaltaRio.Lib.DI_LibDAL.Connection
Imports GaltaRio.Lib.DI_LibDAL.Queries

Namespace GaltaRio.UC.DI_UCListViewControl

    ''' <summary>
    ''' A checked list of areas (of one level) or time periods; the checked NIds are written into
    ''' the user selection of the preference it was loaded with.
    ''' </summary>
    Public Class ListViewControl
        Inherits UserControl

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

        Private ReadOnly lvItems As New ListView

        Public Sub New()
            lvItems.Dock = DockStyle.Fill
            lvItems.View = View.List
            lvItems.CheckBoxes = True
            Me.Controls.Add(lvItems)
        End Sub

        Public Sub LoadListViewControl(ByVal listType As ListViewBAL.ListViewType, ByVal dbConnection As DIConnection, ByVal dbQueries As DIQueries, ByVal showCheckBoxes As Boolean, ByVal userPreference As UserPreference, Optional ByVal rangeNIds As String = "")
            ' Listing areas and time periods with data belongs to the report settings job (G-J3).
            Throw New NotImplementedException()
        End Sub

        Public Sub ClearFilterString()
            FilterString = String.Empty
        End Sub

        Public Sub SelectAll()
            For Each oItem As ListViewItem In lvItems.Items
                oItem.Checked = True
            Next
        End Sub

        Public Sub DeselectAll()
            For Each oItem As ListViewItem In lvItems.Items
                oItem.Checked = False
            Next
        End Sub

        Public Sub ShowMetaDataInfo()
            Throw New NotImplementedException()
        End Sub

    End Class

End Namespace
