Imports System.IO
Imports System.Xml
Imports System.Xml.Serialization
Imports GaltaRio.Lib.DI_LibBAL.UI.DataViewPage
Imports GaltaRio.Lib.DI_LibBAL.UI.Presentations.Common
Imports GaltaRio.Lib.DI_LibBAL.UI.Presentations.Common.TableGraph
Imports GaltaRio.Lib.DI_LibBAL.Utility
Imports GaltaRio.Lib.DI_LibDAL.Connection
Imports GaltaRio.Lib.DI_LibDAL.Queries

Namespace GaltaRio.Lib.DI_LibBAL.UI.Presentations.Table

    ''' <summary>
    ''' A table presentation: the data of the user's selection pivoted by the row and column
    ''' fields, with aggregates, colour themes and a style template. The settings are saved as
    ''' XML; the data is fetched again from the database when a saved table is opened.
    ''' </summary>
    Partial Public Class TablePresentation
        Implements IDisposable

#Region "Constants"

        Private Const DATA_VALUE As String = "Data_Value"
        Private Const INDICATOR_NID As String = "Indicator_NId"
        Private Const INDICATOR_NAME As String = "Indicator_Name"
        Private Const UNIT_NAME As String = "Unit_Name"
        Private Const NONE As String = "NONE"
        Private Const ORDER_COLUMN As String = "Order"
        Private Const KEY_COLUMN As String = "ID"
        Private Const METADATA_PREFIX As String = "MD_"
        Private Const CLASSIFICATION_PREFIX As String = "CLS_"
        Private Const IC_NID As String = "IC_NId"
        Private Const IC_PARENT_NID As String = "IC_Parent_NId"
        Private Const IC_NAME As String = "IC_Name"
        Private Const IC_LEVEL As String = "IC_Level"

        ''' <summary>Field ids of the data view and the language keys of their captions.</summary>
        Private Shared ReadOnly FieldIds() As String = {"Indicator_Name", "Unit_Name", "Subgroup_Val", "Area_ID", "Area_Name", "TimePeriod", "IC_Name", "Data_Value"}
        Private Shared ReadOnly FieldKeys() As String = {"INDICATOR", "UNIT", "SUBGROUP", "AREAID", "AREANAME", "TIMEPERIOD", "SOURCE", "DATAVALUE"}

        ''' <summary>Default layout: these fields go to the rows, TimePeriod to the columns, the rest stay available.</summary>
        Private Shared ReadOnly DefaultRowIds() As String = {"Indicator_Name", "Unit_Name", "Subgroup_Val", "Area_Name"}
        Private Const DEFAULT_COLUMN_ID As String = "TimePeriod"

#End Region

#Region "Variables"

        ''' <summary>Raised when the column fields change and ColumnArrangementTable has been rebuilt.</summary>
        Public Event ChangeColumnArrangementEvent()

        Private WithEvents moFields As New Fields()
        Private moDBConnection As DIConnection
        Private moDBQueries As DIQueries
        Private moPresentationData As DataView
        Private msLanguageFile As String = String.Empty
        Private msTemplateFileName As String = "None"

#End Region

