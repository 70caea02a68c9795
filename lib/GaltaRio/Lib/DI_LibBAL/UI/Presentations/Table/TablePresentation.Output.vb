Imports System.Globalization
Imports System.IO
Imports GaltaRio.Lib.DI_LibBAL.UI.Presentations.Common
Imports GaltaRio.Lib.DI_LibBAL.UI.Presentations.Common.TableGraph
Imports GaltaRio.Lib.DI_LibBAL.Utility
Imports GaltaRio.Lib.DI_LibDAL.Queries
Imports SpreadsheetGear

Namespace GaltaRio.Lib.DI_LibBAL.UI.Presentations.Table

    ''' <summary>
    ''' The table workbook: the presentation data pivoted by the row and column fields, written
    ''' with the style template, colour themes and page setup; and the picture of a saved table.
    ''' </summary>
    Partial Public Class TablePresentation

#Region "Generation"

        ''' <summary>
        ''' Column names read from the presentation data (footnote, denominator, notes, area level,
        ''' name, ID and parent) and the helper column that SortedData adds.
        ''' </summary>
        Private Const FOOTNOTE As String = "FootNote"
        Private Const DENOMINATOR As String = "Data_Denominator"
        Private Const COMMENTS As String = "Notes"
        Private Const AREA_LEVEL As String = "Area_Level"
        Private Const AREA_NAME As String = "Area_Name"
        Private Const AREA_ID As String = "Area_ID"
        Private Const AREA_PARENT_NID As String = "Area_Parent_NId"
        Private Const SORT_VALUE As String = "SortValue"
        ''' <summary>
        ''' Joins several field values into one dictionary key. A control character keeps ("a","bc")
        ''' apart from ("ab","c") as long as no value holds it.
        ''' </summary>
        Private Const KEY_SEPARATOR As Char = ChrW(1)

        ''' <summary>Rows of the title, the subtitle and the blank row under them.</summary>
        Private Const TITLE_ROWS As Integer = 3

        ''' <summary>One row of the table: a combination of row-field values, a classification header or an aggregate.</summary>
        Private Class TableRow
            ''' <summary>
            ''' The row-field values in rowIds order. An aggregate row sets only the group-by
            ''' field's slot and leaves the others Nothing.
            ''' </summary>
            Public Values As String()
            ''' <summary>
            ''' Data rows keyed by their column key: the column-field values joined by
            ''' KEY_SEPARATOR. Only the first data row seen for a key is kept (see GetRows).
            ''' </summary>
            Public Cells As New Dictionary(Of String, DataRowView)
            ''' <summary>
            ''' A non-Nothing Header marks a classification header row. HeaderLevel sets how far its
            ''' text is indented.
            ''' </summary>
            Public Header As String
            Public HeaderLevel As Integer
            ''' <summary>
            ''' -1 for every row that is not an aggregate. Otherwise the AggregateType value, which
            ''' also indexes AggregateKeys.
            ''' </summary>
            Public Aggregate As Integer = -1
            ''' <summary>
            ''' The data rows that an aggregate row sums, counts or otherwise aggregates.
            ''' </summary>
            Public Group As List(Of TableRow)
        End Class

        ''' <summary>Writes the table workbook into the folder and returns its file name ("" when there is no data).</summary>
        Public Function GeneratePresentation(ByVal folder As String) As String
            ' The default name is stamped to the millisecond, so names made in different
            ' milliseconds differ. The invariant culture keeps the digits independent of the
            ' user's locale.
            Return GeneratePresentation(folder, "Table" & DateTime.Now.ToString("yyyyMMddHHmmssfff", CultureInfo.InvariantCulture) & ".xls")
        End Function

        ''' <summary>
        ''' Writes the table on sheet XLSSheetIndex of the workbook folder\fileName (an existing
        ''' workbook keeps its other sheets) and returns fileName ("" when there is no data).
        ''' </summary>
        Public Function GeneratePresentation(ByVal folder As String, ByVal fileName As String) As String
            ' With no data, no file is written and the caller gets "".
            If PresentationDataRowCount = 0 Then Return String.Empty
            Dim sPath As String = Path.Combine(folder, fileName)
            Dim oBook As IWorkbook
            ' An existing workbook is opened so that its other sheets survive. A new one names its
            ' first sheet "Table".
            If File.Exists(sPath) Then
                oBook = Factory.GetWorkbook(sPath)
            Else
                oBook = Factory.GetWorkbook()
                oBook.Worksheets(0).Name = "Table"
            End If
            ' Adds sheets until index XLSSheetIndex exists. For example, index 2 on a one-sheet
            ' workbook adds two sheets.
            Do While oBook.Worksheets.Count <= XLSSheetIndex
                oBook.Worksheets.Add()
            Loop
            WriteTable(oBook.Worksheets(XLSSheetIndex))
            ' Saved in the Excel 97-2003 format that the .xls name implies, then closed to release
            ' the file.
            oBook.SaveAs(sPath, FileFormat.Excel8)
            oBook.Close()
            Return fileName
        End Function

        ''' <summary>
        ''' Adds the sheet a saved table keeps after the table for the gallery's import, named as
        ''' the language text DATA, unless the workbook has it: the presentation's rows by their
        ''' row and column fields and data value (Presentation.InsertSelectionSheet).
        ''' </summary>
        Friend Sub WriteDataSheet(ByVal book As IWorkbook)
            ' The sheet name comes from the language texts, with "Data" when that text is empty.
            Dim sName As String = DILanguage.GetLanguageString("DATA")
            If String.IsNullOrEmpty(sName) Then sName = "Data"
            ' Nothing is written without data, or when the workbook already has the sheet, so
            ' saving again does not add a second copy.
            If moPresentationData Is Nothing OrElse book.Worksheets(sName) IsNot Nothing Then Exit Sub
            Dim sheet As IWorksheet = book.Worksheets.Add()
            sheet.Name = sName
            Dim dtData As DataTable = moPresentationData.ToTable()
            ' Columns come in this order: row fields, column fields, then the data value. Fields
            ' missing from the data are skipped. Row 0 holds the captions and data starts at row
            ' 1, written as invariant-culture text.
            Dim sIds As List(Of String) = FieldIdsIn(moFields.Rows, dtData)
            sIds.AddRange(FieldIdsIn(moFields.Columns, dtData))
            sIds.Add(DATA_VALUE)
            For c As Integer = 0 To sIds.Count - 1
                sheet.Cells(0, c).Value = dtData.Columns(sIds(c)).Caption
                For r As Integer = 0 To dtData.Rows.Count - 1
                    sheet.Cells(r + 1, c).Value = Convert.ToString(dtData.Rows(r)(sIds(c)), CultureInfo.InvariantCulture)
                Next
            Next
        End Sub

        ''' <summary>
        ''' Builds the table and writes it: field IDs, column keys, rows in sort order, then
        ''' classification headers, then aggregates. Then come the title, header rows, body,
        ''' borders, sources and legends, widths and page setup. dtTable mirrors the text of each
        ''' header and body row; it sizes the columns and ends up in TableXLS.
        ''' </summary>
        Friend Sub WriteTable(ByVal sheet As IWorksheet)
            Dim dtData As DataTable = moPresentationData.ToTable()
            Dim sRowIds As List(Of String) = FieldIdsIn(moFields.Rows, dtData)
            Dim sColumnIds As List(Of String) = FieldIdsIn(moFields.Columns, dtData)
            Dim oColumnKeys As List(Of String()) = GetColumnKeys(dtData, sColumnIds)
            ' Classification runs before aggregates. Its header rows split the list into segments
            ' that AddAggregates groups one at a time.
            Dim oRows As List(Of TableRow) = GetRows(SortedData(dtData), sRowIds, sColumnIds)
            oRows = GroupByClassification(oRows)
            oRows = AddAggregates(oRows, sRowIds)

            ' A notes column is written only when the data holds some of those notes.
            Dim bFootnotes As Boolean = TemplateStyle.Footnotes.Show AndAlso HasText(dtData, FOOTNOTE) AndAlso (TemplateStyle.Footnotes.FontTemplate.TableFootnoteInLine = FootNoteDisplayStyle.Separate OrElse TemplateStyle.Footnotes.FontTemplate.TableFootnoteInLine = FootNoteDisplayStyle.InLine)
            ' Inline footnotes take a column beside each value. Separate ones take one end column
            ' for the whole row.
            Dim bFootnotesInline As Boolean = bFootnotes AndAlso TemplateStyle.Footnotes.FontTemplate.TableFootnoteInLine = FootNoteDisplayStyle.InLine
            Dim bComments As Boolean = TemplateStyle.Comments.Show AndAlso HasText(dtData, COMMENTS)
            Dim bCommentsInline As Boolean = bComments AndAlso TemplateStyle.Comments.FontTemplate.Inline
            Dim bDenominator As Boolean = TemplateStyle.Denominator.Show AndAlso HasText(dtData, DENOMINATOR)

            ' Columns: the row fields, then per column key its value and the inline notes, then the notes of the whole row.
            Dim iKeyWidth As Integer = 1 + If(bFootnotesInline, 1, 0) + If(bCommentsInline, 1, 0)
            ' Data columns start right after the row-field columns.
            Dim iFirstData As Integer = sRowIds.Count
            Dim oEndColumns As New List(Of String)
            If bFootnotes AndAlso Not bFootnotesInline Then oEndColumns.Add(FOOTNOTE)
            If bComments AndAlso Not bCommentsInline Then oEndColumns.Add(COMMENTS)
            If bDenominator Then oEndColumns.Add(DENOMINATOR)
            ' For example, 2 row fields, 3 column keys and both notes inline give a key width of
            ' 3. The end column is then 2 + 3 × 3 = 11, and a denominator column makes 12 columns
            ' in all.
            Dim iEndColumn As Integer = iFirstData + oColumnKeys.Count * iKeyWidth
            Dim iColumnCount As Integer = iEndColumn + oEndColumns.Count
            ' One header row per column field. With no column fields there is still one, showing
            ' the data value's caption.
            Dim iHeaderRows As Integer = Math.Max(1, sColumnIds.Count)

            ' With the title rows hidden, the table starts at sheet row 0.
            Dim iTop As Integer = If(HideTitleSubtitleRows, 0, TITLE_ROWS)
            ' One text column per sheet column. Title rows are not added, so its rows match the
            ' header and body rows.
            Dim dtTable As New DataTable("TableXLS")
            For i As Integer = 0 To iColumnCount - 1
                dtTable.Columns.Add("C" & i, GetType(String))
            Next

            If Not HideTitleSubtitleRows Then
                ' The title and subtitle are merged across every table column and keep the font's
                ' own alignment.
                WriteMerged(sheet, 0, 0, iColumnCount, Title, TemplateStyle.TitleSetting.FontTemplate, True)
                WriteMerged(sheet, 1, 0, iColumnCount, Subtitle, TemplateStyle.SubTitleSetting.FontTemplate, True)
            End If

            ' Header rows: the column keys, the captions of the row fields and of the notes columns.
            Dim oColumnFont As FontSetting = TemplateStyle.ColumnSetting.FontTemplate
            ' Header row h shows level h of each column key. The last header row also carries the
            ' row-field and end-column captions.
            For h As Integer = 0 To iHeaderRows - 1
                Dim oTableRow As DataRow = dtTable.Rows.Add()
                Dim iRow As Integer = iTop + h
                Dim bLast As Boolean = (h = iHeaderRows - 1)
                For c As Integer = 0 To iColumnCount - 1
                    ' Each header cell is formatted first, so the blank row-field cells of upper
                    ' rows get the column font too.
                    WriteCell(sheet, iRow, c, Nothing, oColumnFont, True, StringAlignment.Center)
                Next
                ' Row-field captions appear only on the last header row, and only when the row
                ' setting is shown.
                If bLast AndAlso TemplateStyle.RowSetting.FontTemplate.Show Then
                    For i As Integer = 0 To sRowIds.Count - 1
                        WriteCell(sheet, iRow, i, moFields.All(sRowIds(i)).Caption, oColumnFont, True, StringAlignment.Near)
                        oTableRow(i) = moFields.All(sRowIds(i)).Caption
                    Next
                End If
                Dim k As Integer = 0
                Do While k < oColumnKeys.Count
                    Dim iSpan As Integer = 1
                    ' With duplicate suppression, adjacent keys that agree on levels 0..h share
                    ' one merged cell on upper rows. For example, keys (2000,M), (2000,F),
                    ' (2001,M) at h = 0 give spans of 2 and 1. The last row never merges.
                    If IsSuppressDuplicateColumns AndAlso Not bLast Then
                        Do While k + iSpan < oColumnKeys.Count AndAlso SamePrefix(oColumnKeys(k), oColumnKeys(k + iSpan), h)
                            iSpan += 1
                        Loop
                    End If
                    ' Each column key takes iKeyWidth sheet columns: the value, then the inline
                    ' footnote, then the inline comment.
                    Dim iColumn As Integer = iFirstData + k * iKeyWidth
                    ' Without column fields, the single empty key shows the data value's caption
                    ' instead of a key level.
                    Dim sText As String = If(sColumnIds.Count = 0, moFields.All(DATA_VALUE).Caption, oColumnKeys(k)(h))
                    oTableRow(iColumn) = sText
                    If bLast Then
                        WriteCell(sheet, iRow, iColumn, sText, oColumnFont, True, StringAlignment.Center)
                        ' Inline footnotes sit right after the value and inline comments in the
                        ' key's last slot. Both can be on, with a key width of 3.
                        If bFootnotesInline Then WriteCell(sheet, iRow, iColumn + 1, DILanguage.GetLanguageString("FOOTNOTES"), oColumnFont, True, StringAlignment.Center)
                        If bCommentsInline Then WriteCell(sheet, iRow, iColumn + iKeyWidth - 1, DILanguage.GetLanguageString("NOTES_NOTES"), oColumnFont, True, StringAlignment.Center)
                    Else
                        ' Upper header rows merge over the span times the key width, aligned left.
                        WriteMerged(sheet, iRow, iColumn, iSpan * iKeyWidth, sText, oColumnFont, False)
                    End If
                    k += iSpan
                Loop
                ' The end-column captions go only on the last header row, after every key's
                ' columns.
                If bLast Then
                    For i As Integer = 0 To oEndColumns.Count - 1
                        Dim sCaption As String = EndColumnCaption(oEndColumns(i))
                        WriteCell(sheet, iRow, iEndColumn + i, sCaption, oColumnFont, True, StringAlignment.Center)
                        oTableRow(iEndColumn + i) = sCaption
                    Next
                End If
            Next

            ' Body rows.
            Dim iBodyRow As Integer = iTop + iHeaderRows
            ' The last data row written, for duplicate suppression. Headers and aggregates reset
            ' it, so the first data row after them shows every value.
            Dim oPrevious As TableRow = Nothing
            ' Counts data rows only, so the band colours alternate over data rows even across
            ' headers and aggregates.
            Dim iDataRowIndex As Integer = 0
            For Each oRow As TableRow In oRows
                Dim oTableRow As DataRow = dtTable.Rows.Add()
                If oRow.Header IsNot Nothing Then
                    ' Two spaces of indent per level above 1. For example, level 3 gets four
                    ' spaces; levels 0 and 1 get none.
                    Dim sText As String = New String(" "c, 2 * Math.Max(0, oRow.HeaderLevel - 1)) & oRow.Header
                    WriteMerged(sheet, iBodyRow, 0, iColumnCount, sText, TemplateStyle.GroupHeaderSetting.FontTemplate, False)
                    oTableRow(0) = sText
                    oPrevious = Nothing
                ElseIf oRow.Aggregate >= 0 Then
                    ' Aggregate rows have no end-column notes or level format and do not count
                    ' toward banding.
                    WriteAggregateRow(sheet, iBodyRow, oRow, sRowIds, oColumnKeys, iFirstData, iKeyWidth, iColumnCount, oTableRow)
                    oPrevious = Nothing
                Else
                    WriteDataRow(sheet, iBodyRow, oRow, oPrevious, sRowIds, oColumnKeys, iFirstData, iKeyWidth, iDataRowIndex, bFootnotesInline, bCommentsInline, oTableRow)
                    For i As Integer = 0 To oEndColumns.Count - 1
                        ' An end column shows the distinct texts of that column over all cells of
                        ' the row, joined.
                        Dim sText As String = JoinCells(oRow, oEndColumns(i))
                        WriteCell(sheet, iBodyRow, iEndColumn + i, sText, EndColumnFont(oEndColumns(i)), True, StringAlignment.Near)
                        oTableRow(iEndColumn + i) = sText
                    Next
                    ' Applied after the values are written, because the level format restyles the
                    ' whole row and may clear its data cells.
                    ApplyLevelFormat(sheet, iBodyRow, oRow, iFirstData, iColumnCount)
                    oPrevious = oRow
                    iDataRowIndex += 1
                End If
                iBodyRow += 1
            Next

            ' The borders run from the first header row to the last body row. Title rows stay
            ' outside them.
            If TemplateStyle.ShowBorderLines Then
                sheet.Cells(iTop, 0, iBodyRow - 1, iColumnCount - 1).Borders.LineStyle = LineStyle.Continuous
            End If

            ' Under the table: the sources and the legends of the colour themes.
            Dim iNextRow As Integer = iBodyRow + 1
            ' The source line appears only when the data has the source column and that column is
            ' not already a row or column field. Distinct sources are joined with commas, and a
            ' blank row follows.
            If ShowSource AndAlso dtData.Columns.Contains(IC_NAME) AndAlso Not sRowIds.Contains(IC_NAME) AndAlso Not sColumnIds.Contains(IC_NAME) Then
                WriteCell(sheet, iNextRow, 0, DILanguage.GetLanguageString("SOURCE") & ": " & String.Join(", ", DistinctValues(dtData, IC_NAME).ToArray()), TemplateStyle.Footnotes.FontTemplate, False, StringAlignment.Near)
                iNextRow += 2
            End If
            ' The colour-theme legends go below the table, or below the source line.
            If AddColor Then WriteLegends(sheet, iNextRow)

            ' Widths are measured from the text mirror, so long captions and header texts widen
            ' the row-field columns too.
            SetColumnWidths(sheet, dtTable, sRowIds.Count, iEndColumn, oEndColumns.Count)
            SetPageSetup(sheet)
            ' The text mirror and the end-column count stay on the instance after writing.
            TableXLS = dtTable
            ExtraColumnCount = oEndColumns.Count
            IsAllowAutoFit = True
        End Sub

        ''' <summary>
        ''' Keeps the field order of the collection and skips fields whose column the data lacks.
        ''' </summary>
        Private Shared Function FieldIdsIn(ByVal fields As FieldCollection, ByVal data As DataTable) As List(Of String)
            Dim sIds As New List(Of String)
            For Each oField As Field In fields
                If data.Columns.Contains(oField.FieldID) Then sIds.Add(oField.FieldID)
            Next
            Return sIds
        End Function

        ''' <summary>
        ''' True when the column exists and at least one row holds a non-empty text.
        ''' </summary>
        Private Shared Function HasText(ByVal data As DataTable, ByVal columnName As String) As Boolean
            Return data.Columns.Contains(columnName) AndAlso DistinctValues(data, columnName).Count > 0
        End Function

        ''' <summary>
        ''' Keeps order of first appearance. DBNull turns into "" through ToString and is skipped
        ''' with the empty texts.
        ''' </summary>
        Private Shared Function DistinctValues(ByVal data As DataTable, ByVal columnName As String) As List(Of String)
            Dim sValues As New List(Of String)
            For Each oRow As DataRow In data.Rows
                Dim sValue As String = oRow(columnName).ToString()
                If sValue <> String.Empty AndAlso Not sValues.Contains(sValue) Then sValues.Add(sValue)
            Next
            Return sValues
        End Function

        ''' <summary>
        ''' Parses with the invariant culture and float style, so "1.5" succeeds while "1,5" or text
        ''' fails. Nothing and DBNull give False without parsing.
        ''' </summary>
        Private Shared Function ParseValue(ByVal value As Object, ByRef number As Double) As Boolean
            Return value IsNot Nothing AndAlso Not IsDBNull(value) AndAlso Double.TryParse(value.ToString(), NumberStyles.Float, CultureInfo.InvariantCulture, number)
        End Function

        ''' <summary>The data in the order of the sort fields; Data_Value sorts as a number.</summary>
        Private Function SortedData(ByVal data As DataTable) As DataView
            ' A numeric copy of the data value lets "10" sort after "9". Values that do not parse
            ' stay DBNull. The table changed here is the copy that WriteTable made with ToTable.
            data.Columns.Add(SORT_VALUE, GetType(Double))
            For Each oRow As DataRow In data.Rows
                Dim dValue As Double
                If ParseValue(oRow(DATA_VALUE), dValue) Then oRow(SORT_VALUE) = dValue
            Next
            Dim sSort As New List(Of String)
            For Each oField As Field In moFields.Sort
                ' The data value sort field is matched ignoring case and mapped to the numeric
                ' column. Sort fields missing from the data are skipped; with none left, the view
                ' keeps table order.
                Dim sColumn As String = If(String.Equals(oField.FieldID, DATA_VALUE, StringComparison.OrdinalIgnoreCase), SORT_VALUE, oField.FieldID)
                If data.Columns.Contains(sColumn) Then sSort.Add("[" & sColumn & "]" & If(oField.SortType = OrderType.Descending, " DESC", " ASC"))
            Next
            Dim oView As New DataView(data)
            oView.Sort = String.Join(", ", sSort.ToArray())
            Return oView
        End Function

        ''' <summary>
        ''' The combinations of column-field values: in the chosen arrangement when it is on (and
        ''' ColumnArrangementTable holds those fields), else sorted by value. One empty key when
        ''' there are no column fields.
        ''' </summary>
        Private Function GetColumnKeys(ByVal data As DataTable, ByVal columnIds As List(Of String)) As List(Of String())
            ' No column fields gives one empty key, so each row still gets exactly one value
            ' column, keyed "".
            Dim oKeys As New List(Of String())
            If columnIds.Count = 0 Then
                oKeys.Add(New String() {})
                Return oKeys
            End If
            ' The distinct combinations of the column fields, ordered by those columns' values.
            Dim oValues As DataView = data.DefaultView.ToTable(True, columnIds.ToArray()).DefaultView
            oValues.Sort = "[" & String.Join("], [", columnIds.ToArray()) & "]"
            Dim oSorted As New List(Of String())
            For Each oRow As DataRowView In oValues
                oSorted.Add(columnIds.ConvertAll(Function(s) oRow(s).ToString()).ToArray())
            Next
            ' Arranged keys come first, in ORDER_COLUMN order, matched by their joined texts. Each
            ' sorted key is removed once taken, so it appears once. Arrangement entries absent
            ' from the data are skipped; unarranged keys follow in sorted order.
            If SelectedColumnArrangement AndAlso ColumnArrangementTable IsNot Nothing AndAlso columnIds.TrueForAll(Function(s) ColumnArrangementTable.Columns.Contains(s)) Then
                Dim oArranged As New DataView(ColumnArrangementTable)
                oArranged.Sort = "[" & ORDER_COLUMN & "]"
                For Each oRow As DataRowView In oArranged
                    Dim sKey As String() = columnIds.ConvertAll(Function(s) oRow(s).ToString()).ToArray()
                    Dim iIndex As Integer = oSorted.FindIndex(Function(k) String.Join(KEY_SEPARATOR, k) = String.Join(KEY_SEPARATOR, sKey))
                    If iIndex >= 0 Then
                        oKeys.Add(oSorted(iIndex))
                        oSorted.RemoveAt(iIndex)
                    End If
                Next
            End If
            oKeys.AddRange(oSorted)
            Return oKeys
        End Function

        ''' <summary>One row per combination of row-field values, in the order they first come in the sorted data.</summary>
        Private Shared Function GetRows(ByVal data As DataView, ByVal rowIds As List(Of String), ByVal columnIds As List(Of String)) As List(Of TableRow)
            ' A row's place is fixed by the first data row with its values, so rows follow the
            ' sort. With no row fields, every data row joins one row keyed "".
            Dim oRows As New List(Of TableRow)
            Dim oByKey As New Dictionary(Of String, TableRow)
            For Each oData As DataRowView In data
                Dim sValues As String() = rowIds.ConvertAll(Function(s) oData(s).ToString()).ToArray()
                Dim sKey As String = String.Join(KEY_SEPARATOR, sValues)
                Dim oRow As TableRow = Nothing
                If Not oByKey.TryGetValue(sKey, oRow) Then
                    oRow = New TableRow()
                    oRow.Values = sValues
                    oByKey.Add(sKey, oRow)
                    oRows.Add(oRow)
                End If
                ' A data row lands under its column key. A later data row with the same row and
                ' column values is ignored.
                Dim sColumnKey As String = String.Join(KEY_SEPARATOR, columnIds.ConvertAll(Function(s) oData(s).ToString()).ToArray())
                If Not oRow.Cells.ContainsKey(sColumnKey) Then oRow.Cells.Add(sColumnKey, oData)
            Next
            Return oRows
        End Function

        ''' <summary>
        ''' Compares levels 0 through lastIndex. Both keys need more than lastIndex values.
        ''' </summary>
        Private Shared Function SamePrefix(ByVal first As String(), ByVal second As String(), ByVal lastIndex As Integer) As Boolean
            For i As Integer = 0 To lastIndex
                If first(i) <> second(i) Then Return False
            Next
            Return True
        End Function

        ''' <summary>
        ''' The first cell the dictionary enumerates. It is read for values that all cells of a row
        ''' are taken to share (indicator, area level, parent area). Nothing for a row without
        ''' cells.
        ''' </summary>
        Private Shared Function FirstCell(ByVal row As TableRow) As DataRowView
            For Each oCell As DataRowView In row.Cells.Values
                Return oCell
            Next
            Return Nothing
        End Function

#End Region

#Region "Classification and aggregates"

        ''' <summary>
        ''' With the classification arrangement on, the rows go under a header per classification
        ''' (of the chosen level, or every level nested for -1), restricted to the selected nodes
        ''' when there are any: an indicator under none of them is left out. Rows whose indicator
        ''' has no classification of the type come last.
        ''' </summary>
        Private Function GroupByClassification(ByVal rows As List(Of TableRow)) As List(Of TableRow)
            ' Rows come back unchanged when the arrangement is off, no classification values are
            ' loaded, or the data has no indicator column.
            If Not SelectedIndicatorClassification OrElse ClassificationValuesTable Is Nothing OrElse ClassificationValuesTable.Rows.Count = 0 Then Return rows
            If Not moPresentationData.Table.Columns.Contains(INDICATOR_NID) Then Return rows
            Dim oOrder As New List(Of Integer)
            Dim oNames As New Dictionary(Of Integer, String)
            Dim oParents As New Dictionary(Of Integer, Integer)
            Dim oLevels As New Dictionary(Of Integer, Integer)
            Dim oUnder As New Dictionary(Of Integer, HashSet(Of Integer))
            ' One entry per classification, in order of first appearance, plus the set of
            ' indicators listed under it.
            For Each oValue As DataRow In ClassificationValuesTable.Rows
                Dim iIC As Integer = CInt(oValue(IC_NID))
                If Not oNames.ContainsKey(iIC) Then
                    oOrder.Add(iIC)
                    oNames.Add(iIC, oValue(IC_NAME).ToString())
                    oParents.Add(iIC, CInt(oValue(IC_PARENT_NID)))
                    oLevels.Add(iIC, CInt(oValue(IC_LEVEL)))
                    oUnder.Add(iIC, New HashSet(Of Integer))
                End If
                oUnder(iIC).Add(CInt(oValue(INDICATOR_NID)))
            Next
            ' The selected tree nodes by NId. An empty selection restricts nothing.
            Dim oSelected As New HashSet(Of Integer)
            For Each oNode As Global.GaltaRio.UC.DI_UCTreeControl.NodeInfo In SelectedNodes
                oSelected.Add(oNode.NId)
            Next
            ' A row's indicator is read from its first cell.
            Dim fIndicator = Function(r As TableRow) CInt(FirstCell(r)(INDICATOR_NID))
            Dim oResult As New List(Of TableRow)
            Dim oPlaced As New HashSet(Of TableRow)
            ' Adds the header, then every row whose indicator is in the set. A row can therefore
            ' appear under several classifications. A classification outside a non-empty selection
            ' adds nothing.
            Dim fAddGroup = Sub(ic As Integer, indicators As IEnumerable(Of Integer))
                                If oSelected.Count > 0 AndAlso Not oSelected.Contains(ic) Then Exit Sub
                                oResult.Add(New TableRow() With {.Header = oNames(ic), .HeaderLevel = oLevels(ic)})
                                For Each oRow As TableRow In rows
                                    If indicators.Contains(fIndicator(oRow)) Then
                                        oResult.Add(oRow)
                                        oPlaced.Add(oRow)
                                    End If
                                Next
                            End Sub
            ' -1 nests every level; any other value lists only the classifications of that level.
            If IndicatorClassificationLevel = -1 Then
                ' Every level, as a tree: under each classification the indicators that none of its children holds.
                Dim fVisit As Action(Of Integer) = Nothing
                ' Depth-first from a parent: roots are those whose parent is -1 or not in the
                ' table. Each child's indicators are taken away from its parent's. For example,
                ' parent {10,11} with child {11} puts 10 under the parent and 11 under the child.
                ' An unselected classification is skipped, but its children are still visited.
                fVisit = Sub(parent As Integer)
                             For Each iIC As Integer In oOrder
                                 If oParents(iIC) <> parent AndAlso Not (parent = -1 AndAlso Not oNames.ContainsKey(oParents(iIC))) Then Continue For
                                 Dim oDirect As New HashSet(Of Integer)(oUnder(iIC))
                                 For Each iChild As Integer In oOrder
                                     If oParents(iChild) = iIC Then oDirect.ExceptWith(oUnder(iChild))
                                 Next
                                 fAddGroup(iIC, oDirect)
                                 fVisit(iIC)
                             Next
                         End Sub
                fVisit(-1)
            Else
                For Each iIC As Integer In oOrder
                    ' At one level, each classification of that level gets all its indicators.
                    If oLevels(iIC) = IndicatorClassificationLevel Then fAddGroup(iIC, oUnder(iIC))
                Next
            End If
            ' Rows placed nowhere go last only if their indicator is under no classification.
            ' Classified rows left out by the selection or the level are dropped.
            Dim oClassified As New HashSet(Of Integer)
            For Each oIndicators As HashSet(Of Integer) In oUnder.Values
                oClassified.UnionWith(oIndicators)
            Next
            oResult.AddRange(rows.FindAll(Function(r) Not oPlaced.Contains(r) AndAlso Not oClassified.Contains(fIndicator(r))))
            Return oResult
        End Function

        ''' <summary>
        ''' With the group-by on, the rows of each value of the group-by field are kept together
        ''' and followed by one row per aggregate function. Grouped by an area field with
        ''' AggregateAreaByParent, the areas go together by their parent area, named on the
        ''' aggregate rows.
        ''' </summary>
        Private Function AddAggregates(ByVal rows As List(Of TableRow), ByVal rowIds As List(Of String)) As List(Of TableRow)
            ' The group-by field is found among the row fields, ignoring case. Rows stay unchanged
            ' when the group-by is off, the field is not a row field, or no function is chosen.
            Dim iField As Integer = rowIds.FindIndex(Function(s) String.Equals(s, AggregateFieldID, StringComparison.OrdinalIgnoreCase))
            If Not AggregateOn OrElse iField < 0 OrElse LstAggregateFunction.Count = 0 Then Return rows
            Dim oParents As Dictionary(Of String, String) = Nothing
            ' Parent grouping needs the group-by field to be exactly Area_Name or Area_ID, plus a
            ' parent column in the data.
            If TemplateStyle.SubAggregateSetting.AggregateAreaByParent AndAlso (rowIds(iField) = AREA_NAME OrElse rowIds(iField) = AREA_ID) AndAlso moPresentationData.Table.Columns.Contains(AREA_PARENT_NID) Then oParents = GetParentAreas(rowIds(iField))
            ' The group key is the group-by value, or the parent area NId of the row's first cell.
            Dim fKey = Function(r As TableRow) If(oParents Is Nothing, r.Values(iField), FirstCell(r)(AREA_PARENT_NID).ToString())
            Dim oResult As New List(Of TableRow)
            Dim oSegment As New List(Of TableRow)
            ' Groups the pending rows by key, in order of first appearance. Each group is written
            ' and then followed by one row per function. Rows A1, B1, A2 with SUM and COUNT give
            ' A1, A2, SUM, COUNT, B1, SUM, COUNT, so rows of one key come together even when
            ' apart.
            Dim fFlush = Sub()
                             Dim oGroups As New List(Of List(Of TableRow))
                             Dim oByValue As New Dictionary(Of String, List(Of TableRow))
                             For Each oRow As TableRow In oSegment
                                 If Not oByValue.ContainsKey(fKey(oRow)) Then
                                     oByValue.Add(fKey(oRow), New List(Of TableRow))
                                     oGroups.Add(oByValue(fKey(oRow)))
                                 End If
                                 oByValue(fKey(oRow)).Add(oRow)
                             Next
                             For Each oGroup As List(Of TableRow) In oGroups
                                 oResult.AddRange(oGroup)
                                 For Each eFunction As AggregateType In LstAggregateFunction
                                     Dim oAggregate As New TableRow() With {.Aggregate = CInt(eFunction), .Group = oGroup}
                                     ' Only the group-by slot is set: the group value, or the
                                     ' parent's name or ID, or "" when the parent was not found.
                                     oAggregate.Values = New String(rowIds.Count - 1) {}
                                     oAggregate.Values(iField) = If(oParents Is Nothing, oGroup(0).Values(iField), If(oParents.ContainsKey(fKey(oGroup(0))), oParents(fKey(oGroup(0))), String.Empty))
                                     oResult.Add(oAggregate)
                                 Next
                             Next
                             oSegment.Clear()
                         End Sub
            ' Header rows end a segment, so groups never cross a classification header.
            For Each oRow As TableRow In rows
                If oRow.Header IsNot Nothing Then
                    fFlush()
                    oResult.Add(oRow)
                Else
                    oSegment.Add(oRow)
                End If
            Next
            ' Flushes the rows after the last header, or all rows when there are no headers.
            fFlush()
            Return oResult
        End Function

        ''' <summary>The name (or ID, for that field) of each parent area of the data's areas, by its NId, read from the database.</summary>
        Private Function GetParentAreas(ByVal fieldId As String) As Dictionary(Of String, String)
            Dim oNames As New Dictionary(Of String, String)
            ' All parent NIds go into one comma-separated filter. With none, the database is not
            ' queried.
            Dim sParents As String = String.Join(",", DistinctValues(moPresentationData.ToTable(), AREA_PARENT_NID).ToArray())
            If sParents = String.Empty Then Return oNames
            For Each oArea As DataRow In moDBConnection.ExecuteDataTable(moDBQueries.Area.GetArea(FilterFieldType.NId, sParents)).Rows
                ' Keyed by the parent NId as text, to match the key that AddAggregates reads from
                ' the data. The value comes from the group-by column.
                oNames(oArea("Area_NId").ToString()) = oArea(fieldId).ToString()
            Next
            Return oNames
        End Function

        ''' <summary>The aggregate of the numeric values of a column key over a group; Nothing when it has none.</summary>
        Private Shared Function AggregateOf(ByVal aggregate As AggregateType, ByVal group As List(Of TableRow), ByVal columnKey As String) As Object
            ' Only cells under the column key whose data value parses take part. For example, 2, 4
            ' and a text give SUM 6, COUNT 2, AVG 3, MIN 2 and MAX 4.
            Dim oValues As New List(Of Double)
            For Each oRow As TableRow In group
                Dim dValue As Double
                If oRow.Cells.ContainsKey(columnKey) AndAlso ParseValue(oRow.Cells(columnKey)(DATA_VALUE), dValue) Then oValues.Add(dValue)
            Next
            ' With no numeric value, COUNT gives 0 and the others give Nothing, which leaves the
            ' cell blank.
            If oValues.Count = 0 Then Return If(aggregate = AggregateType.AS_COUNT, CObj(0.0), Nothing)
            Select Case aggregate
                Case AggregateType.AS_SUM : Return oValues.Sum()
                Case AggregateType.AS_COUNT : Return CDbl(oValues.Count)
                Case AggregateType.AS_AVG : Return oValues.Average()
                Case AggregateType.AS_MIN : Return oValues.Min()
                Case Else : Return oValues.Max()
            End Select
        End Function

        ''' <summary>
        ''' Language keys of the function names, indexed by the AggregateType value, so their order
        ''' must follow the enum from AS_SUM = 0 to AS_MAX = 4.
        ''' </summary>
        Private Shared ReadOnly AggregateKeys() As String = {"SUM", "COUNT", "AVG", "MIN", "MAX"}

#End Region

#Region "Writing"

        Private Sub WriteDataRow(ByVal sheet As IWorksheet, ByVal sheetRow As Integer, ByVal row As TableRow, ByVal previous As TableRow, ByVal rowIds As List(Of String), ByVal columnKeys As List(Of String()), ByVal firstData As Integer, ByVal keyWidth As Integer, ByVal dataRowIndex As Integer, ByVal footnotesInline As Boolean, ByVal commentsInline As Boolean, ByVal tableRow As DataRow)
            Dim oRowFont As FontSetting = TemplateStyle.RowSetting.FontTemplate
            Dim oContentFont As FontSetting = TemplateStyle.ContentSetting.FontTemplate
            Dim oBand As Color = Color.Empty
            ' Even data rows take the first alternate colour and odd ones the second. The band is
            ' passed as a fill, so it wins over the font's back colour.
            If oRowFont.ShowAlternateColor Then oBand = ColorTranslator.FromHtml(If(dataRowIndex Mod 2 = 0, oRowFont.AlternateBackColor1, oRowFont.AlternateBackColor2))
            ' A row-field value is blanked while it and every earlier field equal the previous
            ' row's. Previous (India, 2000) and current (India, 2001) write "" and "2001".
            Dim bSame As Boolean = IsSuppressDuplicateRows AndAlso previous IsNot Nothing
            For i As Integer = 0 To rowIds.Count - 1
                bSame = bSame AndAlso previous.Values(i) = row.Values(i)
                Dim sText As String = If(bSame, String.Empty, row.Values(i))
                WriteCell(sheet, sheetRow, i, sText, oRowFont, oRowFont.ShowBackColor, oRowFont.TextAlignment, oBand)
                If oRowFont.WordWrap Then sheet.Cells(sheetRow, i).WrapText = True
                tableRow(i) = sText
            Next
            For k As Integer = 0 To columnKeys.Count - 1
                Dim iColumn As Integer = firstData + k * keyWidth
                Dim oCell As DataRowView = Nothing
                ' A combination missing from the data leaves a formatted blank cell.
                row.Cells.TryGetValue(String.Join(KEY_SEPARATOR, columnKeys(k)), oCell)
                Dim oValue As Object = Nothing
                Dim oFill As Color = oBand
                If oCell IsNot Nothing Then
                    Dim dValue As Double
                    If ParseValue(oCell(DATA_VALUE), dValue) Then
                        ' For example, 2.5 rounded to 0 places gives 3, away from zero. Only
                        ' numeric values can take a theme colour; other values are written as
                        ' text.
                        oValue = If(oContentFont.RoundDataValues, Math.Round(dValue, oContentFont.DecimalPlace, MidpointRounding.AwayFromZero), dValue)
                        If AddColor Then oFill = ThemeColor(oCell, dValue, oFill)
                    Else
                        oValue = oCell(DATA_VALUE).ToString()
                    End If
                End If
                WriteCell(sheet, sheetRow, iColumn, oValue, oContentFont, oContentFont.ShowBackColor, oContentFont.TextAlignment, oFill)
                ' A number format is set only on numeric cells, so text values keep the cell's
                ' default.
                If TypeOf oValue Is Double Then sheet.Cells(sheetRow, iColumn).NumberFormat = NumberFormatOf(CDbl(oValue))
                ' The mirror gets invariant-culture text, or "" for a blank cell.
                tableRow(iColumn) = If(oValue Is Nothing, String.Empty, Convert.ToString(oValue, CultureInfo.InvariantCulture))
                ' Inline notes use the cell's own footnote and comment, empty when the cell is
                ' missing.
                If footnotesInline Then WriteCell(sheet, sheetRow, iColumn + 1, CellText(oCell, FOOTNOTE), TemplateStyle.Footnotes.FontTemplate, True, StringAlignment.Near)
                If commentsInline Then WriteCell(sheet, sheetRow, iColumn + keyWidth - 1, CellText(oCell, COMMENTS), TemplateStyle.Comments.FontTemplate, True, StringAlignment.Near)
            Next
        End Sub

        ''' <summary>
        ''' Every cell of the row gets the value font, right aligned, before the labels and values
        ''' are written over them.
        ''' </summary>
        Private Sub WriteAggregateRow(ByVal sheet As IWorksheet, ByVal sheetRow As Integer, ByVal row As TableRow, ByVal rowIds As List(Of String), ByVal columnKeys As List(Of String()), ByVal firstData As Integer, ByVal keyWidth As Integer, ByVal columnCount As Integer, ByVal tableRow As DataRow)
            Dim oLabelFont As FontSetting = TemplateStyle.GroupAggregateSetting.FontTemplate
            Dim oValueFont As FontSetting = TemplateStyle.SubAggregateSetting.FontTemplate
            For c As Integer = 0 To columnCount - 1
                WriteCell(sheet, sheetRow, c, Nothing, oValueFont, True, StringAlignment.Far)
            Next
            For i As Integer = 0 To rowIds.Count - 1
                ' The first row-field column names the function through the language text. The
                ' other columns show the slots of Values, all Nothing except the group-by field.
                Dim sText As String = If(i = 0, DILanguage.GetLanguageString(AggregateKeys(row.Aggregate)), row.Values(i))
                ' With a single row field, the group's value is put before the function name, as
                ' in "value - name", since it has no column of its own.
                If i = 0 AndAlso row.Values(0) IsNot Nothing AndAlso rowIds.Count = 1 Then sText = row.Values(0) & " - " & sText
                WriteCell(sheet, sheetRow, i, sText, oLabelFont, True, StringAlignment.Near)
                tableRow(i) = sText
            Next
            For k As Integer = 0 To columnKeys.Count - 1
                ' The aggregate is taken per column key over the group's data rows.
                Dim oValue As Object = AggregateOf(CType(row.Aggregate, AggregateType), row.Group, String.Join(KEY_SEPARATOR, columnKeys(k)))
                Dim iColumn As Integer = firstData + k * keyWidth
                WriteCell(sheet, sheetRow, iColumn, oValue, oValueFont, True, StringAlignment.Far)
                ' A Nothing aggregate leaves the cell blank and unformatted.
                If oValue IsNot Nothing Then
                    sheet.Cells(sheetRow, iColumn).NumberFormat = NumberFormatOf(CDbl(oValue))
                    tableRow(iColumn) = Convert.ToString(oValue, CultureInfo.InvariantCulture)
                End If
            Next
        End Sub

        ''' <summary>The colour of the theme legend holding the value; the given colour when none does.</summary>
        Private Function ThemeColor(ByVal cell As DataRowView, ByVal value As Double, ByVal otherwise As Color) As Color
            ' The theme is chosen by the cell's indicator and the legend by inclusive range. With
            ' ranges sharing a bound, the first legend holding the value wins.
            If Not cell.Row.Table.Columns.Contains(INDICATOR_NID) Then Return otherwise
            Dim iNId As Integer = CInt(cell(INDICATOR_NID))
            Dim oTheme As Theme = Themes.Find(Function(t) t.IndicatorNId = iNId)
            If oTheme Is Nothing Then Return otherwise
            Dim oLegend As Legend = oTheme.Legends.Find(Function(l) value >= l.RangeFrom AndAlso value <= l.RangeTo)
            Return If(oLegend Is Nothing, otherwise, oLegend.Color)
        End Function

        ''' <summary>Number format of a data value: rounded to the decimal places and with thousands separators as the template says.</summary>
        Private Function NumberFormatOf(ByVal value As Double) As String
            ' Rounding on with 2 places and separators gives "#,##0.00". Rounding off with
            ' separators gives "#,##0" for whole values and up to ten optional decimals otherwise.
            ' With neither, "General".
            Dim oFont As FontSetting = TemplateStyle.ContentSetting.FontTemplate
            Dim sInteger As String = If(oFont.FormatDataValue, "#,##0", "0")
            If oFont.RoundDataValues Then
                Return sInteger & If(oFont.DecimalPlace > 0, "." & New String("0"c, oFont.DecimalPlace), String.Empty)
            End If
            If Not oFont.FormatDataValue Then Return "General"
            Return If(value = Math.Truncate(value), sInteger, sInteger & ".##########")
        End Function

        ''' <summary>
        ''' A missing cell or DBNull gives "".
        ''' </summary>
        Private Shared Function CellText(ByVal cell As DataRowView, ByVal columnName As String) As String
            If cell Is Nothing OrElse IsDBNull(cell(columnName)) Then Return String.Empty
            Return cell(columnName).ToString()
        End Function

        ''' <summary>The distinct texts of a column over a row's cells, as one text.</summary>
        Private Shared Function JoinCells(ByVal row As TableRow, ByVal columnName As String) As String
            ' Distinct non-empty texts, in order of first appearance, joined with "; ".
            Dim sTexts As New List(Of String)
            For Each oCell As DataRowView In row.Cells.Values
                Dim sText As String = CellText(oCell, columnName)
                If sText <> String.Empty AndAlso Not sTexts.Contains(sText) Then sTexts.Add(sText)
            Next
            Return String.Join("; ", sTexts.ToArray())
        End Function

        ''' <summary>
        ''' The denominator is the only other end column WriteTable adds, so it falls to the Else
        ''' branch.
        ''' </summary>
        Private Function EndColumnCaption(ByVal columnName As String) As String
            Select Case columnName
                Case FOOTNOTE : Return DILanguage.GetLanguageString("FOOTNOTES")
                Case COMMENTS : Return DILanguage.GetLanguageString("NOTES_NOTES")
                Case Else : Return DILanguage.GetLanguageString("DENOMINATOR")
            End Select
        End Function

        Private Function EndColumnFont(ByVal columnName As String) As FontSetting
            Select Case columnName
                Case FOOTNOTE : Return TemplateStyle.Footnotes.FontTemplate
                Case COMMENTS : Return TemplateStyle.Comments.FontTemplate
                Case Else : Return TemplateStyle.Denominator.FontTemplate
            End Select
        End Function

        ''' <summary>
        ''' The format of the row's area level over the whole row, the data keeping their own
        ''' alignment; a level whose data the report's layout does not view shows none.
        ''' </summary>
        Private Sub ApplyLevelFormat(ByVal sheet As IWorksheet, ByVal sheetRow As Integer, ByVal row As TableRow, ByVal firstData As Integer, ByVal columnCount As Integer)
            ' The format is chosen by the area level of the row's first cell. Nothing changes
            ' without level formats, a level column or a level value.
            If TemplateStyle.LevelFormat.Count = 0 Then Exit Sub
            Dim oCell As DataRowView = FirstCell(row)
            If oCell Is Nothing OrElse Not oCell.Row.Table.Columns.Contains(AREA_LEVEL) OrElse IsDBNull(oCell(AREA_LEVEL)) Then Exit Sub
            Dim oFormat As AreaLevelFormat = TemplateStyle.LevelFormat(oCell(AREA_LEVEL).ToString())
            If oFormat Is Nothing Then Exit Sub
            Dim oSetting As FontSetting = oFormat.FontSetting
            Dim oRange As IRange = sheet.Cells(sheetRow, 0, sheetRow, columnCount - 1)
            ' The level font covers the whole row. The data cells then get back the content
            ' alignment.
            ApplyFont(oRange, oSetting, True, oSetting.TextAlignment, Color.Empty)
            Dim oData As IRange = sheet.Cells(sheetRow, firstData, sheetRow, columnCount - 1)
            oData.HorizontalAlignment = If(TemplateStyle.ContentSetting.FontTemplate.TextAlignment = StringAlignment.Near, HAlign.Left, If(TemplateStyle.ContentSetting.FontTemplate.TextAlignment = StringAlignment.Far, HAlign.Right, HAlign.Center))
            ' When the report's own format for that level hides data values, every cell from the
            ' first data column on is cleared, inline and end notes included.
            Dim oReportLevel As AreaLevelFormat = TableReport.LevelFormat(oFormat.LevelName)
            If oReportLevel IsNot Nothing AndAlso Not oReportLevel.ShowDataValues Then oData.Value = Nothing
            If oSetting.BorderStyle <> FontSetting.CellBorderStyle.None Then
                oRange.Borders.LineStyle = LineStyle.Continuous
                ' A border size of 1 or less is thin, 2 is medium and 3 or more is thick.
                oRange.Borders.Weight = If(oSetting.BorderSize >= 3, BorderWeight.Thick, If(oSetting.BorderSize = 2, BorderWeight.Medium, BorderWeight.Thin))
                oRange.Borders.Color = ColorTranslator.FromHtml(oSetting.BorderColor)
            End If
            ' The row height changes only for a positive height.
            If oSetting.RowHeight > 0 Then oRange.RowHeight = oSetting.RowHeight
        End Sub

        ''' <summary>
        ''' For each theme: its indicator name in bold, then one row per legend filled with the
        ''' legend's colour. A legend row shows its caption and/or range as the template says. A
        ''' blank row follows each theme.
        ''' </summary>
        Private Sub WriteLegends(ByVal sheet As IWorksheet, ByVal firstRow As Integer)
            Dim oFont As FontSetting = TemplateStyle.Legends.FontTemplate
            Dim iRow As Integer = firstRow
            For Each oTheme As Theme In Themes
                WriteCell(sheet, iRow, 0, oTheme.IndicatorName, oFont, False, StringAlignment.Near)
                sheet.Cells(iRow, 0).Font.Bold = True
                iRow += 1
                For Each oLegend As Legend In oTheme.Legends
                    Dim sTexts As New List(Of String)
                    If TemplateStyle.Legends.ShowCaption AndAlso oLegend.Caption <> String.Empty Then sTexts.Add(oLegend.Caption)
                    If TemplateStyle.Legends.ShowRange Then sTexts.Add(oLegend.Range)
                    WriteCell(sheet, iRow, 0, String.Join(" ", sTexts.ToArray()), oFont, False, StringAlignment.Near, oLegend.Color)
                    iRow += 1
                Next
                iRow += 1
            Next
        End Sub

        ''' <summary>Writes a value and its format; the fill is the given colour, else the font's back colour when useBackColor.</summary>
        Private Shared Sub WriteCell(ByVal sheet As IWorksheet, ByVal row As Integer, ByVal column As Integer, ByVal value As Object, ByVal font As FontSetting, ByVal useBackColor As Boolean, ByVal alignment As StringAlignment, Optional ByVal fill As Color = Nothing)
            ' A Nothing value leaves the cell's content as it is, but the cell is still formatted.
            ' The default fill is Color.Empty, which paints no fill.
            Dim oCell As IRange = sheet.Cells(row, column)
            If value IsNot Nothing Then oCell.Value = value
            ApplyFont(oCell, font, useBackColor, alignment, fill)
        End Sub

        ''' <summary>
        ''' Bold, italic and underline come from the flags of the font style.
        ''' </summary>
        Private Shared Sub ApplyFont(ByVal range As IRange, ByVal font As FontSetting, ByVal useBackColor As Boolean, ByVal alignment As StringAlignment, ByVal fill As Color)
            range.Font.Name = font.FontName
            range.Font.Size = font.FontSize
            range.Font.Bold = (font.FontStyle And FontStyle.Bold) = FontStyle.Bold
            range.Font.Italic = (font.FontStyle And FontStyle.Italic) = FontStyle.Italic
            range.Font.Underline = (font.FontStyle And FontStyle.Underline) = FontStyle.Underline
            range.Font.Color = font.ForeColor
            range.HorizontalAlignment = If(alignment = StringAlignment.Near, HAlign.Left, If(alignment = StringAlignment.Far, HAlign.Right, HAlign.Center))
            range.VerticalAlignment = VAlign.Center
            ' A given fill wins over the back colour. A white back colour is not painted, so such
            ' cells keep no fill.
            If Not fill.IsEmpty Then
                range.Interior.Color = fill
            ElseIf useBackColor AndAlso font.BackColor.ToArgb() <> Color.White.ToArgb() Then
                range.Interior.Color = font.BackColor
            End If
        End Sub

        ''' <summary>Writes a text over several columns merged into one cell, in the font's own alignment when keepAlignment.</summary>
        Private Shared Sub WriteMerged(ByVal sheet As IWorksheet, ByVal row As Integer, ByVal column As Integer, ByVal count As Integer, ByVal text As String, ByVal font As FontSetting, ByVal keepAlignment As Boolean)
            ' The range spans at least one column, and only more than one column is merged. The
            ' text goes in the top-left cell.
            Dim oRange As IRange = sheet.Cells(row, column, row, column + Math.Max(1, count) - 1)
            ApplyFont(oRange, font, True, If(keepAlignment, font.TextAlignment, StringAlignment.Near), Color.Empty)
            If count > 1 Then oRange.Merge()
            If Not String.IsNullOrEmpty(text) Then sheet.Cells(row, column).Value = text
            ' Title-like rows get 1.6 times the font size, at least 12.75. For example, a 14-point
            ' font gives 22.4.
            If keepAlignment Then oRange.RowHeight = Math.Max(12.75, font.FontSize * 1.6)
        End Sub

        ''' <summary>
        ''' Row-field columns as wide as their longest text; the data columns as the template's
        ''' column width (pixels); the notes columns wider.
        ''' </summary>
        Private Sub SetColumnWidths(ByVal sheet As IWorksheet, ByVal table As DataTable, ByVal rowFieldCount As Integer, ByVal endColumn As Integer, ByVal endCount As Integer)
            ' Each row-field column is sized to the longest text in its mirror column, at least 4
            ' characters and scaled by row font size / 8, plus 2, capped at 60. For example, 20
            ' characters at 10 points give 20 × 1.25 + 2 = 27.
            Dim dScale As Double = TemplateStyle.RowSetting.FontTemplate.FontSize / 8.0
            For i As Integer = 0 To rowFieldCount - 1
                Dim iLength As Integer = 4
                For Each oRow As DataRow In table.Rows
                    iLength = Math.Max(iLength, oRow(i).ToString().Length)
                Next
                sheet.Cells(0, i).ColumnWidth = Math.Min(60, iLength * dScale + 2)
            Next
            ' Template pixels become character units as (px - 5) / 7, at least 1. For example, 75
            ' px gives 10. The end columns are at least 30 wide.
            Dim dWidth As Double = Math.Max(1, (TemplateStyle.ColumnSetting.FontTemplate.ColumnWidth - 5) / 7.0)
            For i As Integer = rowFieldCount To endColumn - 1
                sheet.Cells(0, i).ColumnWidth = dWidth
            Next
            For i As Integer = endColumn To endColumn + endCount - 1
                sheet.Cells(0, i).ColumnWidth = Math.Max(dWidth, 30)
            Next
        End Sub

        Private Sub SetPageSetup(ByVal sheet As IWorksheet)
            ' The property Orientation and the enum Table.Orientation share a name, so the enum is
            ' qualified.
            sheet.PageSetup.Orientation = If(Orientation = Table.Orientation.Landscape, PageOrientation.Landscape, PageOrientation.Portrait)
            sheet.PageSetup.FitToPages = FitToPage
            ' Each known paper name maps to the library's paper size. Any other name leaves the
            ' sheet's paper size unchanged.
            Select Case PageSize
                Case "Letter" : sheet.PageSetup.PaperSize = CType(1, PaperSize)
                Case "Legal" : sheet.PageSetup.PaperSize = CType(5, PaperSize)
                Case "A3" : sheet.PageSetup.PaperSize = CType(8, PaperSize)
                Case "A4" : sheet.PageSetup.PaperSize = CType(9, PaperSize)
                Case "A5" : sheet.PageSetup.PaperSize = CType(11, PaperSize)
            End Select
        End Sub

#End Region

#Region "Picture"

        ''' <summary>Picture of the table sheet of a saved workbook, scaled down (never up) to fit the size.</summary>
        Public Shared Function GetTableImage(ByVal xlsFileNameWPath As String, ByVal imageSize As Size) As Image
            Dim oBook As IWorkbook = Factory.GetWorkbook(xlsFileNameWPath)
            Try
                ' The picture is taken of the used range of the workbook's first sheet.
                Using oTable As Bitmap = New SpreadsheetGear.Drawing.Image(oBook.Worksheets(0).UsedRange).GetBitmap()
                    ' The scale is never above 1. A table of 800×400 into 400×400 scales by 0.5
                    ' and is drawn at 400×200 in the top-left corner on white; a smaller table is
                    ' drawn at full size.
                    Dim dScale As Double = Math.Min(1, Math.Min(imageSize.Width / oTable.Width, imageSize.Height / oTable.Height))
                    Dim oImage As New Bitmap(imageSize.Width, imageSize.Height)
                    Using g As Graphics = Graphics.FromImage(oImage)
                        g.Clear(Color.White)
                        g.InterpolationMode = Drawing2D.InterpolationMode.HighQualityBicubic
                        g.DrawImage(oTable, 0, 0, CInt(oTable.Width * dScale), CInt(oTable.Height * dScale))
                    End Using
                    ' The caller owns the returned bitmap. The table bitmap and the workbook are
                    ' released on the way out.
                    Return oImage
                End Using
            Finally
                oBook.Close()
            End Try
        End Function

        ''' <summary>Saves the picture of the table as PNG (a .png name) or JPEG.</summary>
        Public Shared Sub SaveTableImage(ByVal xlsFileNameWPath As String, ByVal imageFileNameWPath As String, ByVal imageSize As Size)
            Using oImage As Image = GetTableImage(xlsFileNameWPath, imageSize)
                ' The .png extension is matched ignoring case; any other name is saved as JPEG.
                oImage.Save(imageFileNameWPath, If(Path.GetExtension(imageFileNameWPath).ToLowerInvariant() = ".png", Imaging.ImageFormat.Png, Imaging.ImageFormat.Jpeg))
            End Using
        End Sub

#End Region

    End Class

End Namespace
