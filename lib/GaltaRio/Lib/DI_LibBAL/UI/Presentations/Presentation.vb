Imports System.IO
Imports System.Xml
Imports System.Xml.Serialization
Imports GaltaRio.Lib.DI_LibDAL.Connection
Imports SpreadsheetGear

Namespace GaltaRio.Lib.DI_LibBAL.UI.Presentations

    ''' <summary>
    ''' Shared helpers of the saved presentations (table, graph, map workbooks) and the enums that
    ''' the wizards and the gallery use to tell them apart.
    ''' </summary>
    Public Class Presentation

#Region "Enums"

        ''' <summary>
        ''' Kind of presentation. Callers spell one kind several ways; those names share a value.
        ''' A workbook whose name tells no kind (None) is a dynamic report.
        ''' </summary>
        Public Enum PresentationType
            None = -1
            Unknown = -1
            Dynamic_Report = -1
            Table = 0
            TablePresentation = 0
            TablePres = 0
            Graph = 1
            GraphPresentation = 1
            Chart = 1
            ChartPres = 1
            Map = 2
            MapPresentation = 2
            MapPres = 2
            Grid = 3
            GenericPres = 4
            Pix = 5
            DOC = 6
            PresentationLinks = 7
            GalleryPresentation = 8
            DIBookPresentation = 9
            Excel = 10
            Thematic = 11
            TimePeriod = 12
        End Enum

        ''' <summary>
        ''' How a wizard was opened. Callers spell one mode several ways; those names share a value:
        ''' 0 = a new presentation built from the data view (the default), saved as a new file (SaveAs),
        ''' 1 = an existing presentation edited (gallery edit, sidebar), saved again (Save) where the
        ''' caller keeps it (Automatic, as against Manual: the user picks the file),
        ''' 2 = an existing presentation or report opened.
        ''' The other modes are used by one form each.
        ''' </summary>
        Public Enum WizardMode
            CreateNew = 0
            CreateMode = 0
            PresentationCreate = 0
            Create = 0
            Normal = 0
            [Default] = 0
            None = 0
            WizardMode = 0
            PreviewChart = 0
            Manual = 0
            Launch = 0
            NewMap = 0
            NewPresentation = 0
            Visualization = 0
            SaveAs = 0
            Temporary = 0
            Edit = 1
            EditMode = 1
            CustomEditingMode = 1
            EditMap = 1
            GalleryMode = 1
            SidebarMode = 1
            Save = 1
            Automatic = 1
            Open = 2
            OpenMode = 2
            OpenPresentation = 2
            Presentation = 2
            NA = 3
            UpdateMode = 4
            BarGraph = 5
            Report = 6
            Quick = 7
            ImportMode = 8
            ExcelMode = 9
            ViewMode = 11
        End Enum

#End Region

