' Imports graph and map presentations into a gallery folder as .xls workbooks and registers them
' in the gallery database. Graph and map imports run against a caller-supplied temporary
' connection and queries. Each builds the workbook and inserts a selection sheet with the thread
' culture set to en-US. Only when the file exists and a thumbnail is created is it added to the
' database, and only if the database has no record for that path yet. Helper methods classify
' presentation files, check that a workbook has a usable data sheet, and copy files or folders
' into the gallery. The GalleryDbBuild field is shared by all of them: it is created on demand
' when it is Nothing or has an empty database path, and AddPresentaionToGalleryDB disposes and
' clears it for non-.xls paths.
Imports GaltaRio.UC.DI_UCMessageBoxControl
Imports GaltaRio.UC.DI_UCWizardControls
Imports GaltaRio.UC.DI_UCProgessControl
Imports GaltaRio.UC.DI_UCFileBrower
Imports GaltaRio.UC.DI_UCDetailedList
Imports GaltaRio.Lib.DI_LibDAL
Imports GaltaRio.Lib.DI_LibDAL.Connection
Imports GaltaRio.Lib.DI_LibDAL.Queries
Imports GaltaRio.Lib.DI_LibBAL
Imports GaltaRio.Lib.DI_LibBAL.Utility
Imports GaltaRio.Lib.DI_LibBAL.UI.Presentations
Imports GaltaRio.Lib.DI_LibBAL.UI.Presentations.Map
Imports GaltaRio.Lib.DI_LibBAL.UI.Presentations.Graph
Imports GaltaRio.Lib.DI_LibBAL.UI.Presentations.Gallery.Search.DBBuild
Imports GaltaRio.Lib.DI_LibBAL.UI.DataViewPage
Imports GaltaRio.Lib.DI_LibExcel
Imports System.IO
Imports System.Xml
Imports System.Globalization
Partial Public Class frmGallery
    Inherits GaltaRio.UC.DI_UCRTLControl.RTLForm
