Imports System.Collections.Specialized
Imports System.Globalization
Imports System.IO
Imports System.Xml
Imports GaltaRio.Lib.DI_LibBAL.Utility
Imports GaltaRio.Lib.DI_LibDAL.Connection
Imports GaltaRio.Lib.DI_LibDAL.Queries
Imports SpreadsheetGear

Namespace GaltaRio.Lib.DI_LibBAL.UI.Calculates

    ''' <summary>
    ''' The calculations of the Calculate wizard: each one computes new data values from the
    ''' selected data, writes them with a summary into the log workbook (TempLogFilePath) and then
    ''' into the data-entry sheet (TempDESFilePath) of the new indicator.
    ''' </summary>
    Partial Public Class Calculates

        ''' <summary>The calculation; the values are the wizard's own numbers 1 to 6.</summary>
        Public Enum WizardType
            Percent = 1
            _100Minus = 2
            CompositeIndex = 3
            PopulationSummary = 4
            TransformUnit = 5
            UserDefinedFormula = 6
        End Enum

        ''' <summary>Identity of the indicator the calculation creates.</summary>
        Public Class DESheetInfo
            Public Indicator As String
            Public IndicatorGUID As String
            Public Unit As String
            Public UnitGUID As String
            Public Subgroup() As String
            Public SubgroupGUID() As String
            Public SectorName As String
            Public SectorGUID As String
            Public ClassName As String
            Public ClassGUID As String
        End Class

        ''' <summary>One row of the data-entry sheet, and where its value stands in the summary sheet.</summary>
        Private Class DERow
            Public TimePeriod As String
            Public AreaId As String
            Public AreaName As String
            Public Value As Object
            Public Subgroup As String
            Public Source As String
            ''' <summary>Summary sheet cell (1-based) of the value; 0 when the value is not on the sheet.</summary>
            Public SummaryRow As Integer
            Public SummaryColumn As Integer
            ''' <summary>The value before rounding, to round again when only the decimals change.</summary>
            Public Computed As Double?
            ''' <summary>The value as written into the summary sheet.</summary>
            Public Written As Object
        End Class

#Region "Events"

        ''' <summary>The log workbook is written; it is shown in the named panel.</summary>
        Public Event CalculteStepCompleted(ByVal ParentPanelName As String)

        ''' <summary>The data-entry sheet is written; it is shown in the named panel.</summary>
        Public Event FillDESheetDataCompleted(ByVal ParentPanelName As String)

        Public Event Step2_3Completed()
        Public Event Step3_4Completed()
        Public Event Step4Completed()
        Public Event SetStep3IndicatorAndUnit(ByVal indicator As String, ByVal unit As String)
        Public Event SetProgress(ByVal value As Integer)
        Public Event HideProgBar()
        Public Event SetCursorType(ByVal IsDefault As Boolean)

#End Region

#Region "Properties"

        Public Property PresentationData As DataView
        Public Property DBConnection As DIConnection
        Public Property DBQueries As DIQueries
        Public Property LogFilePath As String
        Public Property TempLogFilePath As String
        Public Property DESFilePath As String
        Public Property TempDESFilePath As String
        Public Property LangFilePath As String
        Public Property FontName As String
        Public Property FontSize As Single
        Public Property TitleFontSize As Integer
        Public Property ApplicationWizardType As WizardType
        Public Property Step1SelectionDataTable As DataTable
        Public Property Step2SelectionDataTable As DataTable

        ''' <summary>Decimal places of the computed values; updated from the log workbook.</summary>
        Public Property DecimalUpDownControlValue As Decimal

        ''' <summary>Operands of the user-defined formula ("indicator_subgroup" NIds).</summary>
        Public Property SelectedNids As ArrayList

        ''' <summary>Classification type (0 to 6) of the new indicator.</summary>
        Public Property SelectedClassificationIndex As Integer

        Public ReadOnly Property DESheetInformation As New DESheetInfo()

        ''' <summary>Last data row written to the data-entry sheet.</summary>
        Public ReadOnly Property DESLastDataRowIndex As Integer

#End Region

#Region "Variables"

        ''' <summary>Language keys of the classification types 0 to 6.</summary>
        Private Shared ReadOnly ClassificationKeys() As String = {"SECTOR", "GOAL", "CF", "THEME", "SOURCE", "INSTITUTION", "CONVENTION"}

        Private moDERows As New List(Of DERow)
        ''' <summary>Summary sheet cell (1-based) holding the decimal places; row 0 when there is none.</summary>
        Private miDecimalsRow As Integer
        Private miDecimalsColumn As Integer
        Private moLanguage As XmlDocument
        ''' <summary>Widest text written below the header block in each column of each sheet, for the column widths.</summary>
        Private moWidths As New Dictionary(Of IWorksheet, Dictionary(Of Integer, Integer))