#Region "Constructors"

        Public Sub New()
        End Sub

        ''' <summary>A new table of the data view's data with the default layout.</summary>
        Public Sub New(ByVal dataView As DIDataView, ByVal dbConnection As DIConnection, ByVal dbQueries As DIQueries, ByVal userPreference As Global.GaltaRio.Lib.DI_LibBAL.UI.UserPreference.UserPreference, ByVal languageFile As String)
            Me.UserPreference = CType(userPreference.Clone(), Global.GaltaRio.Lib.DI_LibBAL.UI.UserPreference.UserPreference)
            TemplateStyle = New StyleTemplate(Presentation.PresentationType.Table, userPreference.General.ShowExcel)
            IntializeTablePresentation(dbConnection, dbQueries, languageFile, dataView)
            BuildFields()
            BuildColumnArrangement()
            SetTitleAndSubtitle()
        End Sub

#End Region

#Region "Settings"

        Public Property Title As String = String.Empty
        Public Property Subtitle As String = String.Empty
        Public Property PresentationType As Presentation.PresentationType = Presentation.PresentationType.Table
        Public Property PresentationOutputType As PresentationOutputType = PresentationOutputType.XLS

        ''' <summary>
        ''' The style template's name in the Format folder. A standard report's table keeps its own,
        ''' named after the report's file, so its level formats never reach the data view's template.
        ''' </summary>
        Public Property TemplateFileName As String
            Get
                Dim sReport As String = If(TableReport Is Nothing, String.Empty, Path.GetFileNameWithoutExtension(TableReport.ReportFileName))
                If sReport.Length > 0 Then Return sReport
                Return msTemplateFileName
            End Get
            Set(ByVal value As String)
                msTemplateFileName = value
            End Set
        End Property

        Public Property TemplateStyle As StyleTemplate = New StyleTemplate()
        Public Property TableReport As TableReportInfo = New TableReportInfo()
        Public Property UserPreference As Global.GaltaRio.Lib.DI_LibBAL.UI.UserPreference.UserPreference

        Public Property Fields As Fields
            Get
                Return moFields
            End Get
            Set(ByVal value As Fields)
                moFields = value
            End Set
        End Property

        ''' <summary>Group-by rows: on/off, the field grouped by ("NONE" for none) and the functions.</summary>
        Public Property AggregateOn As Boolean
        Public Property AggregateFieldID As String = NONE
        Public Property LstAggregateFunction As New List(Of AggregateType)

        Public Property IsSuppressDuplicateRows As Boolean
        Public Property IsSuppressDuplicateColumns As Boolean

        ''' <summary>Same flag as IsSuppressDuplicateRows.</summary>
        <XmlIgnore()>
        Public Property SuppressDuplicate As Boolean
            Get
                Return IsSuppressDuplicateRows
            End Get
            Set(ByVal value As Boolean)
                IsSuppressDuplicateRows = value
            End Set
        End Property

        Public Property HideTitleSubtitleRows As Boolean
        Public Property ShowRowColumnHeader As Boolean
        Public Property ShowSource As Boolean = True
        Public Property ShowExcel As Boolean

        ''' <summary>Index of the sheet the table is written to.</summary>
        Public Property XLSSheetIndex As Integer

        ''' <summary>Excel chart type (XlChartType number) when the table feeds a graph.</summary>
        Public Property ChartType As Integer

        ''' <summary>Colour themes, one per indicator, used when AddColor is on.</summary>
        Public Property AddColor As Boolean
        Public Property Themes As New Themes()

        ''' <summary>Order of the column values (SelectedColumnArrangement) and grouping by indicator classification.</summary>
        Public Property SelectedColumnArrangement As Boolean
        Public Property SelectedIndicatorClassification As Boolean
        Public Property IndicatorClassification As ICType

        ''' <summary>Level of the classification shown; -1 for all levels.</summary>
        Public Property IndicatorClassificationLevel As Integer = -1

        ''' <summary>Classification nodes the table is restricted to.</summary>
        Public Property SelectedNodes As New List(Of Global.GaltaRio.UC.DI_UCTreeControl.NodeInfo)

        ''' <summary>Page setup: a paper size name, fit to page, orientation and the custom size.</summary>
        Public Property PageSize As String = "A4"
        Public Property FitToPage As Boolean
        Public Property Orientation As Orientation = Orientation.Portrait
        Public Property CustomWidth As Integer
        Public Property CustomHeight As Integer

        ''' <summary>Column values in their chosen order: one column per column field, then the key and the order.</summary>
        Public Property ColumnArrangementTable As DataTable = NewArrangementTable()

        ''' <summary>The classification values of the chosen classification (GetIndicatorClassification).</summary>
        Public Property ClassificationValuesTable As DataTable

