Imports System.IO
Imports System.Xml.Serialization
Imports GaltaRio.Lib.DI_LibDAL.Connection
Imports GaltaRio.Lib.DI_LibDAL.Queries

Namespace GaltaRio.Lib.DI_LibDAL.UserSelection

    ''' <summary>
    ''' What the user has chosen: indicators (IUS when ShowIUS is set), areas, time periods,
    ''' sources and the data view filters. NId lists are comma separated and belong to one
    ''' database; the GId, ID and name lists ("{[#]}" separated) carry the selection to another.
    ''' </summary>
    <Serializable()> _
    Public Class UserSelection

#Region " Variables "

        ''' <summary>
        ''' The GId, ID and name lists are joined and split by this string, and the NId lists by
        ''' commas (see ToGIds and ToNIds).
        ''' </summary>
        Public Const LIST_SEPARATOR As String = "{[#]}"

        ''' <summary>
        ''' SetSelection maps Nothing to an empty string, so these backing fields are never Nothing.
        ''' </summary>
        Private msIndicatorNIds As String = String.Empty
        Private msAreaNIds As String = String.Empty
        Private msTimePeriodNIds As String = String.Empty
        Private msSourceNIds As String = String.Empty

        ''' <summary>
        ''' Handlers get no arguments and must read the changed lists from the selection themselves.
        ''' </summary>
        Public Delegate Sub UserSelectionChangeEventHandler()

        ' Handlers are not part of a serialized copy.
        <NonSerialized()> _
        Private moUserSelectionChangeHandlers As UserSelectionChangeEventHandler

        ''' <summary>
        ''' Raised when indicators, areas, time periods or sources change.
        ''' </summary>
        Public Custom Event UserSelectionChangeEvent As UserSelectionChangeEventHandler
            AddHandler(ByVal value As UserSelectionChangeEventHandler)
                ' A custom event lets the handler field carry NonSerialized. Combining with
                ' Nothing returns the new handler alone.
                moUserSelectionChangeHandlers = CType([Delegate].Combine(moUserSelectionChangeHandlers, value), UserSelectionChangeEventHandler)
            End AddHandler
            RemoveHandler(ByVal value As UserSelectionChangeEventHandler)
                ' Removing the last handler leaves Nothing, which RaiseEvent tests for.
                moUserSelectionChangeHandlers = CType([Delegate].Remove(moUserSelectionChangeHandlers, value), UserSelectionChangeEventHandler)
            End RemoveHandler
            RaiseEvent()
                ' Handlers run at once, inside the setter that changed the list, after the new
                ' value and UserSelectionChanged are already stored.
                If moUserSelectionChangeHandlers IsNot Nothing Then moUserSelectionChangeHandlers.Invoke()
            End RaiseEvent
        End Event

#End Region