#End Region

#Region "Data entry sheet"

        ''' <summary>Writes the computed values into the data-entry sheet.</summary>
        Public Sub FillDESheetData(ByVal parentPanelName As String)
            If File.Exists(DESFilePath) Then File.Copy(DESFilePath, TempDESFilePath, True)
            Dim oBook As IWorkbook = Factory.GetWorkbook(TempDESFilePath)
            Dim oSheet As IWorksheet = oBook.Worksheets(0)
            moWidths.Clear()
            oSheet.Name = Caption("DATA")
            With DESheetInformation
                Put(oSheet, 1, 1, Caption("GALTARIO_DATA_ENTRY_SPREADSHEET"))
                Put(oSheet, 3, 1, Caption(ClassificationKeys(SelectedClassificationIndex)))
                Put(oSheet, 3, 2, .SectorName) : Put(oSheet, 3, 12, .SectorGUID)
                Put(oSheet, 4, 1, Caption("CLASS"))
                Put(oSheet, 4, 2, .ClassName) : Put(oSheet, 4, 12, .ClassGUID)
                Put(oSheet, 5, 1, Caption("INDICATOR"))
                Put(oSheet, 5, 2, .Indicator) : Put(oSheet, 5, 12, .IndicatorGUID)
                Put(oSheet, 7, 1, Caption("UNIT"))
                Put(oSheet, 7, 2, .Unit) : Put(oSheet, 7, 12, .UnitGUID)
                Put(oSheet, 7, 7, Caption("DECIMALPLACES"))
                Put(oSheet, 7, 8, DecimalUpDownControlValue)
                PutRow(oSheet, 9, 1, Caption("TIME"), Caption("AREAID"), Caption("AREANAME"), Caption("DATAVALUE"), Caption("SUBGROUP"), Caption("SOURCECOMMON"), Caption("FOOTNOTES"), Caption("DENOMINATOR"))
                Dim iRow As Integer = 11
                ' With several subgroups (100 minus, subtotal, transform unit) each row gets the GUID of its own subgroup.
                Dim bBySubgroup As Boolean = .Subgroup IsNot Nothing AndAlso .Subgroup.Length > 1
                For Each oRow As DERow In moDERows
                    PutRow(oSheet, iRow, 1, oRow.TimePeriod, oRow.AreaId, oRow.AreaName, oRow.Value, oRow.Subgroup, oRow.Source)
                    If bBySubgroup Then
                        Dim iIndex As Integer = Array.IndexOf(.Subgroup, oRow.Subgroup)
                        If iIndex >= 0 Then Put(oSheet, iRow, 12, .SubgroupGUID(iIndex))
                    ElseIf .SubgroupGUID IsNot Nothing AndAlso .SubgroupGUID.Length > 0 Then
                        Put(oSheet, iRow, 12, .SubgroupGUID(0))
                    End If
                    iRow += 1
                Next
                _DESLastDataRowIndex = iRow - 1
            End With
            FinishSheet(oSheet, Nothing)
            oBook.SaveAs(TempDESFilePath, FileFormat.Excel8)
            RaiseEvent FillDESheetDataCompleted(parentPanelName)
        End Sub

        ''' <summary>
        ''' Reads the (possibly edited) computed values and decimals back from the log workbook.
        ''' A value the user left as written is rounded again from the computed one, so a change of
        ''' the decimals alone takes effect; an edited value is taken as typed.
        ''' </summary>
        Public Sub GetDESheetDataFromSummarySheet(ByVal userCulture As CultureInfo)
            Dim oSheet As IWorksheet = Factory.GetWorkbook(TempLogFilePath).Worksheets(0)
            Dim iDecimals As Integer = -1
            If miDecimalsRow > 0 Then
                Dim dDecimals As Double? = ReadNumber(oSheet, miDecimalsRow, miDecimalsColumn, userCulture)
                If dDecimals.HasValue Then
                    iDecimals = CInt(dDecimals.Value)
                    DecimalUpDownControlValue = iDecimals
                End If
            End If
            For Each oRow As DERow In moDERows
                If oRow.SummaryRow = 0 Then Continue For
                Dim dValue As Double? = ReadNumber(oSheet, oRow.SummaryRow, oRow.SummaryColumn, userCulture)
                If Not dValue.HasValue Then
                    oRow.Value = Nothing
                    Continue For
                End If
                If oRow.Computed.HasValue AndAlso Object.Equals(oRow.Written, dValue.Value) Then dValue = oRow.Computed
                oRow.Value = If(iDecimals >= 0, Math.Round(dValue.Value, iDecimals), dValue.Value)
            Next
        End Sub

        Private Shared Function ReadNumber(ByVal sheet As IWorksheet, ByVal row As Integer, ByVal column As Integer, ByVal culture As CultureInfo) As Double?
            Dim oValue As Object = sheet.Cells(row - 1, column - 1).Value
            If TypeOf oValue Is Double Then Return CDbl(oValue)
            Dim dValue As Double
            If oValue IsNot Nothing AndAlso Double.TryParse(oValue.ToString(), NumberStyles.Float, culture, dValue) Then Return dValue
            Return Nothing
        End Function