#End Region

#Region "Data"

        ''' <summary>The rows of the user's selection the table is built from.</summary>
        <XmlIgnore()>
        Public Property PresentationData As DataView
            Get
                Return moPresentationData
            End Get
            Set(ByVal value As DataView)
                moPresentationData = value
            End Set
        End Property

        <XmlIgnore()>
        Public ReadOnly Property PresentationDataRowCount As Integer
            Get
                If moPresentationData Is Nothing Then Return 0
                Return moPresentationData.Count
            End Get
        End Property

        ''' <summary>The table written to the workbook by the last GeneratePresentation.</summary>
        <XmlIgnore()>
        Public Property TableXLS As DataTable

        ''' <summary>Columns of TableXLS after the table itself (notes, comments, denominators).</summary>
        <XmlIgnore()>
        Public Property ExtraColumnCount As Integer

        <XmlIgnore()>
        Public ReadOnly Property DataTableRowCount As Integer
            Get
                If TableXLS Is Nothing Then Return 0
                Return TableXLS.Rows.Count
            End Get
        End Property

        ''' <summary>Whether the generated workbook's columns may be fitted to their contents.</summary>
        <XmlIgnore()>
        Public Property IsAllowAutoFit As Boolean

        ''' <summary>The group-by choices: "NONE" and every row field (FIELDID, FIELDCAPTION).</summary>
        <XmlIgnore()>
        Public ReadOnly Property AggregatesFields As DataTable
            Get
                Dim dtFields As New DataTable("AggregatesFields")
                dtFields.Columns.Add("FIELDID", GetType(String))
                dtFields.Columns.Add("FIELDCAPTION", GetType(String))
                dtFields.Rows.Add(NONE, DILanguage.GetLanguageString(NONE))
                For Each oField As Field In moFields.Rows
                    dtFields.Rows.Add(oField.FieldID, oField.Caption)
                Next
                Return dtFields
            End Get
        End Property

        ''' <summary>The indicators of the data (Indicator_NId, Indicator_Name), one row each.</summary>
        <XmlIgnore()>
        Public ReadOnly Property DistinctIndicator As DataTable
            Get
                If moPresentationData Is Nothing Then Return New DataTable("DistinctIndicator")
                Return moPresentationData.ToTable("DistinctIndicator", True, INDICATOR_NID, INDICATOR_NAME)
            End Get
        End Property

#End Region

