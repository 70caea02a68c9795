Imports System.Xml
Imports GaltaRio.Lib.DI_LibDAL.Connection
Imports GaltaRio.Lib.DI_LibDAL.Queries
Imports GaltaRio.UC.Common

Namespace GaltaRio.UC.DI_UCMetadataInfoControl

    ''' <summary>
    ''' Shows the metadata of an indicator (Indicator_Info), an area (the metadata of the map
    ''' layers that draw it) and a source (IC_Info): each element's name, then the categories of
    ''' its metadata (&lt;Metadata&gt;&lt;Category name=".."&gt;&lt;Para&gt;..) as headings with their paragraphs.
    ''' </summary>
    Public Class MetaDataInformationForm
        Inherits Form

        ''' <summary>
        ''' DBConnection and DBQueries must be set before DisplayMetaInfo, which runs every query
        ''' through them.
        ''' </summary>
        Public DBConnection As DIConnection
        Public DBQueries As DIQueries
        Public TempFolderPath As String = String.Empty

        Private ReadOnly rtbMetadata As New RichTextBox

        Public Sub New()
            rtbMetadata.Dock = DockStyle.Fill
            rtbMetadata.ReadOnly = True
            rtbMetadata.BackColor = Color.White
            ' The Fill box is added before the Bottom button. Docking lays out the later-added
            ' control first, so the button takes the bottom strip and the text box fills what is
            ' left, without covering it.
            Me.Controls.Add(rtbMetadata)
            Dim btnClose As New Button
            btnClose.Text = CommonUtility.LanguageText("CLOSE", "Close")
            btnClose.Dock = DockStyle.Bottom
            ' With DialogResult Cancel and CancelButton both set, a click or Esc closes the form
            ' when it is shown with ShowDialog.
            btnClose.DialogResult = DialogResult.Cancel
            Me.Controls.Add(btnClose)
            Me.CancelButton = btnClose
            Me.Size = New Size(520, 420)
            Me.StartPosition = FormStartPosition.CenterParent
            Me.ShowInTaskbar = False
            Me.MinimizeBox = False
            Me.Text = CommonUtility.LanguageText("METADATA", "Metadata")
        End Sub

        ''' <summary>Fills the window with the metadata of the three elements; 0 leaves an element out.</summary>
        Public Sub DisplayMetaInfo(ByVal indicatorNId As Integer, ByVal areaNId As Integer, ByVal sourceNId As Integer)
            ' Each call replaces the earlier content rather than adding to it.
            rtbMetadata.Clear()
            ' Any value of 0 or less leaves the element out. Each row the query returns adds its
            ' own heading.
            If indicatorNId > 0 Then
                For Each oRow As DataRow In DBConnection.ExecuteDataTable(DBQueries.Indicators.GetIndicator(FilterFieldType.NId, indicatorNId.ToString(), FieldSelection.Heavy)).Rows
                    AddElement(CommonUtility.LanguageText("INDICATOR", "Indicator"), oRow("Indicator_Name").ToString(), oRow("Indicator_Info"))
                Next
            End If
            If areaNId > 0 Then
                For Each oRow As DataRow In DBConnection.ExecuteDataTable(DBQueries.Area.GetArea(FilterFieldType.NId, areaNId.ToString())).Rows
                    ' The area itself passes DBNull, so AddElement writes only the heading and a
                    ' blank line. The metadata of each map layer row for the area is appended
                    ' after that blank line.
                    AddElement(CommonUtility.LanguageText("AREA", "Area"), oRow("Area_ID").ToString() & " - " & oRow("Area_Name").ToString(), DBNull.Value)
                Next
                For Each oRow As DataRow In DBConnection.ExecuteDataTable(DBQueries.Area.GetAreaMapLayer(Global.GaltaRio.Lib.DI_LibDAL.Queries.Area.Select.MapFilterFieldType.Area_NId, areaNId.ToString(), FieldSelection.Heavy)).Rows
                    AddMetadata(oRow("Metadata_Text"))
                Next
            End If
            If sourceNId > 0 Then
                For Each oRow As DataRow In DBConnection.ExecuteDataTable(DBQueries.IndicatorClassification.GetIC(FilterFieldType.NId, sourceNId.ToString(), ICType.All, FieldSelection.Heavy)).Rows
                    AddElement(CommonUtility.LanguageText("SOURCE", "Source"), oRow("IC_Name").ToString(), oRow("IC_Info"))
                Next
            End If
            ' Drops the selection left by the last AddText and puts the caret at the start of the
            ' text.
            rtbMetadata.Select(0, 0)
        End Sub

        Private Sub AddElement(ByVal kind As String, ByVal name As String, ByVal metadata As Object)
            AddText(kind & ": " & name & Environment.NewLine, 12, FontStyle.Bold)
            AddMetadata(metadata)
            AddText(Environment.NewLine, 9, FontStyle.Regular)
        End Sub

        ''' <summary>The categories of a metadata document; text that is not such a document as it stands.</summary>
        Private Sub AddMetadata(ByVal metadata As Object)
            ' Null, DBNull, empty or blank metadata adds nothing at all, not even an empty line.
            If IsDBNull(metadata) OrElse metadata Is Nothing OrElse metadata.ToString().Trim().Length = 0 Then Exit Sub
            Dim oDoc As New XmlDocument
            Try
                oDoc.LoadXml(metadata.ToString())
            Catch ex As XmlException
                ' Text that does not parse as XML is shown as one plain paragraph, and no
                ' categories are read.
                AddText(metadata.ToString() & Environment.NewLine, 9, FontStyle.Regular)
                Exit Sub
            End Try
            ' "//Category" finds Category elements at any depth, while "Para" takes only the
            ' direct children of each one. A Category without a name attribute gives an empty bold
            ' line, because GetAttribute returns "" when the attribute is missing.
            For Each oCategory As XmlElement In oDoc.SelectNodes("//Category")
                AddText(oCategory.GetAttribute("name") & Environment.NewLine, 10, FontStyle.Bold)
                For Each oPara As XmlNode In oCategory.SelectNodes("Para")
                    ' InnerText joins the text of all nodes nested in the paragraph, and the
                    ' result is indented by four spaces.
                    AddText("    " & oPara.InnerText & Environment.NewLine, 9, FontStyle.Regular)
                Next
            Next
        End Sub

        Private Sub AddText(ByVal text As String, ByVal size As Single, ByVal style As FontStyle)
            ' The start is taken before appending, so only the new text is selected and given the
            ' font. Earlier text keeps its own size and style: 12 bold for element headings, 10
            ' bold for categories, 9 regular for paragraphs.
            Dim iStart As Integer = rtbMetadata.TextLength
            rtbMetadata.AppendText(text)
            rtbMetadata.Select(iStart, text.Length)
            rtbMetadata.SelectionFont = New Font(CommonUtility.AppFontName, size, style)
        End Sub

    End Class

End Namespace