#End Region

#Region "Workbook helpers"

        ''' <summary>A text of the language file given in LangFilePath.</summary>
        Private Function Caption(ByVal key As String) As String
            If moLanguage Is Nothing AndAlso File.Exists(LangFilePath) Then
                moLanguage = New XmlDocument()
                moLanguage.Load(LangFilePath)
            End If
            Return DILanguage.GetLanguageString(moLanguage, key)
        End Function

        ''' <summary>Writes a value into a cell given 1-based, as the sheet's addresses count.</summary>
        Private Sub Put(ByVal sheet As IWorksheet, ByVal row As Integer, ByVal column As Integer, ByVal value As Object)
            sheet.Cells(row - 1, column - 1).Value = value
            ' The header block (rows 1 to 5) may run over the columns beside it.
            If row <= 5 Then Return
            If Not moWidths.ContainsKey(sheet) Then moWidths.Add(sheet, New Dictionary(Of Integer, Integer))
            Dim iLength As Integer = If(value Is Nothing, 0, Convert.ToString(value, CultureInfo.CurrentCulture).Length)
            Dim iWidest As Integer = 0
            moWidths(sheet).TryGetValue(column, iWidest)
            If iLength > iWidest Then moWidths(sheet)(column) = iLength
        End Sub

        Private Sub PutRow(ByVal sheet As IWorksheet, ByVal row As Integer, ByVal column As Integer, ByVal ParamArray values() As Object)
            For i As Integer = 0 To values.Length - 1
                Put(sheet, row, column + i, values(i))
            Next
        End Sub

        ''' <summary>
        ''' Copies the log template to the working log, names its two sheets and writes the common
        ''' header on both; the summary sheet comes back in summary, the log sheet in log.
        ''' </summary>
        Private Function OpenLog(ByRef summary As IWorksheet, ByRef log As IWorksheet) As IWorkbook
            Directory.CreateDirectory(Path.GetDirectoryName(TempLogFilePath))
            If File.Exists(LogFilePath) Then File.Copy(LogFilePath, TempLogFilePath, True)
            Dim oBook As IWorkbook = Factory.GetWorkbook(TempLogFilePath)
            moWidths.Clear()
            moDERows = New List(Of DERow)
            miDecimalsRow = 0
            summary = oBook.Worksheets(0)
            log = oBook.Worksheets(1)
            summary.Name = Left31(Caption("SUMMARY"))
            log.Name = Left31(Caption("DATABASE_LOG"))
            WriteHeader(summary, Caption(WizardKey.Replace("_", "")))
            WriteHeader(log, Caption(WizardKey & "_LOG"))
            Return oBook
        End Function

        Private Shared Function Left31(ByVal text As String) As String
            Return If(text.Length > 31, text.Substring(0, 31), text)
        End Function

        ''' <summary>Language key of the calculation's name; with "_LOG" that of its log.</summary>
        Private ReadOnly Property WizardKey As String
            Get
                Select Case ApplicationWizardType
                    Case WizardType.Percent : Return "PERCENT"
                    Case WizardType._100Minus : Return "HUNDRED_MINUS"
                    Case WizardType.CompositeIndex : Return "COMPOSITE_INDEX"
                    Case WizardType.PopulationSummary : Return "SUBTOTAL"
                    Case WizardType.TransformUnit : Return "TRANSFORM_UNIT"
                    Case Else : Return "USER_DEFINED_FORMULA"
                End Select
            End Get
        End Property

        Private Sub WriteHeader(ByVal sheet As IWorksheet, ByVal title As String)
            Put(sheet, 1, 1, title)
            Put(sheet, 3, 1, Caption("MODULE")) : Put(sheet, 3, 2, Caption(WizardKey.Replace("_", "")))
            Put(sheet, 4, 1, Caption("DATE_TIME")) : Put(sheet, 4, 2, Date.Now.ToString("yyyy-MMM-dd H-mm-ss", CultureInfo.InvariantCulture))
            Put(sheet, 5, 1, Caption("LOG_FILE_NAME")) : Put(sheet, 5, 2, Path.GetFileName(TempLogFilePath))
        End Sub

        ''' <summary>The decimals cell of the summary sheet (1-based), written with the decimals.</summary>
        Private Sub PutDecimals(ByVal sheet As IWorksheet, ByVal row As Integer, ByVal column As Integer)
            Put(sheet, row, column - 1, Caption("DECIMALPLACES"))
            Put(sheet, row, column, CInt(DecimalUpDownControlValue))
            miDecimalsRow = row
            miDecimalsColumn = column
        End Sub

        ''' <summary>User font on the sheet, the title in bold italic, the columns fitted to their texts.</summary>
        Private Sub FinishSheet(ByVal sheet As IWorksheet, ByVal title As IRange)
            With sheet.UsedRange.Font
                If Not String.IsNullOrEmpty(FontName) Then .Name = FontName
                If FontSize > 0 Then .Size = FontSize
            End With
            If title IsNot Nothing Then
                title.Font.Bold = True
                title.Font.Italic = True
                If TitleFontSize > 0 Then title.Font.Size = TitleFontSize
            End If
            If moWidths.ContainsKey(sheet) Then
                For Each oWidth As KeyValuePair(Of Integer, Integer) In moWidths(sheet)
                    sheet.Cells(0, oWidth.Key - 1).ColumnWidth = Math.Min(50, Math.Max(8, oWidth.Value + 2))
                Next
            End If
        End Sub

        ''' <summary>Writes both sheets' fonts and widths, saves the log and tells the form.</summary>
        Private Sub CloseLog(ByVal book As IWorkbook, ByVal summary As IWorksheet, ByVal log As IWorksheet, ByVal parentPanelName As String)
            FinishSheet(summary, summary.Cells(0, 0))
            FinishSheet(log, log.Cells(0, 0))
            book.SaveAs(TempLogFilePath, FileFormat.Excel8)
            RaiseEvent CalculteStepCompleted(parentPanelName)
        End Sub