#Region "Presentation files"

        Private Const SELECTION_SHEET As String = "Selections"
        Private Const CONNECTION_DETAIL As String = "SelectedConnectionDetail"

        ''' <summary>Cells of the selection sheet hold the serialized text in pieces of this many characters.</summary>
        Private Const CELL_TEXT_LENGTH As Integer = 30000

        ''' <summary>
        ''' The kind of a presentation from its file name, which need not exist: a base name ending in
        ''' "Table", "Graph" or "Map" (as in "Literacy - Table.xls"); None otherwise.
        ''' </summary>
        Public Shared Function GetPresentationType(ByVal presentationFileName As String) As PresentationType
            Dim sName As String = Path.GetFileNameWithoutExtension(presentationFileName).Trim().ToLowerInvariant()
            If sName.EndsWith("table") Then Return PresentationType.Table
            If sName.EndsWith("graph") Then Return PresentationType.Graph
            If sName.EndsWith("map") Then Return PresentationType.Map
            Return PresentationType.None
        End Function

        ''' <summary>
        ''' Writes the serialized presentation (table, graph or map) into the "Selections" sheet of
        ''' the saved workbook, so that GetSerializedPresentationText can read it back; a table also
        ''' gets its data sheet before it.
        ''' </summary>
        Public Shared Sub InsertSelectionSheet(ByVal presentation As Object, ByVal presentationFileNameWPath As String, ByVal presentationType As PresentationType)
            Dim sText As String
            Using oWriter As New StringWriter()
                Call New XmlSerializer(presentation.GetType()).Serialize(oWriter, presentation)
                sText = oWriter.ToString()
            End Using
            Dim oWorkbook As IWorkbook = Factory.GetWorkbook(presentationFileNameWPath)
            Try
                If TypeOf presentation Is Table.TablePresentation Then CType(presentation, Table.TablePresentation).WriteDataSheet(oWorkbook)
                Dim oSheet As IWorksheet = oWorkbook.Worksheets(SELECTION_SHEET)
                If oSheet Is Nothing Then
                    oSheet = oWorkbook.Worksheets.Add()
                    oSheet.Name = SELECTION_SHEET
                End If
                Dim iRow As Integer = 0
                For iStart As Integer = 0 To sText.Length - 1 Step CELL_TEXT_LENGTH
                    oSheet.Cells(iRow, 0).Value = sText.Substring(iStart, Math.Min(CELL_TEXT_LENGTH, sText.Length - iStart))
                    iRow += 1
                Next
                Do While oSheet.Cells(iRow, 0).Value IsNot Nothing
                    oSheet.Cells(iRow, 0).Value = Nothing
                    iRow += 1
                Loop
                oWorkbook.Save()
            Finally
                oWorkbook.Close()
            End Try
        End Sub

        ''' <summary>The serialized presentation stored in a saved workbook; "" when it holds none.</summary>
        Public Shared Function GetSerializedPresentationText(ByVal presentationFileNameWPath As String, ByVal presentationType As PresentationType, Optional ByVal showExcel As Boolean = False) As String
            Dim oText As New System.Text.StringBuilder()
            Dim oWorkbook As IWorkbook = Factory.GetWorkbook(presentationFileNameWPath)
            Try
                Dim oSheet As IWorksheet = oWorkbook.Worksheets(SELECTION_SHEET)
                If oSheet Is Nothing Then Return String.Empty
                Dim iRow As Integer = 0
                Do While oSheet.Cells(iRow, 0).Value IsNot Nothing
                    oText.Append(oSheet.Cells(iRow, 0).Value.ToString())
                    iRow += 1
                Loop
            Finally
                oWorkbook.Close()
            End Try
            Return oText.ToString()
        End Function

        ''' <summary>Copies a saved presentation into the sidebar folder of its kind (Table, Graph or Map).</summary>
        Public Shared Sub SaveToSidebar(ByVal sidebarFolder As String, ByVal presentationFileNameWPath As String, ByVal sidebarFileName As String, ByVal presentationType As PresentationType)
            Dim sKind As String
            Select Case presentationType
                Case PresentationType.Graph : sKind = "Graph"
                Case PresentationType.Map : sKind = "Map"
                Case Else : sKind = "Table"
            End Select
            Dim sFolder As String = Path.Combine(sidebarFolder, sKind)
            If Not Directory.Exists(sFolder) Then Directory.CreateDirectory(sFolder)
            File.Copy(presentationFileNameWPath, Path.Combine(sFolder, sidebarFileName), True)
        End Sub

        ''' <summary>
        ''' True when the saved presentation was made from the database that is open: the connection
        ''' details kept in its serialized user preference name that database.
        ''' </summary>
        Public Shared Function ValidateConnection(ByVal dbConnection As DIConnection, ByVal presentationFileNameWPath As String, ByVal showExcel As Boolean) As Boolean
            Dim sText As String = GetSerializedPresentationText(presentationFileNameWPath, GetPresentationType(presentationFileNameWPath), showExcel)
            If String.IsNullOrEmpty(sText) Then Return False
            Dim oDocument As New XmlDocument()
            oDocument.LoadXml(sText)
            Dim oNodes As XmlNodeList = oDocument.GetElementsByTagName(CONNECTION_DETAIL)
            If oNodes.Count = 0 Then Return False
            Dim oSerializer As New XmlSerializer(GetType(DIConnectionDetails), New XmlRootAttribute(CONNECTION_DETAIL))
            Using oReader As New XmlNodeReader(oNodes(0))
                Return ValidateConnection(dbConnection, CType(oSerializer.Deserialize(oReader), DIConnectionDetails))
            End Using
        End Function

        ''' <summary>True when the connection details name the database that is open.</summary>
        Public Shared Function ValidateConnection(ByVal dbConnection As DIConnection, ByVal connectionDetails As DIConnectionDetails) As Boolean
            Return connectionDetails IsNot Nothing AndAlso connectionDetails.Equals(dbConnection.ConnectionStringParameters)
        End Function

#End Region

    End Class

    ''' <summary>
    ''' Where footnotes go in a table or graph: in a separate column or row (Separate), in the data cell (InLine), hidden,
    ''' or as graph labels. Names that mean the same place share a value.
    ''' </summary>
    Public Enum FootNoteDisplayStyle
        Separate = 0
        [Default] = 0
        AtBottom = 0
        InLine = 1
        DisplayInLine = 1
        AtEnd = 1
        Hidden = 2
        ByIndictorAndType = 3
        MultipleLine = 4
    End Enum

End Namespace
