Imports GaltaRio.Lib.DI_LibDAL.Connection
Imports GaltaRio.Lib.DI_LibDAL.Queries

Namespace GaltaRio.Lib.DI_LibBAL.UI.DataViewPage

    ''' <summary>
    ''' The data of the user's selection, page by page, with its filters, sort and the lookup
    ''' tables the data page and the presentations read.
    ''' </summary>
    Public Class DIDataView

#Region " Variables "

        Private moUserPreference As UserPreference.UserPreference
        Private moConnection As DIConnection
        Private moQueries As DIQueries
        Private msMaskFolder As String
        Private msCommentDataNIds As String
        Private mbCancelBackground As Boolean

        ''' <summary>
        ''' Raised by the background fetch after each page.
        ''' </summary>
        Public Event PagingProgress(ByVal PageExecuted As Integer, ByVal TotalPages As Integer)

#End Region

#Region " New "

        ''' <param name="maskFolder">folder of the metadata mask files</param>
        ''' <param name="commentDataNIds">when not empty, only these Data_NIds (comma list, "-1" for none)</param>
        Public Sub New(ByVal userPreference As UserPreference.UserPreference, ByVal connection As DIConnection, ByVal queries As DIQueries, ByVal maskFolder As String, ByVal commentDataNIds As String)
            moUserPreference = userPreference
            moConnection = connection
            moQueries = queries
            msMaskFolder = maskFolder
            msCommentDataNIds = commentDataNIds
        End Sub

#End Region

#Region " Counts "

        Public ReadOnly Property PageCount() As Integer
            Get
                Throw New NotImplementedException()
            End Get
        End Property

        Public ReadOnly Property RecordCount() As Integer
            Get
                Throw New NotImplementedException()
            End Get
        End Property

        Public ReadOnly Property PresentationRecordCount() As Integer
            Get
                Throw New NotImplementedException()
            End Get
        End Property

        Public Function GetRecordCountCaption() As String
            Throw New NotImplementedException()
        End Function

#End Region

#Region " Pages "

        Public Function GetPageData(ByVal pageNo As Integer) As DataView
            Throw New NotImplementedException()
        End Function

        ''' <summary>
        ''' The Data_NIds of a page, each followed by a comma.
        ''' </summary>
        Public Function GetPageDataNIds(ByVal pageNo As Integer) As String
            Throw New NotImplementedException()
        End Function

        Public Sub GenerateAllPages()
            Throw New NotImplementedException()
        End Sub

        Public Sub ApplyFilters()
            Throw New NotImplementedException()
        End Sub

        Public Sub ApplySort()
            Throw New NotImplementedException()
        End Sub

        Public Function UpdateSortFields() As String
            Throw New NotImplementedException()
        End Function

        ''' <summary>
        ''' Fetches the remaining pages on a background thread, raising PagingProgress.
        ''' </summary>
        Public Sub RunBackgroundProcess()
            Throw New NotImplementedException()
        End Sub

        ''' <summary>
        ''' Stops the background fetch, if one runs.
        ''' </summary>
        Public Sub CancelBackgroundProcess()
            mbCancelBackground = True
        End Sub

        Public Sub ApplyLanguageSettings()
            Throw New NotImplementedException()
        End Sub

#End Region

#Region " Data "

        Public ReadOnly Property MainDataTable() As DataTable
            Get
                Throw New NotImplementedException()
            End Get
        End Property

        ''' <summary>
        ''' The rows not deleted, for the presentations.
        ''' </summary>
        Public Function GetPresentationData() As DataView
            Throw New NotImplementedException()
        End Function

        Public ReadOnly Property AllDataNIDs() As DataTable
            Get
                Throw New NotImplementedException()
            End Get
        End Property

        Public ReadOnly Property FilteredDataNIds() As DataTable
            Get
                Throw New NotImplementedException()
            End Get
        End Property

        Public ReadOnly Property IUSNIds() As String
            Get
                Throw New NotImplementedException()
            End Get
        End Property

        Public ReadOnly Property TimePeriodNIds() As String
            Get
                Throw New NotImplementedException()
            End Get
        End Property

        Public ReadOnly Property AreaNIds() As String
            Get
                Throw New NotImplementedException()
            End Get
        End Property

        ''' <summary>
        ''' Per IUS: count, minimum, maximum, mean, standard deviation and variance, with the
        ''' data of each IUS as child rows.
        ''' </summary>
        Public Function GetStatsTable() As DataSet
            Throw New NotImplementedException()
        End Function

#End Region

#Region " Lookup tables "

        Public ReadOnly Property SubgroupInfo() As DataTable
            Get
                Throw New NotImplementedException()
            End Get
        End Property

        Public ReadOnly Property IUSICNIdInfo() As DataTable
            Get
                Throw New NotImplementedException()
            End Get
        End Property

        Public ReadOnly Property IUSSource() As DataTable
            Get
                Throw New NotImplementedException()
            End Get
        End Property

        Public ReadOnly Property IUSIndicator() As DataTable
            Get
                Throw New NotImplementedException()
            End Get
        End Property

        Public ReadOnly Property IUSUnit() As DataTable
            Get
                Throw New NotImplementedException()
            End Get
        End Property

        Public ReadOnly Property IUSSubgroupVal() As DataTable
            Get
                Throw New NotImplementedException()
            End Get
        End Property

        Public ReadOnly Property IndicatorUnit() As DataTable
            Get
                Throw New NotImplementedException()
            End Get
        End Property

        Public ReadOnly Property Units() As DataTable
            Get
                Throw New NotImplementedException()
            End Get
        End Property

        Public ReadOnly Property IndicatorSubgroupVal() As DataTable
            Get
                Throw New NotImplementedException()
            End Get
        End Property

        Public ReadOnly Property SubgroupVals() As DataTable
            Get
                Throw New NotImplementedException()
            End Get
        End Property

        Public ReadOnly Property MetadataIndicator() As DataTable
            Get
                Throw New NotImplementedException()
            End Get
        End Property

        Public ReadOnly Property MetadataArea() As DataTable
            Get
                Throw New NotImplementedException()
            End Get
        End Property

        Public ReadOnly Property MetadataSource() As DataTable
            Get
                Throw New NotImplementedException()
            End Get
        End Property

        ''' <summary>
        ''' The deleted units in the other form ("'Indicator_NId_Unit_NId'" pairs or plain
        ''' Unit_NIds), for when the by-indicator switch flips.
        ''' </summary>
        Public Function GetTransformedDeletedUnitNIDs(ByVal userSelection As DI_LibDAL.UserSelection.UserSelection) As String
            Throw New NotImplementedException()
        End Function

        Public Function GetTransformedDeletedSubgroupValNIDs(ByVal userSelection As DI_LibDAL.UserSelection.UserSelection) As String
            Throw New NotImplementedException()
        End Function

#End Region

    End Class

End Namespace