#End Region

#Region "Data helpers"

        ''' <summary>The number of a data row (the view's NumericData, else its Data_Value read invariantly).</summary>
        Private Shared Function Number(ByVal row As DataRow) As Double
            If row.Table.Columns.Contains("NumericData") AndAlso Not IsDBNull(row("NumericData")) Then Return CDbl(row("NumericData"))
            Return Double.Parse(row("Data_Value").ToString(), NumberStyles.Float, CultureInfo.InvariantCulture)
        End Function

        ''' <summary>The operand keys ("indicator_subgroup", or "indicator") of a selection table's rows.</summary>
        Private Shared Function OperandKeys(ByVal selection As DataTable) As List(Of String)
            Dim oKeys As New List(Of String)
            For Each oRow As DataRow In selection.Rows
                If IsDBNull(oRow("Subgroup_Val_NId")) Then
                    oKeys.Add(oRow("Indicator_NId").ToString())
                Else
                    oKeys.Add(oRow("Indicator_NId").ToString() & "_" & oRow("Subgroup_Val_NId").ToString())
                End If
            Next
            Return oKeys
        End Function

        Private Shared Function IsOperand(ByVal row As DataRow, ByVal key As String) As Boolean
            Dim sParts() As String = key.Split("_"c)
            If row("Indicator_NId").ToString() <> sParts(0) Then Return False
            Return sParts.Length = 1 OrElse row("Subgroup_Val_NId").ToString() = sParts(1)
        End Function

        ''' <summary>The presentation rows of the operands, sorted by area and, newest first, by time period.</summary>
        Private Function OperandRows(ByVal keys As IEnumerable(Of String)) As List(Of DataRow)
            Dim oRows As New List(Of DataRow)
            For Each oRow As DataRow In PresentationData.ToTable().Select("", "Area_ID ASC, TimePeriod DESC")
                For Each sKey As String In keys
                    If IsOperand(oRow, sKey) Then
                        oRows.Add(oRow)
                        Exit For
                    End If
                Next
            Next
            Return oRows
        End Function

        ''' <summary>The first of the (sorted) rows of an area and operand: the latest time period.</summary>
        Private Shared Function FirstRow(ByVal rows As List(Of DataRow), ByVal areaId As String, ByVal key As String) As DataRow
            For Each oRow As DataRow In rows
                If oRow("Area_ID").ToString() = areaId AndAlso IsOperand(oRow, key) Then Return oRow
            Next
            Return Nothing
        End Function

        ''' <summary>The areas of the rows, in their order: Area_ID with Area_Name.</summary>
        Private Shared Function AreasOf(ByVal rows As List(Of DataRow)) As List(Of KeyValuePair(Of String, String))
            Dim oAreas As New List(Of KeyValuePair(Of String, String))
            For Each oRow As DataRow In rows
                Dim sId As String = oRow("Area_ID").ToString()
                If oAreas.Count = 0 OrElse oAreas(oAreas.Count - 1).Key <> sId Then oAreas.Add(New KeyValuePair(Of String, String)(sId, oRow("Area_Name").ToString()))
            Next
            Return oAreas
        End Function

        ''' <summary>Adds a data-entry row taken from a presentation row; its value is set by the caller.</summary>
        Private Function AddDERow(ByVal source As DataRow, ByVal subgroup As String) As DERow
            Dim oRow As New DERow()
            oRow.TimePeriod = source("TimePeriod").ToString()
            oRow.AreaId = source("Area_ID").ToString()
            oRow.AreaName = source("Area_Name").ToString()
            oRow.Subgroup = subgroup
            oRow.Source = source("IC_Name").ToString()
            moDERows.Add(oRow)
            Return oRow
        End Function

        ''' <summary>Sets a computed value, rounded to the decimals, into a data-entry row and a summary cell.</summary>
        Private Sub PutResult(ByVal sheet As IWorksheet, ByVal row As Integer, ByVal column As Integer, ByVal target As DERow, ByVal result As Double?)
            target.SummaryRow = row
            target.SummaryColumn = column
            target.Computed = result
            If result.HasValue Then
                target.Value = Math.Round(result.Value, CInt(DecimalUpDownControlValue))
                target.Written = target.Value
                Put(sheet, row, column, target.Value)
            End If
        End Sub

        ''' <summary>
        ''' The subgroups of the given Subgroup_Val_NIds as the new records name them, with their
        ''' GIds (a new GUID for a subgroup the database does not hold).
        ''' </summary>
        Private Sub SetSubgroups(ByVal subgroupNIds As List(Of String))
            ReDim DESheetInformation.Subgroup(subgroupNIds.Count - 1)
            ReDim DESheetInformation.SubgroupGUID(subgroupNIds.Count - 1)
            For i As Integer = 0 To subgroupNIds.Count - 1
                Dim dvSubgroup As DataView = DBConnection.ExecuteDataTable(DBQueries.Subgroup.GetSubgroupVals(FilterFieldType.NId, subgroupNIds(i))).DefaultView
                If dvSubgroup.Count > 0 Then
                    DESheetInformation.Subgroup(i) = dvSubgroup(0)("Subgroup_Val").ToString()
                    DESheetInformation.SubgroupGUID(i) = dvSubgroup(0)("Subgroup_Val_GId").ToString()
                Else
                    DESheetInformation.SubgroupGUID(i) = Guid.NewGuid().ToString()
                End If
            Next
        End Sub

#End Region

    End Class

End Namespace