#Region " Properties "

        ''' <summary>
        ''' The four NId setters go through SetSelection and raise UserSelectionChangeEvent only
        ''' when the value really differs.
        ''' </summary>
        Public Property IndicatorNIds() As String
            Get
                Return msIndicatorNIds
            End Get
            Set(ByVal value As String)
                SetSelection(msIndicatorNIds, value)
            End Set
        End Property

        Public Property AreaNIds() As String
            Get
                Return msAreaNIds
            End Get
            Set(ByVal value As String)
                SetSelection(msAreaNIds, value)
            End Set
        End Property

        Public Property TimePeriodNIds() As String
            Get
                Return msTimePeriodNIds
            End Get
            Set(ByVal value As String)
                SetSelection(msTimePeriodNIds, value)
            End Set
        End Property

        Public Property SourceNIds() As String
            Get
                Return msSourceNIds
            End Get
            Set(ByVal value As String)
                SetSelection(msSourceNIds, value)
            End Set
        End Property

        ''' <summary>
        ''' These are plain properties: setting them neither raises the event nor sets
        ''' UserSelectionChanged.
        ''' </summary>
        Public Property IndicatorGIds As String = String.Empty
        Public Property AreaIds As String = String.Empty
        Public Property TimePeriods As String = String.Empty
        Public Property SourceNames As String = String.Empty
        Public Property ICNIds As String = String.Empty
        Public Property ICGIds As String = String.Empty
        Public Property UnitNIds As String = String.Empty
        Public Property UnitGIds As String = String.Empty
        Public Property SubgroupValNIds As String = String.Empty
        Public Property SubgroupValGIds As String = String.Empty
        ''' <summary>
        ''' ShowIUS decides whether the indicator lists are converted through the IUS map or the
        ''' Indicator map.
        ''' </summary>
        Public Property ShowIUS As Boolean = True
        ''' <summary>
        ''' This flag starts True and the class only ever sets it to True; clearing it is left to
        ''' whoever reads it.
        ''' </summary>
        Public Property UserSelectionChanged As Boolean = True
        Public Property DataViewFilters As New DataViewFilters

        ''' <summary>
        ''' Passing the field ByRef lets one routine serve all four lists. For example, setting
        ''' AreaNIds to "1,2" when it already holds "1,2" does nothing, and setting Nothing where
        ''' the list is empty does nothing either.
        ''' </summary>
        Private Sub SetSelection(ByRef field As String, ByVal value As String)
            If value Is Nothing Then value = String.Empty
            If value <> field Then
                field = value
                UserSelectionChanged = True
                RaiseEvent UserSelectionChangeEvent()
            End If
        End Sub

#End Region

#Region " Reset / Copy / Clone "

        ''' <summary>
        ''' Each of the four NId setters raises the event when its list was not empty, so handlers
        ''' may run up to four times. ShowIUS and the display switches of the filters stay as they
        ''' are.
        ''' </summary>
        Public Sub Reset()
            IndicatorNIds = String.Empty
            AreaNIds = String.Empty
            TimePeriodNIds = String.Empty
            SourceNIds = String.Empty
            IndicatorGIds = String.Empty
            AreaIds = String.Empty
            TimePeriods = String.Empty
            SourceNames = String.Empty
            ICNIds = String.Empty
            ICGIds = String.Empty
            UnitNIds = String.Empty
            UnitGIds = String.Empty
            SubgroupValNIds = String.Empty
            SubgroupValGIds = String.Empty
            If DataViewFilters Is Nothing Then DataViewFilters = New DataViewFilters
            DataViewFilters.Reset()
            UserSelectionChanged = True
        End Sub

        ''' <summary>
        ''' Takes over another selection; the handlers of this one stay attached.
        ''' </summary>
        Public Sub CopyUserSelection(ByVal source As UserSelection)
            ' Working from a clone means the filters taken over are a copy and not shared with the
            ' source. The NId lists go through their setters, so the event fires for each list
            ' that differs.
            Dim oCopy As UserSelection = CType(source.Clone(), UserSelection)
            IndicatorNIds = oCopy.IndicatorNIds
            AreaNIds = oCopy.AreaNIds
            TimePeriodNIds = oCopy.TimePeriodNIds
            SourceNIds = oCopy.SourceNIds
            IndicatorGIds = oCopy.IndicatorGIds
            AreaIds = oCopy.AreaIds
            TimePeriods = oCopy.TimePeriods
            SourceNames = oCopy.SourceNames
            ICNIds = oCopy.ICNIds
            ICGIds = oCopy.ICGIds
            UnitNIds = oCopy.UnitNIds
            UnitGIds = oCopy.UnitGIds
            SubgroupValNIds = oCopy.SubgroupValNIds
            SubgroupValGIds = oCopy.SubgroupValGIds
            ShowIUS = oCopy.ShowIUS
            UserSelectionChanged = True
            ' The filters are assigned last, so handlers called by the NId setters above still see
            ' the old filters.
            DataViewFilters = oCopy.DataViewFilters
        End Sub

        ''' <summary>
        ''' Deserializing assigns the NId lists through their public setters. Handlers are not
        ''' carried over, because the handler field is private and XmlSerializer writes only public
        ''' members.
        ''' </summary>
        Public Function Clone() As Object
            Using oStream As New MemoryStream()
                Serializer.Serialize(oStream, Me)
                oStream.Position = 0
                Return Serializer.Deserialize(oStream)
            End Using
        End Function

        ''' <summary>
        ''' True when the second selection (the first remapped to another database) has no
        ''' indicator, time period or area left of those the first had.
        ''' </summary>
        Public Shared Function CompareIndicatorTimePeriodArea(ByVal original As UserSelection, ByVal remapped As UserSelection) As Boolean
            ' Only a total loss counts. If the original has indicators "3,7" and the remapped
            ' selection has none, the result is True; if it keeps "7", that list alone gives
            ' False.
            Return IsLost(original.IndicatorNIds, remapped.IndicatorNIds) _
                OrElse IsLost(original.TimePeriodNIds, remapped.TimePeriodNIds) _
                OrElse IsLost(original.AreaNIds, remapped.AreaNIds)
        End Function

        Private Shared Function IsLost(ByVal before As String, ByVal after As String) As Boolean
            ' Lost only when the first list has items and the second has none.
            Return SqlText.SplitList(before).Count > 0 AndAlso SqlText.SplitList(after).Count = 0
        End Function

