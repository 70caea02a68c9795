Namespace GaltaRio.Lib.DI_LibDAL.Queries

    ''' <summary>
    ''' Builds the SQL text for one dataset of a database in one language. Table names carry the
    ''' dataset prefix ("UT_") and, for tables with text in a language, the language suffix
    ''' ("_en"): UT_Indicator_en, UT_Data.
    ''' </summary>
    Public Class DIQueries
        Implements IDisposable

#Region " Variables "

        ''' <summary>
        ''' Put in front of every table name by TableName and LanguageTableName.
        ''' </summary>
        Private msDataPrefix As String
        ''' <summary>
        ''' Added after the names of tables that hold language text.
        ''' </summary>
        Private msLanguageCode As String

        ''' <summary>
        ''' Each query builder gets this instance in its constructor and calls back into it for
        ''' table names and shared SQL parts. All of them are created once and share the same prefix
        ''' and language.
        ''' </summary>
        Private moArea As Global.GaltaRio.Lib.DI_LibDAL.Queries.Area.Select
        Private moIndicators As IndicatorQueries
        Private moUnit As UnitQueries
        Private moSubgroup As SubgroupQueries
        Private moTimeperiod As TimeperiodQueries
        Private moIUS As IUSQueries
        Private moIndicatorClassification As IndicatorClassificationQueries
        Private moNotes As NotesQueries
        Private moFootnote As FootnoteQueries
        Private moIcon As IconQueries
        Private moCalculates As CalculatesQueries
        Private moRecommendedSources As RecommendedSourcesQueries

#End Region

#Region " New / Dispose "

        ''' <param name="datasetPrefix">e.g. "UT_"</param>
        ''' <param name="languageCode">e.g. "_en"</param>
        Public Sub New(ByVal datasetPrefix As String, ByVal languageCode As String)
            ' Neither value can change after construction, so querying another dataset or language
            ' needs a new instance.
            msDataPrefix = CStr(datasetPrefix)
            msLanguageCode = CStr(languageCode)

            ' The prefix and language are set above, before the builders are made, so a builder
            ' reading them through this instance already sees their final values.
            moArea = New Global.GaltaRio.Lib.DI_LibDAL.Queries.Area.Select(Me)
            moIndicators = New IndicatorQueries(Me)
            moUnit = New UnitQueries(Me)
            moSubgroup = New SubgroupQueries(Me)
            moTimeperiod = New TimeperiodQueries(Me)
            moIUS = New IUSQueries(Me)
            moIndicatorClassification = New IndicatorClassificationQueries(Me)
            moNotes = New NotesQueries(Me)
            moFootnote = New FootnoteQueries(Me)
            moIcon = New IconQueries(Me)
            moCalculates = New CalculatesQueries(Me)
            moRecommendedSources = New RecommendedSourcesQueries(Me)
        End Sub

        ''' <summary>
        ''' The instance holds only strings and builder objects, so Dispose has nothing to release.
        ''' </summary>
        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub

#End Region

#Region " Properties "

        Public ReadOnly Property DataPrefix() As String
            Get
                Return msDataPrefix
            End Get
        End Property

        Public ReadOnly Property LanguageCode() As String
            Get
                Return msLanguageCode
            End Get
        End Property

        ''' <summary>
        ''' This and the other builder properties return the single instance made in the
        ''' constructor, not a new one on each call.
        ''' </summary>
        Public ReadOnly Property Area() As Global.GaltaRio.Lib.DI_LibDAL.Queries.Area.Select
            Get
                Return moArea
            End Get
        End Property

        Public ReadOnly Property Indicators() As IndicatorQueries
            Get
                Return moIndicators
            End Get
        End Property

        Public ReadOnly Property Unit() As UnitQueries
            Get
                Return moUnit
            End Get
        End Property

        Public ReadOnly Property Subgroup() As SubgroupQueries
            Get
                Return moSubgroup
            End Get
        End Property

        Public ReadOnly Property Timeperiod() As TimeperiodQueries
            Get
                Return moTimeperiod
            End Get
        End Property

        Public ReadOnly Property IUS() As IUSQueries
            Get
                Return moIUS
            End Get
        End Property

        Public ReadOnly Property IndicatorClassification() As IndicatorClassificationQueries
            Get
                Return moIndicatorClassification
            End Get
        End Property

        Public ReadOnly Property Notes() As NotesQueries
            Get
                Return moNotes
            End Get
        End Property

        Public ReadOnly Property Footnote() As FootnoteQueries
            Get
                Return moFootnote
            End Get
        End Property

        Public ReadOnly Property Icon() As IconQueries
            Get
                Return moIcon
            End Get
        End Property

        Public ReadOnly Property Calculates() As CalculatesQueries
            Get
                Return moCalculates
            End Get
        End Property

        Public ReadOnly Property RecommendedSources() As RecommendedSourcesQueries
            Get
                Return moRecommendedSources
            End Get
        End Property

#End Region

#Region " Table names "

        ''' <summary>
        ''' Name of a dataset table without text, e.g. "Data" gives "UT_Data".
        ''' </summary>
        Friend Function TableName(ByVal name As String) As String
            ' Only the prefix goes through SqlText.Identifier; the name is added as given, so
            ' callers pass fixed table names and never user text.
            Return SqlText.Identifier(msDataPrefix) & name
        End Function

        ''' <summary>
        ''' Name of a dataset table with text in the current language, e.g. "Indicator" gives
        ''' "UT_Indicator_en".
        ''' </summary>
        Friend Function LanguageTableName(ByVal name As String) As String
            Return SqlText.Identifier(msDataPrefix) & name & SqlText.Identifier(msLanguageCode)
        End Function