#Region "Create Graph Presentation"

    ''' <summary>
    ''' Builds a graph workbook named after the imported file, for example Pop.xml becomes
    ''' ImportGalleryFolder\Pop.xls. If the template copy fails, nothing else runs. Any exception in
    ''' the main block ends the method without a thumbnail or database entry.
    ''' </summary>
    Private Sub CreateGraphPresFormXML(ByVal TempDIConnection As DIConnection, ByVal TempDIqueries As DIQueries, ByVal GraphPres As GraphPresentation, ByVal SelectedPresForImport As String, _
                      ByVal PresType As Presentation.PresentationType, ByVal ImportGalleryFolder As String)
        Dim mstrExcelFilePath As String = String.Empty
        Dim bValid As Boolean = False
        ' Runs before any generation so the graph works against the temporary connection and
        ' queries passed in, together with the shared language file and the Metadata\Mask template
        ' folder.
        GraphPres.IntializeGraphPresentation(TempDIConnection, TempDIqueries, _
                gsLanguageFilePath, System.IO.Path.Combine(gsFldrFileTemplates, "Metadata\Mask"))

        ' The graph's data is produced through its table presentation, which is forced here to XLS
        ' output and tagged with the Graph type.
        GraphPres.TablePresentation.PresentationOutputType = Table.PresentationOutputType.XLS
        GraphPres.TablePresentation.PresentationType = Presentation.PresentationType.Graph
        Try
            ' The template depends on the ShowExcel preference: an Excel-driven template or a
            ' non-Excel one. A copy exception is swallowed, which leaves bValid False so the
            ' method does nothing further.
            If goUserPreference.General.ShowExcel Then
                bValid = CopyPresToGalleryFolder(System.IO.Path.Combine(ImportGalleryFolder, System.IO.Path.GetFileNameWithoutExtension(SelectedPresForImport) & ".xls"), System.IO.Path.Combine(gsFldrGraphTemplate, "GraphExcelTemplate.xls"))
            Else
                bValid = CopyPresToGalleryFolder(System.IO.Path.Combine(ImportGalleryFolder, System.IO.Path.GetFileNameWithoutExtension(SelectedPresForImport) & ".xls"), System.IO.Path.Combine(gsFldrGraphTemplate, "GraphNonExcelTemplate.xls"))
            End If
        Catch ex As Exception
        End Try
        If bValid Then
            ' GeneratePresentation writes into the copied template and returns a file name. Later
            ' steps combine that name with ImportGalleryFolder to reach the file.
            mstrExcelFilePath = GraphPres.TablePresentation.GeneratePresentation(ImportGalleryFolder, System.IO.Path.GetFileNameWithoutExtension(SelectedPresForImport) & ".xls")
            Dim ofilefullpath As String = System.IO.Path.Combine(ImportGalleryFolder, mstrExcelFilePath)
            ' The current culture is saved so the Finally block can restore it after the workbook
            ' steps have run under en-US formatting.
            Dim CurrentThreadCulture As CultureInfo = System.Threading.Thread.CurrentThread.CurrentCulture
            Try
                System.Threading.Thread.CurrentThread.CurrentCulture = New CultureInfo("en-US")
                If Not goUserPreference.General.ShowExcel Then
                    ' Without Excel, the graph is rendered as an 800 by 600 image, so the axis
                    ' layout is tuned before GenerateGraph is called.
                    GraphPres.Height = 600
                    GraphPres.Width = 800
                    ' Line and Radar charts adjust the Y axis. Other charts pick the X-axis label
                    ' angle from the data row count: 12 rows gives 0 degrees with extent 20, 20
                    ' rows gives 45 degrees with extent 40, and 30 rows gives 90 degrees with
                    ' extent 60.
                    If (GraphPres.SpreadsheetGearChartType = SpreadsheetGear.Charts.ChartType.Line) Or (GraphPres.SpreadsheetGearChartType = SpreadsheetGear.Charts.ChartType.Radar) Then
                        GraphPres.GraphAppearence.YAxis.OrientationAngle = 30
                        GraphPres.GraphAppearence.YAxis.Extent = 10
                        If GraphPres.GraphAppearence.XAxisSeriesLabel.Show Then
                            ' Visible X-axis series labels need more room, so the Y-axis extent
                            ' grows from 10 to 70.
                            GraphPres.GraphAppearence.YAxis.Extent = 70
                        End If
                        GraphPres.GraphAppearence.YAxis.ShowLabel = True
                    Else
                        If GraphPres.TablePresentation.PresentationDataRowCount <= 15 Then
                            GraphPres.GraphAppearence.XAxis.ShowLabel = True
                            GraphPres.GraphAppearence.XAxis.OrientationAngle = 0
                            GraphPres.GraphAppearence.XAxis.Extent = 20
                        ElseIf GraphPres.TablePresentation.PresentationDataRowCount <= 25 Then
                            GraphPres.GraphAppearence.XAxis.ShowLabel = True
                            GraphPres.GraphAppearence.XAxis.OrientationAngle = 45
                            GraphPres.GraphAppearence.XAxis.Extent = 40
                        Else
                            GraphPres.GraphAppearence.XAxis.ShowLabel = True
                            GraphPres.GraphAppearence.XAxis.OrientationAngle = 90
                            GraphPres.GraphAppearence.XAxis.Extent = 60
                        End If
                    End If

                    ' The image goes to the Stock\Temp folder. The returned file name is used to
                    ' place the picture in the workbook below.
                    Dim graphImageName As String = GraphPres.GenerateGraph(System.IO.Path.Combine(gsFldrStock, "Temp"), True)
                    If Not IsNothing(_Spreadsheet) Then
                        ' The spreadsheet control lock is released in the Finally block, so a
                        ' failing workbook step cannot leave it held.
                        _Spreadsheet.GetLock()
                        Try
                        If Not IsNothing(_Spreadsheet.ActiveWorkbook) Then
                            ' Any workbook already shown in the control is closed before the
                            ' generated file is loaded in its place.
                            _Spreadsheet.ActiveWorkbook.Close()
                        End If
                        If Not String.IsNullOrEmpty(Path.GetDirectoryName(ofilefullpath)) Then
                            _Spreadsheet.ActiveWorkbook = SpreadsheetGear.Factory.GetWorkbook(ofilefullpath)
                        Else
                            _Spreadsheet.ActiveWorkbook = SpreadsheetGear.Factory.GetWorkbook(Path.Combine(ImportGalleryFolder, mstrExcelFilePath))
                        End If

                        _Spreadsheet.ActiveWorkbook.DisplayDrawingObjects = SpreadsheetGear.DisplayDrawingObjects.DisplayShapes
                        ' A workbook with fewer than five sheets gets a new first sheet named with
                        ' the localized GRAPH string. With five or more sheets, the existing first
                        ' sheet is used as it is.
                        If _Spreadsheet.ActiveWorkbook.Worksheets.Count < 5 Then
                            Dim ws As SpreadsheetGear.IWorksheet = _Spreadsheet.ActiveWorkbook.Worksheets(0)
                            _Spreadsheet.ActiveWorkbook.Worksheets.AddBefore(ws)
                            _Spreadsheet.ActiveWorkbook.Worksheets(0).Name = GetLngStringValue(GetLanguageFile(), "GRAPH")
                        End If
                        ' Only the first shape on sheet 0 is removed, and the change is saved
                        ' before the new picture is added.
                        If _Spreadsheet.ActiveWorkbook.Worksheets(0).Shapes.Count > 0 Then
                            _Spreadsheet.ActiveWorkbook.Worksheets(0).Shapes(0).Delete()
                            _Spreadsheet.ActiveWorkbook.Save()
                        End If
                        ' Places the rendered graph image from the same Temp folder at offset
                        ' 30,40 with a size of 500 by 300, then saves.
                        _Spreadsheet.ActiveWorkbook.Worksheets(0).Shapes.AddPicture(Path.Combine(gsFldrStock & "Temp\", graphImageName), 30, 40, 500, 300)
                        _Spreadsheet.ActiveWorkbook.Save()
                        Finally
                            _Spreadsheet.ReleaseLock()
                        End Try
                    End If
                Else
                    Try
                        If Not IsNothing(goExcel) Then
                            ' In Excel mode the chart is defined on the generated file from its
                            ' table settings, using rows 0 to DataTableRowCount and the localized
                            ' GRAPH sheet name. COM errors here are ignored so the import
                            ' continues.
                            clsExcel.DefineChartRange(goExcel, ofilefullpath, GraphPres.TablePresentation.ChartType,
                                                            GraphPres.TablePresentation.Title, GraphPres.TablePresentation.Subtitle,
                                                            0, GraphPres.TablePresentation.DataTableRowCount, DILanguage.GetLanguageString("GRAPH"), "")

                        End If
                    Catch ex As System.Runtime.InteropServices.COMException

                    End Try
                End If

                ' Any workbook the Excel instance still has open is closed before
                ' InsertSelectionSheet works on the same file.
                If Not IsNothing(goExcel) AndAlso Not IsNothing(goExcel.ExcelApp.ActiveWorkbook) Then
                    goExcel.ExcelApp.ActiveWorkbook.Close()
                End If
                ' The selection sheet is added in both modes, while the thread culture is still
                ' en-US.
                Presentation.InsertSelectionSheet(GraphPres, ofilefullpath, Presentation.PresentationType.Graph)
                If goUserPreference.General.ShowExcel Then
                    ' In Excel mode the file is reopened, its GRAPH sheet and first chart are
                    ' selected, and the workbook is saved.
                    Dim objExcelbook As Object = goExcel.ExcelApp.Workbooks.Open(ofilefullpath)
                    objExcelbook.Sheets(GetLngStringValue(GetLanguageFile(), "GRAPH")).Select()
                    goExcel.ExcelApp.Charts.Item(1).Select()

                    Try
                    Catch ex As Exception
                    End Try
                    Dim oGraphChart As Excel.Chart = goExcel.ExcelApp.ActiveWorkbook.Charts.Item(1)
                    Dim chartAspectRatio As Single = oGraphChart.ChartArea.Width / oGraphChart.ChartArea.Height

                    goExcel.ExcelApp.ActiveWorkbook.Save()
                End If
            Catch ex As Exception
                ' Leaving here skips the thumbnail and database steps. The Finally block still
                ' restores the caller's culture.
                Exit Sub
            Finally
                System.Threading.Thread.CurrentThread.CurrentCulture = CurrentThreadCulture
            End Try
            ' Registration needs the workbook on disk and a successful thumbnail.
            ' CheckAndAddPresentaionToGalleryDB then skips paths that are already recorded.
            If System.IO.File.Exists(Path.Combine(ImportGalleryFolder, mstrExcelFilePath)) Then
                'Update Gallery DB.
                If CreateThumbnail(Path.Combine(ImportGalleryFolder, mstrExcelFilePath), PresType) Then
                    CheckAndAddPresentaionToGalleryDB(Path.Combine(ImportGalleryFolder, mstrExcelFilePath), GalleryDatabashPath, PresType)
                End If
            End If
        End If
    End Sub
#End Region

#Region "Create Map Presentation"
    ''' <summary>
    ''' The map is generated in Stock\Temp and then copied into the gallery folder as &lt;import
    ''' name&gt;.xls. A missing generated file or a failed copy ends the method with nothing
    ''' registered.
    ''' </summary>
    Private Sub CreateMapPresFromXML(ByVal MapPres As Map, ByVal TempDIConnection As DIConnection, ByVal TempDIqueries As DIQueries, ByVal PresType As Presentation.PresentationType, ByVal SelectedPresForImport As String, ByVal ImportGalleryFolder As String)
        Dim bValid As Boolean = False
        Dim imagepath As String
        Dim xlsFilePath As String = Path.Combine(ImportGalleryFolder, Path.GetFileNameWithoutExtension(SelectedPresForImport) + ".xls")

        ' The order matters: the data view is built from the map's own user preference and the
        ' temporary connection, then the connection is set, then the map is initialized with its
        ' own image, spatial folder and CFL paths before generation.
        MapPres.DIDataView = New DIDataView(MapPres.UserPreference, TempDIConnection, TempDIqueries, System.IO.Path.Combine(gsFldrFileTemplates, "Metadata\Mask"), String.Empty)
        MapPres.SetDBConnection(TempDIConnection, TempDIqueries)
        MapPres.Initialize(MapPres.ImagePath, MapPres.SpatialMapFolder, MapPres.CFLPath)

        Dim oFileNameFullPath As String = MapPres.GeneratePresentation(Path.Combine(gsFldrStock, "Temp"))
        Dim bazpresValid As Boolean = System.IO.File.Exists(oFileNameFullPath)
        If bazpresValid Then
            bValid = CopyPresToGalleryFolder(xlsFilePath, oFileNameFullPath)
        End If
        If bValid Then
            Dim idealmapRatio As Single = MapPres.Width / MapPres.Height
            Dim CurrentThreadCulture As CultureInfo = System.Threading.Thread.CurrentThread.CurrentCulture
            Try
                System.Threading.Thread.CurrentThread.CurrentCulture = New CultureInfo("en-US")
                ' A failure while inserting the selection sheet is swallowed, so the map can still
                ' get a thumbnail and a database entry.
                Presentation.InsertSelectionSheet(MapPres, xlsFilePath, Presentation.PresentationType.Map)
            Catch ex As Exception
            Finally
                System.Threading.Thread.CurrentThread.CurrentCulture = CurrentThreadCulture
            End Try


            If Not goUserPreference.General.ShowExcel Then
                ' The image name is the workbook's base name plus " - map" plus year, month, day,
                ' hour, minute and millisecond, joined without separators or zero padding.
                imagepath = Path.GetFileNameWithoutExtension(xlsFilePath) & " - map" & DateTime.Now.Year.ToString() & DateTime.Now.Month.ToString() & DateTime.Now.Day.ToString() & DateTime.Now.Hour.ToString() & DateTime.Now.Minute.ToString() & DateTime.Now.Millisecond.ToString() & ".jpg"
                ' The image is written as a JPEG next to the workbook. The extension is stripped
                ' from the name because GetMapImage takes the name and the format separately.
                MapPres.GetMapImage(System.IO.Path.GetDirectoryName(xlsFilePath), System.IO.Path.GetFileNameWithoutExtension(imagepath), "jpg")
            End If

            If System.IO.File.Exists(xlsFilePath) Then
                'Update Gallery DB.
                If CreateThumbnail(xlsFilePath, PresType) Then
                    CheckAndAddPresentaionToGalleryDB(xlsFilePath, GalleryDatabashPath, PresType)
                End If
            End If

        End If
    End Sub