#End Region

#Region " Save / Load "

        ''' <summary>
        ''' One XmlSerializer, built on first use, serves Clone, Save and Load.
        ''' </summary>
        Private Shared moSerializer As XmlSerializer

        Private Shared ReadOnly Property Serializer() As XmlSerializer
            Get
                If moSerializer Is Nothing Then moSerializer = New XmlSerializer(GetType(UserSelection))
                Return moSerializer
            End Get
        End Property

        ''' <summary>
        ''' An existing file is overwritten (append is False) and written as UTF-8.
        ''' </summary>
        Public Sub Save(ByVal fileName As String)
            Using oWriter As New StreamWriter(fileName, False, Text.Encoding.UTF8)
                Serializer.Serialize(oWriter, Me)
            End Using
        End Sub

        ''' <summary>
        ''' The new object has no handlers, so the setters run during deserializing raise events
        ''' nobody hears.
        ''' </summary>
        Public Shared Function Load(ByVal fileName As String) As UserSelection
            Using oReader As New StreamReader(fileName)
                Return CType(Serializer.Deserialize(oReader), UserSelection)
            End Using
        End Function

#End Region

#Region " GIds <-> NIds "

        ''' <summary>
        ''' Fills the GId, ID and name lists from the NId lists, reading the database.
        ''' </summary>
        Public Sub UpdateGIdsFromNIds(ByVal connection As DIConnection, ByVal queries As DIQueries)
            ' One SelectionMaps per call, so each lookup table is read from the database at most
            ' once, even when the Indicator map is used for several lists.
            Dim oMaps As New SelectionMaps(connection, queries)

            IndicatorGIds = ToGIds(IndicatorNIds, If(ShowIUS, oMaps.IUS, oMaps.Indicator))
            AreaIds = ToGIds(AreaNIds, oMaps.Area)
            TimePeriods = ToGIds(TimePeriodNIds, oMaps.TimePeriod)
            SourceNames = ToGIds(SourceNIds, oMaps.Source)
            ICGIds = ToGIds(ICNIds, oMaps.IC)
            UnitGIds = ToGIds(UnitNIds, oMaps.Unit)
            SubgroupValGIds = ToGIds(SubgroupValNIds, oMaps.Subgroup)

            With DataViewFilters
                ' Deleted units and subgroups may be plain NIds or indicator/unit pairs. Two maps
                ' let pairs map part by part, while plain items fall through to the last map. The
                ' form of each item decides which path it takes; ShowUnitByIndicator is not read.
                .DeletedUnitGIds = ToGIds(.DeletedUnitNIds, oMaps.Indicator, oMaps.Unit)
                .DeletedSubgroupGIds = ToGIds(.DeletedSubgroupNIds, oMaps.Indicator, oMaps.Subgroup)
                ' Deleted sources are keyed by IUS, so their first part maps through the IUS map.
                .DeletedSourceNames = ToGIds(.DeletedSourceNIds, oMaps.IUS, oMaps.Source)
                ' Here the data map reads only the listed data; the reverse direction must read
                ' all data, because no NIds are known yet.
                .DeletedDataGIds = ToGIds(.DeletedDataNIds, oMaps.Data(.DeletedDataNIds))
            End With
        End Sub

        ''' <summary>
        ''' Replaces the NId lists by the NIds that the GId, ID and name lists have in this
        ''' database. Items the database lacks are dropped; an empty GId list leaves its NIds.
        ''' </summary>
        Public Sub UpdateNIdsFromGIds(ByVal connection As DIConnection, ByVal queries As DIQueries)
            Dim oMaps As New SelectionMaps(connection, queries)

            ' A list whose GIds all lack a match in this database becomes empty, which raises the
            ' change event.
            If IndicatorGIds.Length > 0 Then IndicatorNIds = ToNIds(IndicatorGIds, If(ShowIUS, oMaps.IUS, oMaps.Indicator))
            If AreaIds.Length > 0 Then AreaNIds = ToNIds(AreaIds, oMaps.Area)
            If TimePeriods.Length > 0 Then TimePeriodNIds = ToNIds(TimePeriods, oMaps.TimePeriod)
            If SourceNames.Length > 0 Then SourceNIds = ToNIds(SourceNames, oMaps.Source)
            If ICGIds.Length > 0 Then ICNIds = ToNIds(ICGIds, oMaps.IC)
            If UnitGIds.Length > 0 Then UnitNIds = ToNIds(UnitGIds, oMaps.Unit)
            If SubgroupValGIds.Length > 0 Then SubgroupValNIds = ToNIds(SubgroupValGIds, oMaps.Subgroup)

            With DataViewFilters
                If .DeletedUnitGIds.Length > 0 Then .DeletedUnitNIds = ToNIds(.DeletedUnitGIds, oMaps.Indicator, oMaps.Unit)
                If .DeletedSubgroupGIds.Length > 0 Then .DeletedSubgroupNIds = ToNIds(.DeletedSubgroupGIds, oMaps.Indicator, oMaps.Subgroup)
                If .DeletedSourceNames.Length > 0 Then .DeletedSourceNIds = ToNIds(.DeletedSourceNames, oMaps.IUS, oMaps.Source)
                If .DeletedDataGIds.Length > 0 Then .DeletedDataNIds = ToNIds(.DeletedDataGIds, oMaps.Data(String.Empty))
            End With
        End Sub

        ''' <summary>
        ''' NId list to GId list. Plain items map through the last map; quoted pairs such as
        ''' 'IndicatorNId_UnitNId' map part by part, the GIds joined by "_{#}_".
        ''' </summary>
        Private Shared Function ToGIds(ByVal nIds As String, ByVal ParamArray maps() As Dictionary(Of String, String)) As String
            ' Example with the maps (Indicator, Unit): the item "12_5" splits into two parts, as
            ' many as there are maps, so it becomes Indicator["12"] and Unit["5"] joined by
            ' IUS_GID_SEPARATOR. The item "5" has one part and maps through Unit alone. Items
            ' without a match are dropped silently.
            Dim oGIds As New List(Of String)
            For Each sItem As String In SqlText.SplitList(nIds)
                Dim sParts() As String = sItem.Split("_"c)
                Dim sGId As String = Nothing
                ' With a single map, an item holding "_" is still looked up whole.
                If sParts.Length = maps.Length AndAlso maps.Length > 1 Then
                    Dim oPartGIds As New List(Of String)
                    For i As Integer = 0 To sParts.Length - 1
                        ' If one part has no match, the count falls short and the whole pair is
                        ' dropped.
                        If maps(i).TryGetValue(sParts(i), sGId) Then oPartGIds.Add(sGId)
                    Next
                    If oPartGIds.Count = sParts.Length Then oGIds.Add(String.Join(IUSQueries.IUS_GID_SEPARATOR, oPartGIds.ToArray()))
                ElseIf maps(maps.Length - 1).TryGetValue(sItem, sGId) Then
                    oGIds.Add(sGId)
                End If
            Next
            Return String.Join(LIST_SEPARATOR, oGIds.ToArray())
        End Function

        ''' <summary>
        ''' The reverse of ToGIds; pairs come back quoted, as the data view keeps them.
        ''' </summary>
        Private Shared Function ToNIds(ByVal gIds As String, ByVal ParamArray maps() As Dictionary(Of String, String)) As String
            Dim oNIds As New List(Of String)
            ' RemoveEmptyEntries makes an empty string or doubled separators yield no items.
            For Each sItem As String In gIds.Split(New String() {LIST_SEPARATOR}, StringSplitOptions.RemoveEmptyEntries)
                Dim sNId As String = Nothing
                Dim sParts() As String = sItem.Split(New String() {IUSQueries.IUS_GID_SEPARATOR}, StringSplitOptions.None)
                ' Example with the maps (IUS, Source) and an item of four parts A, B, C and D:
                ' iFirst is 4 - 2 + 1 = 3, so A, B and C are joined again to find the IUS and D
                ' finds the source. With (Indicator, Unit) and two parts, iFirst is 1.
                If maps.Length > 1 AndAlso sParts.Length >= maps.Length Then
                    ' The first map may itself be keyed by joined GIds (IUS): it takes all parts
                    ' but those of the later maps.
                    Dim iFirst As Integer = sParts.Length - maps.Length + 1
                    Dim oPartNIds As New List(Of String)
                    If FindNId(maps(0), String.Join(IUSQueries.IUS_GID_SEPARATOR, sParts, 0, iFirst), sNId) Then oPartNIds.Add(sNId)
                    For i As Integer = 1 To maps.Length - 1
                        If FindNId(maps(i), sParts(iFirst + i - 1), sNId) Then oPartNIds.Add(sNId)
                    Next
                    ' Pairs come back quoted, as 'IUSNId_IC_NId' or 'Indicator_NId_Unit_NId'.
                    If oPartNIds.Count = maps.Length Then oNIds.Add("'" & String.Join("_", oPartNIds.ToArray()) & "'")
                ElseIf FindNId(maps(maps.Length - 1), sItem, sNId) Then
                    oNIds.Add(sNId)
                End If
            Next
            Return String.Join(",", oNIds.ToArray())
        End Function

        ''' <summary>
        ''' A reverse lookup by a linear scan that ignores case. When several NIds share a GId, the
        ''' first one met in the dictionary's enumeration wins.
        ''' </summary>
        Private Shared Function FindNId(ByVal map As Dictionary(Of String, String), ByVal gId As String, ByRef nId As String) As Boolean
            For Each oEntry As KeyValuePair(Of String, String) In map
                If String.Compare(oEntry.Value, gId, True) = 0 Then
                    nId = oEntry.Key
                    Return True
                End If
            Next
            Return False
        End Function

        ''' <summary>
        ''' NId to GId (or ID, or name) of the selection's elements, read once per update.
        ''' </summary>
        Private Class SelectionMaps

            Private moConnection As DIConnection
            Private moQueries As DIQueries
            ''' <summary>
            ''' The cache is keyed by the SQL text, so each distinct query runs once per
            ''' SelectionMaps.
            ''' </summary>
            Private moMaps As New Dictionary(Of String, Dictionary(Of String, String))

            Public Sub New(ByVal connection As DIConnection, ByVal queries As DIQueries)
                moConnection = connection
                moQueries = queries
            End Sub

            ''' <summary>
            ''' Assigning through the indexer lets a repeated NId overwrite the earlier row instead
            ''' of throwing. A DBNull GId becomes an empty string through ToString.
            ''' </summary>
            Private Function GetMap(ByVal sql As String, ByVal nIdColumn As String, ByVal gIdColumn As String) As Dictionary(Of String, String)
                Dim oMap As Dictionary(Of String, String) = Nothing
                If Not moMaps.TryGetValue(sql, oMap) Then
                    oMap = New Dictionary(Of String, String)
                    For Each oRow As DataRow In moConnection.ExecuteDataTable(sql).Rows
                        oMap(oRow(nIdColumn).ToString()) = oRow(gIdColumn).ToString()
                    Next
                    moMaps.Add(sql, oMap)
                End If
                Return oMap
            End Function

            Public Function Indicator() As Dictionary(Of String, String)
                ' FilterFieldType.None with empty text gives an unfiltered query, as GetUnit shows
                ' (no WHERE clause, all rows).
                Return GetMap(moQueries.Indicators.GetIndicator(FilterFieldType.None, String.Empty, FieldSelection.Minimum), "Indicator_NId", "Indicator_GId")
            End Function

            Public Function IUS() As Dictionary(Of String, String)
                Return GetMap(moQueries.IUS.GetIUSGIds(String.Empty, DIServerType.MSAccess), "IUSNId", "IUS_GId")
            End Function

            Public Function Area() As Dictionary(Of String, String)
                ' Areas map to Area_ID, so AreaIds carries IDs rather than GIds.
                Return GetMap(moQueries.Area.GetArea(FilterFieldType.None, String.Empty), "Area_NId", "Area_ID")
            End Function

            Public Function TimePeriod() As Dictionary(Of String, String)
                ' Time periods map to their own text, which is what TimePeriods carries.
                Return GetMap(moQueries.Timeperiod.GetTimePeriod(FilterFieldType.None, String.Empty), "TimePeriod_NId", "TimePeriod")
            End Function

            Public Function Source() As Dictionary(Of String, String)
                ' The source map takes source ICs only and gives their names, while the IC map
                ' below covers every IC type and gives GIds.
                Return GetMap(moQueries.IndicatorClassification.GetIC(FilterFieldType.None, String.Empty, ICType.Source, FieldSelection.Minimum), "IC_NId", "IC_Name")
            End Function

            Public Function IC() As Dictionary(Of String, String)
                Return GetMap(moQueries.IndicatorClassification.GetIC(FilterFieldType.None, String.Empty, ICType.All, FieldSelection.Minimum), "IC_NId", "IC_GId")
            End Function

            Public Function Unit() As Dictionary(Of String, String)
                Return GetMap(moQueries.Unit.GetUnit(FilterFieldType.None, String.Empty), "Unit_NId", "Unit_GId")
            End Function

            Public Function Subgroup() As Dictionary(Of String, String)
                Return GetMap(moQueries.Subgroup.GetSubgroupVals(FilterFieldType.None, String.Empty), "Subgroup_Val_NId", "Subgroup_Val_GId")
            End Function

            ''' <summary>
            ''' Data_NId to its IUS GId, time period, area ID and source name joined by "_{#}_";
            ''' for the listed data only, or for all data when the list is empty.
            ''' </summary>
            Public Function Data(ByVal dataNIds As String) As Dictionary(Of String, String)
                ' Each different list of data NIds builds its own SQL and therefore its own cached
                ' map.
                Return GetMap(moQueries.DataKeys(dataNIds), "Data_NId", "Data_GId")
            End Function

        End Class

#End Region

    End Class

End Namespace