#Region "Initialisation"

        ''' <summary>Binds the presentation to a database and the data of a data view.</summary>
        Public Sub IntializeTablePresentation(ByVal dbConnection As DIConnection, ByVal dbQueries As DIQueries, ByVal languageFile As String, ByVal dataView As DIDataView)
            moDBConnection = dbConnection
            moDBQueries = dbQueries
            msLanguageFile = languageFile
            moPresentationData = dataView.GetPresentationData()
        End Sub

        ''' <summary>
        ''' Binds a loaded presentation to a database: fetches the data of its own selection. With
        ''' refreshData the column arrangement and the legends are rebuilt for the new data.
        ''' False when the metadata mask folder is missing.
        ''' </summary>
        Public Function IntializeTablePresentation(ByVal dbConnection As DIConnection, ByVal dbQueries As DIQueries, ByVal languageFile As String, ByVal maskFolder As String, Optional ByVal refreshData As Boolean = False) As Boolean
            If Not Directory.Exists(maskFolder) Then Return False
            IntializeTablePresentation(dbConnection, dbQueries, languageFile, New DIDataView(UserPreference, dbConnection, dbQueries, maskFolder, String.Empty))
            If refreshData Then
                BuildColumnArrangement()
                IntializeLegends()
            End If
            Return True
        End Function

        ''' <summary>Builds the title from the indicators and the subtitle from the units, where they are empty.</summary>
        Public Sub SetTitleAndSubtitle()
            If moPresentationData Is Nothing Then Exit Sub
            If String.IsNullOrEmpty(Title) Then Title = JoinDistinct(INDICATOR_NAME)
            If String.IsNullOrEmpty(Subtitle) Then Subtitle = JoinDistinct(UNIT_NAME)
        End Sub

        Private Function JoinDistinct(ByVal columnName As String) As String
            If Not moPresentationData.Table.Columns.Contains(columnName) Then Return String.Empty
            Dim sValues As New List(Of String)
            For Each oRow As DataRow In moPresentationData.ToTable(True, columnName).Rows
                sValues.Add(oRow(0).ToString())
            Next
            Return String.Join(", ", sValues.ToArray())
        End Function

        ''' <summary>Adds the metadata columns asked for (comma lists of ids such as "MD_IND_1") to the available fields.</summary>
        Public Sub SetMetadataInfo(ByVal indicatorFields As String, ByVal areaFields As String, ByVal sourceFields As String)
            AddDataFields(indicatorFields & "," & areaFields & "," & sourceFields)
        End Sub

        ''' <summary>Adds the classification columns asked for (comma list such as "CLS_SC_1") to the available fields.</summary>
        Public Sub SetICInfo(ByVal icFields As String)
            AddDataFields(icFields)
        End Sub

        Private Sub AddDataFields(ByVal fieldIds As String)
            For Each sId As String In fieldIds.Split(New Char() {","c}, StringSplitOptions.RemoveEmptyEntries)
                If moFields.All(sId) Is Nothing Then
                    moFields.All.Add(New Field(sId, GetDataCaption(sId)))
                    moFields.Available.Add(moFields.All(sId))
                End If
            Next
        End Sub

        Private Function GetDataCaption(ByVal fieldId As String) As String
            If moPresentationData IsNot Nothing AndAlso moPresentationData.Table.Columns.Contains(fieldId) Then
                Return moPresentationData.Table.Columns(fieldId).Caption
            End If
            Return fieldId
        End Function

        ''' <summary>All fields of the data view with their captions, in the default layout.</summary>
        Private Sub BuildFields()
            Dim oLanguage As XmlDocument = DILanguage.ReadLanguageFile(msLanguageFile)
            For i As Integer = 0 To FieldIds.Length - 1
                moFields.All.Add(New Field(FieldIds(i), DILanguage.GetLanguageString(oLanguage, FieldKeys(i))))
            Next
            For i As Integer = 0 To FieldIds.Length - 1
                If FieldIds(i) = DATA_VALUE Then Continue For
                If Array.IndexOf(DefaultRowIds, FieldIds(i)) >= 0 Then
                    moFields.Rows.Add(moFields.All(FieldIds(i)))
                    moFields.Sort.Add(moFields.All(FieldIds(i)))
                ElseIf FieldIds(i) = DEFAULT_COLUMN_ID Then
                    moFields.Columns.Add(moFields.All(FieldIds(i)))
                Else
                    moFields.Available.Add(moFields.All(FieldIds(i)))
                End If
            Next
            ' Metadata (MD_) and classification (CLS_) columns of the data are available too.
            If moPresentationData Is Nothing Then Exit Sub
            For Each oColumn As DataColumn In moPresentationData.Table.Columns
                If oColumn.ColumnName.StartsWith(METADATA_PREFIX) OrElse oColumn.ColumnName.StartsWith(CLASSIFICATION_PREFIX) Then AddDataFields(oColumn.ColumnName)
            Next
        End Sub

#End Region