#End Region
    ''' <summary>
    ''' Hides the progress bar, then hides and closes the progress control. Does nothing when the
    ''' control is Nothing.
    ''' </summary>
    Private Sub HideTrueProgressBar()
        If Not IsNothing(ProgressControl) Then
            ProgressControl.HideProgressbar()
            ProgressControl.Hide()
            ProgressControl.Close()
        End If
    End Sub

    ''' <summary>
    ''' Returns the id the gallery database assigns, or 0 if the add fails or throws. The user
    ''' keywords stored under presId are read first so they carry over to the new entry. .xls files
    ''' go through AddPresentationToGalleryDatabase with those keywords. Other paths are added as a
    ''' DI book or a DI video.
    ''' </summary>
    Private Function AddPresentaionToGalleryDB(ByVal presId As Integer, ByVal presPath As String, ByVal galleryDatabasePath As String) As Integer
        Dim intReturn As Integer = 0
        Dim userKeywords As String = String.Empty
        ' If the shared builder is missing, it is created from the form's GalleryDatabashPath
        ' field, not from the galleryDatabasePath argument.
        If IsNothing(GalleryDbBuild) OrElse String.IsNullOrEmpty(GalleryDbBuild.GalleryDatabase) Then
            GalleryDbBuild = New GalleryDBBuild(GalleryDatabashPath)
        End If
        userKeywords = GalleryDbBuild.GetUserKeywordsFromDatabase(presId)
        Try
            If (presPath.EndsWith(".xls")) Then
                intReturn = GalleryDbBuild.AddPresentationToGalleryDatabase(presPath, userKeywords, galleryDatabasePath)
            Else
                ' For non-.xls paths the shared builder is replaced by a fresh one pointed at
                ' galleryDatabasePath. Afterwards it is disposed and set to Nothing, so the next
                ' caller recreates it through the on-demand check.
                GalleryDbBuild.Dispose()
                GalleryDbBuild = New GalleryDBBuild()
                GalleryDbBuild.GalleryDatabase = galleryDatabasePath
                If IsDIBook(presPath) Then
                    intReturn = GalleryDbBuild.AddDIBookToGallery(presPath, System.IO.Path.GetDirectoryName(presPath))

                Else
                    intReturn = GalleryDbBuild.AddDIVideoToGallery(presPath, System.IO.Path.GetDirectoryName(presPath))
                End If
                ' Keywords are written back only when the add returned a nonzero id and there were
                ' keywords to keep.
                If Not intReturn = 0 AndAlso Not String.IsNullOrEmpty(userKeywords) Then
                    GalleryDbBuild.UpdateUserKeywordInDatabase(intReturn, userKeywords)
                End If
                GalleryDbBuild.Dispose()
                GalleryDbBuild = Nothing
            End If
        Catch ex As Exception
            ' On any failure the builder is disposed and cleared. The method then returns whatever
            ' id was assigned before the exception, which is 0 if the add itself threw.
            If Not IsNothing(GalleryDbBuild) Then
                GalleryDbBuild.Dispose()
                GalleryDbBuild = Nothing
            End If
        End Try
        Return intReturn
    End Function
    ''' <summary>
    ''' Adds a presentation only when GetPresNIdByPresPath returns an id below 1 for that path and
    ''' type, so importing the same path twice does not create a second record. No user keywords are
    ''' attached.
    ''' </summary>
    Private Function CheckAndAddPresentaionToGalleryDB(ByVal presPath As String, ByVal galleryDatabasePath As String, ByVal presType As Presentation.PresentationType)
        Dim intReturn As Integer = -1
        If IsNothing(GalleryDbBuild) OrElse String.IsNullOrEmpty(GalleryDbBuild.GalleryDatabase) Then
            GalleryDbBuild = New GalleryDBBuild(GalleryDatabashPath)
        End If
        intReturn = GalleryDbBuild.GetPresNIdByPresPath(presPath, presType)

        If intReturn < 1 Then
            'Update Gallery DB.
            GalleryDbBuild.AddPresentationToGalleryDatabase(presPath, String.Empty, galleryDatabasePath)
        End If
    End Function
    ''' <summary>
    ''' Returns False for a missing file or any exception. A workbook is accepted when the localized
    ''' DATA sheet is found at an index above 0. Index 0 is treated like "not found", the same as
    ''' -1.
    ''' </summary>
    Private Function ValidPresentaionForImport(ByVal presentationPath As String) As Boolean
        Dim diExcel As GaltaRio.Lib.DI_LibBAL.UI.Presentations.DIExcelWrapper.DIExcel = Nothing
        Dim bValid As Boolean = False
        Dim iSheetIndex As Integer = 0
        Dim idiselectionsheetIndex As Integer = -1
        If System.IO.File.Exists(presentationPath) Then
            Try
                diExcel = New GaltaRio.Lib.DI_LibBAL.UI.Presentations.DIExcelWrapper.DIExcel(presentationPath)
                idiselectionsheetIndex = diExcel.GetSheetIndex("Selections")
                iSheetIndex = diExcel.GetSheetIndex(GaltaRio.Lib.DI_LibBAL.Utility.DILanguage.GetLanguageString("DATA"))
                If iSheetIndex = -1 OrElse iSheetIndex = 0 Then
                    ' A Selections sheet above index 0 marks a DI presentation that may have been
                    ' saved under another interface language. Its serialized settings are read so
                    ' the DATA sheet name can be looked up in that language.
                    If iSheetIndex <= 0 AndAlso idiselectionsheetIndex > 0 Then
                        'Correct The language in Case of DI Presentation.
                        Dim locPres As Presentation.PresentationType = Presentation.GetPresentationType(presentationPath)
                        Dim serializeText As String = Presentation.GetSerializedPresentationText(presentationPath, locPres, goUserPreference.General.ShowExcel)
                        Select Case locPres
                            Case Presentation.PresentationType.Graph
                                Dim iGraphPresentaion As GaltaRio.Lib.DI_LibBAL.UI.Presentations.Graph.GraphPresentation = Graph.GraphPresentation.LoadFromSerializeText(serializeText)
                                GaltaRio.Lib.DI_LibBAL.Utility.DILanguage.Open(System.IO.Path.Combine(gsFldrLng, iGraphPresentaion.TablePresentation.UserPreference.Language.InterfaceLanguage + ".xml"))
                            Case Presentation.PresentationType.Map
                                Dim iMappresentation As GaltaRio.Lib.DI_LibBAL.UI.Presentations.Map.Map = GaltaRio.Lib.DI_LibBAL.UI.Presentations.Map.Map.LoadFromSerializeText(serializeText)
                                GaltaRio.Lib.DI_LibBAL.Utility.DILanguage.Open(System.IO.Path.Combine(gsFldrLng, iMappresentation.UserPreference.Language.InterfaceLanguage + ".xml"))
                            Case Presentation.PresentationType.Table
                                Dim iTablePres As GaltaRio.Lib.DI_LibBAL.UI.Presentations.Table.TablePresentation = Table.TablePresentation.LoadFromSerializeText(serializeText)
                                GaltaRio.Lib.DI_LibBAL.Utility.DILanguage.Open(System.IO.Path.Combine(gsFldrLng, iTablePres.UserPreference.Language.InterfaceLanguage + ".xml"))
                        End Select

                        ' The lookup is repeated with the presentation's own language loaded. For
                        ' example, a lookup that gave -1 under the user's language can find the
                        ' sheet at index 2, which makes the workbook valid.
                        iSheetIndex = diExcel.GetSheetIndex(GaltaRio.Lib.DI_LibBAL.Utility.DILanguage.GetLanguageString("DATA"))
                        If Not iSheetIndex = -1 AndAlso Not iSheetIndex = 0 Then
                            bValid = True
                        End If
                        ' The user's interface language is reopened so later localized lookups use
                        ' it again.
                        GaltaRio.Lib.DI_LibBAL.Utility.DILanguage.Open(System.IO.Path.Combine(gsFldrLng, goUserPreference.Language.InterfaceLanguage + ".xml"))
                    Else
                        ' Workbooks with neither a DATA sheet nor a Selections sheet count as
                        ' valid only when a MAPDATA sheet exists above index 0.
                        iSheetIndex = diExcel.GetSheetIndex(GaltaRio.Lib.DI_LibBAL.Utility.DILanguage.GetLanguageString("MAPDATA"))
                        If iSheetIndex = -1 OrElse iSheetIndex = 0 Then
                            'No valid presentaion.
                        Else
                            'FOr Map there should be Valid data
                            bValid = True
                        End If
                    End If
                Else
                    bValid = True
                End If
            Catch ex As Exception
                bValid = False
            Finally
                ' The workbook is closed in the Finally block whether the check passes, fails or
                ' throws.
                If Not IsNothing(diExcel) Then
                    diExcel.Close()
                End If
            End Try
        End If
        Return bValid
    End Function

