Imports System.IO
Imports System.Xml

Namespace GaltaRio.Lib.DI_LibSDMX

    ''' <summary>
    ''' SDMX-ML output of data view rows.
    ''' </summary>
    Public Class Utility

        ''' <summary>
        ''' Message-level elements (GenericData, Header, DataSet) go in this namespace. Series
        ''' content goes in GENERIC_NS, which the root element binds to the "generic" prefix.
        ''' </summary>
        Private Const MESSAGE_NS As String = "http://www.SDMX.org/resources/SDMXML/schemas/v2_0/message"
        Private Const GENERIC_NS As String = "http://www.SDMX.org/resources/SDMXML/schemas/v2_0/generic"

        ''' <summary>
        ''' Writes the rows as an SDMX-ML 2.0 generic data message: one series per indicator,
        ''' unit, subgroup and area (their GIds and the area ID, the names where a GId is
        ''' missing), one observation per row (time period and data value) with the footnote,
        ''' source (IC_Name) and denominator as attributes.
        ''' </summary>
        Public Sub GenerateDataML(ByVal dataTable As DataTable, ByVal folderPath As String, ByVal fileName As String)
            ' Each sKeys row is concept, GId column and name column. Their order fixes both the
            ' grouping key and the order of the SeriesKey values. Each sAttributes row is concept
            ' and column.
            Dim sKeys(,) As String = {{"INDICATOR", "Indicator_GId", "Indicator_Name"}, {"UNIT", "Unit_GId", "Unit_Name"}, {"SUBGROUP", "Subgroup_Val_GId", "Subgroup_Val"}, {"AREA", "Area_ID", "Area_Name"}}
            Dim sAttributes(,) As String = {{"FOOTNOTES", "FootNote"}, {"SOURCE", "IC_Name"}, {"DENOMINATOR", "Data_Denominator"}}
            Dim oSettings As New XmlWriterSettings()
            oSettings.Indent = True
            ' XmlWriter.Create with a path creates or overwrites the file. The Using block closes
            ' and flushes it, even when a missing column throws partway through.
            Using oWriter As XmlWriter = XmlWriter.Create(Path.Combine(folderPath, fileName), oSettings)
                oWriter.WriteStartElement("GenericData", MESSAGE_NS)
                ' Declaring the prefix once on the root lets every generic element below write as
                ' "generic:" instead of redeclaring its namespace.
                oWriter.WriteAttributeString("xmlns", "generic", Nothing, GENERIC_NS)
                oWriter.WriteStartElement("Header", MESSAGE_NS)
                oWriter.WriteElementString("ID", MESSAGE_NS, Path.GetFileNameWithoutExtension(fileName))
                oWriter.WriteElementString("Test", MESSAGE_NS, "false")
                ' The "s" format is sortable local time with no offset, e.g. 2000-01-31T14:05:00.
                oWriter.WriteElementString("Prepared", MESSAGE_NS, DateTime.Now.ToString("s"))
                oWriter.WriteEndElement()
                oWriter.WriteStartElement("DataSet", MESSAGE_NS)

                ' The four key values are joined with tabs, so rows share a series only when all
                ' four match. For example, GId "I1", empty unit GId with name "Percent", and so on
                ' gives "I1<tab>Percent<tab>…". GroupBy keeps groups in first-seen order and rows
                ' in table order within each group.
                Dim oSeries = dataTable.Rows.Cast(Of DataRow)().GroupBy(Function(r) String.Join(vbTab, Enumerable.Range(0, 4).Select(Function(i) KeyValue(r, sKeys(i, 1), sKeys(i, 2))).ToArray()))
                For Each oGroup In oSeries
                    oWriter.WriteStartElement("Series", GENERIC_NS)
                    oWriter.WriteStartElement("SeriesKey", GENERIC_NS)
                    For i As Integer = 0 To sKeys.GetUpperBound(0)
                        ' Taking the keys from the first row is enough, since every row of the
                        ' group produced the same joined key.
                        WriteValue(oWriter, sKeys(i, 0), KeyValue(oGroup.First(), sKeys(i, 1), sKeys(i, 2)))
                    Next
                    oWriter.WriteEndElement()
                    For Each oRow As DataRow In oGroup
                        oWriter.WriteStartElement("Obs", GENERIC_NS)
                        ' TimePeriod and Data_Value must exist as columns. A DBNull value writes
                        ' as an empty string.
                        oWriter.WriteElementString("Time", GENERIC_NS, oRow("TimePeriod").ToString())
                        oWriter.WriteStartElement("ObsValue", GENERIC_NS)
                        oWriter.WriteAttributeString("value", oRow("Data_Value").ToString())
                        oWriter.WriteEndElement()
                        oWriter.WriteStartElement("Attributes", GENERIC_NS)
                        For i As Integer = 0 To sAttributes.GetUpperBound(0)
                            ' The attribute columns must exist. A DBNull or empty value is left
                            ' out, so an observation may get an empty Attributes element.
                            If Not IsDBNull(oRow(sAttributes(i, 1))) AndAlso oRow(sAttributes(i, 1)).ToString().Length > 0 Then WriteValue(oWriter, sAttributes(i, 0), oRow(sAttributes(i, 1)).ToString())
                        Next
                        oWriter.WriteEndElement()
                        oWriter.WriteEndElement()
                    Next
                    oWriter.WriteEndElement()
                Next
                ' These close DataSet, then GenericData, matching the two elements still open.
                oWriter.WriteEndElement()
                oWriter.WriteEndElement()
            End Using
        End Sub

        ''' <summary>The GId column's value, the name column's where the GId is missing or empty.</summary>
        Private Shared Function KeyValue(ByVal row As DataRow, ByVal gIdColumn As String, ByVal nameColumn As String) As String
            ' Only the GId column is checked for existence. On fallback the name column must
            ' exist, or the indexer throws.
            If row.Table.Columns.Contains(gIdColumn) AndAlso Not IsDBNull(row(gIdColumn)) AndAlso row(gIdColumn).ToString().Length > 0 Then Return row(gIdColumn).ToString()
            Return row(nameColumn).ToString()
        End Function

        Private Shared Sub WriteValue(ByVal writer As XmlWriter, ByVal concept As String, ByVal value As String)
            writer.WriteStartElement("Value", GENERIC_NS)
            writer.WriteAttributeString("concept", concept)
            writer.WriteAttributeString("value", value)
            writer.WriteEndElement()
        End Sub

    End Class

End Namespace