#Region "Column arrangement"

        Private Shared Function NewArrangementTable() As DataTable
            Return New DataTable("ColumnArrangement")
        End Function

        ''' <summary>
        ''' One row per combination of column field values in the data, keyed and ordered as
        ''' they come; the previous order of combinations still present is kept.
        ''' </summary>
        Private Sub BuildColumnArrangement()
            Dim dtArrangement As DataTable = NewArrangementTable()
            Dim sColumnIds As New List(Of String)
            For Each oField As Field In moFields.Columns
                If moPresentationData IsNot Nothing AndAlso moPresentationData.Table.Columns.Contains(oField.FieldID) Then
                    sColumnIds.Add(oField.FieldID)
                    dtArrangement.Columns.Add(oField.FieldID, GetType(String))
                End If
            Next
            dtArrangement.Columns.Add(KEY_COLUMN, GetType(Integer))
            dtArrangement.Columns.Add(ORDER_COLUMN, GetType(Integer))
            If sColumnIds.Count > 0 Then
                Dim oValues As DataView = moPresentationData.ToTable(True, sColumnIds.ToArray()).DefaultView
                oValues.Sort = String.Join(",", sColumnIds.ToArray())
                Dim iKey As Integer = 0
                For Each oValueRow As DataRowView In oValues
                    Dim oRow As DataRow = dtArrangement.NewRow()
                    For Each sId As String In sColumnIds
                        oRow(sId) = oValueRow(sId).ToString()
                    Next
                    oRow(KEY_COLUMN) = iKey
                    oRow(ORDER_COLUMN) = GetPreviousOrder(oRow, sColumnIds, iKey)
                    dtArrangement.Rows.Add(oRow)
                    iKey += 1
                Next
            End If
            ColumnArrangementTable = dtArrangement
        End Sub

        Private Function GetPreviousOrder(ByVal row As DataRow, ByVal columnIds As List(Of String), ByVal defaultOrder As Integer) As Integer
            If ColumnArrangementTable Is Nothing Then Return defaultOrder
            For Each oOldRow As DataRow In ColumnArrangementTable.Rows
                Dim bSame As Boolean = True
                For Each sId As String In columnIds
                    If Not ColumnArrangementTable.Columns.Contains(sId) OrElse oOldRow(sId).ToString() <> row(sId).ToString() Then
                        bSame = False
                        Exit For
                    End If
                Next
                If bSame AndAlso Not IsDBNull(oOldRow(ORDER_COLUMN)) Then Return CInt(oOldRow(ORDER_COLUMN))
            Next
            Return defaultOrder
        End Function

        Private Sub moFields_ChangeColumnsEvent() Handles moFields.ChangeColumnsEvent
            BuildColumnArrangement()
            RaiseEvent ChangeColumnArrangementEvent()
        End Sub

        ''' <summary>Turns the table: the row fields become the column fields and the column fields the rows.</summary>
        Public Sub RotateView()
            SwapAxes(False)
        End Sub

        ''' <summary>Turns the table the other way: rows and columns swap, each in reverse order.</summary>
        Public Sub RotateViewClockwise()
            SwapAxes(True)
        End Sub

        Private Sub SwapAxes(ByVal reverse As Boolean)
            Dim oRows As New List(Of Field)(moFields.Rows)
            Dim oColumns As New List(Of Field)(moFields.Columns)
            If reverse Then
                oRows.Reverse()
                oColumns.Reverse()
            End If
            moFields.Rows.Clear()
            moFields.Columns.Clear()
            For Each oField As Field In oColumns
                moFields.Rows.Add(oField)
            Next
            For Each oField As Field In oRows
                moFields.Columns.Add(oField)
            Next
        End Sub

#End Region

