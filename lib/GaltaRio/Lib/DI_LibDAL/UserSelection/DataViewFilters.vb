Imports System.IO
Imports System.Xml.Serialization

Namespace GaltaRio.Lib.DI_LibDAL.UserSelection

    ''' <summary>
    ''' What the user removed from or set on the data view. Deleted units and subgroups are
    ''' plain NIds, or quoted 'Indicator_NId_Unit_NId' pairs when shown by indicator; deleted
    ''' sources are IC NIds, or quoted 'IUSNId_IC_NId' pairs when shown by IUS.
    ''' </summary>
    <Serializable()> _
    Public Class DataViewFilters

        ''' <summary>
        ''' Only FilterExists with includeMostRecentData set counts this switch, and Reset turns it
        ''' off.
        ''' </summary>
        Public Property MostRecentData As Boolean
        ''' <summary>
        ''' The NId lists hold ids of one database. UserSelection.UpdateGIdsFromNIds fills the
        ''' matching GId and name lists from them, and UpdateNIdsFromGIds rebuilds them from those
        ''' lists.
        ''' </summary>
        Public Property DeletedDataNIds As String = String.Empty
        Public Property DeletedDataGIds As String = String.Empty
        Public Property DeletedSourceNIds As String = String.Empty
        Public Property DeletedSourceNames As String = String.Empty
        Public Property DeletedUnitNIds As String = String.Empty
        Public Property DeletedUnitGIds As String = String.Empty
        Public Property DeletedSubgroupNIds As String = String.Empty
        Public Property DeletedSubgroupGIds As String = String.Empty
        Public Property DeletedRanks As String = String.Empty
        ''' <summary>
        ''' The four Show switches decide how the deleted items are keyed and are left untouched by
        ''' Reset.
        ''' </summary>
        Public Property ShowSourceByIUS As Boolean = True
        Public Property ShowUnitByIndicator As Boolean = True
        Public Property ShowSubgroupByIndicator As Boolean = True
        Public Property ShowRecommendedSourceByRank As Boolean = True
        ''' <summary>
        ''' These three start as new objects, but Reset and FilterExists still test them for
        ''' Nothing, since an assigned or deserialized value may lack them.
        ''' </summary>
        Public Property DataValueFilter As New DataValueFilter
        Public Property IndicatorDataValueFilters As New IndicatorDataValueFilters
        Public Property UltraWinGridAutoFilters As New UltraWinGridAutoFilters

        ''' <summary>
        ''' Drops every deletion and condition; the display switches stay.
        ''' </summary>
        Public Sub Reset()
            MostRecentData = False
            DeletedDataNIds = String.Empty
            DeletedDataGIds = String.Empty
            DeletedSourceNIds = String.Empty
            DeletedSourceNames = String.Empty
            DeletedUnitNIds = String.Empty
            DeletedUnitGIds = String.Empty
            DeletedSubgroupNIds = String.Empty
            DeletedSubgroupGIds = String.Empty
            DeletedRanks = String.Empty
            ' An object is created where it is missing, so that Clear can always be called.
            If DataValueFilter Is Nothing Then DataValueFilter = New DataValueFilter
            DataValueFilter.Clear()
            If IndicatorDataValueFilters Is Nothing Then IndicatorDataValueFilters = New IndicatorDataValueFilters
            IndicatorDataValueFilters.Clear()
            If UltraWinGridAutoFilters Is Nothing Then UltraWinGridAutoFilters = New UltraWinGridAutoFilters
            UltraWinGridAutoFilters.Clear()
        End Sub

        ''' <summary>
        ''' True when something is deleted or a condition is set; with includeMostRecentData,
        ''' the most recent data switch counts too.
        ''' </summary>
        Public Function FilterExists(Optional ByVal includeMostRecentData As Boolean = False) As Boolean
            If includeMostRecentData AndAlso MostRecentData Then Return True
            ' Only the NId lists and DeletedRanks count. GId or name lists on their own, such as
            ' after Load and before UpdateNIdsFromGIds, make no filter exist.
            If Not String.IsNullOrEmpty(DeletedDataNIds) OrElse Not String.IsNullOrEmpty(DeletedSourceNIds) _
                OrElse Not String.IsNullOrEmpty(DeletedUnitNIds) OrElse Not String.IsNullOrEmpty(DeletedSubgroupNIds) _
                OrElse Not String.IsNullOrEmpty(DeletedRanks) Then Return True
            ' OpertorType.None has the same value as All and And, so none of the three names sets
            ' a condition.
            If DataValueFilter IsNot Nothing AndAlso DataValueFilter.OpertorType <> OpertorType.None Then Return True
            If IndicatorDataValueFilters IsNot Nothing Then
                ' A single indicator condition with a real operator is enough; an empty list adds
                ' nothing.
                For Each oFilter As DataValueFilter In IndicatorDataValueFilters.Filters
                    If oFilter.OpertorType <> OpertorType.None Then Return True
                Next
            End If
            ' Any grid column filter counts, whatever its expression.
            Return UltraWinGridAutoFilters IsNot Nothing AndAlso UltraWinGridAutoFilters.Count > 0
        End Function

        ''' <summary>
        ''' A deep copy made by an XmlSerializer round trip. The nested filter objects and lists of
        ''' the copy are new instances, so changing the copy leaves this object alone. Read-only
        ''' members such as Count are not written.
        ''' </summary>
        Public Function Clone() As Object
            Dim oSerializer As New XmlSerializer(GetType(DataViewFilters))
            Using oStream As New MemoryStream()
                oSerializer.Serialize(oStream, Me)
                ' The stream is rewound after writing; otherwise Deserialize would start reading
                ' at its end.
                oStream.Position = 0
                Return oSerializer.Deserialize(oStream)
            End Using
        End Function

    End Class

End Namespace