#End Region

#Region " Shared SQL parts "

        ''' <summary>
        ''' Data with its IUS, indicator, unit and subgroup: aliases D, IUS, I, U, S.
        ''' </summary>
        Friend Function DataIUSFrom() As String
            ' Each join is wrapped in parentheses so the joins nest in pairs, which MS Access SQL
            ' needs when a query has several joins. DataKeys strips the leading " FROM " and nests
            ' this text inside further joins, so that leading text must stay exactly as it is.
            Return " FROM (((" & TableName("Data") & " D" _
                & " INNER JOIN " & TableName("Indicator_Unit_Subgroup") & " IUS ON IUS.IUSNId = D.IUSNId)" _
                & " INNER JOIN " & LanguageTableName("Indicator") & " I ON I.Indicator_NId = IUS.Indicator_NId)" _
                & " INNER JOIN " & LanguageTableName("Unit") & " U ON U.Unit_NId = IUS.Unit_NId)" _
                & " INNER JOIN " & LanguageTableName("Subgroup_Vals") & " S ON S.Subgroup_Val_NId = IUS.Subgroup_Val_NId"
        End Function

        ''' <summary>
        ''' The conditions a selection puts on data (aliases D and IUS): indicators (IUS when
        ''' ShowIUS is set), time periods, areas and sources (an empty list does not filter),
        ''' and what the data view filters deleted.
        ''' </summary>
        Friend Function SelectionFilter(ByVal userSelection As Global.GaltaRio.Lib.DI_LibDAL.UserSelection.UserSelection) As String
            Dim oConditions As New List(Of String)
            ' "1 = 1" keeps the result a valid condition when nothing filters, so callers can
            ' always append " WHERE " and this text. An empty selection with no data view filters
            ' gives just "1 = 1".
            oConditions.Add("1 = 1")
            With userSelection
                ' An empty list adds no condition, so it means "all" and not "none". With ShowIUS
                ' set, IndicatorNIds holds IUS NIds and is matched against IUS.IUSNId.
                If SqlText.SplitList(.IndicatorNIds).Count > 0 Then oConditions.Add(SqlText.InFilter(If(.ShowIUS, "IUS.IUSNId", "IUS.Indicator_NId"), .IndicatorNIds))
                If SqlText.SplitList(.TimePeriodNIds).Count > 0 Then oConditions.Add(SqlText.InFilter("D.TimePeriod_NId", .TimePeriodNIds))
                If SqlText.SplitList(.AreaNIds).Count > 0 Then oConditions.Add(SqlText.InFilter("D.Area_NId", .AreaNIds))
                If SqlText.SplitList(.SourceNIds).Count > 0 Then oConditions.Add(SqlText.InFilter("D.Source_NId", .SourceNIds))
                ' With no data view filters, only the four selection lists above restrict the
                ' data.
                If .DataViewFilters IsNot Nothing Then
                    With .DataViewFilters
                        If SqlText.SplitList(.DeletedDataNIds).Count > 0 Then oConditions.Add("NOT " & SqlText.InFilter("D.Data_NId", .DeletedDataNIds))
                        ' With ShowSourceByIUS, the deleted entries are composite keys built with
                        ' SQLite's || concatenation. For example "12_3" removes source 3 only for
                        ' IUS 12. The unit and subgroup lines below follow the same scheme, keyed
                        ' by indicator.
                        If SqlText.SplitList(.DeletedSourceNIds).Count > 0 Then oConditions.Add("NOT " & SqlText.InFilter(If(.ShowSourceByIUS, "(D.IUSNId || '_' || D.Source_NId)", "D.Source_NId"), .DeletedSourceNIds))
                        If SqlText.SplitList(.DeletedUnitNIds).Count > 0 Then oConditions.Add("NOT " & SqlText.InFilter(If(.ShowUnitByIndicator, "(IUS.Indicator_NId || '_' || IUS.Unit_NId)", "IUS.Unit_NId"), .DeletedUnitNIds))
                        If SqlText.SplitList(.DeletedSubgroupNIds).Count > 0 Then oConditions.Add("NOT " & SqlText.InFilter(If(.ShowSubgroupByIndicator, "(IUS.Indicator_NId || '_' || IUS.Subgroup_Val_NId)", "IUS.Subgroup_Val_NId"), .DeletedSubgroupNIds))
                    End With
                End If
            End With
            ' For example, indicators and areas set with no deletions give three conditions joined
            ' by AND, the first being "1 = 1".
            Return String.Join(" AND ", oConditions.ToArray())
        End Function

        ''' <summary>
        ''' Data_NId and Data_GId: the IUS GId, time period, area ID and source name joined by
        ''' "_{#}_", which find the same data in another database; all data when the list is
        ''' empty.
        ''' </summary>
        Friend Function DataKeys(ByVal dataNIds As String) As String
            ' The separator is placed inside single quotes as an SQL text literal between ||
            ' operators, so IUS_GID_SEPARATOR is inserted into the SQL as it stands.
            Dim sSeparator As String = " || '" & IUSQueries.IUS_GID_SEPARATOR & "' || "
            ' The sources are read from Indicator_Classifications, where Source_NId matches IC_NId
            ' and IC_Name gives the source name in the key. The Substring drops the leading " FROM
            ' " of DataIUSFrom so its joins can sit inside three more parentheses for the T, A and
            ' C joins. Because every join is INNER, a data row with no matching time period, area
            ' or classification row gets no key.
            Dim sSQL As String = "SELECT D.Data_NId, (" & IUSQueries.IUSGIdExpression() & sSeparator & "T.TimePeriod" & sSeparator & "A.Area_ID" & sSeparator & "C.IC_Name) AS Data_GId" _
                & " FROM (((" & DataIUSFrom().Substring(" FROM ".Length) & ")" _
                & " INNER JOIN " & TableName("TimePeriod") & " T ON T.TimePeriod_NId = D.TimePeriod_NId)" _
                & " INNER JOIN " & LanguageTableName("Area") & " A ON A.Area_NId = D.Area_NId)" _
                & " INNER JOIN " & LanguageTableName("Indicator_Classifications") & " C ON C.IC_NId = D.Source_NId"
            ' An empty or blank list adds no WHERE, so a key is returned for every data row in the
            ' dataset.
            If SqlText.SplitList(dataNIds).Count > 0 Then sSQL &= " WHERE " & SqlText.InFilter("D.Data_NId", dataNIds)
            Return sSQL
        End Function

#End Region

    End Class

End Namespace