#Region "Classification"

        ''' <summary>
        ''' Loads ClassificationValuesTable with the classifications of the type that hold the
        ''' table's indicators, with their parents: one row per indicator and classification
        ''' (Indicator_NId, IC_NId, IC_Parent_NId, IC_Name, IC_Level from 1 for the roots), roots first.
        ''' </summary>
        Public Sub GetIndicatorClassification(ByVal classificationType As ICType)
            Dim dtValues As New DataTable("ClassificationValues")
            dtValues.Columns.Add(INDICATOR_NID, GetType(Integer))
            dtValues.Columns.Add(IC_NID, GetType(Integer))
            dtValues.Columns.Add(IC_PARENT_NID, GetType(Integer))
            dtValues.Columns.Add(IC_NAME, GetType(String))
            dtValues.Columns.Add(IC_LEVEL, GetType(Integer))
            For Each oIndicator As DataRow In DistinctIndicator.Rows
                Dim oLevels As New Dictionary(Of Integer, Integer)
                For Each oIC As DataRow In moDBConnection.ExecuteDataTable(moDBQueries.IndicatorClassification.GetICForIndicators(classificationType, oIndicator(INDICATOR_NID).ToString(), FieldSelection.Light)).Rows
                    Dim iParent As Integer = CInt(oIC(IC_PARENT_NID))
                    Dim iLevel As Integer = If(oLevels.ContainsKey(iParent), oLevels(iParent) + 1, 1)
                    oLevels(CInt(oIC(IC_NID))) = iLevel
                    dtValues.Rows.Add(oIndicator(INDICATOR_NID), oIC(IC_NID), iParent, oIC(IC_NAME), iLevel)
                Next
            Next
            ClassificationValuesTable = dtValues
        End Sub

#End Region

#Region "Themes"

        ''' <summary>Gives every theme the colours to shade its legends with (one theme per indicator is made when missing).</summary>
        Public Sub SetColorTheme(ByVal colors() As Color)
            IntializeLegends()
            For Each oTheme As Theme In Themes
                oTheme.Colors.Clear()
                For Each oColor As Color In colors
                    oTheme.Colors.Add(FontSetting.ToHtml(oColor))
                Next
            Next
            IntializeLegends()
        End Sub

        ''' <summary>
        ''' Makes one theme per indicator of the data (themes already there are kept) and cuts their
        ''' legends from the indicator's data values.
        ''' </summary>
        Public Sub IntializeLegends()
            If moPresentationData Is Nothing Then Exit Sub
            Dim oThemes As New Themes()
            For Each oIndicator As DataRow In DistinctIndicator.Rows
                Dim iNId As Integer = CInt(oIndicator(INDICATOR_NID))
                Dim oTheme As Theme = Themes.Find(Function(t) t.IndicatorNId = iNId)
                Dim bNew As Boolean = oTheme Is Nothing
                If bNew Then
                    oTheme = New Theme()
                    oTheme.IndicatorNId = iNId
                End If
                oTheme.IndicatorName = oIndicator(INDICATOR_NAME).ToString()
                Dim oValues As New List(Of Double)
                For Each oRow As DataRowView In moPresentationData
                    Dim dValue As Double
                    If CInt(oRow(INDICATOR_NID)) = iNId AndAlso Double.TryParse(oRow(DATA_VALUE).ToString(), dValue) Then oValues.Add(dValue)
                Next
                oTheme.SetValues(oValues, bNew)
                oThemes.Add(oTheme)
            Next
            Themes = oThemes
        End Sub

        ''' <summary>The legends of a theme for the legend grid: Caption, Legend, From, To, Count, Color, ID.</summary>
        Public Function GetLegendDataTable(ByVal themeIndex As Integer) As DataTable
            Dim dtLegends As New DataTable("Legends")
            dtLegends.Columns.Add("Caption", GetType(String))
            dtLegends.Columns.Add("Legend", GetType(String))
            dtLegends.Columns.Add("From", GetType(Double))
            dtLegends.Columns.Add("To", GetType(Double))
            dtLegends.Columns.Add("Count", GetType(Integer))
            dtLegends.Columns.Add("Color", GetType(Color))
            dtLegends.Columns.Add("ID", GetType(Integer))
            Dim oLegends As Legends = Themes(themeIndex).Legends
            For i As Integer = 0 To oLegends.Count - 1
                dtLegends.Rows.Add(oLegends(i).Caption, oLegends(i).Range, oLegends(i).RangeFrom, oLegends(i).RangeTo, oLegends(i).Count, oLegends(i).Color, i)
            Next
            Return dtLegends
        End Function

#End Region

#Region "Persistence"

        Private Shared moSerializer As XmlSerializer

        Private Shared ReadOnly Property Serializer As XmlSerializer
            Get
                If moSerializer Is Nothing Then moSerializer = New XmlSerializer(GetType(TablePresentation))
                Return moSerializer
            End Get
        End Property

        ''' <summary>Writes the settings as XML; a report layout and a cache copy are written alike.</summary>
        Public Sub Save(ByVal fileNameWPath As String, ByVal isReport As Boolean)
            Using oWriter As New StreamWriter(fileNameWPath, False, System.Text.Encoding.UTF8)
                Serializer.Serialize(oWriter, Me)
            End Using
        End Sub

        Friend Function GetSerializedText() As String
            Using oWriter As New StringWriter()
                Serializer.Serialize(oWriter, Me)
                Return oWriter.ToString()
            End Using
        End Function

        ''' <summary>Reads a presentation saved by Save; Nothing when the file cannot be read.</summary>
        Public Shared Function Load(ByVal fileNameWPath As String) As TablePresentation
            Try
                Using oReader As New StreamReader(fileNameWPath)
                    Return CType(Serializer.Deserialize(oReader), TablePresentation)
                End Using
            Catch ex As Exception
                Return Nothing
            End Try
        End Function

        Public Shared Function Load(ByVal fileNameWPath As String, ByVal dbConnection As DIConnection, ByVal dbQueries As DIQueries) As TablePresentation
            Dim oPresentation As TablePresentation = Load(fileNameWPath)
            If oPresentation IsNot Nothing Then oPresentation.SetDBConnection(dbConnection, dbQueries)
            Return oPresentation
        End Function

        Public Shared Function LoadFromSerializeText(ByVal serializedText As String) As TablePresentation
            Using oReader As New StringReader(serializedText)
                Return CType(Serializer.Deserialize(oReader), TablePresentation)
            End Using
        End Function

        Public Shared Function LoadFromSerializeText(ByVal serializedText As String, ByVal dbConnection As DIConnection, ByVal dbQueries As DIQueries) As TablePresentation
            Dim oPresentation As TablePresentation = LoadFromSerializeText(serializedText)
            oPresentation.SetDBConnection(dbConnection, dbQueries)
            Return oPresentation
        End Function

        Friend Sub SetDBConnection(ByVal dbConnection As DIConnection, ByVal dbQueries As DIQueries)
            moDBConnection = dbConnection
            moDBQueries = dbQueries
        End Sub

        ''' <summary>A deep copy of the settings, bound to the same database and data.</summary>
        Public Function Clone() As Object
            Dim oCopy As TablePresentation = LoadFromSerializeText(GetSerializedText(), moDBConnection, moDBQueries)
            oCopy.moPresentationData = moPresentationData
            oCopy.msLanguageFile = msLanguageFile
            oCopy.TableXLS = TableXLS
            oCopy.ExtraColumnCount = ExtraColumnCount
            oCopy.IsAllowAutoFit = IsAllowAutoFit
            Return oCopy
        End Function

        ''' <summary>True when every setting that shapes the generated table is the same.</summary>
        Public Overrides Function Equals(ByVal obj As Object) As Boolean
            Dim oOther As TablePresentation = TryCast(obj, TablePresentation)
            If oOther Is Nothing Then Return False
            Return GetSerializedText() = oOther.GetSerializedText()
        End Function

        Public Sub Dispose() Implements IDisposable.Dispose
            moPresentationData = Nothing
            TableXLS = Nothing
            ColumnArrangementTable = Nothing
            ClassificationValuesTable = Nothing
        End Sub

#End Region

    End Class

End Namespace