#Region "GetPresentationType"
    ''' <summary>
    ''' This function will return the presentation type of the given presentation file path.
    ''' For Graph and table XML files of GaltaRio5 3.0, the method executes without opening the XML file.
    ''' </summary>
    Private Function GetPresentaionType(ByVal presentationPath As String) As GaltaRio.Lib.DI_LibBAL.UI.Presentations.Presentation.PresentationType
        ' .xml paths are classified by a case-insensitive suffix: "PopTable.xml" gives Table,
        ' "PopGraph.xml" gives Graph, and "Pop.xml" gives None. Other files go through
        ' Presentation.GetPresentationType first.
        Dim presType As GaltaRio.Lib.DI_LibBAL.UI.Presentations.Presentation.PresentationType = Presentation.PresentationType.None
        If presentationPath.EndsWith(".xml") Then
            If presentationPath.ToLower.EndsWith("table.xml") Then
                presType = Presentation.PresentationType.Table
            ElseIf presentationPath.ToLower.EndsWith("graph.xml") Then
                presType = Presentation.PresentationType.Graph
            ElseIf presentationPath.ToLower.EndsWith("map.xml") Then
                presType = Presentation.PresentationType.Map
            Else
                presType = Presentation.PresentationType.None
            End If
        Else
            presType = Presentation.GetPresentationType(presentationPath)
            'If unable to determine the type from the first sheet name, Open the XLS file and get the sheet name from each sheet and find the type.
            'This will take time, Hence avoide this case.
            If presType = Presentation.PresentationType.None Then
                ' Only when that returns None is the workbook opened, and its first sheet name is
                ' compared case-insensitively with map, table and graph.
                Dim objExcel As New GaltaRio.Lib.DI_LibBAL.UI.Presentations.DIExcelWrapper.DIExcel(presentationPath)
                Dim strSheetName As String
                Try
                    strSheetName = objExcel.GetSheetName(0)
                    If strSheetName.ToLower() = "map" Then
                        presType = Presentation.PresentationType.Map
                    ElseIf strSheetName.ToLower() = "table" Then
                        presType = Presentation.PresentationType.Table
                    ElseIf strSheetName.ToLower() = "graph" Then
                        presType = Presentation.PresentationType.Graph
                    Else
                        presType = Presentation.PresentationType.None
                    End If
                    ' The workbook is closed on both the success path and the exception path.
                    objExcel.Close()
                Catch ex As Exception
                    objExcel.Close()
                End Try
            End If
        End If
        Return presType
    End Function
