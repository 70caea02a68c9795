Imports GaltaRio.Lib.DI_LibBAL.UI.UserPreference
Imports GaltaRio.Lib.DI_LibDAL.Connection
Imports GaltaRio.Lib.DI_LibDAL.Queries
Imports GaltaRio.UC.DI_UCTreeControl

Namespace GaltaRio.UC.DI_UCTreeSelectionControl

    ''' <summary>
    ''' The selection pane of the indicator, area and source pages: a tree of available elements
    ''' and the list of the selected ones (SelectedNIds).
    ''' </summary>
    Public Class TreeSelectionControl
        Inherits UserControl

        ''' <summary>The selected list changed.</summary>
        Public Event ItemChanged()
        ''' <summary>The IUS button switched between indicators and indicator-unit-subgroup rows.</summary>
        Public Event IUSStateChanged(ByVal showIUS As Boolean)

        Public Property TreeType As TreeType = TreeType.IUS
        Public Property IndicatorClassificationType As ICType = ICType.Sector
        Public Property GlobalColor As Color = Color.Black
        Public Property DockToHorizontal As Boolean
        Public Property IsAutoFill As Boolean
        Public Property IsRTL As Boolean
        Public Property LinesPerPage As Integer = 50
        Public Property Paging As Boolean
        Public Property ShowAreaLevelSelector As Boolean
        Public Property ShowAreaMapForSelection As Boolean
        Public Property ShowAutoSelector As Boolean
        Public Property ShowIUSButton As Boolean
        Public Property ShowSearchIcon As Boolean
        Public Property TempFolderPath As String
        Public Property UserPrefences As UserPreference
        Public Property MapIconFolderPath As String
        Public Property SpatialFolderPath As String
        Public Property CanvasColor As Color = Color.White
        Public Property SelectionColorForMap As Color = Color.Orange
        Public Property LayerColor As Color = Color.LightBlue

        Private ReadOnly moTree As New TreeControl
        Private ReadOnly moSelectedNIds As New List(Of String)

        Public Sub New()
            moTree.Dock = DockStyle.Fill
            Me.Controls.Add(moTree)
        End Sub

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

        Public Sub LoadTreeSelectionControl(ByVal dbConnection As DIConnection, ByVal dbQueries As DIQueries, ByVal languageFile As String, ByVal tempFolder As String, ByVal userPreference As UserPreference)
            ' Listing the element trees belongs to the selection page jobs (B I1-A9-S4).
            Throw New NotImplementedException()
        End Sub

        ''' <summary>Selects the elements of a comma-separated NId list.</summary>
        Public Sub SetItemsIntoSelectedList(ByVal nids As String)
            moSelectedNIds.Clear()
            If Not String.IsNullOrEmpty(nids) Then
                For Each sNId As String In nids.Split(","c)
                    If sNId.Trim().Length > 0 AndAlso Not moSelectedNIds.Contains(sNId.Trim()) Then moSelectedNIds.Add(sNId.Trim())
                Next
            End If
            RaiseEvent ItemChanged()
        End Sub

        Public Sub ClearAllSelectedItems()
            moSelectedNIds.Clear()
            RaiseEvent ItemChanged()
        End Sub

        ''' <summary>Shows only the elements a free-text search found.</summary>
        Public Sub SetSearchResults(ByVal nids As String)
            Throw New NotImplementedException()
        End Sub

        ''' <summary>The selected elements with their names.</summary>
        Public Function GetSelectedItemsDataTable() As DataTable
            Throw New NotImplementedException()
        End Function

        Public Sub ShowMetadataInfo()
            Throw New NotImplementedException()
        End Sub

        Public Sub HideIUSButtonOnly()
            ShowIUSButton = False
        End Sub

        Public Sub ApplyLanguageSettings()
            Me.RightToLeft = If(IsRTL, System.Windows.Forms.RightToLeft.Yes, System.Windows.Forms.RightToLeft.No)
        End Sub

    End Class

End Namespace