#End Region

#Region "Get Pres Into Gallery Folder"
    ''' <summary>
    ''' Copies a presentation into GalleryFolder and returns its new path, or an empty string when
    ''' nothing was copied or an exception occurred. .xls files and DI video files are copied as
    ''' single files. Folders are copied with an overwrite prompt, and the answer is remembered in
    ''' UserResponseToOverWrite.
    ''' </summary>
    Private Function GetPresIntoGalleryFolder(ByVal PresPath As String, ByVal PresType As Presentation.PresentationType, ByVal GalleryFolder As String, ByVal bCreateThumbnail As Boolean) As String
        Dim bValid As Boolean = False
        Dim newLocationPath As String = String.Empty
        Dim newPresPath As String = String.Empty
        Try
            ' GalleryDbBuild must already be set here. A Nothing field throws, and the outer Catch
            ' turns that into an empty return. For DI videos, vector map images are replaced by
            ' PNG bitmaps in a copy under Stock\Temp, and that copy becomes the source.
            If (GalleryDbBuild.GetGalleryPresentationType(PresPath) = GalleryDBBuild.PresentationType.DIVideo) Then
                Dim newPresTypePath As String = System.IO.Path.Combine(System.IO.Path.Combine(gsFldrStock, "Temp"), System.IO.Path.GetFileName(PresPath))
                If GaltaRio.Lib.DI_LibBAL.UI.Presentations.Map.Map.ReplaceVectorMapImageWithBitmap(PresPath, System.Drawing.Imaging.ImageFormat.Png, newPresTypePath) Then
                    PresPath = newPresTypePath
                End If
            End If

            'Create Copy of this Pres in Gallery folder
            If Not Directory.Exists(GalleryFolder) Then
                Directory.CreateDirectory(GalleryFolder)
            End If
            If PresPath.EndsWith(".xls") Then
                If System.IO.File.Exists(PresPath) Then
                    newPresPath = Path.Combine(GalleryFolder, Path.GetFileName(PresPath))
                    ' The destination name is passed through ChkAndAddPresTypeSuffix so it carries
                    ' the presentation type suffix before the existence check.
                    newPresPath = ChkAndAddPresTypeSuffix(newPresPath, PresType)
                    If System.IO.File.Exists(newPresPath) Then
                        'There is already a file with the same name.
                        If Path.GetDirectoryName(newPresPath).ToLower() = Path.GetDirectoryName(PresPath).ToLower() Then
                            'Same file need not be copied.
                            bValid = True
                        Else
                            bValid = CopyPresToGalleryFolder(newPresPath, PresPath)
                        End If
                    Else
                        System.IO.File.Copy(PresPath, newPresPath, True)
                        bValid = True
                    End If
                    If bValid Then
                        newLocationPath = newPresPath
                        ' A thumbnail is made only on request and only when the type is known. Its
                        ' result does not affect the returned path.
                        If bCreateThumbnail AndAlso Not PresType = Presentation.PresentationType.None Then
                            CreateThumbnail(newPresPath, PresType)
                        End If
                    End If
                End If
            ElseIf IsDIVideo(PresPath) Then
                If System.IO.File.Exists(PresPath) Then
                    newPresPath = Path.Combine(GalleryFolder, Path.GetFileName(PresPath))
                    ' An existing DI video with the same name is left alone, and the method
                    ' returns an empty string.
                    If System.IO.File.Exists(newPresPath) Then
                        'There is already a file with the same name.
                    Else
                        System.IO.File.Copy(PresPath, newPresPath, True)
                        bValid = True
                    End If
                    If bValid Then
                        newLocationPath = newPresPath
                    End If
                End If
            ElseIf Directory.Exists(PresPath) Then
                newPresPath = Path.Combine(GalleryFolder, Path.GetFileName(PresPath))
                If Directory.Exists(newPresPath) Then
                    ' The wait animator is hidden so the overwrite prompt is visible. It is shown
                    ' again before the copy.
                    goWaitControl.HideWaitAnimator()
                    'File with same name exists, ask user whether he wants to overwrite it and show to him "Yes to all/No to all option"
                    If ShowOverWriteMessage Then
                        If MessageBoxControl.ShowMsg(DIMessage.Files_Exist, Msg_IconType.Information, Msg_ButtonType.GaltaRioYesNo) = Msg_Buttons.DIButton1 Then
                            UserResponseToOverWrite = True
                        Else
                            UserResponseToOverWrite = False
                        End If
                        ' The question is asked once. Until ShowOverWriteMessage is set True
                        ' again, later calls reuse the stored answer as "yes to all" or "no to
                        ' all".
                        ShowOverWriteMessage = False
                    End If
                    If UserResponseToOverWrite Then
                        goWaitControl.ShowWaitAnimator()
                        Try
                            ' The existing folder is deleted first so no files from the earlier
                            ' copy remain. An IOException shows the permission message and leaves
                            ' bValid False.
                            Directory.Delete(newPresPath, True)
                            bValid = True
                            Dim dirInfo As DirectoryInfo = New DirectoryInfo(PresPath)
                            CopyDirectoryAndFiles(dirInfo, newPresPath)
                        Catch ex As IO.IOException
                            goWaitControl.HideWaitAnimator()
                            MessageBoxControl.ShowMsg(DIMessage.PerminisionDenied, Msg_IconType.Exclamation, Msg_ButtonType.DIOK)
                            goWaitControl.ShowWaitAnimator()
                            bValid = False
                        End Try
                    Else
                        bValid = False
                    End If
                Else
                    Dim dirInfo As DirectoryInfo = New DirectoryInfo(PresPath)
                    CopyDirectoryAndFiles(dirInfo, newPresPath)

                    bValid = True
                End If
                If bValid Then
                    newLocationPath = newPresPath
                End If
            End If
        Catch ex As Exception

        End Try

        ' Empty unless one of the branches above completed with bValid True.
        Return newLocationPath
    End Function

#End Region

End Class
